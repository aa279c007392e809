-- Stand-in for SQL Server's built-in functions, operators, types and catalog view, given to
-- PostgreSQL (part of the SQL Server stand-in, see README.md). tds_server.py runs this file in
-- `master` (through setup.sh) and in every database that RESTORE DATABASE creates. It is
-- idempotent: running it again changes nothing.
--
-- THE emulated SQL Server version is set here, in tsql_product_version(), and nowhere else: the
-- TDS server reads it back (SERVERPROPERTY) at each login for its LOGINACK (and PRELOGIN) answers.

CREATE EXTENSION IF NOT EXISTS citext WITH SCHEMA public;

CREATE OR REPLACE FUNCTION public.tsql_product_version() RETURNS text
    LANGUAGE sql IMMUTABLE AS $$ SELECT '11.0.2100.60'::text $$;

-- SERVERPROPERTY(name): property names compare without case, as in SQL Server.
CREATE OR REPLACE FUNCTION public.serverproperty(prop text) RETURNS text
    LANGUAGE sql STABLE AS $$
    SELECT CASE lower(prop)
        WHEN 'productversion' THEN public.tsql_product_version()
        WHEN 'productmajorversion' THEN split_part(public.tsql_product_version(), '.', 1)
        WHEN 'productminorversion' THEN split_part(public.tsql_product_version(), '.', 2)
        WHEN 'productbuild' THEN split_part(public.tsql_product_version(), '.', 3)
        WHEN 'productlevel' THEN 'RTM'
        WHEN 'edition' THEN 'Express Edition'
        WHEN 'engineedition' THEN '4'
        WHEN 'editionid' THEN '-1592396055'
        WHEN 'collation' THEN 'SQL_Latin1_General_CP1_CI_AS'
        WHEN 'servername' THEN 'localhost'
        WHEN 'machinename' THEN 'localhost'
        WHEN 'instancename' THEN NULL
        WHEN 'isclustered' THEN '0'
        WHEN 'isfulltextinstalled' THEN '0'
        WHEN 'isintegratedsecurityonly' THEN '0'
        WHEN 'issingleuser' THEN '0'
        ELSE NULL END
$$;

-- HAS_PERMS_BY_NAME(securable, class, permission): 1 when the current login may do it. Only
-- CREATE ANY DATABASE is really checked (role may create databases, or is superuser).
CREATE OR REPLACE FUNCTION public.has_perms_by_name(securable text, securable_class text,
                                                    permission text) RETURNS integer
    LANGUAGE sql STABLE AS $$
    SELECT CASE
        WHEN upper(trim(permission)) IN ('CREATE ANY DATABASE', 'CREATE DATABASE') THEN
            (SELECT CASE WHEN r.rolcreatedb OR r.rolsuper THEN 1 ELSE 0 END
               FROM pg_catalog.pg_roles r WHERE r.rolname = current_user)
        ELSE 1 END
$$;

-- ISNULL(a, b)
CREATE OR REPLACE FUNCTION public.isnull(anycompatible, anycompatible) RETURNS anycompatible
    LANGUAGE sql IMMUTABLE AS $$ SELECT coalesce($1, $2) $$;

-- text + text (varchar and char reach it through their implicit casts to text)
DO $$
BEGIN
    IF NOT EXISTS (SELECT 1 FROM pg_catalog.pg_operator o
                     JOIN pg_catalog.pg_namespace n ON n.oid = o.oprnamespace
                    WHERE n.nspname = 'public' AND o.oprname = '+'
                      AND o.oprleft = 'text'::regtype AND o.oprright = 'text'::regtype) THEN
        CREATE OPERATOR public.+ (LEFTARG = text, RIGHTARG = text, FUNCTION = pg_catalog.textcat);
    END IF;
END
$$;

-- SQL Server's bit and tinyint: columns declared with these domains reach TDS clients as BIT and
-- TINYINT (the TDS server looks the domain up from the result column's table and attribute).
DO $$
BEGIN
    IF NOT EXISTS (SELECT 1 FROM pg_catalog.pg_type t
                     JOIN pg_catalog.pg_namespace n ON n.oid = t.typnamespace
                    WHERE n.nspname = 'public' AND t.typname = 'tsql_bit') THEN
        CREATE DOMAIN public.tsql_bit AS smallint CHECK (VALUE IN (0, 1));
    END IF;
    IF NOT EXISTS (SELECT 1 FROM pg_catalog.pg_type t
                     JOIN pg_catalog.pg_namespace n ON n.oid = t.typnamespace
                    WHERE n.nspname = 'public' AND t.typname = 'tsql_tinyint') THEN
        CREATE DOMAIN public.tsql_tinyint AS smallint CHECK (VALUE BETWEEN 0 AND 255);
    END IF;
END
$$;

-- Date functions. The translator turns the bare unit keyword (mi, HH, dd, ...) into a string.
CREATE OR REPLACE FUNCTION public.tsql_unit_interval(unit text) RETURNS interval
    LANGUAGE sql IMMUTABLE AS $$
    SELECT CASE lower(unit)
        WHEN 'year' THEN interval '1 year' WHEN 'yy' THEN interval '1 year'
        WHEN 'yyyy' THEN interval '1 year'
        WHEN 'quarter' THEN interval '3 months' WHEN 'qq' THEN interval '3 months'
        WHEN 'q' THEN interval '3 months'
        WHEN 'month' THEN interval '1 month' WHEN 'mm' THEN interval '1 month'
        WHEN 'm' THEN interval '1 month'
        WHEN 'week' THEN interval '7 days' WHEN 'wk' THEN interval '7 days'
        WHEN 'ww' THEN interval '7 days'
        WHEN 'hour' THEN interval '1 hour' WHEN 'hh' THEN interval '1 hour'
        WHEN 'minute' THEN interval '1 minute' WHEN 'mi' THEN interval '1 minute'
        WHEN 'n' THEN interval '1 minute'
        WHEN 'second' THEN interval '1 second' WHEN 'ss' THEN interval '1 second'
        WHEN 's' THEN interval '1 second'
        WHEN 'millisecond' THEN interval '1 millisecond' WHEN 'ms' THEN interval '1 millisecond'
        WHEN 'microsecond' THEN interval '1 microsecond' WHEN 'mcs' THEN interval '1 microsecond'
        WHEN 'nanosecond' THEN interval '0' WHEN 'ns' THEN interval '0'
        -- day, dd, d, dayofyear, dy, y, weekday, dw, w
        ELSE interval '1 day' END
$$;

CREATE OR REPLACE FUNCTION public.dateadd(unit text, n double precision, d timestamp)
    RETURNS timestamp LANGUAGE sql IMMUTABLE AS $$
    SELECT d + trunc(n)::bigint * public.tsql_unit_interval(unit)
$$;

-- An integer date is a day number counted from 1900-01-01 (0 = 1900-01-01), as in SQL Server.
CREATE OR REPLACE FUNCTION public.dateadd(unit text, n double precision, d integer)
    RETURNS timestamp LANGUAGE sql IMMUTABLE AS $$
    SELECT public.dateadd(unit, n, timestamp '1900-01-01' + d * interval '1 day')
$$;

CREATE OR REPLACE FUNCTION public.dateadd(unit text, n double precision, d text)
    RETURNS timestamp LANGUAGE sql STABLE AS $$
    SELECT public.dateadd(unit, n, d::timestamp)
$$;

CREATE OR REPLACE FUNCTION public.datepart(unit text, d timestamp) RETURNS integer
    LANGUAGE sql IMMUTABLE AS $$
    SELECT CASE lower(unit)
        WHEN 'year' THEN extract(year FROM d) WHEN 'yy' THEN extract(year FROM d)
        WHEN 'yyyy' THEN extract(year FROM d)
        WHEN 'quarter' THEN extract(quarter FROM d) WHEN 'qq' THEN extract(quarter FROM d)
        WHEN 'q' THEN extract(quarter FROM d)
        WHEN 'month' THEN extract(month FROM d) WHEN 'mm' THEN extract(month FROM d)
        WHEN 'm' THEN extract(month FROM d)
        WHEN 'dayofyear' THEN extract(doy FROM d) WHEN 'dy' THEN extract(doy FROM d)
        WHEN 'y' THEN extract(doy FROM d)
        WHEN 'week' THEN extract(week FROM d) WHEN 'wk' THEN extract(week FROM d)
        WHEN 'ww' THEN extract(week FROM d)
        WHEN 'weekday' THEN extract(dow FROM d) + 1 WHEN 'dw' THEN extract(dow FROM d) + 1
        WHEN 'w' THEN extract(dow FROM d) + 1
        WHEN 'hour' THEN extract(hour FROM d) WHEN 'hh' THEN extract(hour FROM d)
        WHEN 'minute' THEN extract(minute FROM d) WHEN 'mi' THEN extract(minute FROM d)
        WHEN 'n' THEN extract(minute FROM d)
        WHEN 'second' THEN floor(extract(second FROM d)) WHEN 'ss' THEN floor(extract(second FROM d))
        WHEN 's' THEN floor(extract(second FROM d))
        WHEN 'millisecond' THEN floor(extract(milliseconds FROM d))::integer % 1000
        WHEN 'ms' THEN floor(extract(milliseconds FROM d))::integer % 1000
        ELSE extract(day FROM d) END::integer
$$;

-- DATEDIFF counts the unit boundaries crossed between the two dates, as SQL Server does.
CREATE OR REPLACE FUNCTION public.datediff(unit text, a timestamp, b timestamp) RETURNS integer
    LANGUAGE sql IMMUTABLE AS $$
    SELECT (CASE
        WHEN lower(unit) IN ('year', 'yy', 'yyyy') THEN extract(year FROM b) - extract(year FROM a)
        WHEN lower(unit) IN ('quarter', 'qq', 'q') THEN
            (extract(year FROM b) - extract(year FROM a)) * 4 + extract(quarter FROM b) - extract(quarter FROM a)
        WHEN lower(unit) IN ('month', 'mm', 'm') THEN
            (extract(year FROM b) - extract(year FROM a)) * 12 + extract(month FROM b) - extract(month FROM a)
        WHEN lower(unit) IN ('week', 'wk', 'ww') THEN
            ((date_trunc('day', b)::date - extract(dow FROM b)::integer)
             - (date_trunc('day', a)::date - extract(dow FROM a)::integer)) / 7
        WHEN lower(unit) IN ('hour', 'hh') THEN
            extract(epoch FROM date_trunc('hour', b) - date_trunc('hour', a)) / 3600
        WHEN lower(unit) IN ('minute', 'mi', 'n') THEN
            extract(epoch FROM date_trunc('minute', b) - date_trunc('minute', a)) / 60
        WHEN lower(unit) IN ('second', 'ss', 's') THEN
            extract(epoch FROM date_trunc('second', b) - date_trunc('second', a))
        WHEN lower(unit) IN ('millisecond', 'ms') THEN
            extract(epoch FROM date_trunc('milliseconds', b) - date_trunc('milliseconds', a)) * 1000
        ELSE b::date - a::date END)::integer
$$;

CREATE OR REPLACE FUNCTION public.getdate() RETURNS timestamp
    LANGUAGE sql STABLE AS $$ SELECT localtimestamp(3) $$;

CREATE OR REPLACE FUNCTION public.getutcdate() RETURNS timestamp
    LANGUAGE sql STABLE AS $$ SELECT (now() AT TIME ZONE 'UTC')::timestamp(3) $$;

-- LEN ignores trailing blanks, as in SQL Server.
CREATE OR REPLACE FUNCTION public.len(text) RETURNS integer
    LANGUAGE sql IMMUTABLE AS $$ SELECT length(rtrim($1)) $$;

CREATE OR REPLACE FUNCTION public.db_name() RETURNS text
    LANGUAGE sql STABLE AS $$ SELECT current_database()::text $$;

CREATE OR REPLACE FUNCTION public.newid() RETURNS uuid
    LANGUAGE sql VOLATILE AS $$ SELECT gen_random_uuid() $$;

CREATE OR REPLACE FUNCTION public.scope_identity() RETURNS bigint
    LANGUAGE plpgsql VOLATILE AS $$
BEGIN
    RETURN lastval();
EXCEPTION WHEN object_not_in_prerequisite_state THEN
    RETURN NULL;
END
$$;

-- sysdatabases (SQL Server's compatibility view of the databases). name is citext so that
-- "where name = @name" compares without case, as database names do in SQL Server.
CREATE OR REPLACE VIEW public.sysdatabases AS
    SELECT d.datname::public.citext AS name,
           d.oid::integer AS dbid,
           NULL::bytea AS sid,
           0::smallint AS mode,
           0::integer AS status,
           0::integer AS status2,
           NULL::timestamp AS crdate,
           NULL::timestamp AS reserved,
           0::integer AS category,
           110::smallint AS cmptlevel,
           d.datname::text AS filename,
           706::smallint AS version
      FROM pg_catalog.pg_database d
     WHERE NOT d.datistemplate;

GRANT SELECT ON public.sysdatabases TO PUBLIC;
