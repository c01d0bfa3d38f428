-- The sample project's .ds2 file (its folder types) as a SQLite file (no Access here).
CREATE TABLE tblFolderTypes (strCode TEXT PRIMARY KEY, strDescription TEXT, fSearch INTEGER, strIconFile TEXT, strSelectedIconFile TEXT, strFadedIconFile TEXT, strSelectedFadedIconFile TEXT);
CREATE TABLE tblFolderTypesFilters (strCode TEXT, strFilter TEXT);
INSERT INTO tblFolderTypes VALUES
 ('00', 'General', 0, '\Pictures\ClosedFolder.bmp', '\Pictures\ClosedFolder.bmp', '\Pictures\ClosedFolder.bmp', '\Pictures\ClosedFolder.bmp'),
 ('01', 'Drawings', 1, '\Pictures\ClosedFolder.bmp', '\Pictures\ClosedFolder.bmp', '\Pictures\ClosedFolder.bmp', '\Pictures\ClosedFolder.bmp'),
 ('02', 'Schedules', 1, '\Pictures\ClosedFolder.bmp', '\Pictures\ClosedFolder.bmp', '\Pictures\ClosedFolder.bmp', '\Pictures\ClosedFolder.bmp');
INSERT INTO tblFolderTypesFilters VALUES ('01', '*.vsd'), ('02', '*.xls');
