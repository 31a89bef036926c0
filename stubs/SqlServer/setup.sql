-- Setup of the SQL Server stand-in, run as superuser in each database it serves: the catalogue
-- view sys.databases (column name) that formBancoDados' Testar reads, over pg_database.
CREATE SCHEMA sys;
CREATE VIEW sys.databases AS SELECT datname::varchar AS name FROM pg_database;
GRANT USAGE ON SCHEMA sys TO PUBLIC;
GRANT SELECT ON sys.databases TO PUBLIC;
