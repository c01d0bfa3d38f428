-- The Studio's server database (SQL Server in the code; MariaDB here, loaded by .ci/mariadb and the start):
-- the tables its start and project list read, with the columns the code reads and writes. A live project's Status is
-- NULL (the recovery and the web service list those; the project list reads it 'Normal' through qryVeltaLiaProjectsEx);
-- DeleteProject marks a deleted one 'Deleted'.
-- @login (set by .ci/mariadb; unset when the Server Wizard installs) is the login name that the Studio's user lookup matches to WindowsUserName.
CREATE TABLE IF NOT EXISTS AldenorStudioVersionHistory (VersionNumber VARCHAR(20), MinimumApplicationVersion VARCHAR(20));
INSERT INTO AldenorStudioVersionHistory SELECT '1.1.22', '0.0.0' FROM DUAL WHERE NOT EXISTS (SELECT * FROM AldenorStudioVersionHistory);

CREATE TABLE IF NOT EXISTS VeltaLiaUsers (UserId INT AUTO_INCREMENT PRIMARY KEY, FirstName VARCHAR(50), LastName VARCHAR(50),
  EmailAddress VARCHAR(100), CustomerUserNumber INT, CustomerAccountNumber INT, CustomerOfficeId INT, OfficeId INT,
  WindowsUserName VARCHAR(50), IsActive BIT, IsLockedOut BIT, IsAccountManager BIT, IsITAdmin BIT, IsPermissionsAdmin BIT,
  Extension VARCHAR(20), LastUpdatedSwt DATETIME, Password VARCHAR(50), SmioAccountAdmin BIT, SmioHistoryViewer BIT);
INSERT INTO VeltaLiaUsers (FirstName, LastName, CustomerUserNumber, CustomerAccountNumber, WindowsUserName, IsActive, IsLockedOut, IsAccountManager, IsITAdmin, IsPermissionsAdmin)
  SELECT 'Studio', 'User', 1, 1, @login, 1, 0, 0, 1, 0 FROM DUAL WHERE @login IS NOT NULL AND NOT EXISTS (SELECT * FROM VeltaLiaUsers WHERE WindowsUserName = @login);

CREATE TABLE IF NOT EXISTS VeltaLiaProjects (ProjectId INT AUTO_INCREMENT PRIMARY KEY, ProjectName VARCHAR(255), ProjectType VARCHAR(50),
  CustomerName VARCHAR(255), ProjectManager VARCHAR(100), JobNumber VARCHAR(50), QuoteNumber VARCHAR(50), ProjectPath VARCHAR(255),
  Status VARCHAR(50), LastModifiedNodeDate DATETIME, IsNewProjectTemplate BIT, RestoredFrom VARCHAR(255), RestoredFileDate DATETIME);
CREATE TABLE IF NOT EXISTS VeltaLiaProjectCheckOutHistory (CheckoutId INT AUTO_INCREMENT PRIMARY KEY, ProjectId INT, UserId INT,
  ComputerName VARCHAR(100), CheckOutDate DATETIME, CheckInDate DATETIME, IsCheckedOut BIT, LogMessage VARCHAR(1000));
CREATE OR REPLACE VIEW qryVeltaLiaProjectsEx AS
  SELECT p.ProjectId, p.ProjectName, p.ProjectType, p.CustomerName, p.ProjectManager, p.JobNumber, p.QuoteNumber, p.ProjectPath, IFNULL(p.Status, 'Normal') AS Status,
    p.LastModifiedNodeDate, p.IsNewProjectTemplate, c.IsCheckedOut, c.UserId, c.ComputerName, c.CheckOutDate,
    (SELECT MAX(h.CheckInDate) FROM VeltaLiaProjectCheckOutHistory h WHERE h.ProjectId = p.ProjectId) AS CheckInDate
  FROM VeltaLiaProjects p LEFT JOIN VeltaLiaProjectCheckOutHistory c ON c.ProjectId = p.ProjectId AND c.IsCheckedOut = 1;
CREATE TABLE IF NOT EXISTS VeltaLiaSubProjectAssociations (ParentProjectId INT, SubProjectId INT);
CREATE TABLE IF NOT EXISTS VeltaLiaProjectGroups (GroupId INT AUTO_INCREMENT PRIMARY KEY, ParentGroupId INT, GroupName VARCHAR(255),
  DisplayOrder INT, Path VARCHAR(1000));
CREATE TABLE IF NOT EXISTS VeltaLiaProjectGroupAssociations (ProjectGroupId INT, ProjectId INT);

CREATE TABLE IF NOT EXISTS VeltaLiaGraphNodes (QTNID INT, ProjectId INT, Name VARCHAR(255), Description VARCHAR(1000), LastModified DATETIME, ModifiedBy INT,
  Status VARCHAR(50) DEFAULT 'Normal');
CREATE TABLE IF NOT EXISTS VeltaLiaGraphNodeAliases (NodeId INT, ProjectId INT, Alias VARCHAR(255), Description VARCHAR(1000));
CREATE TABLE IF NOT EXISTS VeltaLiaFiles (FileId INT AUTO_INCREMENT PRIMARY KEY, ProjectId INT, NodeId INT, ParentNodeId INT,
  FileName VARCHAR(255), Description VARCHAR(1000), Details VARCHAR(1000), ExtendedProperties TEXT, FileSize BIGINT, IsVersioned BIT,
  VersionNumber INT, Status VARCHAR(50) DEFAULT 'Normal', LastModifiedDate DATETIME, LastUpdated DATETIME, PropertiesLastUpdated DATETIME, ServerDate DATETIME,
  ServerFileST DATETIME, ServerPropertiesST DATETIME, UpdatedBy INT, RestoredFrom VARCHAR(255), RestoredFileDate DATETIME, RestoredCurrent BIT);
CREATE TABLE IF NOT EXISTS VeltaLiaEmails (EmailId INT AUTO_INCREMENT PRIMARY KEY, NodeId INT, ProjectId INT, ToAddress VARCHAR(255), FromAddress VARCHAR(255), Subject VARCHAR(255), FileName VARCHAR(255), ReceivedDate DATETIME, EmailSize FLOAT);
CREATE TABLE IF NOT EXISTS VeltaLiaCloudAccounts (CloudAccountID INT AUTO_INCREMENT PRIMARY KEY, AccountType VARCHAR(50), AccountUserID VARCHAR(255), AccountUserName VARCHAR(255), AccountPassword VARCHAR(255), AccountName VARCHAR(255), UnknownUserId INT, TokenAccess VARCHAR(4000), TokenRenewal VARCHAR(4000), AccessExpireDate DATETIME, NextStreamPosition VARCHAR(255), TokenType VARCHAR(50));
CREATE TABLE IF NOT EXISTS VeltaLiaSignatures (SignatureID INT AUTO_INCREMENT PRIMARY KEY, FileID INT, NodeID INT, ProjectID INT, SignUserID INT,
  SignDate DATETIME, SignComment VARCHAR(1000), UnsignUserID INT, UnsignDate DATETIME, UnsignComment VARCHAR(1000));
CREATE TABLE IF NOT EXISTS VeltaLiaScheduledTasks (TaskId INT AUTO_INCREMENT PRIMARY KEY, Program VARCHAR(1000), Arguments VARCHAR(1000),
  IntervalMinutes INT, NextRunTime DATETIME);
CREATE TABLE IF NOT EXISTS VeltaLiaCloudShares (CloudShareId INT AUTO_INCREMENT PRIMARY KEY, FileID INT, ShareFileType VARCHAR(20),
  SharedBy INT, CloudFileShareID VARCHAR(255), ShareRemoved DATETIME, LastSyncUtc DATETIME);

-- User groups (Everyone holds every user), the users' file subscriptions (read by the service's file notifications).
CREATE TABLE IF NOT EXISTS VeltaLiaUserGroups (GroupId INT AUTO_INCREMENT PRIMARY KEY, GroupName VARCHAR(255));
CREATE TABLE IF NOT EXISTS VeltaLiaUserGroupMembers (GroupId INT, UserId INT);
CREATE TABLE IF NOT EXISTS VeltaLiaFileSubscriptions (SubscriptionId INT AUTO_INCREMENT PRIMARY KEY, UserId INT, ProjectId INT, NodeId INT, FileId INT, LastNotified DATETIME);
-- The project tasks on the company server that the Studio's Task Tracking Report lists (VeltaLiaNetworkDataTransfer columns).
CREATE TABLE IF NOT EXISTS VeltaLiaTasks (TaskId INT AUTO_INCREMENT PRIMARY KEY, NodeId INT, ProjectId INT, Description VARCHAR(255), Note TEXT, IsTask BIT DEFAULT 1, IsComplete BIT DEFAULT 0, Status VARCHAR(50), Priority VARCHAR(50), DueDate DATETIME, CompletionDate DATETIME, AssignedTo VARCHAR(255), CreatedBy VARCHAR(255), CreationDate DATETIME, LastUpdated DATETIME, DisplayOrder INT, ChecklistItemId INT, IsChecklistTask BIT DEFAULT 0, UpdatedBy INT);

-- Project server jobs (add to server, check out / in, delete): the project view history; the procedures are in CreateSprocs.sql.
CREATE TABLE IF NOT EXISTS VeltaLiaProjectViewHistory (ProjectId INT, UserId INT, ViewDate DATETIME, Action VARCHAR(50));
-- SQL Server matches a name in any case; a server project's delete writes this table as VeltaliaProjectViewHistory.
CREATE OR REPLACE VIEW VeltaliaProjectViewHistory AS SELECT * FROM VeltaLiaProjectViewHistory;

-- A server file's versions (one row a version: who made it and when, and the conflict it met), and the passwords kept
-- on items (a user name with its encrypted passwords, the active one current; each view or change logged).
CREATE TABLE IF NOT EXISTS VeltaLiaFileVersions (FileVersionId INT AUTO_INCREMENT PRIMARY KEY, FileId INT, VersionNumber INT, FileName VARCHAR(255),
  VersionLabel VARCHAR(255), VersionDate DATETIME, ModifiedBy INT, ConflictStatus VARCHAR(50), ActionMessage VARCHAR(1000));
CREATE TABLE IF NOT EXISTS VeltaLiaPasswordUsers (PasswordUserId INT AUTO_INCREMENT PRIMARY KEY, NodeId INT, ProjectId INT, Username VARCHAR(255),
  Description VARCHAR(1000), ActiveUser BIT DEFAULT 1);
CREATE TABLE IF NOT EXISTS VeltaLiaPasswords (PasswordId INT AUTO_INCREMENT PRIMARY KEY, PasswordUserId INT, EncryptedPassword VARCHAR(1000),
  Active BIT DEFAULT 1, CreatedBy INT, CreationDate DATETIME);
CREATE TABLE IF NOT EXISTS VeltaLiaPasswordLog (PasswordId INT, UserId INT, Action VARCHAR(50), ActionDate DATETIME);

-- The service's ping: each cloud share pass sets LastServicePing in the one row of Constants.
CREATE TABLE IF NOT EXISTS Constants (LastServicePing DATETIME);
INSERT INTO Constants SELECT NULL FROM DUAL WHERE NOT EXISTS (SELECT * FROM Constants);
