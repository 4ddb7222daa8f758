-- Stand-in for SQL Server (this program only): objects PostgreSQL needs so that the T-SQL this
-- program sends, once stubs/SqlServer/SqlServerProxy.vbproj has rewritten it, means what it
-- means on SQL Server. Run by start.sh as the superuser in JALRIVIA_Audit; safe to rerun.
CREATE EXTENSION IF NOT EXISTS citext;

-- Catalogue views the program queries; names compare case-insensitively, as on SQL Server.
CREATE OR REPLACE VIEW public.sysobjects AS
  SELECT c.relname::citext AS name, (CASE c.relkind WHEN 'v' THEN 'V' ELSE 'U' END)::citext AS xtype
  FROM pg_class c JOIN pg_namespace n ON n.oid = c.relnamespace
  WHERE c.relkind IN ('r', 'v', 'p') AND n.nspname IN ('dbo', 'public');
CREATE OR REPLACE VIEW public.sysdatabases AS SELECT datname::citext AS name FROM pg_database;
CREATE OR REPLACE VIEW public.sys_tables AS   -- what INFORMATION_SCHEMA.TABLES becomes
  SELECT table_name::citext AS table_name, table_schema::citext AS table_schema,
         table_type::citext AS table_type FROM information_schema.tables;
GRANT SELECT ON public.sysobjects, public.sysdatabases, public.sys_tables TO PUBLIC;

CREATE OR REPLACE FUNCTION public.getdate() RETURNS timestamp LANGUAGE sql STABLE
  AS $$SELECT localtimestamp(3)::timestamp$$;
-- DATEDIFF counts the unit boundaries crossed between a and b.
CREATE OR REPLACE FUNCTION public.datediff(u text, a timestamp, b timestamp) RETURNS int
  LANGUAGE sql IMMUTABLE AS $$
  SELECT CASE lower(u)
    WHEN 'mi' THEN (floor(extract(epoch FROM b) / 60) - floor(extract(epoch FROM a) / 60))::int
    WHEN 'n' THEN (floor(extract(epoch FROM b) / 60) - floor(extract(epoch FROM a) / 60))::int
    WHEN 'minute' THEN (floor(extract(epoch FROM b) / 60) - floor(extract(epoch FROM a) / 60))::int
    WHEN 'ss' THEN (floor(extract(epoch FROM b)) - floor(extract(epoch FROM a)))::int
    WHEN 'hh' THEN (floor(extract(epoch FROM b) / 3600) - floor(extract(epoch FROM a) / 3600))::int
    WHEN 'dd' THEN b::date - a::date
    WHEN 'day' THEN b::date - a::date
    WHEN 'mm' THEN (12 * (extract(year FROM b) - extract(year FROM a)) + extract(month FROM b) - extract(month FROM a))::int
    WHEN 'yy' THEN (extract(year FROM b) - extract(year FROM a))::int
    WHEN 'yyyy' THEN (extract(year FROM b) - extract(year FROM a))::int
  END $$;

-- SQL Server compares a text column with a number by converting the text to the number's type
-- ('' reads as 0; other non-numbers are an error). Text columns are citext here.
CREATE OR REPLACE FUNCTION public.ss_num(citext) RETURNS float8 LANGUAGE sql IMMUTABLE
  AS $$SELECT CASE WHEN btrim($1::text) = '' THEN 0 ELSE btrim($1::text)::float8 END$$;
CREATE OR REPLACE FUNCTION public.ss_eq(citext, float8) RETURNS bool LANGUAGE sql IMMUTABLE
  AS $$SELECT public.ss_num($1) = $2$$;
CREATE OR REPLACE FUNCTION public.ss_eq(float8, citext) RETURNS bool LANGUAGE sql IMMUTABLE
  AS $$SELECT $1 = public.ss_num($2)$$;
CREATE OR REPLACE FUNCTION public.ss_ne(citext, float8) RETURNS bool LANGUAGE sql IMMUTABLE
  AS $$SELECT public.ss_num($1) <> $2$$;
CREATE OR REPLACE FUNCTION public.ss_ne(float8, citext) RETURNS bool LANGUAGE sql IMMUTABLE
  AS $$SELECT $1 <> public.ss_num($2)$$;
-- '+' joins strings.
CREATE OR REPLACE FUNCTION public.ss_cat(citext, citext) RETURNS citext LANGUAGE sql IMMUTABLE
  AS $$SELECT ($1::text || $2::text)::citext$$;
-- '' written into a date, number or bit column: SQL Server stores 1900-01-01 / 0.
CREATE OR REPLACE FUNCTION public.ss_ts(citext) RETURNS timestamp LANGUAGE sql IMMUTABLE
  AS $$SELECT CASE WHEN btrim($1::text) = '' THEN '1900-01-01'::timestamp ELSE $1::text::timestamp END$$;
CREATE OR REPLACE FUNCTION public.ss_int(citext) RETURNS int LANGUAGE sql IMMUTABLE
  AS $$SELECT public.ss_num($1)::int$$;
CREATE OR REPLACE FUNCTION public.ss_small(citext) RETURNS smallint LANGUAGE sql IMMUTABLE
  AS $$SELECT public.ss_num($1)::smallint$$;
CREATE OR REPLACE FUNCTION public.ss_dec(citext) RETURNS numeric LANGUAGE sql IMMUTABLE
  AS $$SELECT CASE WHEN btrim($1::text) = '' THEN 0 ELSE btrim($1::text)::numeric END$$;

DO $$
BEGIN
  DROP OPERATOR IF EXISTS public.= (citext, float8);
  DROP OPERATOR IF EXISTS public.= (float8, citext);
  DROP OPERATOR IF EXISTS public.<> (citext, float8);
  DROP OPERATOR IF EXISTS public.<> (float8, citext);
  DROP OPERATOR IF EXISTS public.+ (citext, citext);
  CREATE OPERATOR public.= (LEFTARG = citext, RIGHTARG = float8, FUNCTION = public.ss_eq, NEGATOR = OPERATOR(public.<>));
  CREATE OPERATOR public.= (LEFTARG = float8, RIGHTARG = citext, FUNCTION = public.ss_eq, NEGATOR = OPERATOR(public.<>));
  CREATE OPERATOR public.<> (LEFTARG = citext, RIGHTARG = float8, FUNCTION = public.ss_ne, NEGATOR = OPERATOR(public.=));
  CREATE OPERATOR public.<> (LEFTARG = float8, RIGHTARG = citext, FUNCTION = public.ss_ne, NEGATOR = OPERATOR(public.=));
  CREATE OPERATOR public.+ (LEFTARG = citext, RIGHTARG = citext, FUNCTION = public.ss_cat);
  DROP CAST IF EXISTS (citext AS float8);
  DROP CAST IF EXISTS (citext AS timestamp);
  DROP CAST IF EXISTS (citext AS int);
  DROP CAST IF EXISTS (citext AS smallint);
  DROP CAST IF EXISTS (citext AS numeric);
  CREATE CAST (citext AS float8) WITH FUNCTION public.ss_num(citext) AS ASSIGNMENT;
  CREATE CAST (citext AS timestamp) WITH FUNCTION public.ss_ts(citext) AS ASSIGNMENT;
  CREATE CAST (citext AS int) WITH FUNCTION public.ss_int(citext) AS ASSIGNMENT;
  CREATE CAST (citext AS smallint) WITH FUNCTION public.ss_small(citext) AS ASSIGNMENT;
  CREATE CAST (citext AS numeric) WITH FUNCTION public.ss_dec(citext) AS ASSIGNMENT;
END $$;

-- A date compared with '' (SQL Server reads '' as 1900-01-01).
CREATE OR REPLACE FUNCTION public.ss_ts_eq(timestamp, citext) RETURNS bool LANGUAGE sql IMMUTABLE
  AS $$SELECT $1 = public.ss_ts($2)$$;
CREATE OR REPLACE FUNCTION public.ss_ts_ne(timestamp, citext) RETURNS bool LANGUAGE sql IMMUTABLE
  AS $$SELECT $1 <> public.ss_ts($2)$$;
DO $$
BEGIN
  DROP OPERATOR IF EXISTS public.= (timestamp, citext);
  DROP OPERATOR IF EXISTS public.<> (timestamp, citext);
  CREATE OPERATOR public.= (LEFTARG = timestamp, RIGHTARG = citext, FUNCTION = public.ss_ts_eq, NEGATOR = OPERATOR(public.<>));
  CREATE OPERATOR public.<> (LEFTARG = timestamp, RIGHTARG = citext, FUNCTION = public.ss_ts_ne, NEGATOR = OPERATOR(public.=));
END $$;

-- SQL Server ignores trailing spaces when it compares text (=, IN, DISTINCT, GROUP BY, joins).
-- Here text is stored without them: every table gets a trigger that trims them on the way in.
CREATE OR REPLACE FUNCTION public.ss_rtrim_row() RETURNS trigger LANGUAGE plpgsql AS $$
BEGIN
  NEW := jsonb_populate_record(NEW, (SELECT jsonb_object_agg(key, CASE WHEN jsonb_typeof(value) = 'string'
    THEN to_jsonb(rtrim(value #>> '{}', ' ')) ELSE value END) FROM jsonb_each(to_jsonb(NEW))));
  RETURN NEW;
END $$;
CREATE OR REPLACE FUNCTION public.ss_add_rtrim(tbl regclass) RETURNS void LANGUAGE plpgsql AS $$
BEGIN
  IF NOT EXISTS (SELECT 1 FROM pg_trigger WHERE tgrelid = tbl AND tgname = 'ss_rtrim') THEN
    EXECUTE format('CREATE TRIGGER ss_rtrim BEFORE INSERT OR UPDATE ON %s FOR EACH ROW EXECUTE FUNCTION public.ss_rtrim_row()', tbl);
  END IF;
END $$;
CREATE OR REPLACE FUNCTION public.ss_new_tables() RETURNS event_trigger LANGUAGE plpgsql AS $$
BEGIN
  PERFORM public.ss_add_rtrim(objid::regclass) FROM pg_event_trigger_ddl_commands() WHERE object_type = 'table';
END $$;
DROP EVENT TRIGGER IF EXISTS ss_new_tables;
CREATE EVENT TRIGGER ss_new_tables ON ddl_command_end WHEN TAG IN ('CREATE TABLE', 'SELECT INTO', 'CREATE TABLE AS')
  EXECUTE FUNCTION public.ss_new_tables();
DO $$BEGIN
  PERFORM public.ss_add_rtrim(c.oid::regclass) FROM pg_class c JOIN pg_namespace n ON n.oid = c.relnamespace
    WHERE c.relkind = 'r' AND n.nspname IN ('dbo', 'public');
END $$;
