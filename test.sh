#!/usr/bin/env bash
# Installs what the program needs (apt, NuGet), starts the stand-ins, builds, and runs the tests.
set -eu
cd "$(dirname "$0")"
need=""
for p in mono-complete xvfb xauth postgresql odbc-postgresql unixodbc; do
  dpkg -s "$p" >/dev/null 2>&1 || need="$need $p"
done
if [ -n "$need" ]; then
  apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $need >/dev/null
fi
stubs/SqlServer/start.sh
dotnet build tests/SelviNo.Tests.vbproj -c Release -nologo -v q -clp:ErrorsOnly
if [ -z "${DISPLAY:-}" ]; then
  Xvfb :97 -screen 0 1280x1024x24 >/dev/null 2>&1 &
  export DISPLAY=:97
  sleep 1
fi
export MONO_IOMAP=all
cp -u ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/* tests/bin/Release/net48/
cd tests/bin/Release/net48
set +e
mono xunit.console.exe SelviNo.Tests.dll -noshadow "$@" | tee /tmp/selvino-tests.txt
set -e
line=$(grep -E "Total: [0-9]+" /tmp/selvino-tests.txt | tail -1)
total=$(echo "$line" | sed -E 's/.*Total: ([0-9]+).*/\1/')
failed=$(echo "$line" | sed -E 's/.*Failed: ([0-9]+).*/\1/')
errors=$(echo "$line" | sed -E 's/.*Errors: ([0-9]+).*/\1/')
skipped=$(echo "$line" | sed -E 's/.*Skipped: ([0-9]+).*/\1/')
[ -n "$line" ] || { total=0; failed=1; errors=0; skipped=0; }
echo "$((total - failed - skipped)) passed, $((failed + errors)) failed"
[ "$((failed + errors))" = 0 ]
