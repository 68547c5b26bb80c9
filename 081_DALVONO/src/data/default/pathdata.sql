-- The list of recent projects (pathdata.sdf), copied beside the program on the first start (FormBegin).
create table sys_project (id int, name nvarchar(255), path nvarchar(255));
