-- The Studio's server database (SQL Server in the code; MariaDB here, loaded by .ci/mariadb and the start):
-- the tables its start and project list read, with the columns the code reads and writes.
-- @login (set by the loader) is the login name that the Studio's user lookup matches to WindowsUserName.
CREATE TABLE IF NOT EXISTS AldenorStudioVersionHistory (VersionNumber VARCHAR(20), MinimumApplicationVersion VARCHAR(20));
INSERT INTO AldenorStudioVersionHistory SELECT '1.1.22', '0.0.0' FROM DUAL WHERE NOT EXISTS (SELECT * FROM AldenorStudioVersionHistory);

CREATE TABLE IF NOT EXISTS VeltaLiaUsers (UserId INT AUTO_INCREMENT PRIMARY KEY, FirstName VARCHAR(50), LastName VARCHAR(50),
  EmailAddress VARCHAR(100), CustomerUserNumber INT, CustomerAccountNumber INT, CustomerOfficeId INT, OfficeId INT,
  WindowsUserName VARCHAR(50), IsActive BIT, IsLockedOut BIT, IsAccountManager BIT, IsITAdmin BIT, IsPermissionsAdmin BIT,
  Extension VARCHAR(20), LastUpdatedSwt DATETIME, Password VARCHAR(50), SmioAccountAdmin BIT, SmioHistoryViewer BIT);
PREPARE addUser FROM 'INSERT INTO VeltaLiaUsers (FirstName, LastName, CustomerUserNumber, CustomerAccountNumber, WindowsUserName, IsActive, IsLockedOut, IsAccountManager, IsITAdmin, IsPermissionsAdmin)
  SELECT ''Studio'', ''User'', 1, 1, ?, 1, 0, 0, 1, 0 FROM DUAL WHERE ? IS NOT NULL AND NOT EXISTS (SELECT * FROM VeltaLiaUsers WHERE WindowsUserName = ?)';
EXECUTE addUser USING @login, @login, @login;
DEALLOCATE PREPARE addUser;

CREATE TABLE IF NOT EXISTS VeltaLiaProjects (ProjectId INT AUTO_INCREMENT PRIMARY KEY, ProjectName VARCHAR(255), ProjectType VARCHAR(50),
  CustomerName VARCHAR(255), ProjectManager VARCHAR(100), JobNumber VARCHAR(50), QuoteNumber VARCHAR(50), ProjectPath VARCHAR(255),
  Status VARCHAR(50), LastModifiedNodeDate DATETIME, IsNewProjectTemplate BIT, RestoredFrom VARCHAR(255), RestoredFileDate DATETIME);
CREATE TABLE IF NOT EXISTS VeltaLiaProjectCheckOutHistory (CheckoutId INT AUTO_INCREMENT PRIMARY KEY, ProjectId INT, UserId INT,
  ComputerName VARCHAR(100), CheckOutDate DATETIME, CheckInDate DATETIME, IsCheckedOut BIT, LogMessage VARCHAR(1000));
CREATE OR REPLACE VIEW qryVeltaLiaProjectsEx AS
  SELECT p.ProjectId, p.ProjectName, p.ProjectType, p.CustomerName, p.ProjectManager, p.JobNumber, p.QuoteNumber, p.ProjectPath, p.Status,
    p.LastModifiedNodeDate, p.IsNewProjectTemplate, c.IsCheckedOut, c.UserId, c.ComputerName, c.CheckOutDate,
    (SELECT MAX(h.CheckInDate) FROM VeltaLiaProjectCheckOutHistory h WHERE h.ProjectId = p.ProjectId) AS CheckInDate
  FROM VeltaLiaProjects p LEFT JOIN VeltaLiaProjectCheckOutHistory c ON c.ProjectId = p.ProjectId AND c.IsCheckedOut = 1;
CREATE TABLE IF NOT EXISTS VeltaLiaSubProjectAssociations (ParentProjectId INT, SubProjectId INT);
CREATE TABLE IF NOT EXISTS VeltaLiaProjectGroups (GroupId INT AUTO_INCREMENT PRIMARY KEY, ParentGroupId INT, GroupName VARCHAR(255),
  DisplayOrder INT, Path VARCHAR(1000));
CREATE TABLE IF NOT EXISTS VeltaLiaProjectGroupAssociations (ProjectGroupId INT, ProjectId INT);

CREATE TABLE IF NOT EXISTS VeltaLiaGraphNodes (QTNID INT, ProjectId INT, Name VARCHAR(255), LastModified DATETIME, ModifiedBy INT);
CREATE TABLE IF NOT EXISTS VeltaLiaGraphNodeAliases (NodeId INT, ProjectId INT, Alias VARCHAR(255), Description VARCHAR(1000));
CREATE TABLE IF NOT EXISTS VeltaLiaFiles (FileId INT AUTO_INCREMENT PRIMARY KEY, ProjectId INT, NodeId INT, ParentNodeId INT,
  FileName VARCHAR(255), Description VARCHAR(1000), Details VARCHAR(1000), ExtendedProperties TEXT, FileSize BIGINT, IsVersioned BIT,
  VersionNumber INT, Status INT, LastModifiedDate DATETIME, LastUpdated DATETIME, PropertiesLastUpdated DATETIME, ServerDate DATETIME,
  ServerFileST DATETIME, ServerPropertiesST DATETIME, UpdatedBy INT, RestoredFrom VARCHAR(255), RestoredFileDate DATETIME, RestoredCurrent BIT);
CREATE TABLE IF NOT EXISTS VeltaLiaEmails (EmailId INT AUTO_INCREMENT PRIMARY KEY INVISIBLE, NodeId INT, ProjectId INT, ToAddress VARCHAR(255), FromAddress VARCHAR(255), Subject VARCHAR(255), FileName VARCHAR(255), ReceivedDate DATETIME, EmailSize FLOAT);

-- Project server jobs (add to server, check out / in, delete): the columns and procedures the Studio's Execute calls name.
ALTER TABLE VeltaLiaGraphNodes ADD COLUMN IF NOT EXISTS Description VARCHAR(1000);
ALTER TABLE VeltaLiaGraphNodes ADD COLUMN IF NOT EXISTS Status VARCHAR(50);
ALTER TABLE VeltaLiaProjects ALTER COLUMN Status SET DEFAULT 'Normal';
CREATE TABLE IF NOT EXISTS VeltaLiaProjectViewHistory (ProjectId INT, UserId INT, ViewDate DATETIME, Action VARCHAR(50));
DELIMITER //
CREATE OR REPLACE PROCEDURE UpdateGraphNode(pQtnid INT, pProjectId INT, pName VARCHAR(255), pDescription VARCHAR(1000), pStatus VARCHAR(50))
BEGIN
  IF EXISTS (SELECT 1 FROM VeltaLiaGraphNodes WHERE QTNID = pQtnid AND ProjectId = pProjectId) THEN
    UPDATE VeltaLiaGraphNodes SET Name = pName, Description = pDescription, Status = pStatus, LastModified = NOW() WHERE QTNID = pQtnid AND ProjectId = pProjectId;
  ELSE
    INSERT INTO VeltaLiaGraphNodes (QTNID, ProjectId, Name, Description, Status, LastModified) VALUES (pQtnid, pProjectId, pName, pDescription, pStatus, NOW());
  END IF;
END //
-- Returns '' when the user holds the checkout now, else who holds it.
CREATE OR REPLACE PROCEDURE CheckOutProject(pProjectId INT, pUserId INT, pComputerName VARCHAR(100))
BEGIN
  DECLARE strBy VARCHAR(400) DEFAULT IFNULL((SELECT CONCAT('The project is checked out by ', IFNULL(CONCAT(u.FirstName, ' ', u.LastName), 'another user'), ' on ', IFNULL(c.ComputerName, ''))
    FROM VeltaLiaProjectCheckOutHistory c LEFT JOIN VeltaLiaUsers u ON u.UserId = c.UserId WHERE c.ProjectId = pProjectId AND c.IsCheckedOut = 1 AND c.UserId <> pUserId LIMIT 1), '');
  IF strBy = '' AND NOT EXISTS (SELECT 1 FROM VeltaLiaProjectCheckOutHistory WHERE ProjectId = pProjectId AND IsCheckedOut = 1) THEN
    INSERT INTO VeltaLiaProjectCheckOutHistory (ProjectId, UserId, ComputerName, CheckOutDate, IsCheckedOut) VALUES (pProjectId, pUserId, pComputerName, NOW(), 1);
  END IF;
  SELECT strBy;
END //
CREATE OR REPLACE PROCEDURE CheckInProject(pProjectId INT, pUserId INT)
BEGIN
  UPDATE VeltaLiaProjectCheckOutHistory SET IsCheckedOut = 0, CheckInDate = NOW() WHERE ProjectId = pProjectId AND UserId = pUserId AND IsCheckedOut = 1;
END //
CREATE OR REPLACE PROCEDURE OverrideCheckout(pProjectId INT, pUserId INT)
BEGIN
  UPDATE VeltaLiaProjectCheckOutHistory SET IsCheckedOut = 0, CheckInDate = NOW(), LogMessage = 'Checkout overridden' WHERE ProjectId = pProjectId AND IsCheckedOut = 1;
  INSERT INTO VeltaLiaProjectCheckOutHistory (ProjectId, UserId, CheckOutDate, IsCheckedOut) VALUES (pProjectId, pUserId, NOW(), 1);
  SELECT '';
END //
CREATE OR REPLACE PROCEDURE DeleteProject(pProjectId INT)
BEGIN
  DELETE FROM VeltaLiaGraphNodes WHERE ProjectId = pProjectId;
  DELETE FROM VeltaLiaGraphNodeAliases WHERE ProjectId = pProjectId;
  DELETE FROM VeltaLiaFiles WHERE ProjectId = pProjectId;
  DELETE FROM VeltaLiaProjectCheckOutHistory WHERE ProjectId = pProjectId;
  DELETE FROM VeltaLiaProjects WHERE ProjectId = pProjectId;
END //
DELIMITER ;
