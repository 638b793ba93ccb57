-- HITGraphicElements.mdb: bar shapes and plan arrangements of the HIT2 elements (015 factories, 025 ShearReinforcementAngleProvider, 026 ShearbarPartProvider).
-- Lengths and positions in mm, angles in degrees; consistent with the catalogue (MV, MVX, ZVX, DD, ZDX; HP 80 mm, SP 120 mm).
CREATE TABLE SavedQueries (Name VARCHAR(64) PRIMARY KEY, Parameters VARCHAR(255), Sql TEXT NOT NULL);
CREATE TABLE TAB_HIT_MAIN_TYPES (ID INT PRIMARY KEY, Name VARCHAR(50) NOT NULL);
CREATE TABLE TAB_JOINT_WIDTH (ID INT PRIMARY KEY, Name VARCHAR(50) NOT NULL, Width INT NOT NULL);
CREATE TABLE TAB_INSULATING_TYPE (ID INT PRIMARY KEY, Name VARCHAR(50) NOT NULL);
CREATE TABLE TAB_ELEMENT_HCV_SHEARREINFORCEMENT_ANGLE (ID INTEGER PRIMARY KEY, MainType INT NOT NULL, JointWidth INT NOT NULL, hCv INT NOT NULL, SBDiameter INT NOT NULL, Angle DOUBLE NOT NULL);
CREATE TABLE TAB_SHEARREINFORCEMENT_VARIANT (ID INTEGER PRIMARY KEY, MainType INT NOT NULL, JointWidth INT NOT NULL, BarDiameter INT NOT NULL, CSBCount INT NOT NULL, Variant VARCHAR(5) NOT NULL);
CREATE TABLE TAB_SHEARREINFORCEMENT_XVARIANT (ID INTEGER PRIMARY KEY, MainType INT NOT NULL, JointWidth INT NOT NULL, ElementHeight INT NOT NULL, BarDiameter INT NOT NULL, Variant VARCHAR(5) NOT NULL);
CREATE TABLE TAB_SHEAR_REINFORCEMENTS (ID INT PRIMARY KEY, Name VARCHAR(50) NOT NULL, Diameter INT NOT NULL);
CREATE TABLE TAB_SHEAR_PARTS (ID INTEGER PRIMARY KEY, ShearReinforcementID INT NOT NULL, Position INT NOT NULL, Diameter DOUBLE NOT NULL, ArcStart DOUBLE NOT NULL, ArcEnd DOUBLE NOT NULL,
 ArcMx DOUBLE NOT NULL, ArcMy DOUBLE NOT NULL, ArcRadius DOUBLE NOT NULL, IsStainlessSteel BIT NOT NULL, Length DOUBLE NOT NULL, LengthRotation DOUBLE NOT NULL);
CREATE TABLE TAB_SHEAR_PARTS_XTYPES (ID INTEGER PRIMARY KEY, ShearReinforcementID INT NOT NULL, Position INT NOT NULL, Diameter DOUBLE NOT NULL, ArcStart DOUBLE NOT NULL, ArcEnd DOUBLE NOT NULL,
 ArcMx DOUBLE NOT NULL, ArcMy DOUBLE NOT NULL, ArcRadius DOUBLE NOT NULL, IsStainlessSteel BIT NOT NULL, Length DOUBLE NOT NULL, LengthRotation DOUBLE NOT NULL);
CREATE TABLE TAB_SHEAR_REINFORCEMENT_PLAN_ARRANGEMENT (ID INTEGER PRIMARY KEY, MainType INT NOT NULL, BarCount INT NOT NULL, CSBCount INT NOT NULL, BarDiameter INT NOT NULL, Length INT NOT NULL,
 [Index] INT NOT NULL, XPosition DOUBLE NOT NULL, YPosition DOUBLE NOT NULL, Mirrored BIT NOT NULL);
CREATE TABLE TAB_SHEARBAR_ASSIGNMENT (ID INTEGER PRIMARY KEY, MainTypeId INT NOT NULL, JointWidthId INT NOT NULL, SBDiameter INT, hCv INT, CsbCount INT, ShearbarId INT NOT NULL);
CREATE TABLE TAB_TENSION_BARS (ID INT PRIMARY KEY, Name VARCHAR(50) NOT NULL, Diameter INT NOT NULL);
CREATE TABLE TAB_TENSION_PARTS (ID INTEGER PRIMARY KEY, TensionBarID INT NOT NULL, Position INT NOT NULL, Diameter DOUBLE NOT NULL, ArcStart DOUBLE NOT NULL, ArcEnd DOUBLE NOT NULL,
 ArcMx DOUBLE NOT NULL, ArcMy DOUBLE NOT NULL, ArcRadius DOUBLE NOT NULL, IsStainlessSteel BIT NOT NULL, Length DOUBLE NOT NULL, LengthRotation DOUBLE NOT NULL);
CREATE TABLE TAB_TENSION_BAR_PLAN_ARRANGEMENT (ID INTEGER PRIMARY KEY, MainType INT NOT NULL, BarCount INT NOT NULL, BarDiameter INT NOT NULL, Length INT NOT NULL,
 [Index] INT NOT NULL, XPosition DOUBLE NOT NULL, YPosition DOUBLE NOT NULL, Mirrored BIT NOT NULL);
CREATE TABLE TAB_CSB_PLAN_KEYS (Id INTEGER PRIMARY KEY, MainTypeId INT NOT NULL, InsulatingTypeId INT NOT NULL, BarCount INT NOT NULL, CsbCount INT NOT NULL, BarDiameter INT NOT NULL, Length INT NOT NULL);
CREATE TABLE TAB_CSB_PLAN_POSITIONS (Id INT PRIMARY KEY, XPosition DOUBLE NOT NULL, YPosition DOUBLE NOT NULL, Mirrored BIT NOT NULL);
CREATE TABLE TAB_CSB_PLAN_ARRANGEMENT (Id INTEGER PRIMARY KEY, KeyId INT NOT NULL, PositionId INT NOT NULL, [Index] INT NOT NULL);

INSERT INTO TAB_HIT_MAIN_TYPES VALUES (1, 'MV'), (2, 'MVX'), (3, 'ZVX'), (4, 'DD'), (5, 'ZDX');
INSERT INTO TAB_JOINT_WIDTH VALUES (1, 'HP', 80), (2, 'SP', 120);
INSERT INTO TAB_INSULATING_TYPE VALUES (1, 'HP'), (2, 'SP'), (3, 'ALL');
-- Shear bars cross the joint at 45 degrees (HP) or 40 degrees (SP), variant A.
INSERT INTO TAB_ELEMENT_HCV_SHEARREINFORCEMENT_ANGLE (MainType, JointWidth, hCv, SBDiameter, Angle)
 SELECT t.ID, j.ID, h.column1, d.column1, CASE j.ID WHEN 1 THEN 45 ELSE 40 END
 FROM TAB_HIT_MAIN_TYPES t, TAB_JOINT_WIDTH j, (VALUES (125), (130), (145), (150), (160), (165), (170), (180), (185), (190), (200), (215), (220), (250)) h, (VALUES (8), (10)) d;
INSERT INTO TAB_SHEARREINFORCEMENT_VARIANT (MainType, JointWidth, BarDiameter, CSBCount, Variant)
 SELECT t.ID, j.ID, d.column1, c.column1, 'A' FROM TAB_HIT_MAIN_TYPES t, TAB_JOINT_WIDTH j, (VALUES (8), (10)) d, (VALUES (0), (5), (10)) c;
INSERT INTO TAB_SHEARREINFORCEMENT_XVARIANT (MainType, JointWidth, ElementHeight, BarDiameter, Variant)
 SELECT t.ID, j.ID, h.column1, d.column1, 'A' FROM TAB_HIT_MAIN_TYPES t, TAB_JOINT_WIDTH j, (VALUES (160), (180), (200), (220), (250)) h, (VALUES (8), (10)) d WHERE t.Name IN ('MVX', 'ZVX', 'ZDX');
INSERT INTO TAB_SHEAR_REINFORCEMENTS VALUES (1, 'HIT-QS-8-HP-45-A', 8), (2, 'HIT-QS-10-HP-45-A', 10), (3, 'HIT-QS-8-SP-40-A', 8), (4, 'HIT-QS-10-SP-40-A', 10);
-- Each shear bar: anchorage, bend, the inclined leg through the joint, bend, anchorage, as 015's createOffsetX and the
-- cut drawing read them (length, arc, length, ...). Bends have radius 3d; an arc row has Length 0, its centre (ArcMx, ArcMy)
-- and its start and end angle in the bar's own coordinates, which begin at (0, 0). Bends and inclined leg are stainless;
-- the leg is short enough for the bar to fit the lowest element (160 mm) between the covers.
INSERT INTO TAB_SHEAR_PARTS (ShearReinforcementID, Position, Diameter, ArcStart, ArcEnd, ArcMx, ArcMy, ArcRadius, IsStainlessSteel, Length, LengthRotation)
 SELECT g.ID, p.column1, g.d,
        CASE p.column1 WHEN 2 THEN 90 WHEN 4 THEN -90 - g.w ELSE 0 END,
        CASE p.column1 WHEN 2 THEN 90 - g.w WHEN 4 THEN -90 ELSE 0 END,
        CASE p.column1 WHEN 2 THEN g.L1 WHEN 4 THEN ROUND(g.L1 + 2 * g.R * sin(radians(g.w)) + g.L2 * cos(radians(g.w)), 2) ELSE 0 END,
        CASE p.column1 WHEN 2 THEN -g.R WHEN 4 THEN ROUND(-g.R + 2 * g.R * cos(radians(g.w)) - g.L2 * sin(radians(g.w)), 2) ELSE 0 END,
        CASE WHEN p.column1 IN (2, 4) THEN g.R ELSE 0 END, p.column1 BETWEEN 2 AND 4,
        CASE p.column1 WHEN 3 THEN g.L2 WHEN 2 THEN 0 WHEN 4 THEN 0 ELSE g.L1 END, CASE p.column1 WHEN 3 THEN -g.w ELSE 0 END
 FROM (SELECT ID, Diameter AS d, 3 * Diameter AS R, 300 + 10 * Diameter AS L1, CASE WHEN Name LIKE '%-HP-%' THEN 100 ELSE 120 END AS L2,
              CASE WHEN Name LIKE '%-HP-%' THEN 45 ELSE 40 END AS w FROM TAB_SHEAR_REINFORCEMENTS) g, (VALUES (1), (2), (3), (4), (5)) p;
-- The ZVX and ZDX bars are the same bars, mirrored: the inclined leg rises.
INSERT INTO TAB_SHEAR_PARTS_XTYPES (ShearReinforcementID, Position, Diameter, ArcStart, ArcEnd, ArcMx, ArcMy, ArcRadius, IsStainlessSteel, Length, LengthRotation)
 SELECT ShearReinforcementID, Position, Diameter, -ArcStart, -ArcEnd, ArcMx, -ArcMy, ArcRadius, IsStainlessSteel, Length, -LengthRotation FROM TAB_SHEAR_PARTS;
-- Bars spread evenly over one metre of element. XPosition is the distance from the previous bar (the first: from the element's end); the factories and drawings add them up.
WITH RECURSIVE i(n) AS (SELECT 1 UNION ALL SELECT n + 1 FROM i WHERE n < 12)
INSERT INTO TAB_SHEAR_REINFORCEMENT_PLAN_ARRANGEMENT (MainType, BarCount, CSBCount, BarDiameter, Length, [Index], XPosition, YPosition, Mirrored)
 SELECT t.ID, b.column1, c.column1, d.column1, 1000, i.n, ROUND(CASE i.n WHEN 1 THEN 500.0 ELSE 1000.0 END / b.column1, 1), 0, i.n % 2 = 0
 FROM TAB_HIT_MAIN_TYPES t, (VALUES (5), (6), (10), (12)) b, (VALUES (0)) c, (VALUES (8), (10)) d, i WHERE i.n <= b.column1;
INSERT INTO TAB_SHEARBAR_ASSIGNMENT (MainTypeId, JointWidthId, SBDiameter, hCv, CsbCount, ShearbarId)
 SELECT t.ID, j.ID, d.column1, NULL, NULL, CASE j.ID WHEN 1 THEN 0 ELSE 2 END + d.column1 / 2 - 3
 FROM TAB_HIT_MAIN_TYPES t, TAB_JOINT_WIDTH j, (VALUES (8), (10)) d;
INSERT INTO TAB_TENSION_BARS VALUES (1, 'HIT TB-DD-HP-12-1510', 12), (2, 'HIT TB-DD-SP-12-1550', 12), (3, 'HIT TB-MVX-HP-12-1510', 12), (4, 'HIT TB-MVX-SP-12-1550', 12);
-- Each tension bar: straight bar in the slab, stainless part in the joint, straight bar in the balcony.
INSERT INTO TAB_TENSION_PARTS (TensionBarID, Position, Diameter, ArcStart, ArcEnd, ArcMx, ArcMy, ArcRadius, IsStainlessSteel, Length, LengthRotation)
 SELECT b.ID, p.column1, b.Diameter, 0, 0, 0, 0, 0, p.column1 = 2,
        CASE p.column1 WHEN 2 THEN CASE WHEN b.Name LIKE '%-HP-%' THEN 180 ELSE 220 END ELSE 665 END, 0
 FROM TAB_TENSION_BARS b, (VALUES (1), (2), (3)) p;
WITH RECURSIVE i(n) AS (SELECT 1 UNION ALL SELECT n + 1 FROM i WHERE n < 18)
INSERT INTO TAB_TENSION_BAR_PLAN_ARRANGEMENT (MainType, BarCount, BarDiameter, Length, [Index], XPosition, YPosition, Mirrored)
 SELECT t.ID, b.column1, d.column1, 1000, i.n, ROUND(CASE i.n WHEN 1 THEN 500.0 ELSE 1000.0 END / b.column1, 1), 0, 0
 FROM TAB_HIT_MAIN_TYPES t, (VALUES (8), (9), (16), (18)) b, (VALUES (8), (12)) d, i WHERE i.n <= b.column1;
-- Compound shear brackets: five positions per metre, for every insulating type ("ALL").
INSERT INTO TAB_CSB_PLAN_POSITIONS VALUES (1, 100, 0, 0), (2, 200, 0, 1), (3, 200, 0, 0), (4, 200, 0, 1), (5, 200, 0, 0);
INSERT INTO TAB_CSB_PLAN_KEYS (MainTypeId, InsulatingTypeId, BarCount, CsbCount, BarDiameter, Length)
 SELECT t.ID, 3, b.column1, 5, d.column1, 1000 FROM TAB_HIT_MAIN_TYPES t, (VALUES (8), (9)) b, (VALUES (8), (12)) d WHERE t.Name IN ('MV', 'MVX');
INSERT INTO TAB_CSB_PLAN_ARRANGEMENT (KeyId, PositionId, [Index]) SELECT k.Id, p.Id, p.Id FROM TAB_CSB_PLAN_KEYS k, TAB_CSB_PLAN_POSITIONS p;

INSERT INTO SavedQueries VALUES ('qryXShearReinforcementPartsByID', '@ID',
 'SELECT ArcMx, ArcMy, ArcStart, ArcEnd, ArcRadius, IsStainlessSteel, Length, LengthRotation FROM TAB_SHEAR_PARTS_XTYPES WHERE ShearReinforcementID = @ID ORDER BY [Position]');
