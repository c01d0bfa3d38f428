-- The local parts cache, Pz Cache.mdb (008 VeltaLiaPz.PzCache), as a SQLite file: the Studio's build runs 015's
-- start/Databases/Parts.sql and then this script into <exe folder>/Server/Distribution/Parts Database/Pz Cache.mdb (the
-- file server's copy), which the Studio's start copies into the user's Parts Database folder when none is there.
-- 007's Document_OnLoad and the Studio load Companies, Parts and PartsEng whole (SELECT *); no code reads a column of
-- PartsEng, so it carries only the part's key.
CREATE TABLE PartsEng (MfgID VARCHAR(10), MfgPartNumber VARCHAR(40));
