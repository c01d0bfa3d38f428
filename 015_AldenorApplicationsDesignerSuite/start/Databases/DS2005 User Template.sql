-- Template of the user's database (Templates\Databases, copied to Db\DS2005 User.mdb on first start) as a SQLite
-- file: the trades and software tags the part-properties dialogs list, with a few rows.
CREATE TABLE tblTrades (strTrade VARCHAR(30));
INSERT INTO tblTrades VALUES ('Controls'), ('Electrical'), ('Mechanical');
CREATE TABLE tblSoftwareTags (strSoftware VARCHAR(30), strPtType VARCHAR(10));
INSERT INTO tblSoftwareTags VALUES ('SAT', 'AI'), ('RAT', 'AI'), ('DPR-CMD', 'AO'), ('FAN-SS', 'DO');
