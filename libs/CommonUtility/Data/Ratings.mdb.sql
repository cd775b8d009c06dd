-- Ratings database of the suite (CommonUtility.clsCommonUtility.ConnectionStringRatings), as SQL text.
-- The Jet stand-in builds the SQLite file Ratings.mdb from this file.
-- Figures are made for this project: the rating coefficients (AHRI 10-term cubic in Te, Tc in degF;
-- C = capacity Btu/h, W = power W, A = current A, M = mass flow lb/h) are least-squares fits of a simple
-- scroll-compressor model (displacement, volumetric and isentropic efficiency, R-404A-like saturation curve)
-- at return gas 65 F and subcooling 15 F.

CREATE TABLE ProductType (Product_Type_ID TEXT PRIMARY KEY, Product_Type_Description TEXT);
INSERT INTO ProductType VALUES ('Z', 'Scroll');
INSERT INTO ProductType VALUES ('D', 'Semi-hermetic reciprocating');
INSERT INTO ProductType VALUES ('H', 'Hermetic reciprocating');
INSERT INTO ProductType VALUES ('B', 'Screw');
INSERT INTO ProductType VALUES ('S', 'Semi-hermetic scroll');

CREATE TABLE PublicationCode (Pub_code TEXT PRIMARY KEY, Pub_Code_Description TEXT);
INSERT INTO PublicationCode VALUES ('C', 'Current');
INSERT INTO PublicationCode VALUES ('P', 'Preliminary');
INSERT INTO PublicationCode VALUES ('O', 'Obsolete');

CREATE TABLE Application (ApplicationCode TEXT PRIMARY KEY, ApplicationDescription TEXT, ApplicationAbbreviation TEXT, EvapTemp REAL, CondTemp REAL);
INSERT INTO Application VALUES ('MT', 'Medium temperature', 'Medium Temp', 20, 120);
INSERT INTO Application VALUES ('LT', 'Low temperature', 'Low Temp', -25, 105);
INSERT INTO Application VALUES ('HT', 'High temperature', 'High Temp', 45, 130);

CREATE TABLE CompressorList (
    FC_RatingRefNo TEXT NOT NULL, FC_Model TEXT NOT NULL, NominalVoltage TEXT NOT NULL, FC_Refrigerant TEXT NOT NULL,
    FC_Frequency INTEGER NOT NULL, FC_CFH REAL, Unloader INTEGER, FC_ElectricalCode TEXT, FC_PubCode TEXT NOT NULL,
    FC_Application TEXT NOT NULL, RLA1 REAL, HiLRA1 REAL, FC_HighVoltage TEXT, FC_Family TEXT, FC_ProductLine TEXT,
    FC_HP TEXT, Modulated TEXT, FC_MCC TEXT, ZXModel INTEGER, FC_Tandem TEXT, FC_Unloader1 TEXT, FC_Unloader2 TEXT);
INSERT INTO CompressorList VALUES ('RR10101', 'ZQ26M-TFD', '460', '404A', 60, 0, 0, 'TF', 'C', 'MT', 6.4, 46, '460', 'ZQ-M', 'Scroll', '2', 'N', '10.0', 0, 'N', '', '');
INSERT INTO CompressorList VALUES ('RR10102', 'ZQ38M-TFD', '460', '404A', 60, 0, 0, 'TF', 'C', 'MT', 8.9, 63, '460', 'ZQ-M', 'Scroll', '3', 'N', '13.9', 0, 'N', '', '');
INSERT INTO CompressorList VALUES ('RR10201', 'ZQ15L-TFD', '460', '404A', 60, 0, 0, 'TF', 'C', 'LT', 5.1, 40, '460', 'ZQ-L', 'Scroll', '2', 'N', '8.0', 0, 'N', '', '');

CREATE TABLE dbo_Rating (
    RT_RatingRefNo TEXT NOT NULL PRIMARY KEY, RT_Model TEXT, RT_Refrigerant TEXT, RT_Frequency INTEGER, RT_PubCode TEXT,
    RT_ApprVoltageCodes TEXT NOT NULL, RT_TestedVolts REAL, RT_Phase INTEGER NOT NULL, RT_Subcool REAL NOT NULL,
    RT_Superheat REAL NOT NULL, RT_ConstSuperHeat TEXT NOT NULL, RT_ReturnGasTemp REAL, RT_ConstRG TEXT NOT NULL,
    RT_MinCond REAL, RT_MaxCond REAL, RT_MinEvap REAL, RT_MaxEvap REAL, RT_Ambient REAL,
    RT_DemCool TEXT NOT NULL, RT_Booster TEXT NOT NULL, RT_TwoStg TEXT NOT NULL, RT_TwoStgwSC TEXT NOT NULL,
    RT_C0 REAL, RT_C1 REAL, RT_C2 REAL, RT_C3 REAL, RT_C4 REAL, RT_C5 REAL, RT_C6 REAL, RT_C7 REAL, RT_C8 REAL, RT_C9 REAL,
    RT_W0 REAL, RT_W1 REAL, RT_W2 REAL, RT_W3 REAL, RT_W4 REAL, RT_W5 REAL, RT_W6 REAL, RT_W7 REAL, RT_W8 REAL, RT_W9 REAL,
    RT_A0 REAL, RT_A1 REAL, RT_A2 REAL, RT_A3 REAL, RT_A4 REAL, RT_A5 REAL, RT_A6 REAL, RT_A7 REAL, RT_A8 REAL, RT_A9 REAL,
    RT_M0 REAL, RT_M1 REAL, RT_M2 REAL, RT_M3 REAL, RT_M4 REAL, RT_M5 REAL, RT_M6 REAL, RT_M7 REAL, RT_M8 REAL, RT_M9 REAL,
    RT_MidDew TEXT, RT_Accuracy REAL, RT_Template TEXT NOT NULL, RT_Application TEXT NOT NULL, RT_ProdType TEXT NOT NULL,
    RT_PubPerfNo TEXT, RT_RoundingMethod INTEGER NOT NULL, RT_RecordDate TEXT);
INSERT INTO dbo_Rating VALUES ('RR10101', 'ZQ26M-TFD', '404A', 60, 'C', 'TFD,TF5', 460, 3, 15, 20, 'N', 65, 'Y', 70, 140, -10, 45, 95, 'N', 'N', 'N', 'N',
    19940.5, 440.414, -76.8981, 3.51657, -1.72358, -0.240961, 0.0053311, -0.0151818, 0.000403473, 0.000832971, 193.857, -15.2878, 14.5527, -0.281263, 0.297885, -0.00870183, -0.00132086, 0.00172676, 0.000144657, -0.000225148, 0.28292, -0.0223115, 0.0212386, -0.000410484, 0.000434742, -1.26997e-05, -1.92771e-06, 2.52008e-06, 2.11117e-07, -3.28587e-07, 141.098, 3.14919, -0.120926, 0.0274745, 0.0, -0.000753966, 0.000114744, 0.0, 0.0, -5.48136e-06,
    'M', 5, 'MT_404A_Scroll', 'MT', 'Z', '1.0-404A-MT-01', 0, '2026-01-15');
INSERT INTO dbo_Rating VALUES ('RR10102', 'ZQ38M-TFD', '404A', 60, 'C', 'TFD,TF5', 460, 3, 15, 20, 'N', 65, 'Y', 70, 140, -10, 45, 95, 'N', 'N', 'N', 'N',
    29049.6, 641.961, -112.105, 5.12566, -2.51239, -0.354748, 0.00777046, -0.0221285, 0.000594002, 0.00122632, 199.958, -21.6054, 20.562, -0.397778, 0.421161, -0.0121723, -0.00186794, 0.00243956, 0.000210642, -0.000321899, 0.291825, -0.0315316, 0.0300087, -0.000580529, 0.000614655, -1.77646e-05, -2.72613e-06, 3.56036e-06, 3.07416e-07, -4.69789e-07, 205.59, 4.59017, -0.17803, 0.0400461, 0.0, -0.00111001, 0.000167248, 0.0, 0.0, -8.06978e-06,
    'M', 5, 'MT_404A_Scroll', 'MT', 'Z', '1.0-404A-MT-02', 0, '2026-01-15');
INSERT INTO dbo_Rating VALUES ('RR10201', 'ZQ15L-TFD', '404A', 60, 'C', 'TFD,TF5', 460, 3, 15, 20, 'N', 65, 'Y', 70, 140, -40, 10, 95, 'N', 'N', 'N', 'N',
    23861.5, 527.614, -92.1504, 4.2125, -2.06492, -0.294508, 0.00638612, -0.0181862, 0.000493134, 0.00101808, 198.927, -20.1026, 19.1274, -0.37038, 0.392034, -0.0112062, -0.00173919, 0.00226914, 0.000201893, -0.000303039, 0.29032, -0.0293383, 0.0279151, -0.000540543, 0.000572146, -1.63547e-05, -2.53823e-06, 3.31165e-06, 2.94649e-07, -4.42264e-07, 168.904, 3.77241, -0.147798, 0.0329117, 0.0, -0.000921514, 0.000137452, 0.0, 0.0, -6.69944e-06,
    'M', 5, 'LT_404A_Scroll', 'LT', 'Z', '1.0-404A-LT-01', 0, '2026-01-15');

-- SIT (saturated injection temperature) coefficients of vapour-injected ratings: RV_C0..RV_C9, RV_I0..RV_I9.
CREATE TABLE dbo_RatingVapor (
    RV_RatingRefNo TEXT NOT NULL PRIMARY KEY,
    RV_C0 REAL, RV_C1 REAL, RV_C2 REAL, RV_C3 REAL, RV_C4 REAL, RV_C5 REAL, RV_C6 REAL, RV_C7 REAL, RV_C8 REAL, RV_C9 REAL,
    RV_I0 REAL, RV_I1 REAL, RV_I2 REAL, RV_I3 REAL, RV_I4 REAL, RV_I5 REAL, RV_I6 REAL, RV_I7 REAL, RV_I8 REAL, RV_I9 REAL,
    RV_EconBaseRRNo TEXT);

-- Saved query of the catalogue: displacement (CFH) per model, frequency, application and refrigerant.
CREATE VIEW qryCompressors AS
    SELECT FC_CFH AS CFH, FC_Model AS Model, FC_Frequency AS Frequency, FC_Application AS Application, FC_Refrigerant AS RefrigerantName
    FROM CompressorList;
