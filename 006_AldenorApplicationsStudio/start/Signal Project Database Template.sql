-- The Signal project database template, Resources/Templates/Databases/Signal Project Database Template.mdb, as a SQLite
-- file made by the Studio's build: 008's VeltaLiaFormSignalDatabase copies it to a Signal node's database, and
-- VeltaLiaSignalProjectImporter fills DSLIST and the project tables from the node's Signal backup (Btrieve tables).
-- The version is the one VeltaLiaSignalSystemManager.ValidateDatabaseVersion upgrades to, so no upgrade runs.
CREATE TABLE Constants (QtDbVersionNumber INTEGER);
INSERT INTO Constants VALUES (1300);
CREATE TABLE DSLIST (FileName VARCHAR(13), Description VARCHAR(243));
CREATE TABLE Project (ProjectName TEXT, ProjectID TEXT, ProjectLocation TEXT, ProjectContact TEXT, ProjectPhone TEXT, ProjectComment TEXT);
CREATE TABLE Site (SiteName TEXT, SiteID TEXT, ProjectID TEXT, SiteLocation TEXT, SiteContact TEXT, SitePhone TEXT, SiteComments TEXT);
CREATE TABLE Gateway (GatewayName TEXT, GatewayID TEXT, SiteID TEXT, GatewayLocation TEXT, GatewayComments TEXT, GatewayHardware TEXT, GatewayPhone TEXT, GatewayAccessID TEXT, GatewayPassID TEXT, GatewayConnect TEXT, GatewayPort INTEGER, GatewayBaud INTEGER, GatewayParity TEXT, GatewayByteLen INTEGER, GatewayStopBits INTEGER, GatewayHandshake TEXT, GatewayDuplex TEXT, GatewayPollFrequency INTEGER, GatewayReminderAfter INTEGER);
CREATE TABLE Panel (PanelVerboseName TEXT, PanelName TEXT, PanelID TEXT, SiteID TEXT, GatewayID TEXT, PanelLocation TEXT, PanelAddress TEXT, PanelAccessID TEXT, PanelPassID TEXT, PanelAddressNet TEXT, PanelAddressGcm TEXT, PanelAddressLcm TEXT);
CREATE TABLE Point (PointDescriptor TEXT, PointVerboseName TEXT, PointPhysicalName TEXT, SiteID TEXT, GatewayID TEXT, PanelID TEXT, PointType TEXT, PointAttribute TEXT, PointEnglishUnits TEXT, PointPrecision INTEGER, PointDigitalOn TEXT, PointDigitalOff TEXT, PointHistory TEXT, PointHelp TEXT, PointEngTable TEXT);
