-- The program's own database (SysData.sdf): the project list and the save and backup times in minutes (设置自动保存).
create table sys_project (id int, name nvarchar(255), path nvarchar(255));
create table SystemInfo (savetime int, copytime int, copylujin nvarchar(255));
insert into SystemInfo (savetime, copytime, copylujin) values (10, 30, '');
