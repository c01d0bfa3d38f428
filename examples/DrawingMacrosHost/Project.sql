-- The example drawing's row in a project database made from "Project Database.sql" (015 start/Databases).
INSERT INTO VsdFiles (FileName, DisplayOrder, IsSelected, IsFileFound) VALUES ('Sample.vsd', 1, 1, 1);
