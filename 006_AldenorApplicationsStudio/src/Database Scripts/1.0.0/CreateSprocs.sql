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
-- UpdateGraphNode Qtnid, ProjectId, Name, Description, Status[, AddIfMissing]: a node's row, added when missing unless
-- AddIfMissing is 0 (a deleted node the server never had). A call leaves AddIfMissing out (NULL here: SwDbCommand fills
-- the parameters a T-SQL call leaves to their defaults with NULL).
CREATE OR REPLACE PROCEDURE UpdateGraphNode(pQtnid INT, pProjectId INT, pName VARCHAR(255), pDescription VARCHAR(1000), pStatus VARCHAR(50), pAddIfMissing BIT) /*!
BEGIN
  IF EXISTS (SELECT 1 FROM VeltaLiaGraphNodes WHERE QTNID = pQtnid AND ProjectId = pProjectId) THEN
    UPDATE VeltaLiaGraphNodes SET Name = pName, Description = pDescription, Status = pStatus, LastModified = NOW() WHERE QTNID = pQtnid AND ProjectId = pProjectId;
  ELSEIF IFNULL(pAddIfMissing, 1) = 1 THEN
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
-- DeleteProject ProjectId: the project's rows go; the project's own row stays, marked Deleted, as the caller reads its
-- ProjectPath afterwards to remove the server folder.
CREATE OR REPLACE PROCEDURE DeleteProject(pProjectId INT) /*!
BEGIN
  DELETE FROM VeltaLiaGraphNodes WHERE ProjectId = pProjectId;
  DELETE FROM VeltaLiaGraphNodeAliases WHERE ProjectId = pProjectId;
  DELETE FROM VeltaLiaFileVersions WHERE FileId IN (SELECT FileId FROM VeltaLiaFiles WHERE ProjectId = pProjectId);
  DELETE FROM VeltaLiaFiles WHERE ProjectId = pProjectId;
  DELETE FROM VeltaLiaTasks WHERE ProjectId = pProjectId;
  DELETE FROM VeltaLiaEmails WHERE ProjectId = pProjectId;
  DELETE FROM VeltaLiaPasswords WHERE PasswordUserId IN (SELECT PasswordUserId FROM VeltaLiaPasswordUsers WHERE ProjectId = pProjectId);
  DELETE FROM VeltaLiaPasswordUsers WHERE ProjectId = pProjectId;
  DELETE FROM VeltaLiaProjectCheckOutHistory WHERE ProjectId = pProjectId;
  UPDATE VeltaLiaProjects SET Status = 'Deleted' WHERE ProjectId = pProjectId;
END */
GO
-- Server files. UpdateFile FileId, FileName, UpdatedBy, Status[, Message]: the file's next version (the one before kept
-- in VeltaLiaFileVersions, the new one with the message); returns the update time, which the caller keeps as the file's
-- server stamp.
CREATE OR REPLACE PROCEDURE UpdateFile(pFileId INT, pFileName VARCHAR(255), pUpdatedBy INT, pStatus VARCHAR(50), pMessage VARCHAR(1000)) /*!
BEGIN
  DECLARE dtNow DATETIME DEFAULT NOW();
  INSERT INTO VeltaLiaFileVersions (FileId, VersionNumber, FileName, VersionDate, ModifiedBy)
    SELECT FileId, VersionNumber, FileName, ServerFileST, UpdatedBy FROM VeltaLiaFiles f WHERE FileId = pFileId
      AND NOT EXISTS (SELECT 1 FROM VeltaLiaFileVersions v WHERE v.FileId = f.FileId AND v.VersionNumber = f.VersionNumber);
  UPDATE VeltaLiaFiles SET VersionNumber = IFNULL(VersionNumber, 0) + 1, FileName = pFileName, UpdatedBy = pUpdatedBy, Status = pStatus,
    LastUpdated = dtNow, ServerDate = dtNow, ServerFileST = dtNow WHERE FileId = pFileId;
  INSERT INTO VeltaLiaFileVersions (FileId, VersionNumber, FileName, VersionDate, ModifiedBy, ConflictStatus, ActionMessage)
    SELECT FileId, VersionNumber, FileName, dtNow, pUpdatedBy, 'NoConflict', pMessage FROM VeltaLiaFiles WHERE FileId = pFileId;
  SELECT dtNow;
END */
GO
-- UpdateFileStatus FileId, Status, UserId: a file marked (e.g. Deleted); returns the update time, the file's server stamp.
CREATE OR REPLACE PROCEDURE UpdateFileStatus(pFileId INT, pStatus VARCHAR(50), pUserId INT) /*!
BEGIN
  DECLARE dtNow DATETIME DEFAULT NOW();
  UPDATE VeltaLiaFiles SET Status = pStatus, UpdatedBy = pUserId, LastUpdated = dtNow, ServerDate = dtNow, ServerFileST = dtNow WHERE FileId = pFileId;
  SELECT dtNow;
END */
GO
-- SetFileConflictMessage FileId, VersionNumber, ConflictStatus, Message: the conflict a version met.
CREATE OR REPLACE PROCEDURE SetFileConflictMessage(pFileId INT, pVersionNumber INT, pStatus VARCHAR(50), pMessage VARCHAR(1000)) /*!
BEGIN
  IF NOT EXISTS (SELECT 1 FROM VeltaLiaFileVersions WHERE FileId = pFileId AND VersionNumber = pVersionNumber) THEN
    INSERT INTO VeltaLiaFileVersions (FileId, VersionNumber, FileName, VersionDate, ModifiedBy)
      SELECT FileId, pVersionNumber, FileName, ServerFileST, UpdatedBy FROM VeltaLiaFiles WHERE FileId = pFileId;
  END IF;
  UPDATE VeltaLiaFileVersions SET ConflictStatus = pStatus, ActionMessage = pMessage WHERE FileId = pFileId AND VersionNumber = pVersionNumber;
END */
GO
-- Tasks. AddNewTask returns the new row (its TaskId and CreationDate); UpdateTask returns the time of the change.
CREATE OR REPLACE PROCEDURE AddNewTask(pNodeId INT, pProjectId INT, pDescription VARCHAR(255), pNote TEXT, pIsTask BIT, pIsComplete BIT,
  pStatus VARCHAR(50), pPriority VARCHAR(50), pDueDate DATETIME, pCompletionDate DATETIME, pAssignedTo VARCHAR(255), pCreatedBy VARCHAR(255))
  INSERT INTO VeltaLiaTasks (NodeId, ProjectId, Description, Note, IsTask, IsComplete, Status, Priority, DueDate, CompletionDate, AssignedTo,
    CreatedBy, CreationDate, LastUpdated)
  VALUES (pNodeId, pProjectId, pDescription, pNote, pIsTask, pIsComplete, pStatus, pPriority, pDueDate, pCompletionDate, pAssignedTo,
    pCreatedBy, NOW(), NOW())
  RETURNING *
GO
CREATE OR REPLACE PROCEDURE UpdateTask(pTaskId INT, pDescription VARCHAR(255), pNote TEXT, pIsTask BIT, pIsComplete BIT, pStatus VARCHAR(50),
  pPriority VARCHAR(50), pDueDate DATETIME, pCompletionDate DATETIME, pAssignedTo VARCHAR(255), pUserId INT) /*!
BEGIN
  DECLARE dtNow DATETIME DEFAULT NOW();
  UPDATE VeltaLiaTasks SET Description = pDescription, Note = pNote, IsTask = pIsTask, IsComplete = pIsComplete, Status = pStatus,
    Priority = pPriority, DueDate = pDueDate, CompletionDate = pCompletionDate, AssignedTo = pAssignedTo, UpdatedBy = pUserId,
    LastUpdated = dtNow WHERE TaskId = pTaskId;
  SELECT dtNow;
END */
GO
-- Passwords of an item: a user name with its active encrypted password; a change keeps the old one inactive.
CREATE OR REPLACE PROCEDURE AddPassword(pNodeId INT, pProjectId INT, pUsername VARCHAR(255), pEncryptedPassword VARCHAR(1000),
  pDescription VARCHAR(1000), pUserId INT) /*!
BEGIN
  INSERT INTO VeltaLiaPasswordUsers (NodeId, ProjectId, Username, Description, ActiveUser) VALUES (pNodeId, pProjectId, pUsername, pDescription, 1);
  INSERT INTO VeltaLiaPasswords (PasswordUserId, EncryptedPassword, Active, CreatedBy, CreationDate) VALUES (LAST_INSERT_ID(), pEncryptedPassword, 1, pUserId, NOW());
  INSERT INTO VeltaLiaPasswordLog (PasswordId, UserId, Action, ActionDate) VALUES (LAST_INSERT_ID(), pUserId, 'Add', NOW());
END */
GO
CREATE OR REPLACE PROCEDURE UpdatePassword(pPasswordUserId INT, pEncryptedPassword VARCHAR(1000), pUserId INT) /*!
BEGIN
  UPDATE VeltaLiaPasswords SET Active = 0 WHERE PasswordUserId = pPasswordUserId AND Active = 1;
  INSERT INTO VeltaLiaPasswords (PasswordUserId, EncryptedPassword, Active, CreatedBy, CreationDate) VALUES (pPasswordUserId, pEncryptedPassword, 1, pUserId, NOW());
  INSERT INTO VeltaLiaPasswordLog (PasswordId, UserId, Action, ActionDate) VALUES (LAST_INSERT_ID(), pUserId, 'Change', NOW());
END */
GO
CREATE OR REPLACE PROCEDURE UpdatePasswordDescription(pPasswordUserId INT, pDescription VARCHAR(1000))
  UPDATE VeltaLiaPasswordUsers SET Description = pDescription WHERE PasswordUserId = pPasswordUserId
GO
CREATE OR REPLACE PROCEDURE SetPasswordUserActive(pPasswordId INT, pPasswordUserId INT, pUserId INT, pIsActive BIT) /*!
BEGIN
  UPDATE VeltaLiaPasswordUsers SET ActiveUser = pIsActive WHERE PasswordUserId = pPasswordUserId;
  INSERT INTO VeltaLiaPasswordLog (PasswordId, UserId, Action, ActionDate) VALUES (pPasswordId, pUserId, IF(pIsActive = 1, 'Activate', 'Deactivate'), NOW());
END */
GO
CREATE OR REPLACE PROCEDURE LogPasswordAction(pPasswordId INT, pUserId INT, pAction VARCHAR(50))
  INSERT INTO VeltaLiaPasswordLog (PasswordId, UserId, Action, ActionDate) VALUES (pPasswordId, pUserId, pAction, NOW())
GO
