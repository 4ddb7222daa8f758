#!/bin/bash
# Starts the stand-in for SQL Server that this program talks to (see README.md here):
# a PostgreSQL 15 cluster holding JALRIVIA_Audit, the ODBC driver name "SQL Server" registered
# as psqlODBC, and SqlServerProxy (localhost:5432 for psqlODBC, localhost:1433 for SqlClient's
# TDS), which rewrites the program's T-SQL for PostgreSQL. Safe to run again.
# Login for Settings.ini: server localhost, uid sa, pwd SelviNo2024.
set -euo pipefail
HERE="$(cd "$(dirname "$0")" && pwd)"
PGDIR="${SELVINO_PG_DIR:-/tmp/selvino-pg}"
PGBIN=/usr/lib/postgresql/15/bin
PGPORT=5433
LOG="${SELVINO_PROXY_LOG:-$HERE/proxy.log}"
PWD_SA=SelviNo2024
DRIVER="$(dpkg -L odbc-postgresql | grep '/psqlodbcw\.so$')" # the machine's own multiarch folder

asdb() { if [ "$(id -u)" = 0 ]; then runuser -u postgres -- "$@"; else "$@"; fi; }
export PGOPTIONS="-c client_min_messages=warning"
psql_() { asdb "$PGBIN/psql" -h "$PGDIR" -p $PGPORT -v ON_ERROR_STOP=1 -qAt "$@"; }

# 1. The cluster, on a private port with its socket in $PGDIR. Debian's own cluster, if the
#    package started it, would hold port 5432, which is the proxy's.
if [ "$(id -u)" = 0 ] && command -v pg_lsclusters >/dev/null && pg_lsclusters -h | grep -q ' 5432 online'; then
  pg_ctlcluster 15 main stop || true
fi
mkdir -p "$PGDIR"
[ "$(id -u)" = 0 ] && chown postgres:postgres "$PGDIR" && chmod 700 "$PGDIR"
if [ ! -s "$PGDIR/data/PG_VERSION" ]; then
  asdb "$PGBIN/initdb" -D "$PGDIR/data" -U postgres -E UTF8 --locale=C.UTF-8 -A trust >/dev/null
  printf 'local all all trust\nhost all all 127.0.0.1/32 scram-sha-256\nhost all all ::1/128 scram-sha-256\n' \
    > "$PGDIR/data/pg_hba.conf"
fi
if ! asdb "$PGBIN/pg_ctl" -D "$PGDIR/data" status >/dev/null 2>&1; then
  asdb "$PGBIN/pg_ctl" -D "$PGDIR/data" -l "$PGDIR/postgres.log" -w \
    -o "-p $PGPORT -k $PGDIR -c listen_addresses=127.0.0.1" start >/dev/null
fi

# 2. Login sa and database JALRIVIA_Audit with the compatibility objects.
psql_ -d postgres <<SQL
DO \$\$BEGIN
  IF NOT EXISTS (SELECT 1 FROM pg_roles WHERE rolname = 'sa') THEN CREATE ROLE sa LOGIN SUPERUSER; END IF;
END\$\$;
ALTER ROLE sa PASSWORD '$PWD_SA';
SQL
if [ -z "$(psql_ -d postgres -c "SELECT 1 FROM pg_database WHERE datname = 'JALRIVIA_Audit'")" ]; then
  psql_ -d postgres -c 'CREATE DATABASE "JALRIVIA_Audit" OWNER sa'
fi
psql_ -d JALRIVIA_Audit -f - < "$HERE/compat.sql"
psql_ -d JALRIVIA_Audit <<'SQL'
CREATE SCHEMA IF NOT EXISTS dbo AUTHORIZATION sa;
ALTER DATABASE "JALRIVIA_Audit" SET search_path = dbo, public;
ALTER DATABASE "JALRIVIA_Audit" SET datestyle = 'ISO, MDY';
SQL

# 3. ODBC driver "SQL Server" = psqlODBC, with defaults that keep to simple queries.
tmpl="$(mktemp)"
cat > "$tmpl" <<INI
[SQL Server]
Description=SQL Server stand-in: psqlODBC to SqlServerProxy on localhost:5432
Driver=$DRIVER
Port=5432
UseServerSidePrepare=0
UseDeclareFetch=0
SSLMode=disable
INI
odbcinst -u -d -n "SQL Server" >/dev/null 2>&1 || true
odbcinst -i -d -f "$tmpl" >/dev/null
rm -f "$tmpl"

# 4. The proxy: build, then (re)start it unless the running one is current.
OUT="$HERE/bin/proxy"
dotnet build "$HERE/SqlServerProxy.vbproj" -c Release -o "$OUT" -nologo -v q >"$PGDIR/build.log" 2>&1 \
  || { cat "$PGDIR/build.log"; exit 1; }
PIDF="$PGDIR/proxy.pid"
if [ -s "$PIDF" ] && kill -0 "$(cat "$PIDF")" 2>/dev/null; then
  if [ "$OUT/SqlServerProxy.exe" -nt "$PIDF" ]; then kill "$(cat "$PIDF")"; sleep 1; else RUNNING=1; fi
fi
if [ -z "${RUNNING:-}" ]; then
  SELVINO_PG_PORT=$PGPORT nohup mono "$OUT/SqlServerProxy.exe" "$LOG" >>"$PGDIR/proxy.out" 2>&1 &
  echo $! > "$PIDF"
fi
for _ in $(seq 1 60); do
  if (exec 3<>/dev/tcp/127.0.0.1/5432) 2>/dev/null && (exec 3<>/dev/tcp/127.0.0.1/1433) 2>/dev/null; then
    echo "SQL Server stand-in ready (proxy log: $LOG)"; exit 0
  fi
  sleep 0.5
done
echo "proxy did not start; see $PGDIR/proxy.out" >&2; exit 1
