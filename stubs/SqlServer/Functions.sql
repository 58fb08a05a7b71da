-- Stand-in for SQL Server: PostgreSQL helpers installed at start (T-SQL functions, bit/tinyint domains,
-- '+' on strings, case-insensitive text through citext). Safe to run again.
CREATE EXTENSION IF NOT EXISTS citext;
DO $$ BEGIN CREATE DOMAIN sqlbit AS smallint; EXCEPTION WHEN duplicate_object THEN NULL; END $$;
DO $$ BEGIN CREATE DOMAIN tinyint AS smallint; EXCEPTION WHEN duplicate_object THEN NULL; END $$;

CREATE OR REPLACE FUNCTION getdate() RETURNS timestamp LANGUAGE sql VOLATILE AS 'SELECT clock_timestamp()::timestamp';
CREATE OR REPLACE FUNCTION getutcdate() RETURNS timestamp LANGUAGE sql VOLATILE AS 'SELECT clock_timestamp() AT TIME ZONE ''UTC''';
CREATE OR REPLACE FUNCTION sysdatetime() RETURNS timestamp LANGUAGE sql VOLATILE AS 'SELECT clock_timestamp()::timestamp';
CREATE OR REPLACE FUNCTION newid() RETURNS uuid LANGUAGE sql VOLATILE AS 'SELECT gen_random_uuid()';
CREATE OR REPLACE FUNCTION scope_identity() RETURNS numeric LANGUAGE plpgsql VOLATILE AS
  $$ BEGIN RETURN lastval(); EXCEPTION WHEN others THEN RETURN NULL; END $$;
CREATE OR REPLACE FUNCTION len(text) RETURNS int LANGUAGE sql IMMUTABLE AS 'SELECT length(rtrim($1, '' ''))';
CREATE OR REPLACE FUNCTION charindex(text, text, int DEFAULT 1) RETURNS int LANGUAGE sql IMMUTABLE AS
  'SELECT CASE WHEN strpos(lower(substr($2, greatest($3, 1))), lower($1)) = 0 THEN 0 ELSE strpos(lower(substr($2, greatest($3, 1))), lower($1)) + greatest($3, 1) - 1 END';
CREATE OR REPLACE FUNCTION space(int) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT repeat('' '', $1)';
CREATE OR REPLACE FUNCTION replicate(text, int) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT repeat($1, $2)';
CREATE OR REPLACE FUNCTION year(timestamp) RETURNS int LANGUAGE sql IMMUTABLE AS 'SELECT extract(year FROM $1)::int';
CREATE OR REPLACE FUNCTION month(timestamp) RETURNS int LANGUAGE sql IMMUTABLE AS 'SELECT extract(month FROM $1)::int';
CREATE OR REPLACE FUNCTION day(timestamp) RETURNS int LANGUAGE sql IMMUTABLE AS 'SELECT extract(day FROM $1)::int';
CREATE OR REPLACE FUNCTION datefromparts(int, int, int) RETURNS date LANGUAGE sql IMMUTABLE AS 'SELECT make_date($1, $2, $3)';
CREATE OR REPLACE FUNCTION eomonth(timestamp) RETURNS date LANGUAGE sql IMMUTABLE AS
  'SELECT (date_trunc(''month'', $1) + interval ''1 month'' - interval ''1 day'')::date';

-- DATEPART/DATEADD/DATEDIFF take the part as text ('day', 'dd', 'iso_week', ...).
CREATE OR REPLACE FUNCTION dp_norm(text) RETURNS text LANGUAGE sql IMMUTABLE AS $$
  SELECT CASE lower($1) WHEN 'yy' THEN 'year' WHEN 'yyyy' THEN 'year' WHEN 'qq' THEN 'quarter' WHEN 'q' THEN 'quarter'
    WHEN 'mm' THEN 'month' WHEN 'm' THEN 'month' WHEN 'dy' THEN 'dayofyear' WHEN 'y' THEN 'dayofyear' WHEN 'dd' THEN 'day'
    WHEN 'd' THEN 'day' WHEN 'wk' THEN 'week' WHEN 'ww' THEN 'week' WHEN 'dw' THEN 'weekday' WHEN 'w' THEN 'weekday'
    WHEN 'hh' THEN 'hour' WHEN 'mi' THEN 'minute' WHEN 'n' THEN 'minute' WHEN 'ss' THEN 'second' WHEN 's' THEN 'second'
    WHEN 'ms' THEN 'millisecond' WHEN 'isowk' THEN 'iso_week' WHEN 'isoww' THEN 'iso_week' ELSE lower($1) END $$;
CREATE OR REPLACE FUNCTION datepart(text, timestamp) RETURNS int LANGUAGE sql IMMUTABLE AS $$
  SELECT CASE dp_norm($1) WHEN 'dayofyear' THEN extract(doy FROM $2) WHEN 'weekday' THEN extract(dow FROM $2) + 1
    WHEN 'iso_week' THEN extract(week FROM $2) WHEN 'week' THEN floor((extract(doy FROM $2) + extract(dow FROM date_trunc('year', $2)) - 1) / 7) + 1
    WHEN 'second' THEN floor(extract(second FROM $2)) WHEN 'millisecond' THEN floor(extract(milliseconds FROM $2))::int % 1000
    ELSE date_part(dp_norm($1), $2) END::int $$;
CREATE OR REPLACE FUNCTION datename(text, timestamp) RETURNS text LANGUAGE sql IMMUTABLE AS $$
  SELECT CASE dp_norm($1) WHEN 'month' THEN trim(to_char($2, 'Month')) WHEN 'weekday' THEN trim(to_char($2, 'Day')) ELSE datepart($1, $2)::text END $$;
CREATE OR REPLACE FUNCTION dateadd(text, double precision, timestamp) RETURNS timestamp LANGUAGE sql IMMUTABLE AS $$
  SELECT $3 + trunc($2) * CASE dp_norm($1) WHEN 'year' THEN interval '1 year' WHEN 'quarter' THEN interval '3 months'
    WHEN 'month' THEN interval '1 month' WHEN 'week' THEN interval '7 days' WHEN 'hour' THEN interval '1 hour'
    WHEN 'minute' THEN interval '1 minute' WHEN 'second' THEN interval '1 second' WHEN 'millisecond' THEN interval '1 millisecond'
    ELSE interval '1 day' END $$;
CREATE OR REPLACE FUNCTION datediff(text, timestamp, timestamp) RETURNS int LANGUAGE sql IMMUTABLE AS $$
  SELECT CASE dp_norm($1)
    WHEN 'year' THEN extract(year FROM $3) - extract(year FROM $2)
    WHEN 'quarter' THEN (extract(year FROM $3) * 4 + extract(quarter FROM $3)) - (extract(year FROM $2) * 4 + extract(quarter FROM $2))
    WHEN 'month' THEN (extract(year FROM $3) * 12 + extract(month FROM $3)) - (extract(year FROM $2) * 12 + extract(month FROM $2))
    WHEN 'week' THEN ((($3::date - extract(dow FROM $3)::int) - ($2::date - extract(dow FROM $2)::int)) / 7)
    WHEN 'hour' THEN extract(epoch FROM date_trunc('hour', $3) - date_trunc('hour', $2)) / 3600
    WHEN 'minute' THEN extract(epoch FROM date_trunc('minute', $3) - date_trunc('minute', $2)) / 60
    WHEN 'second' THEN extract(epoch FROM date_trunc('second', $3) - date_trunc('second', $2))
    WHEN 'millisecond' THEN extract(epoch FROM $3 - $2) * 1000
    ELSE $3::date - $2::date END::int $$;

-- OBJECT_ID, COL_LENGTH, COLUMNPROPERTY over the PostgreSQL catalog (the dbo. prefix and brackets are dropped).
CREATE OR REPLACE FUNCTION tsql_rel(text) RETURNS regclass LANGUAGE sql STABLE AS
  $$ SELECT to_regclass(lower(regexp_replace(replace(replace($1, '[', ''), ']', ''), '^.*\.', ''))) $$;
CREATE OR REPLACE FUNCTION object_id(text, text DEFAULT NULL) RETURNS int LANGUAGE sql STABLE AS 'SELECT tsql_rel($1)::oid::int';
CREATE OR REPLACE FUNCTION col_length(text, text) RETURNS int LANGUAGE sql STABLE AS
  'SELECT CASE WHEN attlen > 0 THEN attlen::int ELSE -1 END FROM pg_attribute WHERE attrelid = tsql_rel($1) AND attname = lower($2) AND NOT attisdropped';
CREATE OR REPLACE FUNCTION columnproperty(int, text, text) RETURNS int LANGUAGE sql STABLE AS $$
  SELECT CASE lower($3) WHEN 'isidentity' THEN (attidentity <> '')::int WHEN 'allowsnull' THEN (NOT attnotnull)::int END
  FROM pg_attribute WHERE attrelid = $1::oid AND attname = lower($2) AND NOT attisdropped $$;
-- After SET IDENTITY_INSERT ... OFF: the identity continues after the highest id.
CREATE OR REPLACE FUNCTION sync_identity(text) RETURNS void LANGUAGE plpgsql AS $$
DECLARE col text; BEGIN
  SELECT attname INTO col FROM pg_attribute WHERE attrelid = tsql_rel($1) AND attidentity <> '';
  IF col IS NOT NULL THEN
    EXECUTE format('SELECT setval(pg_get_serial_sequence(%L, %L), COALESCE((SELECT max(%I) FROM %s), 0) + 1, false)', tsql_rel($1)::text, col, col, tsql_rel($1));
  END IF; END $$;

-- TRY_CONVERT targets.
CREATE OR REPLACE FUNCTION try_integer(text) RETURNS int LANGUAGE plpgsql IMMUTABLE AS $$ BEGIN RETURN $1::int; EXCEPTION WHEN others THEN RETURN NULL; END $$;
CREATE OR REPLACE FUNCTION try_bigint(text) RETURNS bigint LANGUAGE plpgsql IMMUTABLE AS $$ BEGIN RETURN $1::bigint; EXCEPTION WHEN others THEN RETURN NULL; END $$;
CREATE OR REPLACE FUNCTION try_smallint(text) RETURNS smallint LANGUAGE plpgsql IMMUTABLE AS $$ BEGIN RETURN $1::smallint; EXCEPTION WHEN others THEN RETURN NULL; END $$;
CREATE OR REPLACE FUNCTION try_numeric(text) RETURNS numeric LANGUAGE plpgsql IMMUTABLE AS $$ BEGIN RETURN $1::numeric; EXCEPTION WHEN others THEN RETURN NULL; END $$;
CREATE OR REPLACE FUNCTION try_double_precision(text) RETURNS float8 LANGUAGE plpgsql IMMUTABLE AS $$ BEGIN RETURN $1::float8; EXCEPTION WHEN others THEN RETURN NULL; END $$;
CREATE OR REPLACE FUNCTION try_date(text) RETURNS date LANGUAGE plpgsql STABLE AS $$ BEGIN RETURN $1::date; EXCEPTION WHEN others THEN RETURN NULL; END $$;
CREATE OR REPLACE FUNCTION try_timestamp(text) RETURNS timestamp LANGUAGE plpgsql STABLE AS $$ BEGIN RETURN $1::timestamp; EXCEPTION WHEN others THEN RETURN NULL; END $$;

-- Operators: '+' concatenates strings (result compares case-insensitively), datetime +/- days, bit results vs 0/1.
CREATE OR REPLACE FUNCTION tsql_cat(text, text) RETURNS citext LANGUAGE sql IMMUTABLE STRICT AS 'SELECT ($1 || $2)::citext';
CREATE OR REPLACE FUNCTION tsql_cat(citext, citext) RETURNS citext LANGUAGE sql IMMUTABLE STRICT AS 'SELECT ($1::text || $2::text)::citext';
CREATE OR REPLACE FUNCTION tsql_addd(timestamp, int) RETURNS timestamp LANGUAGE sql IMMUTABLE AS 'SELECT $1 + $2 * interval ''1 day''';
CREATE OR REPLACE FUNCTION tsql_subd(timestamp, int) RETURNS timestamp LANGUAGE sql IMMUTABLE AS 'SELECT $1 - $2 * interval ''1 day''';
CREATE OR REPLACE FUNCTION tsql_booleq(boolean, int) RETURNS boolean LANGUAGE sql IMMUTABLE AS 'SELECT $1::int = $2';
CREATE OR REPLACE FUNCTION tsql_boolne(boolean, int) RETURNS boolean LANGUAGE sql IMMUTABLE AS 'SELECT $1::int <> $2';
DO $$ BEGIN
  CREATE OPERATOR + (LEFTARG = text, RIGHTARG = text, FUNCTION = tsql_cat);
  CREATE OPERATOR + (LEFTARG = citext, RIGHTARG = citext, FUNCTION = tsql_cat);
  CREATE OPERATOR + (LEFTARG = timestamp, RIGHTARG = int, FUNCTION = tsql_addd);
  CREATE OPERATOR - (LEFTARG = timestamp, RIGHTARG = int, FUNCTION = tsql_subd);
  CREATE OPERATOR = (LEFTARG = boolean, RIGHTARG = int, FUNCTION = tsql_booleq);
  CREATE OPERATOR <> (LEFTARG = boolean, RIGHTARG = int, FUNCTION = tsql_boolne);
EXCEPTION WHEN duplicate_function OR duplicate_object THEN NULL; END $$;

-- String parameters arrive as citext: let them be stored in columns of other types, as SQL Server converts them.
DO $$ DECLARE t text; BEGIN
  FOREACH t IN ARRAY ARRAY['integer', 'bigint', 'smallint', 'numeric', 'timestamp', 'date', 'time', 'double precision', 'real', 'uuid'] LOOP
    BEGIN EXECUTE format('CREATE CAST (citext AS %s) WITH INOUT AS ASSIGNMENT', t); EXCEPTION WHEN duplicate_object THEN NULL; END;
  END LOOP; END $$;
