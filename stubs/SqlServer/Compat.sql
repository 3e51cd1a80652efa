-- Stands in for SQL Server's built-in behaviour inside each PostgreSQL database that plays a SQL Server
-- database: schema dbo, case-insensitive strings (citext), bit compared with 0/1, '+' on strings,
-- MAX/MIN over uniqueidentifier, CONVERT without style, sys.databases/sys.objects/OBJECT_ID/DB_ID,
-- and tds.columns, which keeps each column's declared T-SQL type and the case of its name.
-- Run by the stand-in into its template database (idempotent).
CREATE SCHEMA IF NOT EXISTS dbo;
CREATE SCHEMA IF NOT EXISTS sys;
CREATE SCHEMA IF NOT EXISTS tds;
DROP TABLE IF EXISTS dbo.tds_columns;
CREATE EXTENSION IF NOT EXISTS citext SCHEMA public;
SET search_path = dbo, public;

CREATE TABLE IF NOT EXISTS tds.columns (
  table_lc text NOT NULL, column_lc text NOT NULL, table_name text NOT NULL, column_name text NOT NULL,
  type_text text NOT NULL, ordinal integer NOT NULL, PRIMARY KEY (table_lc, column_lc));

-- T-SQL writes 1/0 into bit columns and DEFAULT ((1)): let integer go into boolean on assignment.
UPDATE pg_cast SET castcontext = 'a' WHERE castsource = 'integer'::regtype AND casttarget = 'boolean'::regtype;

CREATE OR REPLACE FUNCTION dbo.bool_eq_int(boolean, integer) RETURNS boolean LANGUAGE sql IMMUTABLE AS 'SELECT $1 = ($2 <> 0)';
CREATE OR REPLACE FUNCTION dbo.bool_ne_int(boolean, integer) RETURNS boolean LANGUAGE sql IMMUTABLE AS 'SELECT $1 <> ($2 <> 0)';
CREATE OR REPLACE FUNCTION dbo.int_eq_bool(integer, boolean) RETURNS boolean LANGUAGE sql IMMUTABLE AS 'SELECT ($1 <> 0) = $2';
CREATE OR REPLACE FUNCTION dbo.txt_plus(text, text) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT $1 || $2';
-- uniqueidentifier ordered as SQL Server compares it (bytes of the GUID's byte array 10-15, 8-9, 6-7, 4-5, 0-3,
-- the first three groups stored low byte first): the key a plain one-table SELECT is ordered by (its primary key).
CREATE OR REPLACE FUNCTION dbo.tds_guid_key(uuid) RETURNS bytea LANGUAGE sql IMMUTABLE STRICT AS
  $$SELECT substr(b, 11, 6) || substr(b, 9, 2) || substr(b, 8, 1) || substr(b, 7, 1) || substr(b, 6, 1) || substr(b, 5, 1)
    || substr(b, 4, 1) || substr(b, 3, 1) || substr(b, 2, 1) || substr(b, 1, 1) FROM (SELECT uuid_send($1) AS b) s$$;
CREATE OR REPLACE FUNCTION dbo.uuid_larger(a uuid, b uuid) RETURNS uuid LANGUAGE sql IMMUTABLE AS 'SELECT CASE WHEN a IS NULL OR dbo.tds_guid_key(b) > dbo.tds_guid_key(a) THEN b ELSE a END';
CREATE OR REPLACE FUNCTION dbo.uuid_smaller(a uuid, b uuid) RETURNS uuid LANGUAGE sql IMMUTABLE AS 'SELECT CASE WHEN a IS NULL OR dbo.tds_guid_key(b) < dbo.tds_guid_key(a) THEN b ELSE a END';
DO $$ BEGIN
  CREATE OPERATOR dbo.= (LEFTARG = boolean, RIGHTARG = integer, FUNCTION = dbo.bool_eq_int);
  CREATE OPERATOR dbo.<> (LEFTARG = boolean, RIGHTARG = integer, FUNCTION = dbo.bool_ne_int);
  CREATE OPERATOR dbo.= (LEFTARG = integer, RIGHTARG = boolean, FUNCTION = dbo.int_eq_bool);
  CREATE OPERATOR dbo.+ (LEFTARG = text, RIGHTARG = text, FUNCTION = dbo.txt_plus);
  CREATE AGGREGATE dbo.max(uuid) (SFUNC = dbo.uuid_larger, STYPE = uuid);
  CREATE AGGREGATE dbo.min(uuid) (SFUNC = dbo.uuid_smaller, STYPE = uuid);
EXCEPTION WHEN duplicate_function OR duplicate_object THEN NULL;
END $$;

-- Strings compare as on SQL Server: case-insensitively (citext) and without trailing blanks ('x ' = 'x'); LIKE keeps citext's.
CREATE OR REPLACE FUNCTION dbo.tds_ci_eq(public.citext, public.citext) RETURNS boolean LANGUAGE sql IMMUTABLE STRICT AS
  $$SELECT public.citext_eq(rtrim($1::text, ' ')::public.citext, rtrim($2::text, ' ')::public.citext)$$;
CREATE OR REPLACE FUNCTION dbo.tds_ci_ne(public.citext, public.citext) RETURNS boolean LANGUAGE sql IMMUTABLE STRICT AS
  $$SELECT public.citext_ne(rtrim($1::text, ' ')::public.citext, rtrim($2::text, ' ')::public.citext)$$;
DO $$ BEGIN
  CREATE OPERATOR dbo.= (LEFTARG = public.citext, RIGHTARG = public.citext, FUNCTION = dbo.tds_ci_eq,
    COMMUTATOR = OPERATOR(dbo.=), NEGATOR = OPERATOR(dbo.<>), RESTRICT = eqsel, JOIN = eqjoinsel);
  CREATE OPERATOR dbo.<> (LEFTARG = public.citext, RIGHTARG = public.citext, FUNCTION = dbo.tds_ci_ne,
    COMMUTATOR = OPERATOR(dbo.<>), NEGATOR = OPERATOR(dbo.=), RESTRICT = neqsel, JOIN = neqjoinsel);
EXCEPTION WHEN duplicate_function OR duplicate_object THEN NULL;
END $$;

-- GETDATE() as SQL Server's datetime holds it: in 1/300 s ticks (.000, .003, .007), as the TDS datetime a client reads
-- and sends back (an UPDATE's WHERE compares the original value).
CREATE OR REPLACE FUNCTION dbo.tds_datetime(timestamp) RETURNS timestamp LANGUAGE sql IMMUTABLE STRICT AS
  $$SELECT CAST(date_trunc('second', $1) + round(extract(microseconds FROM $1) % 1000000 * 0.0003) * interval '10 ms' / 3 AS timestamp(3))$$;

-- CONVERT(varchar, x) / CAST(x AS varchar) without a style, as SQL Server prints each type.
CREATE OR REPLACE FUNCTION dbo.tds_str(text) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT $1';
CREATE OR REPLACE FUNCTION dbo.tds_str(integer) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT $1::text';
CREATE OR REPLACE FUNCTION dbo.tds_str(bigint) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT $1::text';
CREATE OR REPLACE FUNCTION dbo.tds_str(numeric) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT $1::text';
CREATE OR REPLACE FUNCTION dbo.tds_str(double precision) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT $1::text';
CREATE OR REPLACE FUNCTION dbo.tds_str(boolean) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT CASE WHEN $1 THEN ''1'' ELSE ''0'' END';
CREATE OR REPLACE FUNCTION dbo.tds_str(uuid) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT upper($1::text)';
CREATE OR REPLACE FUNCTION dbo.tds_str(timestamp) RETURNS text LANGUAGE sql IMMUTABLE AS
  $$SELECT to_char($1, 'Mon') || ' ' || lpad(to_char($1, 'FMDD'), 2) || ' ' || to_char($1, 'YYYY') || ' ' || lpad(to_char($1, 'FMHH12:MI'), 5) || to_char($1, 'AM')$$;

-- CONVERT(varchar, x, 1): MM/DD/YY for dates, thousands separators for money.
CREATE OR REPLACE FUNCTION dbo.tds_style1(timestamp) RETURNS text LANGUAGE sql IMMUTABLE AS $$SELECT to_char($1, 'MM/DD/YY')$$;
CREATE OR REPLACE FUNCTION dbo.tds_style1(numeric) RETURNS text LANGUAGE sql IMMUTABLE AS $$SELECT to_char($1, 'FM999,999,999,999,999,990.00')$$;

-- Catalog views and functions that T-SQL scripts test before they create or drop things.
DROP VIEW IF EXISTS sys.tables, sys.views, sys.objects, sys.databases CASCADE;
CREATE OR REPLACE VIEW sys.databases AS
  SELECT datname::text::public.citext AS name, oid::integer AS database_id FROM pg_database WHERE NOT datistemplate AND datname <> 'tds_template';
CREATE OR REPLACE VIEW sys.objects AS
  SELECT c.relname::text::public.citext AS name, c.oid::integer AS object_id,
         CASE c.relkind WHEN 'r' THEN 'U' WHEN 'v' THEN 'V' ELSE 'X' END::text AS type
  FROM pg_class c JOIN pg_namespace n ON n.oid = c.relnamespace WHERE n.nspname = 'dbo' AND c.relkind IN ('r', 'v')
  UNION ALL
  SELECT p.proname::text::public.citext, p.oid::integer, 'FN' FROM pg_proc p JOIN pg_namespace n ON n.oid = p.pronamespace
  WHERE n.nspname = 'dbo' AND p.proname NOT LIKE 'tds\_%' AND p.prokind = 'f';
CREATE OR REPLACE VIEW sys.tables AS SELECT name, object_id FROM sys.objects WHERE type = 'U';
CREATE OR REPLACE VIEW sys.views AS SELECT name, object_id FROM sys.objects WHERE type = 'V';
CREATE OR REPLACE FUNCTION dbo.object_id(text, text DEFAULT NULL) RETURNS integer LANGUAGE sql STABLE AS
  $$SELECT object_id FROM sys.objects WHERE name = lower(regexp_replace(regexp_replace($1, '^.*\.', ''), '[\[\]"]', '', 'g'))
    AND ($2 IS NULL OR type = upper(trim($2)) OR ($2 ILIKE 'FN%' AND type = 'FN')) LIMIT 1$$;
CREATE OR REPLACE FUNCTION dbo.db_id(text) RETURNS integer LANGUAGE sql STABLE AS
  $$SELECT database_id FROM sys.databases WHERE name = lower($1)$$;
CREATE OR REPLACE FUNCTION dbo.db_name() RETURNS text LANGUAGE sql STABLE AS 'SELECT current_database()::text';
