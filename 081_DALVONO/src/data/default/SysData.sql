-- The program's own database (SysData.sdf): the project list and the save and backup times in minutes (设置自动保存).
create table sys_project (id int, name nvarchar(255), path nvarchar(255));
create table SystemInfo (savetime int, copytime int, copylujin nvarchar(255));
insert into SystemInfo (savetime, copytime, copylujin) values (10, 30, '');
-- the index types, indexes and their calculation items (报表 → 指标汇总, 指标设置: 079 ChaKanForm, ZBForm); no
-- index data is in the tree, so they start empty
create table pub_zb_type (id int, type nvarchar(255), orderid int);
create table pub_zb_pro_type (id int, pid int);
create table pub_zb_name (id int, pid int, name nvarchar(255), min_value nvarchar(255), max_value nvarchar(255), orderid int);
create table pub_zb_countitem (id int, pid int, zb_pid int, countitem nvarchar(255), gjname nvarchar(255), order_id int);
