-- HIT - ETA (HIT2).mdb: coefficients of the psi polynomials (014 PsiValuesService through qryPSIValues).
-- Part P1..P4, Quart Q1..Q4, Height in cm, InsulatingWidthName as EInsulatingWidth names it.
CREATE TABLE SavedQueries (Name VARCHAR(64) PRIMARY KEY, Parameters VARCHAR(255), Sql TEXT NOT NULL);
CREATE TABLE TAB_PSI_VALUES (ID INTEGER PRIMARY KEY, Part VARCHAR(2) NOT NULL, Quart VARCHAR(2) NOT NULL, Height DOUBLE NOT NULL,
 InsulatingWidthName VARCHAR(50) NOT NULL, PsiValue DOUBLE NOT NULL);
-- The same coefficients for heights 16..25 cm, scaled a little with height, for both insulating widths.
INSERT INTO TAB_PSI_VALUES (Part, Quart, Height, InsulatingWidthName, PsiValue)
 SELECT q.column1, q.column2, h.column1, w.column1, ROUND(q.column3 * (1 + (h.column1 - 16) * 0.01) * w.column2, 6)
 FROM (VALUES ('P1', 'Q4', 0.95),
              ('P2', 'Q1', -2.10), ('P2', 'Q2', 0.31), ('P2', 'Q3', -1.20), ('P2', 'Q4', -0.45),
              ('P3', 'Q2', -0.27), ('P3', 'Q3', 0.98), ('P3', 'Q4', 0.52),
              ('P4', 'Q1', 1.40), ('P4', 'Q2', -0.11), ('P4', 'Q3', 0.36), ('P4', 'Q4', 0.061)) q
 CROSS JOIN (VALUES (16), (18), (20), (22), (25)) h
 CROSS JOIN (VALUES ('HP', 1.0), ('SP', 0.93)) w;
INSERT INTO SavedQueries VALUES ('qryPSIValues', '@Part,@Quart,@Height,@InsulatingWidthName',
 'SELECT PsiValue FROM TAB_PSI_VALUES WHERE Part = @Part AND Quart = @Quart AND Height = @Height AND InsulatingWidthName = @InsulatingWidthName');
