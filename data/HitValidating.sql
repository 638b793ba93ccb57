-- HitValidating.mdb: value ranges per property, design code and geometry case (016 DBValidatingDataSet, read by ValidatingValuesMDB).
CREATE TABLE tblCase (CaseID INT PRIMARY KEY, [Case] VARCHAR(50) NOT NULL);
CREATE TABLE tblCode (CodeID INT PRIMARY KEY, Code VARCHAR(50) NOT NULL);
CREATE TABLE tblValidating (Nr INT PRIMARY KEY, PropertyName VARCHAR(50) NOT NULL, Code INT NOT NULL REFERENCES tblCode (CodeID),
 [Case] INT NOT NULL REFERENCES tblCase (CaseID), Min DOUBLE NOT NULL, Max DOUBLE NOT NULL);
INSERT INTO tblCase VALUES (1, 'Case1_1'), (2, 'Case1_2'), (3, 'Case1_3'), (4, 'Case2'), (5, 'Case3'), (6, 'Case4'), (7, 'Case5'), (8, 'Case6'), (9, 'Case7');
INSERT INTO tblCode VALUES (1, 'DIN 1045-1 HIT2'), (2, 'SIA 262 HIT2'), (3, 'BS HIT2'), (4, 'BEL HIT2'), (5, 'CZ HIT2'), (6, 'CZ EC2 HIT2'),
 (7, 'EC2 CZ HIT2'), (8, 'SWE HIT2'), (9, 'SWE EC2 HIT2'), (10, 'PL HIT2'), (11, 'NL HIT2'), (12, 'A HIT2'), (13, 'ETA HIT2'), (14, 'US HIT2');
-- Every code and case gets the same ranges (mm, kN/m, kNm/m, kN/m², %, springs in kN/m/m and kNm/rad/m); "US HIT2" starts its elements at 180 mm.
-- 045 checks every partial safety factor under "PSF"; for "NL HIT2" the range starts at its mf default, 0.5 (018 PartialSafetyFactor_NL).
-- The maximum utilisation (%) reaches past 100: a position stored without one loads at 1.01, and the printout notes an allowance from 101 %.
INSERT INTO tblValidating (Nr, PropertyName, Code, [Case], Min, Max)
 SELECT (c.CodeID * 10 + k.CaseID) * 100 + p.column1, p.column2, c.CodeID, k.CaseID,
        CASE WHEN p.column2 = 'hHIT' AND c.Code = 'US HIT2' THEN 180 WHEN p.column2 = 'PSF' AND c.Code = 'NL HIT2' THEN 0.5 ELSE p.column3 END, p.column4
 FROM tblCode c CROSS JOIN tblCase k CROSS JOIN (VALUES
  (1, 'hHIT', 160, 250), (2, 'h', 160, 400), (3, 'v', -250, 250), (4, 'Count', 1, 99), (5, 'HIT-Count', 1, 50),
  (6, 'B', 500, 20000), (7, 'L', 500, 20000), (8, 'Lk', 500, 3000), (9, 'tx', 0, 20000), (10, 'ty', 0, 20000),
  (11, 'bx', 100, 20000), (12, 'BearingLength', 100, 20000), (13, 'MaximumUtilization', 50, 110), (14, 'PSF', 0.9, 2.0), (15, 'SaftyClass', 1, 3),
  (16, 'gk_slab', 0, 30), (17, 'gk_cover', 0, 10), (18, 'gk_Bal', 0, 10), (19, 'qk_slab', 0, 20), (20, 's0', 0, 10),
  (21, 'mk', -50, 50), (22, 'm', -100, 100), (23, 'q', -200, 200),
  (24, 'a_LoadTrain', 0, 5000), (25, 'l_LoadTrain', 0, 10000), (26, 'q_LoadTrain', 0, 200),
  (27, 'x_AddLineLoad', 0, 20000), (28, 'y_AddLineLoad', 0, 20000), (29, 'l_AddLineLoad', 0, 20000), (30, 'q_AddLineLoad', 0, 200),
  (31, 'Lkx', 0, 20000), (32, 'Lky', 0, 20000), (33, 'nom c', 20, 60), (34, 'Cvz', 0, 1000000), (35, 'Cm', 0, 100000),
  (36, 'Nose_h', 0, 1000), (37, 'Nose_t', 0, 1000), (38, 'Nose_b', 0, 1000), (39, 'MueSnow', 0, 5)) p;
