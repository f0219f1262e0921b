-- The program's database in its plainest form: the tables and columns its SQL names, and the rows
-- its jobs need to exist (control panel row 3, file location row 3, the company, one user whose
-- code is "demo" and name (the password the login checks) "pass" and who opens the main window, xtz = -1).
CREATE TABLE emp_EMP_NE (code varchar(15), name varchar(25), xtz integer, role varchar(50));
CREATE TABLE no_Company_NE (CFCNoS integer);
CREATE TABLE ControlPanel (CPId integer primary key, ParentFolder varchar(260), BackupPassword varchar(50));
CREATE TABLE Filelocation (ID integer primary key, Val varchar(260), ISVALID integer);
CREATE TABLE CompanyDetails (ADMIN integer);
CREATE TABLE tblIMS_BoxTypes (id integer primary key, prefix varchar(100), CompanyId integer);
INSERT INTO emp_EMP_NE (code, name, xtz, role) VALUES ('demo', 'pass', -1, NULL);
INSERT INTO no_Company_NE (CFCNoS) VALUES (1);
INSERT INTO ControlPanel (CPId, BackupPassword) VALUES (3, '');
INSERT INTO Filelocation (ID, ISVALID) VALUES (3, 0);
