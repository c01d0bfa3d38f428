-- The server database's stored functions and procedures, in MariaDB syntax (MSSQL sql_mode). Each routine is one batch
-- that ends with a line holding only the T-SQL batch separator: the installer sends each batch as one statement, and
-- .ci/mariadb turns that line into the client's delimiter, so a routine body may hold several statements ending in ";".
-- GetDate() serves the T-SQL calls of the code.
CREATE FUNCTION IF NOT EXISTS GetDate() RETURNS DATETIME RETURN NOW()
GO
-- AddNewFile NodeId, ProjectId, FileName, UserId, Status, IsVersioned, Description, ExtendedProperties: adds a file's
-- record (version 1) and returns it.
CREATE OR REPLACE PROCEDURE AddNewFile(pNodeId INT, pProjectId INT, pFileName VARCHAR(255), pUserId INT, pStatus VARCHAR(50),
  pIsVersioned BIT, pDescription VARCHAR(1000), pExtendedProperties TEXT)
  INSERT INTO VeltaLiaFiles (NodeId, ProjectId, FileName, UpdatedBy, Status, IsVersioned, Description, ExtendedProperties, VersionNumber,
    LastUpdated, PropertiesLastUpdated, ServerDate, ServerFileST, ServerPropertiesST)
  VALUES (pNodeId, pProjectId, pFileName, pUserId, pStatus, pIsVersioned, pDescription, pExtendedProperties, 1, NOW(), NOW(), NOW(), NOW(), NOW())
  RETURNING *
GO
