-- Schema of the collection template "PM Comm Utility Collection Template.mdb" (a .blk file) as a SQLite file.
CREATE TABLE Parameters (VersionTemplateMdb INTEGER, VersionCommUtility INTEGER, VersionBlockParser INTEGER, DeviceNumber INTEGER, DeviceType TEXT, NetworkName TEXT,
  IsBlocksComplete BOOLEAN DEFAULT 0, IsVeoGroupsComplete BOOLEAN DEFAULT 0, IsComplete BOOLEAN DEFAULT 0, SerialPortParameters TEXT);
CREATE TABLE Blocks (BlockID INTEGER PRIMARY KEY, BlockType TEXT, BlockTypeIndex INTEGER DEFAULT 0, BlockName TEXT, IsComplete BOOLEAN DEFAULT 0);
CREATE TABLE BlockAttributes (BlockID INTEGER, AttributeName TEXT, AttributeType TEXT, AttributeValue TEXT);
CREATE TABLE VeoGroups (VeoGroupNumber INTEGER, ViewLevel INTEGER, ChangeLevel INTEGER, Title TEXT);
CREATE TABLE VeoGroupAttributes (VeoGroupNumber INTEGER, VeoAttributeNumber INTEGER, Description TEXT, AttributeValue TEXT);
CREATE VIEW qryBlockAttributes AS SELECT Blocks.BlockType || ':' || Blocks.BlockName || ':' || BlockAttributes.AttributeName AS BlockTNA,
  Blocks.BlockType, Blocks.BlockName, BlockAttributes.AttributeName, BlockAttributes.AttributeValue FROM Blocks INNER JOIN BlockAttributes ON BlockAttributes.BlockID = Blocks.BlockID;
INSERT INTO Parameters (VersionTemplateMdb) VALUES (1);
