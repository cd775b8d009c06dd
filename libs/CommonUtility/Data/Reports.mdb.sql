-- Reports database of the suite (CommonUtility.clsCommonUtility.ConnectionStringReports), as SQL text.
-- The Jet stand-in builds the SQLite file Reports.mdb from this file. The rating-table jobs of 001
-- (PerformanceData.CreateTables*) empty and rewrite SampleRate1, SampleRate1_Notes, RatingTempTable and the
-- model's CompressorHeader row; NonValrerixRating holds the user-defined ("non-Valrerix") compressors.
-- Figures made for this project.

-- Notes of the rating table last built: one row, all text.
CREATE TABLE SampleRate1_Notes (
    ModelNo TEXT, SuperHeatOrRG TEXT, Subcooling TEXT, AmbTemp TEXT, Freq TEXT, RRNo TEXT, PubPerfNo TEXT,
    DefaultUnitsText TEXT, EnvRestNotesText TEXT, RatingTableHeaderText1 TEXT, RatingTableHeaderText2 TEXT,
    MiscHeaderLabelBox TEXT, MiscHeaderLabel2 TEXT, XaxisNote TEXT, YaxisNote TEXT, Line1 TEXT, Line2 TEXT,
    LoadedText TEXT, VoltageText TEXT, NomPerfText TEXT, Status TEXT);

-- One row per rating point of the table last built; pressures as text "(nnn)".
CREATE TABLE SampleRate1 (
    TableEnvTe REAL, TableEnvTc REAL, Capacity TEXT, Power TEXT, [Current] TEXT, Mdot TEXT, EER TEXT, iseneff TEXT,
    EnvRestrict TEXT, TableEnvPs TEXT, TableEnvPc TEXT);

-- Six rows per rating point (Capacity, Power, Current, Mass Flow, EER, Isentropic Efficiency), inserted by position.
CREATE TABLE RatingTempTable (
    Model TEXT, Te TEXT, Tc TEXT, SeqNo INTEGER, Quantity TEXT, Code TEXT, QuantityValue TEXT, Ps TEXT, Pc TEXT,
    EnvRestrict TEXT);

-- Report header per model; ModelID is the autonumber key read back by model.
CREATE TABLE CompressorHeader (
    ModelID INTEGER PRIMARY KEY AUTOINCREMENT, Model TEXT, ReturnGas TEXT, Subcooling TEXT, AmbiantAirOver TEXT,
    Refrigerant TEXT, AttributeScroll TEXT, Application TEXT, Attribute1 TEXT, Frequency TEXT, Type TEXT);

-- Performance pages of a model's report (cleared with the model's header).
CREATE TABLE PerformanceHeader (HeaderID INTEGER PRIMARY KEY AUTOINCREMENT, ModelID INTEGER, Title TEXT);
CREATE TABLE PerformanceDetail (DetailID INTEGER PRIMARY KEY AUTOINCREMENT, HeaderID INTEGER, Te REAL, Tc REAL, Quantity TEXT, QuantityValue TEXT);

-- User-defined compressors: coefficients as in dbo_Rating (10-term cubic in Te, Tc degF; C Btu/h, W watts,
-- A amps, M lb/h), fitted to a simple R-404A compressor model at return gas 65 F and subcooling 15 F.
CREATE TABLE NonValrerixRating (
    rt_Model TEXT NOT NULL PRIMARY KEY,
    RT_C0 REAL, RT_C1 REAL, RT_C2 REAL, RT_C3 REAL, RT_C4 REAL, RT_C5 REAL, RT_C6 REAL, RT_C7 REAL, RT_C8 REAL, RT_C9 REAL,
    RT_W0 REAL, RT_W1 REAL, RT_W2 REAL, RT_W3 REAL, RT_W4 REAL, RT_W5 REAL, RT_W6 REAL, RT_W7 REAL, RT_W8 REAL, RT_W9 REAL,
    RT_A0 REAL, RT_A1 REAL, RT_A2 REAL, RT_A3 REAL, RT_A4 REAL, RT_A5 REAL, RT_A6 REAL, RT_A7 REAL, RT_A8 REAL, RT_A9 REAL,
    RT_M0 REAL, RT_M1 REAL, RT_M2 REAL, RT_M3 REAL, RT_M4 REAL, RT_M5 REAL, RT_M6 REAL, RT_M7 REAL, RT_M8 REAL, RT_M9 REAL,
    rt_RatingRefNo TEXT, rt_ConstSuperHeat TEXT NOT NULL, rt_ConstRG TEXT NOT NULL, rt_Subcool REAL NOT NULL,
    rt_SuperHeat REAL NOT NULL, RT_ReturnGasTemp REAL, rt_ApprVoltageCodes TEXT NOT NULL, RT_RoundingMethod INTEGER NOT NULL,
    rt_Refrigerant TEXT NOT NULL, rt_Frequency INTEGER NOT NULL, rt_PubCode TEXT NOT NULL, rt_Booster TEXT, rt_DemCool TEXT,
    rt_TwoStg TEXT, rt_TwoStgwSC TEXT NOT NULL, rt_Ambient REAL, rt_Phase TEXT, rt_PubPerfNo TEXT NOT NULL,
    rt_TestedVolts REAL, rt_ProdType TEXT NOT NULL);
-- Medium-temperature unit, 1000 ft3/h displacement.
INSERT INTO NonValrerixRating VALUES ('UC-MT30-TFD',
    69755.6, 1415.5, -319.755, 11.3576, -6.03027, -0.552014, 0.014969, -0.0542396, 0.00113728, 0.00276157, 1.99676, -81.8151, 81.0539, -1.43555, 1.6004, -0.157677, -0.00712405, 0.00918676, -0.000864541, -0.000535786, 0.00291526, -0.11945, 0.118339, -0.0020959, 0.00233659, -0.000230209, -1.04011e-05, 1.34127e-05, -1.26223e-06, -7.82247e-07, 785.665, 16.2958, -0.691053, 0.126597, -0.000634645, -0.00511565, 0.00047375, 4.80733e-06, -1.5978e-05, -1.31081e-05,
    'UR0001', 'N', 'Y', 15, 20, 65, 'TFD', 0, 'R-404A', 60, 'C', 'N', 'N', 'N', 'N', 95, 'Three', '1.0-USER-01', 460, 'Z');
-- Low-temperature unit, 450 ft3/h displacement.
INSERT INTO NonValrerixRating VALUES ('UC-LT15-TFD',
    31544.1, 638.309, -147.147, 4.36172, -2.72562, -0.222778, 0.00694309, -0.017326, 0.000503888, 0.00116135, 34.1771, -33.7297, 35.2432, -0.538299, 0.654322, -0.0577685, -0.002171, 0.00308527, -6.72345e-05, -0.000283505, 0.0498986, -0.0492454, 0.0514551, -0.000785917, 0.00095531, -8.43421e-05, -3.16966e-06, 4.5045e-06, -9.81624e-08, -4.13918e-07, 353.198, 7.32937, -0.300283, 0.0569486, -0.000155984, -0.00240727, 0.000186968, 2.39815e-06, -7.80858e-06, -5.56404e-06,
    'UR0002', 'N', 'Y', 15, 20, 65, 'TFD', 0, 'R-404A', 60, 'C', 'N', 'N', 'N', 'N', 95, 'Three', '1.0-USER-02', 460, 'Z');
