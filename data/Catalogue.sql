-- One HIT2 element catalogue; the build writes it under each file name that HIT.mdb's tblDatabaseFiles lists.
-- Read by 025 (saved queries, TVName, LoadCarryingCapacity), 026 (SQL text), 030 (linq2db models) and 036.
-- Elements: main type, insulating width (HP 80 mm, SP 120 mm), bar counts, bar diameters, heights, resistances per concrete.
CREATE TABLE SavedQueries (Name VARCHAR(64) PRIMARY KEY, Parameters VARCHAR(255), Sql TEXT NOT NULL);
CREATE TABLE TAB_CONCRETES (ID INT PRIMARY KEY, Concrete VARCHAR(50) NOT NULL UNIQUE, eModul DOUBLE NOT NULL);
CREATE TABLE TAB_ELEMENT_MAINTYPE (Id INT PRIMARY KEY, MainType VARCHAR(50));
CREATE TABLE TAB_INSULATING_WIDTH (Name VARCHAR(50) PRIMARY KEY, Width DOUBLE);
CREATE TABLE TAB_ELEMENT_PROPERTIES (ID INT PRIMARY KEY, Prefix VARCHAR(50), InsulatingWidthName VARCHAR(50) NOT NULL REFERENCES TAB_INSULATING_WIDTH (Name),
 MainType INT NOT NULL REFERENCES TAB_ELEMENT_MAINTYPE (Id), TB INT NOT NULL, SB INT NOT NULL, CSB INT NOT NULL, Length DOUBLE NOT NULL);
CREATE TABLE TAB_ELEMENT_BAR_DIAMETER (Id INT PRIMARY KEY, ElementID INT NOT NULL REFERENCES TAB_ELEMENT_PROPERTIES (ID), QsD INT NOT NULL, ZsD INT NOT NULL,
 ExcludedHalve BIT NOT NULL DEFAULT 0, QuartersExcluded BIT NOT NULL DEFAULT 0, UNIQUE (ElementID, QsD));
CREATE TABLE TAB_ELEMENT_HEIGHT (ID INT PRIMARY KEY, ElementID INT NOT NULL REFERENCES TAB_ELEMENT_BAR_DIAMETER (Id), Height DOUBLE NOT NULL, UNIQUE (ElementID, Height));
CREATE TABLE TAB_ELEMENT_RESISTANCE (ID INT PRIMARY KEY, ElementID INT NOT NULL REFERENCES TAB_ELEMENT_HEIGHT (ID), ConcreteID INT NOT NULL REFERENCES TAB_CONCRETES (ID),
 M1 DOUBLE, M2 DOUBLE, V1 DOUBLE, V2 DOUBLE, UNIQUE (ElementID, ConcreteID));
CREATE TABLE TAB_ELEMENT_RESISTANCE_FALLBACK (Id INT PRIMARY KEY, ElementId INT NOT NULL REFERENCES TAB_ELEMENT_HEIGHT (ID), ConcreteId INT NOT NULL REFERENCES TAB_CONCRETES (ID),
 M1 DOUBLE, M2 DOUBLE, V1 DOUBLE, V2 DOUBLE, UNIQUE (ElementId, ConcreteId));
CREATE TABLE TAB_CAMBER_VALUES (ID INT PRIMARY KEY, Height INT, InsulatingWidthName VARCHAR(50), ConcreteID INT, Value1 DOUBLE, Value2 DOUBLE);
CREATE TABLE TAB_CONCRETECOVER_HEIGHT (Id INT PRIMARY KEY, ElementHeight DOUBLE NOT NULL, ConcreteCover DOUBLE NOT NULL, UNIQUE (ElementHeight, ConcreteCover));
CREATE TABLE TAB_SC_PROPERTIES (Id INT PRIMARY KEY, MainType VARCHAR(50) NOT NULL, InsulatingWidth INT NOT NULL, Tensionbars INT NOT NULL, TensionbarDiameter DOUBLE NOT NULL,
 MountingThread DOUBLE NOT NULL, Shearbars INT NOT NULL, ShearbarDiameter DOUBLE NOT NULL);
CREATE TABLE TAB_SC_RESISTANCES (Id INT PRIMARY KEY, Vrd DOUBLE NOT NULL, Mrd_Minus DOUBLE NOT NULL, Mrd_Plus DOUBLE NOT NULL);
CREATE TABLE TAB_SC_RESISTANCEASSIGNMENTS (Id INT, PropertiesId INT NOT NULL, Height DOUBLE NOT NULL, Concrete VARCHAR(50) NOT NULL,
 SectionAId INT NOT NULL, SectionB1Id INT NOT NULL, SectionB4Id INT NOT NULL, PRIMARY KEY (PropertiesId, Height, Concrete));
CREATE TABLE TVName (NAME VARCHAR(50) PRIMARY KEY, VARNAME VARCHAR(50), VARINDEX VARCHAR(50));
-- HIT1 load tables, kept for the saved queries of DBDesignCodeFundation.
CREATE TABLE LoadCarryingCapacity (ID INT PRIMARY KEY, Name VARCHAR(50), MainType VARCHAR(50), SubType VARCHAR(50), LoadRange VARCHAR(50), ShearForce VARCHAR(50),
 Height DOUBLE, Concrete VARCHAR(50), Cover INT, M DOUBLE, V DOUBLE);
CREATE TABLE BuildingSiteReinforcement (ID INT PRIMARY KEY, MainType VARCHAR(50), LoadRange VARCHAR(50), maxHeight INT, Variant VARCHAR(50), Reinforcement VARCHAR(100), Footnote VARCHAR(255));
CREATE TABLE CantileverLength (Thickness INT, ConcreteCover INT, cv DOUBLE, PRIMARY KEY (Thickness, ConcreteCover));

INSERT INTO TAB_CONCRETES VALUES (1, 'C20/25', 30000), (2, 'C25/30', 31000), (3, 'C30/37', 33000), (4, 'C35/45', 34000);
INSERT INTO TAB_ELEMENT_MAINTYPE VALUES (1, 'MV'), (2, 'MVX'), (3, 'ZVX'), (4, 'DD'), (5, 'ZDX');
INSERT INTO TAB_INSULATING_WIDTH VALUES ('HP', 80), ('SP', 120);
-- ID = 2 * type + 0 for HP, + 1 for SP (MVX has two variants: 0805 and 0905; ZDX follows as 12 and 13).
INSERT INTO TAB_ELEMENT_PROPERTIES VALUES
 (2, 'HIT', 'HP', 1, 8, 0, 5, 1000), (3, 'HIT', 'SP', 1, 8, 0, 5, 1000),
 (4, 'HIT', 'HP', 2, 8, 0, 5, 1000), (5, 'HIT', 'SP', 2, 8, 0, 5, 1000), (10, 'HIT', 'HP', 2, 9, 0, 5, 1000), (11, 'HIT', 'SP', 2, 9, 0, 5, 1000),
 (6, 'HIT', 'HP', 3, 0, 6, 0, 1000), (7, 'HIT', 'SP', 3, 0, 6, 0, 1000),
 (8, 'HIT', 'HP', 4, 8, 6, 0, 1000), (9, 'HIT', 'SP', 4, 8, 6, 0, 1000),
 (12, 'HIT', 'HP', 5, 0, 6, 0, 1000), (13, 'HIT', 'SP', 5, 0, 6, 0, 1000);
-- Shear bar diameter QsD and tension bar diameter ZsD; ZVX and ZDX come with 8 and 10 mm shear bars.
INSERT INTO TAB_ELEMENT_BAR_DIAMETER (Id, ElementID, QsD, ZsD)
 SELECT p.ID * 10 + d.column1, p.ID, d.column1, CASE WHEN p.MainType IN (3, 5) THEN 8 ELSE 12 END
 FROM TAB_ELEMENT_PROPERTIES p JOIN (VALUES (8), (10)) d
   ON d.column1 = CASE WHEN p.MainType = 4 THEN 10 WHEN p.MainType IN (3, 5) THEN d.column1 ELSE 8 END;
-- Heights: ZVX and ZDX are looked up by element height, the others by height less concrete cover (30 or 35 mm).
INSERT INTO TAB_ELEMENT_HEIGHT (ID, ElementID, Height)
 SELECT d.Id * 100 + h.column1, d.Id, h.column2
 FROM TAB_ELEMENT_BAR_DIAMETER d JOIN TAB_ELEMENT_PROPERTIES p ON p.ID = d.ElementID
 JOIN (VALUES (1, 160, 1), (2, 180, 1), (3, 200, 1), (4, 220, 1), (5, 250, 1),
              (11, 125, 0), (12, 130, 0), (13, 145, 0), (14, 150, 0), (15, 165, 0), (16, 170, 0), (17, 185, 0), (18, 190, 0), (19, 215, 0), (20, 220, 0)) h
   ON h.column3 = (p.MainType IN (3, 5));
-- Resistances (kNm/m, kN/m) from bar counts, diameters and lever arm, per concrete C20/25, C25/30, C30/37, stored as
-- each type's factory and filter read them: MVX the two points (M1 = -MRd/2, V1 = VRd) and (M2 = -MRd, V2 = VRd/2) of its
-- interaction; ZVX V1 = VRd; DD the magnitudes M1 = M2 = MRd, V1 = V2 = VRd; ZDX V1 = VRd upwards, V2 = -VRd downwards.
INSERT INTO TAB_ELEMENT_RESISTANCE (ID, ElementID, ConcreteID, M1, M2, V1, V2)
 SELECT h.ID * 10 + c.ID, h.ID, c.ID,
        CASE p.MainType WHEN 1 THEN -x.MRd WHEN 2 THEN ROUND(-x.MRd / 2, 1) WHEN 4 THEN x.MRd ELSE 0 END,
        CASE p.MainType WHEN 2 THEN -x.MRd WHEN 4 THEN x.MRd ELSE 0 END,
        CASE p.MainType WHEN 1 THEN 0 ELSE x.VRd END,
        CASE p.MainType WHEN 1 THEN x.VRd WHEN 2 THEN ROUND(x.VRd / 2, 1) WHEN 4 THEN x.VRd WHEN 5 THEN -x.VRd ELSE 0 END
 FROM TAB_ELEMENT_HEIGHT h JOIN TAB_ELEMENT_BAR_DIAMETER d ON d.Id = h.ElementID JOIN TAB_ELEMENT_PROPERTIES p ON p.ID = d.ElementID
 JOIN TAB_CONCRETES c ON c.ID <= 3
 JOIN (SELECT h2.ID AS HID, c2.ID AS CID,
              ROUND(p2.TB * d2.ZsD * d2.ZsD * 0.785 * 0.435 * ((CASE p2.MainType WHEN 3 THEN h2.Height - 35 ELSE h2.Height END) - 40) / 1000
                    * (0.85 + 0.05 * c2.ID) * (CASE p2.InsulatingWidthName WHEN 'SP' THEN 0.95 ELSE 1 END), 1) AS MRd,
              ROUND((p2.SB + p2.CSB) * d2.QsD * 2.2 * (0.85 + 0.05 * c2.ID), 1) AS VRd
       FROM TAB_ELEMENT_HEIGHT h2 JOIN TAB_ELEMENT_BAR_DIAMETER d2 ON d2.Id = h2.ElementID JOIN TAB_ELEMENT_PROPERTIES p2 ON p2.ID = d2.ElementID
       JOIN TAB_CONCRETES c2) x ON x.HID = h.ID AND x.CID = c.ID;
-- Fallback: the shear-only elements at a third of the shear resistance.
INSERT INTO TAB_ELEMENT_RESISTANCE_FALLBACK (Id, ElementId, ConcreteId, M1, M2, V1, V2)
 SELECT r.ID, r.ElementID, r.ConcreteID, r.M1, r.M2, ROUND(r.V1 / 3, 1), ROUND(r.V2 / 3, 1)
 FROM TAB_ELEMENT_RESISTANCE r JOIN TAB_ELEMENT_HEIGHT h ON h.ID = r.ElementID JOIN TAB_ELEMENT_BAR_DIAMETER d ON d.Id = h.ElementID
 JOIN TAB_ELEMENT_PROPERTIES p ON p.ID = d.ElementID WHERE p.MainType IN (3, 4, 5);
-- Camber (per mille) by height less cover, insulating width and concrete: Value1 up to 8 tension bars, Value2 above.
INSERT INTO TAB_CAMBER_VALUES (ID, Height, InsulatingWidthName, ConcreteID, Value1, Value2)
 SELECT h.column1 * 10 + w.column2 * 2 + c.ID, h.column1, w.column1, c.ID,
        ROUND(60.0 / h.column1 * (CASE w.column1 WHEN 'SP' THEN 1.2 ELSE 1 END) * (CASE c.ID WHEN 1 THEN 1.1 ELSE 1 END), 2),
        ROUND(69.0 / h.column1 * (CASE w.column1 WHEN 'SP' THEN 1.2 ELSE 1 END) * (CASE c.ID WHEN 1 THEN 1.1 ELSE 1 END), 2)
 FROM (VALUES (125), (130), (145), (150), (165), (170), (185), (190), (215), (220)) h
 CROSS JOIN (VALUES ('HP', 0), ('SP', 1)) w JOIN TAB_CONCRETES c ON c.ID <= 2;
INSERT INTO TAB_CONCRETECOVER_HEIGHT (Id, ElementHeight, ConcreteCover)
 SELECT h.column1 * 100 + c.column1, h.column1, c.column1 FROM (VALUES (160), (180), (200), (220), (250)) h CROSS JOIN (VALUES (30), (35), (50)) c;
-- SC elements (mounting thread M16): resistances per section A, B1, B4 at the height less 67 mm.
INSERT INTO TAB_SC_PROPERTIES VALUES (1, 'SDV', 80, 2, 14, 16, 2, 8), (2, 'SMV', 80, 2, 14, 16, 2, 10), (3, 'SZV', 80, 0, 0, 16, 2, 10),
 (4, 'SDV', 120, 2, 14, 16, 2, 8), (5, 'SMV', 120, 2, 14, 16, 2, 10), (6, 'SZV', 120, 0, 0, 16, 2, 10);
INSERT INTO TAB_SC_RESISTANCEASSIGNMENTS (Id, PropertiesId, Height, Concrete, SectionAId, SectionB1Id, SectionB4Id)
 SELECT k.n, k.PId, k.H, k.Concrete, k.n * 3, k.n * 3 + 1, k.n * 3 + 2
 FROM (SELECT (p.Id * 10 + h.column2) * 10 + c.ID AS n, p.Id AS PId, h.column1 AS H, c.Concrete AS Concrete
       FROM TAB_SC_PROPERTIES p, (VALUES (113, 1), (133, 2), (153, 3)) h, TAB_CONCRETES c WHERE c.ID <= 3) k;
INSERT INTO TAB_SC_RESISTANCES (Id, Vrd, Mrd_Minus, Mrd_Plus)
 SELECT a.SectionAId + s.column1, ROUND(p.Shearbars * p.ShearbarDiameter * 4.5 * (0.85 + 0.05 * c.ID) * s.column2, 1),
        ROUND(-p.Tensionbars * p.TensionbarDiameter * p.TensionbarDiameter * 0.785 * 0.435 * (a.Height - 40) / 1000 * s.column2, 1),
        ROUND(CASE p.MainType WHEN 'SDV' THEN 0.6 ELSE 0 END * p.Tensionbars * p.TensionbarDiameter * p.TensionbarDiameter * 0.785 * 0.435 * (a.Height - 40) / 1000 * s.column2, 1)
 FROM TAB_SC_RESISTANCEASSIGNMENTS a JOIN TAB_SC_PROPERTIES p ON p.Id = a.PropertiesId JOIN TAB_CONCRETES c ON c.Concrete = a.Concrete
 CROSS JOIN (VALUES (0, 1.0), (1, 0.8), (2, 0.6)) s;
INSERT INTO TVName VALUES ('MRd', 'm_Rd', '1'), ('VRd', 'v_Rd', '2'), ('MEd', 'm_Ed', '3'), ('VEd', 'v_Ed', '4'), ('Utilization', 'eta', '5');
INSERT INTO TVName VALUES ('gPL', 'g', 'PL'), ('gBel', 'g', 'Bel'), ('p', 'p', ''), ('gGel', 'g', 'Gel'), ('mR', 'm', 'R'), ('s', 's', ''), ('zL', 'zL', '');
INSERT INTO TVName VALUES ('Cvz', 'C', 'vz'), ('Cm', 'C', 'm'), ('h', 'h', ''), ('d0', 'd', '0'), ('v', 'v', ''), ('nomC', 'c', 'nom'), ('nomCx', 'c', 'nom,x'), ('nomCy', 'c', 'nom,y'),
    ('addLineLoad', 'g', ''), ('addLineLoad_p', 'p', ''), ('qZug', 'q', ''), ('aZug', 'a', '');
-- Heights in cm, moments in kNm/m, shear in kN/m.
INSERT INTO LoadCarryingCapacity VALUES
 (1, 'BX-20-18', 'BX', '', '20', 'Q', 18, 'C25/30', 3, 25.0, 60.0), (2, 'BX-30-20', 'BX', '', '30', 'Q', 20, 'C25/30', 3, 38.0, 80.0),
 (3, 'FK-18', 'FK', '', '', '', 18, 'C25/30', 3, 0, 40.0);
INSERT INTO BuildingSiteReinforcement VALUES
 (1, 'BX', '20', 25, 'Mesh', 'Q188A', ''), (2, 'BX', '20', 25, 'Bar', 'Ø8/150', ''), (3, 'BX', '20', 25, 'MeshAndBar', 'Q188A + Ø8/300', 'Bars at the slab edge.');
INSERT INTO CantileverLength VALUES (16, 3, 174), (18, 3, 202), (20, 3, 230), (22, 3, 258), (25, 3, 300);

INSERT INTO SavedQueries VALUES
 ('qryConcretesLower', '@Concrete',
  'SELECT Concrete FROM TAB_CONCRETES WHERE eModul <= (SELECT eModul FROM TAB_CONCRETES WHERE Concrete = @Concrete) ORDER BY eModul DESC'),
 ('qryHIT2Camber', '@Height,@InsulatingWidth,@TBCount,@Concrete',
  'SELECT CASE WHEN @TBCount <= 8 THEN C.Value1 ELSE C.Value2 END AS Camber FROM (TAB_CAMBER_VALUES C INNER JOIN TAB_INSULATING_WIDTH W ON W.Name = C.InsulatingWidthName) INNER JOIN TAB_CONCRETES K ON K.ID = C.ConcreteID WHERE C.Height = @Height AND W.Width = @InsulatingWidth AND K.Concrete = @Concrete'),
 ('qryLoadRanges', '@MainType', 'SELECT DISTINCT LoadRange AS Name FROM LoadCarryingCapacity WHERE MainType = @MainType ORDER BY LoadRange'),
 ('qryGetResistance', '@MainType,@SubType,@ShearForce,@Height,@Concrete,@Cover,@LoadRange',
  'SELECT * FROM LoadCarryingCapacity WHERE MainType = @MainType AND SubType = @SubType AND ShearForce = @ShearForce AND Height = @Height AND Concrete = @Concrete AND Cover = @Cover AND LoadRange = @LoadRange'),
 ('qryGetElements', '@MainType,@SubType,@M,@V,@Height,@Cover,@Concrete',
  'SELECT * FROM LoadCarryingCapacity WHERE MainType = @MainType AND SubType = @SubType AND M >= @M AND V >= @V AND Height = @Height AND Cover = @Cover AND Concrete = @Concrete ORDER BY M, V'),
 ('qryGetFKElements', NULL, 'SELECT * FROM LoadCarryingCapacity WHERE MainType = ''FK'' ORDER BY Height'),
 ('qryBuildingSiteReinforcement', '@MainType,@LoadRange,@Height',
  'SELECT Variant, maxHeight, Reinforcement, Footnote FROM BuildingSiteReinforcement WHERE MainType = @MainType AND LoadRange = @LoadRange AND maxHeight >= @Height'),
 ('qryCantileverLength', '@Thickness,@ConcreteCover', 'SELECT cv FROM CantileverLength WHERE Thickness = @Thickness AND ConcreteCover = @ConcreteCover');
