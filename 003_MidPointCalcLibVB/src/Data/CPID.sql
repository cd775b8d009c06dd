-- CPID: the compressor catalogue's rating table read by clsTACLogic.MOB_CalculateCurrentDraw, as SQL text for the
-- SQL Server stand-in. Figures made for this project: current draw in A as a 10-term polynomial in Te and Tc (F),
-- RT_A0 + RT_A1*Te + RT_A2*Tc + RT_A3*Te^2 + RT_A4*Te*Tc + RT_A5*Tc^2 + RT_A6*Te^3 + RT_A7*Tc*Te^2 + RT_A8*Te*Tc^2 + RT_A9*Tc^3.

CREATE TABLE Rating (RT_Model TEXT, RT_Refrigerant TEXT, RT_Application TEXT, RT_TestedVolts TEXT, RT_Frequency TEXT, RT_Phase TEXT,
  RT_A0 REAL, RT_A1 REAL, RT_A2 REAL, RT_A3 REAL, RT_A4 REAL, RT_A5 REAL, RT_A6 REAL, RT_A7 REAL, RT_A8 REAL, RT_A9 REAL);
INSERT INTO Rating VALUES ('ZO34K3E-TFD','744','LT','460','60','3',4.6904,0.017056,0.05148,0,0.0001872,0,0,0,0,0);
INSERT INTO Rating VALUES ('ZO104KCE-TFD','744','LT','460','60','3',14.2516,0.051824,0.15642,0,0.0005688,0,0,0,0,0);
INSERT INTO Rating VALUES ('LT-SCR-404A-DX','404A','LT','230','60','3',1.48225,0.00539,0.24255,0,0.000882,0,0,0,0,0);
INSERT INTO Rating VALUES ('MT-SCR-404A-DX','404A','MT','230','60','3',0.2852,0.00124,0.25668,0,0.001116,0,0,0,0,0);
