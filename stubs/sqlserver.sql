-- SQL Server stand-in: what SQL Server has and PostgreSQL lacks for the program's statements.
CREATE OR REPLACE FUNCTION getdate() RETURNS timestamp AS 'SELECT localtimestamp' LANGUAGE sql STABLE;
