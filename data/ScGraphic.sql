-- RENVAREX-SC.Graphic.mdb: bars of the SC elements and which bar each element uses (021 DatabaseQuery through linq2db).
-- BarParts: Length 0 is an arc (ArcStart, ArcEnd, Mx, My, Radius), any other Length a straight part (Length, Slope).
-- ElementAssignments.ElementType: 0 tension bar, 1 stirrup, 2 shear bar, 3 pressure bar.
CREATE TABLE Bars (Id INT PRIMARY KEY, Name VARCHAR(50) NOT NULL UNIQUE, Diameter DOUBLE NOT NULL, ArticleNumber VARCHAR(15) NOT NULL);
CREATE TABLE BarParts (BarId INT NOT NULL REFERENCES Bars (Id), Position INT NOT NULL, Length DOUBLE NOT NULL, Slope DOUBLE NOT NULL, ArcStart DOUBLE NOT NULL, ArcEnd DOUBLE NOT NULL,
 Mx DOUBLE NOT NULL, My DOUBLE NOT NULL, Radius DOUBLE NOT NULL, PRIMARY KEY (BarId, Position));
CREATE TABLE ElementAssignments (Id INT PRIMARY KEY, ScElementName VARCHAR(50) NOT NULL, ElementType INT NOT NULL, ElementName VARCHAR(50) NOT NULL,
 UNIQUE (ScElementName, ElementType));
INSERT INTO Bars VALUES (1, 'SC-ZS-14-M16', 14, '4100014'), (2, 'SC-DS-14-M16', 14, '4100114'), (3, 'SC-QS-8', 8, '4100208'), (4, 'SC-QS-10', 10, '4100210');
INSERT INTO BarParts VALUES
 (1, 1, 520, 0, 0, 0, 0, 0, 0), (1, 2, 160, 0, 0, 0, 0, 0, 0),
 (2, 1, 380, 0, 0, 0, 0, 0, 0), (2, 2, 160, 0, 0, 0, 0, 0, 0),
 (3, 1, 300, 0, 0, 0, 0, 0, 0), (3, 2, 0, 0, 180, 225, 300, 32, 32), (3, 3, 200, -45, 0, 0, 0, 0, 0),
 (3, 4, 0, 0, 225, 180, 441, -109, 32), (3, 5, 300, 0, 0, 0, 0, 0, 0),
 (4, 1, 300, 0, 0, 0, 0, 0, 0), (4, 2, 0, 0, 180, 225, 300, 40, 40), (4, 3, 200, -45, 0, 0, 0, 0, 0),
 (4, 4, 0, 0, 225, 180, 441, -109, 40), (4, 5, 300, 0, 0, 0, 0, 0, 0);
INSERT INTO ElementAssignments (Id, ScElementName, ElementType, ElementName)
 SELECT ROW_NUMBER() OVER (), e.column1, a.column1, a.column2
 FROM (VALUES ('HIT-HP SDV-2M16-0208-20'), ('HIT-SP SDV-2M16-0208-20'), ('HIT-HP SDV-2M16-0208-22'), ('HIT-SP SDV-2M16-0208-22')) e,
      (VALUES (0, 'SC-ZS-14-M16'), (2, 'SC-QS-8'), (3, 'SC-DS-14-M16')) a
 UNION ALL SELECT 100 + ROW_NUMBER() OVER (), column1, 2, 'SC-QS-10' FROM (VALUES ('HIT-HP SZV-0210-20'), ('HIT-SP SZV-0210-20'), ('HIT-HP SZV-0210-22'), ('HIT-SP SZV-0210-22'));
-- SMV: tension bar, stirrup (SC-BG-8) and shear bar; its pressure anchors are fixed hardware.
INSERT INTO Bars VALUES (5, 'SC-BG-8', 8, '4100308');
INSERT INTO BarParts VALUES (5, 1, 40, 240, 0, 0, 0, 0, 0), (5, 2, 0, 0, 330, 180, -17.3205, 10, 20), (5, 3, 96, 90, 0, 0, 0, 0, 0),
 (5, 4, 0, 0, 180, 90, 20, 0, 20), (5, 5, 236, 0, 0, 0, 0, 0, 0);
INSERT INTO ElementAssignments (Id, ScElementName, ElementType, ElementName)
 SELECT 200 + ROW_NUMBER() OVER (), e.column1, a.column1, a.column2
 FROM (VALUES ('HIT-HP SMV-2M16-0208-20'), ('HIT-SP SMV-2M16-0208-20')) e, (VALUES (0, 'SC-ZS-14-M16'), (1, 'SC-BG-8'), (2, 'SC-QS-8')) a;
