-- Tables and stored procedures of the SQL Server stand-in (SQLite SQL).
-- Every *.sql file in this folder is read at start, in name order. Text before a file's first
-- "-- PROCEDURE <name>" line is run then (CREATE TABLE IF NOT EXISTS ...); each procedure runs
-- from its header to the next one. Procedure and table names match without regard to case, and a
-- caller's Catalog..Name or Catalog.dbo.Name finds Name: all catalogs share this one store.
--
-- How a procedure's SQL runs:
-- * Its statements run in turn, with the caller's parameters bound by name (@Name); a name that
--   the caller did not send is NULL.
-- * A statement with columns is a result set, sent in order; the column's declared type in its
--   table gives the type the client reads (INT -> Int32, BIGINT -> Int64, BIT -> Boolean,
--   DECIMAL(p,s) -> Decimal, DATETIME -> DateTime, UNIQUEIDENTIFIER -> Guid, VARBINARY -> byte[],
--   others -> String). An expression column has no declared type: name it "Name:type" to give one
--   (e.g. COUNT(*) AS "TotalCount:int"); without it, an integer is Int32 and a real is Decimal.
-- * Setting a variable or an output parameter: a SELECT whose columns are all named "@Name" sets
--   those names from its first row (nothing when it has no row), e.g.
--       SELECT last_insert_rowid() AS "@ErrorMessageID";
--   later statements read the new value, and output parameters are sent back with it.
-- * Raising an error: a SELECT whose only column is named RAISERROR raises its text as a SQL
--   Server error (SqlException on the client) when it yields a row, and the procedure stops, e.g.
--       SELECT 'Budget exceeded' AS RAISERROR WHERE @Amount > @Balance;
-- * INSERT, UPDATE and DELETE report their row counts (what ExecuteNonQuery returns).
-- * A table-valued parameter @Name is the temporary table Name for the call; its columns take the
--   names of a line "-- TABLE @Name (ColumnA, ColumnB, ...)" in the procedure, in order.

CREATE TABLE IF NOT EXISTS Module (
    ModuleId INT PRIMARY KEY,
    ModuleName NVARCHAR(100),
    VirtualDirectory NVARCHAR(200),
    Version NVARCHAR(20),
    IsActive BIT DEFAULT 1
);

-- PROCEDURE SP_Web_GetAllModuleList
SELECT ModuleId, ModuleName, VirtualDirectory, Version FROM Module WHERE IsActive = 1 ORDER BY ModuleId;
