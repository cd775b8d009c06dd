-- Ratings database of the suite (CommonUtility.clsCommonUtility.ConnectionStringRatings), as SQL text.
-- The Jet stand-in builds the SQLite file Ratings.mdb from this file.
-- Figures are made for this project: the rating coefficients (AHRI 10-term cubic in Te, Tc in degF;
-- C = capacity Btu/h, W = power W, A = current A, M = mass flow lb/h) are least-squares fits of a simple
-- scroll-compressor model (displacement, volumetric and isentropic efficiency, R-404A-like saturation curve)
-- at return gas 65 F and subcooling 15 F; the comments above the discus, vapour-injected and CO2 rows say how
-- theirs were made.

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
INSERT INTO Application VALUES ('LV', 'Low temperature vapour injection', 'Low Temp VI', -25, 105);
INSERT INTO Application VALUES ('TC', 'Transcritical CO2', 'CO2 Trans', 20, 90);

CREATE TABLE CompressorList (
    FC_RatingRefNo TEXT NOT NULL, FC_Model TEXT NOT NULL, NominalVoltage TEXT NOT NULL, FC_Refrigerant TEXT NOT NULL,
    FC_Frequency INTEGER NOT NULL, FC_CFH REAL, Unloader INTEGER, FC_ElectricalCode TEXT, FC_PubCode TEXT NOT NULL,
    FC_Application TEXT NOT NULL, RLA1 REAL, HiLRA1 REAL, FC_HighVoltage TEXT, FC_Family TEXT, FC_ProductLine TEXT,
    FC_HP TEXT, Modulated TEXT, FC_MCC TEXT, ZXModel INTEGER, FC_Tandem TEXT, FC_Unloader1 TEXT, FC_Unloader2 TEXT);
INSERT INTO CompressorList VALUES ('RR10101', 'ZQ26M-TFD', '460', '404A', 60, 0, 0, 'TF', 'C', 'MT', 6.4, 46, '460', 'ZQ-M', 'Scroll', '2', 'N', '10.0', 0, 'N', '', '');
INSERT INTO CompressorList VALUES ('RR10102', 'ZQ38M-TFD', '460', '404A', 60, 0, 0, 'TF', 'C', 'MT', 8.9, 63, '460', 'ZQ-M', 'Scroll', '3', 'N', '13.9', 0, 'N', '', '');
INSERT INTO CompressorList VALUES ('RR10201', 'ZQ15L-TFD', '460', '404A', 60, 0, 0, 'TF', 'C', 'LT', 5.1, 40, '460', 'ZQ-L', 'Scroll', '2', 'N', '8.0', 0, 'N', '', '');
INSERT INTO CompressorList VALUES ('RR20101', 'D3M-0500-TFD', '460', '404A', 60, 1500, 0, 'TF', 'C', 'MT', 18.5, 110, '460', 'D3M', 'Discus', '5', 'N', '26.0', 0, 'N', '', '');
INSERT INTO CompressorList VALUES ('RR30101', 'ZV20L-TFD', '460', '404A', 60, 600, 0, 'TF', 'C', 'LV', 7.2, 52, '460', 'ZV-L', 'Scroll', '3', 'N', '11.2', 0, 'N', '', '');
INSERT INTO CompressorList VALUES ('RR40101', 'ZO25K-TFD', '460', '744', 60, 250, 0, 'TF', 'C', 'TC', 15.8, 95, '460', 'ZO-K', 'Scroll', '5', 'N', '22.1', 0, 'N', '', '');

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
    23991.3, 523.218, -106.625, 4.00393, -2.484, -0.322065, 0.00258883, -0.0218562, 0.000686464, 0.00138354, 197.783, -19.6194, 18.676, -0.360955, 0.382286, -0.0111674, -0.00169511, 0.00221601, 0.000185644, -0.000288939, 0.28865, -0.0286331, 0.0272562, -0.000526788, 0.00055792, -1.6298e-05, -2.47389e-06, 3.2341e-06, 2.70934e-07, -4.21687e-07, 192.05, 4.28639, -0.164594, 0.0373959, 0.0, -0.00102623, 0.000156179, 0.0, 0.0, -7.46074e-06,
    'M', 5, 'MT_404A_Scroll', 'MT', 'Z', '1.0-404A-MT-01', 0, '2026-01-15');
INSERT INTO dbo_Rating VALUES ('RR10102', 'ZQ38M-TFD', '404A', 60, 'C', 'TFD,TF5', 460, 3, 15, 20, 'N', 65, 'Y', 70, 140, -10, 45, 95, 'N', 'N', 'N', 'N',
    34882.2, 761.205, -155.084, 5.82479, -3.6139, -0.473238, 0.00376614, -0.0317957, 0.00100868, 0.00203296, 205.607, -27.7202, 26.3814, -0.510356, 0.540357, -0.0156173, -0.00239661, 0.00313, 0.000270257, -0.000413003, 0.300068, -0.0404556, 0.0385018, -0.000744829, 0.000788614, -2.27923e-05, -3.49768e-06, 4.56802e-06, 3.94421e-07, -6.02748e-07, 279.292, 6.23571, -0.241852, 0.0544023, 0.0, -0.00150793, 0.000227204, 0.0, 0.0, -1.09627e-05,
    'M', 5, 'MT_404A_Scroll', 'MT', 'Z', '1.0-404A-MT-02', 0, '2026-01-15');
INSERT INTO dbo_Rating VALUES ('RR10201', 'ZQ15L-TFD', '404A', 60, 'C', 'TFD,TF5', 460, 3, 15, 20, 'N', 65, 'Y', 70, 140, -40, 10, 95, 'N', 'N', 'N', 'N',
    28759.9, 627.999, -127.912, 4.80521, -2.98153, -0.394365, 0.00310691, -0.0262301, 0.000840569, 0.00169413, 204.977, -26.5283, 25.2414, -0.488771, 0.517347, -0.0147883, -0.00229513, 0.00299446, 0.000266428, -0.000399905, 0.299149, -0.0387162, 0.0368381, -0.000713326, 0.000755032, -2.15824e-05, -3.34957e-06, 4.37021e-06, 3.88833e-07, -5.83632e-07, 230.323, 5.1442, -0.201543, 0.0448796, 0.0, -0.00125661, 0.000187434, 0.0, 0.0, -9.1356e-06,
    'M', 5, 'LT_404A_Scroll', 'LT', 'Z', '1.0-404A-LT-01', 0, '2026-01-15');
-- Semi-hermetic reciprocating (discus), 1500 ft3/h displacement, clearance 5 %, isentropic efficiency 0.68.
INSERT INTO dbo_Rating VALUES ('RR20101', 'D3M-0500-TFD', '404A', 60, 'C', 'TFD,TF5', 460, 3, 15, 20, 'N', 65, 'Y', 70, 140, -10, 45, 95, 'N', 'N', 'N', 'N',
    104633, 2123.26, -479.632, 17.0365, -9.04541, -0.828021, 0.0224534, -0.0813594, 0.00170592, 0.00414236, 2.99513, -122.723, 121.581, -2.15332, 2.40061, -0.236516, -0.0106861, 0.0137801, -0.00129681, -0.000803679, 0.00437289, -0.179175, 0.177508, -0.00314385, 0.00350488, -0.000345313, -1.56017e-05, 2.0119e-05, -1.89334e-06, -1.17337e-06, 1178.5, 24.4438, -1.03658, 0.189895, -0.000951967, -0.00767347, 0.000710625, 7.21099e-06, -2.3967e-05, -1.96622e-05,
    'M', 5, 'MT_404A_Discus', 'MT', 'D', '1.0-404A-MT-03', 0, '2026-01-15');
-- Vapour-injected (economized) low-temperature scroll, 600 ft3/h; rated with the economizer liquid 45 F below condensing.
INSERT INTO dbo_Rating VALUES ('RR30101', 'ZV20L-TFD', '404A', 60, 'C', 'TFD,TF5', 460, 3, 15, 20, 'N', 65, 'Y', 70, 140, -40, 10, 95, 'N', 'N', 'N', 'N',
    47144.8, 956.622, -200.52, 6.63569, -3.6364, -0.331702, 0.0119498, -0.0230668, 0.000559407, 0.00146835, 49.9794, -49.3252, 51.5385, -0.78719, 0.956858, -0.0844787, -0.0031748, 0.0045118, -9.83214e-05, -0.000414589, 0.0729699, -0.0720147, 0.0752462, -0.0011493, 0.00139701, -0.000123339, -4.6352e-06, 6.58722e-06, -1.43549e-07, -6.05299e-07, 470.93, 9.77249, -0.400377, 0.0759315, -0.000207978, -0.0032097, 0.00024929, 3.19753e-06, -1.04114e-05, -7.41873e-06,
    'M', 5, 'LT_404A_VI_Scroll', 'LV', 'Z', '1.0-404A-LV-01', 0, '2026-01-15');
-- R744 (CO2) transcritical scroll, 250 ft3/h; Tc is the gas-cooler outlet temperature, 20 F superheat. W, A and M are
-- cubics in Te (F) and discharge pressure (psia), as 004's CO2 routine reads them: fitted to the Tc cubics at the dew
-- pressure of Tc up to 86 F and above it at the pressures of that routine's imperial table.
INSERT INTO dbo_Rating VALUES ('RR40101', 'ZO25K-TFD', '744', 60, 'C', 'TFD,TF5', 460, 3, 0, 20, 'Y', 40, 'N', 60, 110, -20, 25, 95, 'N', 'N', 'N', 'N',
    63928.4, 676.603, -325.501, -1.09437, -5.0889, -0.0381003, -0.0448719, -0.0316207, 0.00253968, 0.000973283, -14926.6, -151.574, 51.049, -1.48659, 0.228562, -0.036652, -0.00636807, 0.000399436, -5.67876e-05, 9.4256e-06, -21.7929, -0.221298, 0.0745315, -0.00217042, 0.000333701, -5.35119e-05, -9.29738e-06, 5.83176e-07, -8.29101e-08, 1.37614e-08, 741.709, 11.4173, -0.327205, 0.0740004, -0.000325794, 0.000233223, 0.000192913, 3.34035e-08, 6.59528e-08, -6.20126e-08,
    'M', 5, 'TC_744_Scroll', 'TC', 'Z', '1.0-744-TC-01', 0, '2026-01-15');

-- SIT (saturated injection temperature) coefficients of vapour-injected ratings: RV_C0..RV_C9, RV_I0..RV_I9.
CREATE TABLE dbo_RatingVapor (
    RV_RatingRefNo TEXT NOT NULL PRIMARY KEY,
    RV_C0 REAL, RV_C1 REAL, RV_C2 REAL, RV_C3 REAL, RV_C4 REAL, RV_C5 REAL, RV_C6 REAL, RV_C7 REAL, RV_C8 REAL, RV_C9 REAL,
    RV_I0 REAL, RV_I1 REAL, RV_I2 REAL, RV_I3 REAL, RV_I4 REAL, RV_I5 REAL, RV_I6 REAL, RV_I7 REAL, RV_I8 REAL, RV_I9 REAL,
    RV_EconBaseRRNo TEXT);
-- SIT in degC as a cubic in Te, Tc (degC): the saturation temperature at the geometric mean of the suction and
-- discharge pressures, 2 K lower. RV_I (not read by the engine) stay NULL, which the readers take as -1.
INSERT INTO dbo_RatingVapor VALUES ('RR30101', -1.99728, 0.499737, 0.49955, -0.000916745, 0.00184855, -0.000892559, 1.9422e-06, -1.16703e-06, -1.86458e-06, 1.24402e-06,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);

-- Saved query of the catalogue: displacement (CFH) per model, frequency, application and refrigerant.
CREATE VIEW qryCompressors AS
    SELECT FC_CFH AS CFH, FC_Model AS Model, FC_Frequency AS Frequency, FC_Application AS Application, FC_Refrigerant AS RefrigerantName
    FROM CompressorList;
