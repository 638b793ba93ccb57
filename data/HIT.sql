-- HIT.mdb: the design codes and the catalogue file of each (read by 025 DesignCodeConnectionFactory and qryDataBaseFiles).
CREATE TABLE SavedQueries (Name VARCHAR(64) PRIMARY KEY, Parameters VARCHAR(255), Sql TEXT NOT NULL);
CREATE TABLE tblDesignCode (ID INT PRIMARY KEY, DesignCode VARCHAR(50) NOT NULL UNIQUE);
CREATE TABLE tblDatabaseFiles (DesignCodeID INT NOT NULL REFERENCES tblDesignCode (ID), Capacity VARCHAR(255) NOT NULL, Article VARCHAR(255));
INSERT INTO tblDesignCode VALUES
 (1, 'DIN 1045-1 HIT2'), (2, 'SIA 262 HIT2'), (3, 'BS HIT2'), (4, 'BEL HIT2'), (5, 'CZ HIT2'), (6, 'CZ EC2 HIT2'), (7, 'EC2 CZ HIT2'),
 (8, 'SWE HIT2'), (9, 'SWE EC2 HIT2'), (10, 'PL HIT2'), (11, 'NL HIT2'), (12, 'A HIT2'), (13, 'ETA HIT2'), (14, 'US HIT2');
INSERT INTO tblDatabaseFiles VALUES
 (1, 'HIT2_DIN.mdb', ''), (2, 'HIT2_SIA.mdb', ''), (3, 'HIT2_BS.mdb', ''), (4, 'HIT2_BEL.mdb', ''), (5, 'HIT2_CZ.mdb', ''), (6, 'HIT2_CZ.mdb', ''),
 (7, 'HIT2_CZ.mdb', ''), (8, 'HIT2_SWE.mdb', ''), (9, 'HIT2_SWE.mdb', ''), (10, 'HIT2_PL.mdb', ''), (11, 'HIT2_NL.mdb', ''), (12, 'HIT2_A.mdb', ''),
 (13, 'HIT2_ETA.mdb', ''), (14, 'HIT2_US.mdb', '');
INSERT INTO SavedQueries VALUES ('qryDatabaseFiles', '@A',
 'SELECT F.Article AS Article, F.Capacity AS Capacity FROM tblDesignCode C INNER JOIN tblDatabaseFiles F ON C.ID = F.DesignCodeID WHERE C.DesignCode = @A');
