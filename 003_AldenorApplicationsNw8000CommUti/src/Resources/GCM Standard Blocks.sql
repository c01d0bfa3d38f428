-- Schema and rows of "GCM Standard Blocks.mdb" as a SQLite file (the Access file is not in the repo).
CREATE TABLE GCM_StandardBlocks (BlockType TEXT PRIMARY KEY, Description TEXT);
CREATE TABLE GCM_StandardAttributes (BlockType TEXT, AttributeName TEXT, AttributeType TEXT, Description TEXT);
CREATE TABLE MZ_OutputAttributes (BlockType TEXT, AttributeName TEXT);
CREATE TABLE Pem_OutputAttributes (BlockType TEXT, AttributeName TEXT);
CREATE VIEW qryGCM_StandardBlocks AS SELECT * FROM GCM_StandardBlocks;
CREATE VIEW qryGCM_StandardAttributes AS SELECT BlockType || ':' || AttributeName AS LookupKey, * FROM GCM_StandardAttributes;
INSERT INTO GCM_StandardBlocks VALUES ('AI', 'Analog Input'), ('AO', 'Analog Output'), ('DI', 'Digital Input'), ('DO', 'Digital Output'), ('LABEL', 'Label');
INSERT INTO GCM_StandardAttributes VALUES
 ('AI', 'VALUE', 'NUMBER', 'Present value'), ('AI', 'UNITS', 'TEXT', 'Units'), ('AI', 'INPUT', 'POINTER', 'Input point'),
 ('AO', 'VALUE', 'NUMBER', 'Present value'), ('AO', 'UNITS', 'TEXT', 'Units'), ('AO', 'INPUT', 'POINTER', 'Source'),
 ('DI', 'VALUE', 'STATE', 'Present state'), ('DI', 'INPUT', 'POINTER', 'Input point'),
 ('DO', 'VALUE', 'STATE', 'Present state'), ('DO', 'INPUT', 'POINTER', 'Source'),
 ('LABEL', 'TITLE', 'TEXT', 'Title'), ('LABEL', 'MESSG', 'TEXT', 'Message'), ('LABEL', 'VWLVL', 'NUMBER', 'View level'), ('LABEL', 'CHLVL', 'NUMBER', 'Change level');
