-- The parts database (Db\Parts.mdb) as a SQLite file: the tables and saved queries the part lookups, part finders
-- and part-properties synch read and write, at database version 6, with a few rows.
CREATE TABLE Constants (DatabaseVersion INTEGER);
INSERT INTO Constants VALUES (6);
CREATE TABLE DatabaseNames (DatabaseName VARCHAR(50) PRIMARY KEY, DatabaseSearchPriority INTEGER);
INSERT INTO DatabaseNames VALUES ('Standard', 1);
CREATE TABLE Companies (PartDbCompanyCode VARCHAR(10) PRIMARY KEY, CompanyName VARCHAR(50), IsMfg BIT, IsVendor BIT);
INSERT INTO Companies VALUES ('ACME', 'Acme Controls', 1, 1), ('INVS', 'Inventory Supply', 0, 1);
CREATE TABLE DiscountMultipliers (VendorID VARCHAR(10), DiscountCode VARCHAR(10), DiscountMultiplier DOUBLE);
INSERT INTO DiscountMultipliers VALUES ('INVS', 'A', 0.45);
CREATE TABLE Parts (PartUID INTEGER PRIMARY KEY AUTOINCREMENT, DatabaseName VARCHAR(50), MfgID VARCHAR(10), MfgPartNumber VARCHAR(40), MfgListPrice DOUBLE, Description VARCHAR(255), DescriptionShort VARCHAR(100), PDF VARCHAR(60), PdfSubmittal VARCHAR(60), PdfInstall VARCHAR(60), PdfOther VARCHAR(60), VendorID VARCHAR(10), VendorPartNumber VARCHAR(40), VendorMultiplier DOUBLE, IsTopPart BIT, IsTestedPart BIT, AccessoryClass VARCHAR(50), SoccIOType VARCHAR(10));
INSERT INTO Parts (DatabaseName, MfgID, MfgPartNumber, MfgListPrice, Description, DescriptionShort, VendorID, VendorPartNumber, VendorMultiplier, IsTopPart, IsTestedPart, SoccIOType) VALUES
 ('Standard', 'ACME', 'TS-100', 42.5, 'Duct temperature sensor, 10K thermistor', 'Duct temp sensor', 'INVS', 'TS-100', 0.45, 1, 1, 'AI'),
 ('Standard', 'ACME', 'AC-24', 180, 'Damper actuator, 24 VAC, 2-10 VDC', 'Damper actuator', 'INVS', 'AC-24', 0.45, 1, 1, 'AO'),
 ('Standard', 'ACME', 'WR-18', 0.3, 'Wire, 18 AWG, 2 conductor', 'Wire 18/2', 'INVS', 'WR-18', 0.45, 0, 1, '');
CREATE TABLE Parts_Sensors (MfgID VARCHAR(10), MfgPartNumber VARCHAR(40), TempSensorIoType INTEGER);
INSERT INTO Parts_Sensors VALUES ('ACME', 'TS-100', 1);
CREATE TABLE Parts_Actuators (MfgID VARCHAR(10), MfgPartNumber VARCHAR(40), ActuatorType INTEGER);
INSERT INTO Parts_Actuators VALUES ('ACME', 'AC-24', 1);
CREATE VIEW qryParts AS SELECT * FROM Parts;
CREATE VIEW qrySoccParts AS SELECT Parts.*, Companies_Mfg.CompanyName AS MfgName, Companies_Vendor.CompanyName AS VendorName, Parts.MfgListPrice * Parts.VendorMultiplier AS VendorPrice FROM (Parts LEFT JOIN Companies AS Companies_Mfg ON Parts.MfgID = Companies_Mfg.PartDbCompanyCode) LEFT JOIN Companies AS Companies_Vendor ON Parts.VendorID = Companies_Vendor.PartDbCompanyCode;
CREATE TABLE _ClassIndex (ClassID INTEGER PRIMARY KEY, ClassName VARCHAR(100));
INSERT INTO _ClassIndex VALUES (1, 'Database.Part'), (2, 'Database.Part.Actuator'), (3, 'Database.Part.Sensor');
CREATE TABLE _PropertyIndex (PropertyID INTEGER PRIMARY KEY, ClassID INTEGER, PropertyName VARCHAR(50), Position INTEGER);
INSERT INTO _PropertyIndex VALUES (1, 1, 'MfgPartNumber', 1), (2, 2, 'ActuatorType', 1), (3, 3, 'TempSensorIoType', 1);
CREATE TABLE _PropertyValues_Integer (PVID INTEGER PRIMARY KEY AUTOINCREMENT, PropertyID INTEGER, PropertyValue INTEGER, PropertyDisplayOrder INTEGER, PropertyDisplayText VARCHAR(100), MasterValueInteger INTEGER, MasterValueString VARCHAR(50));
INSERT INTO _PropertyValues_Integer (PropertyID, PropertyValue, PropertyDisplayOrder, PropertyDisplayText) VALUES (2, 1, 1, 'Damper'), (2, 2, 2, 'Valve'), (3, 1, 1, '10K Thermistor');
CREATE TABLE PartProps_PartItemCodes (MfgPartNumber VARCHAR(40), ItemCode VARCHAR(20), PartType VARCHAR(20));
INSERT INTO PartProps_PartItemCodes VALUES ('TS-100', 'TS', 'Sensor'), ('AC-24', 'ACT', 'Actuator');
CREATE TABLE PartProps_ItemCodePoints (ItemCode VARCHAR(20), PointName VARCHAR(30), PointNameCell VARCHAR(50), SoftwareNameCell VARCHAR(50), DefaultWirePartNumber VARCHAR(40));
INSERT INTO PartProps_ItemCodePoints VALUES ('TS', 'Temp', 'Prop.Point1', 'Prop.Software1', 'WR-18'), ('ACT', 'Command', 'Prop.Point1', 'Prop.Software1', 'WR-18');
CREATE TABLE PartProps_ItemCodePointTypes (ItemCode VARCHAR(20), PointName VARCHAR(30), PointType INTEGER);
INSERT INTO PartProps_ItemCodePointTypes VALUES ('TS', 'Temp', 1), ('ACT', 'Command', 2);
CREATE TABLE PartProps_WireParts (MfgPartNumber VARCHAR(40), WireColor VARCHAR(30), WireType VARCHAR(30));
INSERT INTO PartProps_WireParts VALUES ('WR-18', 'Black/Red', 'LV');
CREATE TABLE PartProps_WireTypes (WireType VARCHAR(30), WireTypeDescription VARCHAR(100));
INSERT INTO PartProps_WireTypes VALUES ('LV', 'Low voltage');
