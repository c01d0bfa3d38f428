-- The server database's stored functions and procedures, in MariaDB syntax (MSSQL sql_mode). Each routine is one batch
-- that ends with a line holding only the T-SQL batch separator: the installer sends each batch as one statement, and
-- .ci/mariadb turns that line into the client's delimiter, so a routine body may hold several statements ending in ";".
-- GetDate() serves the T-SQL calls of the code.
CREATE FUNCTION IF NOT EXISTS GetDate() RETURNS DATETIME RETURN NOW()
GO
