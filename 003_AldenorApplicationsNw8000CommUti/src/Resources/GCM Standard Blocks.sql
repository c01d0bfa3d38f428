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
 ('LABEL', 'TITLE', 'TEXT', 'Title'), ('LABEL', 'MESSG', 'TEXT', 'Message'), ('LABEL', 'VWLVL', 'NUMBER', 'View level'), ('LABEL', 'CHLVL', 'NUMBER', 'Change level'),
 ('LABEL', 'ATT0', 'TEXT', 'VEO attribute 0'), ('LABEL', 'ATT1', 'TEXT', 'VEO attribute 1'), ('LABEL', 'ATT2', 'TEXT', 'VEO attribute 2'), ('LABEL', 'ATT3', 'TEXT', 'VEO attribute 3'), ('LABEL', 'ATT4', 'TEXT', 'VEO attribute 4'), ('LABEL', 'ATT5', 'TEXT', 'VEO attribute 5'), ('LABEL', 'ATT6', 'TEXT', 'VEO attribute 6'), ('LABEL', 'ATT7', 'TEXT', 'VEO attribute 7'), ('LABEL', 'ATT8', 'TEXT', 'VEO attribute 8'), ('LABEL', 'ATT9', 'TEXT', 'VEO attribute 9'), ('LABEL', 'ATT10', 'TEXT', 'VEO attribute 10'), ('LABEL', 'ATT11', 'TEXT', 'VEO attribute 11'), ('LABEL', 'ATT12', 'TEXT', 'VEO attribute 12'), ('LABEL', 'ATT13', 'TEXT', 'VEO attribute 13'), ('LABEL', 'ATT14', 'TEXT', 'VEO attribute 14'), ('LABEL', 'ATT15', 'TEXT', 'VEO attribute 15'), ('LABEL', 'ATT16', 'TEXT', 'VEO attribute 16'), ('LABEL', 'ATT17', 'TEXT', 'VEO attribute 17'), ('LABEL', 'ATT18', 'TEXT', 'VEO attribute 18'), ('LABEL', 'ATT19', 'TEXT', 'VEO attribute 19'), ('LABEL', 'ATT20', 'TEXT', 'VEO attribute 20');
