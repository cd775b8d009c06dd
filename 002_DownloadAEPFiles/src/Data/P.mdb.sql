-- Data\P.mdb (Portuguese application-engineering bulletin titles) as SQL text for the Jet stand-in (stubs/OleDb).
-- FileName still names the old installation folder; Form1.AebDB_Correction points it at CommonFiles beside the program.
CREATE TABLE AEBulletinTitle_Portugues (
    BulletinNo TEXT PRIMARY KEY,
    BulletinTitle TEXT,
    SectionNo INT,
    SubSectionNo INT,
    FileName TEXT
);
INSERT INTO AEBulletinTitle_Portugues VALUES ('AE4-1301', 'Proteção do compressor contra retorno de líquido', 4, 1, 'C:\Program Files\Default Company Name\PSSAutoUpdateDBSetup\AEBFiles\AE4-1301.pdf');
INSERT INTO AEBulletinTitle_Portugues VALUES ('AE4-1322', 'Aquecedores de cárter: aplicação e instalação', 4, 2, 'C:\Program Files\Default Company Name\PSSAutoUpdateDBSetup\AEBFiles\AE4-1322.pdf');
INSERT INTO AEBulletinTitle_Portugues VALUES ('AE8-1410', 'Limites de temperatura de descarga', 8, 1, 'C:\Program Files\Default Company Name\PSSAutoUpdateDBSetup\AEBFiles\AE8-1410.pdf');
