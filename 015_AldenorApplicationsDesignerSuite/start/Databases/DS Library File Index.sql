-- Template of a library folder's index (Templates\Databases\DS Library File Index.mdb) as a SQLite file: one row per library drawing,
-- its last write time and the property codes read from it.
CREATE TABLE DSLibraryFileIndex (ID INTEGER PRIMARY KEY AUTOINCREMENT, FileName VARCHAR(255), LastModifiedDate DATETIME, PropertyCodeString MEMO);
