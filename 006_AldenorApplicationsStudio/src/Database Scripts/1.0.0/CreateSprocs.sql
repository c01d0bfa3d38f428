-- The server database's stored functions and procedures, in MariaDB syntax (MSSQL sql_mode). Each routine is one batch
-- that ends with a line holding only the T-SQL batch separator: the installer sends each batch as one statement, and
-- .ci/mariadb turns that line into the client's delimiter, so a routine body may hold several statements ending in ";".
-- Such a body stands inside /*! … */, which MariaDB runs: the ODBC driver the installer goes through then takes the
-- batch for one statement (it fails on the ";" inside a routine otherwise).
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
-- Project server jobs: the procedures the Studio's Execute calls name (add to server, check out / in, delete).
CREATE OR REPLACE PROCEDURE UpdateGraphNode(pQtnid INT, pProjectId INT, pName VARCHAR(255), pDescription VARCHAR(1000), pStatus VARCHAR(50)) /*!
BEGIN
  IF EXISTS (SELECT 1 FROM VeltaLiaGraphNodes WHERE QTNID = pQtnid AND ProjectId = pProjectId) THEN
    UPDATE VeltaLiaGraphNodes SET Name = pName, Description = pDescription, Status = pStatus, LastModified = NOW() WHERE QTNID = pQtnid AND ProjectId = pProjectId;
  ELSE
    INSERT INTO VeltaLiaGraphNodes (QTNID, ProjectId, Name, Description, Status, LastModified) VALUES (pQtnid, pProjectId, pName, pDescription, pStatus, NOW());
  END IF;
END */
GO
-- Returns '' when the user holds the checkout now, else who holds it.
CREATE OR REPLACE PROCEDURE CheckOutProject(pProjectId INT, pUserId INT, pComputerName VARCHAR(100)) /*!
BEGIN
  DECLARE strBy VARCHAR(400) DEFAULT IFNULL((SELECT CONCAT('The project is checked out by ', IFNULL(CONCAT(u.FirstName, ' ', u.LastName), 'another user'), ' on ', IFNULL(c.ComputerName, ''))
    FROM VeltaLiaProjectCheckOutHistory c LEFT JOIN VeltaLiaUsers u ON u.UserId = c.UserId WHERE c.ProjectId = pProjectId AND c.IsCheckedOut = 1 AND c.UserId <> pUserId LIMIT 1), '');
  IF strBy = '' AND NOT EXISTS (SELECT 1 FROM VeltaLiaProjectCheckOutHistory WHERE ProjectId = pProjectId AND IsCheckedOut = 1) THEN
    INSERT INTO VeltaLiaProjectCheckOutHistory (ProjectId, UserId, ComputerName, CheckOutDate, IsCheckedOut) VALUES (pProjectId, pUserId, pComputerName, NOW(), 1);
  END IF;
  SELECT strBy;
END */
GO
CREATE OR REPLACE PROCEDURE CheckInProject(pProjectId INT, pUserId INT) /*!
BEGIN
  UPDATE VeltaLiaProjectCheckOutHistory SET IsCheckedOut = 0, CheckInDate = NOW() WHERE ProjectId = pProjectId AND UserId = pUserId AND IsCheckedOut = 1;
END */
GO
CREATE OR REPLACE PROCEDURE OverrideCheckout(pProjectId INT, pUserId INT) /*!
BEGIN
  UPDATE VeltaLiaProjectCheckOutHistory SET IsCheckedOut = 0, CheckInDate = NOW(), LogMessage = 'Checkout overridden' WHERE ProjectId = pProjectId AND IsCheckedOut = 1;
  INSERT INTO VeltaLiaProjectCheckOutHistory (ProjectId, UserId, CheckOutDate, IsCheckedOut) VALUES (pProjectId, pUserId, NOW(), 1);
  SELECT '';
END */
GO
CREATE OR REPLACE PROCEDURE DeleteProject(pProjectId INT) /*!
BEGIN
  DELETE FROM VeltaLiaGraphNodes WHERE ProjectId = pProjectId;
  DELETE FROM VeltaLiaGraphNodeAliases WHERE ProjectId = pProjectId;
  DELETE FROM VeltaLiaFiles WHERE ProjectId = pProjectId;
  DELETE FROM VeltaLiaProjectCheckOutHistory WHERE ProjectId = pProjectId;
  DELETE FROM VeltaLiaProjects WHERE ProjectId = pProjectId;
END */
GO
