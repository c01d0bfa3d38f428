-- The part-properties database (Db\DS2005.mdb, read as Db\Ds2005.mdb) as a SQLite file: the tables the part
-- dialogs, the scans and the system library read, and the copies the parts-database synch rebuilds, with a few rows.
CREATE TABLE _tblConstants (PartsDatabaseLMD DATETIME);
INSERT INTO _tblConstants VALUES (NULL);
CREATE TABLE tblParts (strPart VARCHAR(40), strItemCode VARCHAR(20), strPartType VARCHAR(20));
CREATE TABLE tblPartPointList (strItemCode VARCHAR(20), strPointName VARCHAR(30), strPointNameCell VARCHAR(50), strSoftwareNameCell VARCHAR(50), strDefaultWireType VARCHAR(40));
CREATE TABLE tblPartPointTypes (strItemCode VARCHAR(20), strPointName VARCHAR(30), intType INTEGER);
CREATE TABLE tblPartsWires (strPartNumber VARCHAR(40), strWireColor VARCHAR(30), strWireType VARCHAR(30));
CREATE TABLE tblWireTagTypes (strWireType VARCHAR(30), strWireTypeDesc VARCHAR(100));
CREATE VIEW qryPartPointInfo AS SELECT tblParts.strPart, tblParts.strItemCode, tblPartPointList.strPointName, tblPartPointList.strPointNameCell, tblPartPointList.strSoftwareNameCell FROM tblParts INNER JOIN tblPartPointList ON tblParts.strItemCode = tblPartPointList.strItemCode;
CREATE TABLE tblIOTypes (intIOType INTEGER PRIMARY KEY, strDescription VARCHAR(50));
INSERT INTO tblIOTypes VALUES (1, 'Analog Input'), (2, 'Analog Output'), (3, 'Digital Input'), (4, 'Digital Output');
CREATE TABLE tblSystemLibraryCategories (CategoryID VARCHAR(10), CategoryName VARCHAR(50), CategoryDisplayOrder INTEGER);
INSERT INTO tblSystemLibraryCategories VALUES ('1', 'Air Handlers', 1);
CREATE TABLE tblSystemLibraryProperties (CategoryID VARCHAR(10), PropertyID VARCHAR(10), PropertyName VARCHAR(50), PropertyDisplayOrder INTEGER);
INSERT INTO tblSystemLibraryProperties VALUES ('1', '1', 'Fan Type', 1);
CREATE TABLE tblSystemLibraryPropertyValues (CategoryID VARCHAR(10), PropertyID VARCHAR(10), PropertyValue VARCHAR(50), PropertyValueDisplayText VARCHAR(100), PropertyValueDisplayOrder INTEGER);
INSERT INTO tblSystemLibraryPropertyValues VALUES ('1', '1', 'SZ', 'Single Zone', 1), ('1', '1', 'VAV', 'Variable Air Volume', 2);
