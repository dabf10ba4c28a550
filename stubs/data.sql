-- Data for the SQL Server stand-in: builds the account set's database ZT001 and ufSystem as
-- SQLite files. Each module's row that frmGongJu lists is one that its un-enable clears; PU is
-- not enabled. ua_account_sub holds account set 001's enabled modules, and one of account set 002.
ATTACH DATABASE 'ZT001.db' AS zt;
DROP TABLE IF EXISTS zt.accinformation;
CREATE TABLE zt.accinformation (cSysID TEXT, cID TEXT, cName TEXT, cValue TEXT);
INSERT INTO zt.accinformation VALUES
    ('GL', '01', 'dGLStartDate', '2024-01-01'),
    ('GL', '02', 'iGLPeriods', '12'),
    ('WA', '05', 'dWAStartDate', '2024-02-01'),
    ('FA', '03', 'dStartDate', '2024-03-01'),
    ('FA', '05', 'iStartYear', '2024'),
    ('FA', '06', 'iStartMonth', '3'),
    ('PU', '122', 'dPUStartDate', NULL),
    ('SA', '143', 'dSAStartDate', '2024-01-15'),
    ('IA', '07', 'dIAStartDate', '2024-04-01');
ATTACH DATABASE 'ufSystem.db' AS uf;
DROP TABLE IF EXISTS uf.ua_account_sub;
CREATE TABLE uf.ua_account_sub (cAcc_Id TEXT, cSub_Id TEXT);
INSERT INTO uf.ua_account_sub VALUES
    ('001', 'GL'), ('001', 'WA'), ('001', 'FA'), ('001', 'SA'), ('001', 'IA'), ('002', 'GL');
