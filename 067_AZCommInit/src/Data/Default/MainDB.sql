-- The installation project database template (MainDB.sdf, a SQLite file for the SQL Server Compact stand-in) that
-- 067 CommShared copies beside a model as <model>.sdf and upgrades (049 ProjDBVersionUpdate) against itself: a project
-- database at version 1.0.0.1, its version and its stored files (the project document is kept there). The upgrade
-- steps after 1.0.0.1 make the other tables; it copies no rule rows, as no file gives them.
create table Proj_DataBase (Version nvarchar(20));
create table Proj_FileStorage (ID INTEGER PRIMARY KEY AUTOINCREMENT, FileName nvarchar(200), FileByte image, FileType nvarchar(20), FileVersion nvarchar(20));
insert into Proj_DataBase (Version) values ('1.0.0.1');
