-- Data\P.mdb (Portuguese application-engineering bulletin titles) as SQL text for the Jet stand-in (stubs/OleDb).
-- FileName still names the old installation folder; Form1.AebDB_Correction points it at CommonFiles beside the program.
CREATE TABLE AEBulletinTitle_Portugues (
    BulletinNo TEXT PRIMARY KEY,
    BulletinTitle TEXT,
    SectionNo INT,
    SubSectionNo INT,
    FileName TEXT
);
INSERT INTO AEBulletinTitle_Portugues VALUES ('AE4-2001', 'Proteção do compressor contra retorno de líquido', 2, 1, 'C:\Program Files\Default Company Name\PSSAutoUpdateDBSetup\AEBFiles\AE4-2001.pdf');
INSERT INTO AEBulletinTitle_Portugues VALUES ('AE4-1002', 'Aquecedores de cárter: aplicação e instalação', 1, 2, 'C:\Program Files\Default Company Name\PSSAutoUpdateDBSetup\AEBFiles\AE4-1002.pdf');
INSERT INTO AEBulletinTitle_Portugues VALUES ('AE4-2002', 'Limites de temperatura de descarga', 2, 2, 'C:\Program Files\Default Company Name\PSSAutoUpdateDBSetup\AEBFiles\AE4-2002.pdf');
