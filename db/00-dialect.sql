-- The T-SQL dialect the program's SQL uses, on PostgreSQL. stubs/SqlServer/SqlServer.vb rewrites the
-- forms PostgreSQL cannot parse (Top n, [name], nvarchar, as datetime, IsNull, Like -> ILIKE,
-- sp_columns); this file defines the rest. It can be run again.

-- Dates are written as 'M/d/yyyy h:mm:ss tt' by the code: read them month first.
DO $$ BEGIN
    EXECUTE format('ALTER DATABASE %I SET DateStyle = %L', current_database(), 'ISO, MDY');
END $$;
SET DateStyle = 'ISO, MDY';

-- GetDate(): the local date and time, as SQL Server's datetime.
CREATE OR REPLACE FUNCTION getdate() RETURNS timestamp LANGUAGE sql STABLE AS 'SELECT localtimestamp';

-- String concatenation with +: FirstName + ' ' + LastName, EAModule + ' Request'.
-- NULL + text is NULL, as in SQL Server.
CREATE OR REPLACE FUNCTION biz_concat(text, text) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT $1 || $2';
DO $$ BEGIN
    IF NOT EXISTS (SELECT 1 FROM pg_operator WHERE oprname = '+' AND oprleft = 'text'::regtype AND oprright = 'text'::regtype) THEN
        CREATE OPERATOR + (leftarg = text, rightarg = text, function = biz_concat);
    END IF;
END $$;

-- Like on numbers and dates (UnitPrice LIKE '%5%', StartDate Like '1/2/2024%'): SQL Server compares
-- their text. The SQL Server stand-in turns Like into ILIKE (SQL Server compares without case), so
-- these are ILIKE and NOT ILIKE for those types. Dates read as the pages show them: 1/2/2024 3:04:05 PM.
CREATE OR REPLACE FUNCTION biz_text(numeric) RETURNS text LANGUAGE sql STABLE AS 'SELECT $1::text';
CREATE OR REPLACE FUNCTION biz_text(double precision) RETURNS text LANGUAGE sql STABLE AS 'SELECT $1::text';
CREATE OR REPLACE FUNCTION biz_text(bigint) RETURNS text LANGUAGE sql STABLE AS 'SELECT $1::text';
CREATE OR REPLACE FUNCTION biz_text(integer) RETURNS text LANGUAGE sql STABLE AS 'SELECT $1::text';
CREATE OR REPLACE FUNCTION biz_text(timestamp) RETURNS text LANGUAGE sql STABLE AS $f$ SELECT to_char($1, 'FMMM/FMDD/YYYY FMHH12:MI:SS AM') $f$;
DO $$
DECLARE t text;
BEGIN
    FOREACH t IN ARRAY ARRAY['numeric', 'double precision', 'bigint', 'integer', 'timestamp'] LOOP
        EXECUTE format('CREATE OR REPLACE FUNCTION biz_ilike(%s, text) RETURNS boolean LANGUAGE sql STABLE AS %L', t, 'SELECT biz_text($1) ILIKE $2');
        EXECUTE format('CREATE OR REPLACE FUNCTION biz_not_ilike(%s, text) RETURNS boolean LANGUAGE sql STABLE AS %L', t, 'SELECT biz_text($1) NOT ILIKE $2');
        IF NOT EXISTS (SELECT 1 FROM pg_operator WHERE oprname = '~~*' AND oprleft = t::regtype AND oprright = 'text'::regtype) THEN
            EXECUTE format('CREATE OPERATOR ~~* (leftarg = %s, rightarg = text, function = biz_ilike)', t);
        END IF;
        IF NOT EXISTS (SELECT 1 FROM pg_operator WHERE oprname = '!~~*' AND oprleft = t::regtype AND oprright = 'text'::regtype) THEN
            EXECUTE format('CREATE OPERATOR !~~* (leftarg = %s, rightarg = text, function = biz_not_ilike)', t);
        END IF;
    END LOOP;
END $$;
