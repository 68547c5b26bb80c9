Imports System.Data.SqlServerCe
Imports System.IO

''' <summary>
''' A small calculated project for the report jobs of 079 report: a project database (SQL Server Compact through its
''' stand-in) with the bill (清单) and quota (定额) libraries, one framed column class with its bill item and quota
''' item, and the calculation results of two columns on floors 1 and 2-3; the program's system database holds the
''' index types. The program hands them on as 081 does: Func gets the project (Func.Init), the report library gets
''' both (DllAddClass).
''' </summary>
Public NotInheritable Class ReportProject
    Implements IDisposable

    Public ReadOnly Folder As String
    Public ReadOnly Project As SqlDB.DbClass
    Public ReadOnly SystemDb As SqlDB.DbClass

    Private Shared ReadOnly ProjectTables As String() = {
        "create table prj_project (name nvarchar(100), designunit nvarchar(100), createunit nvarchar(100), writeunit nvarchar(100), writer nvarchar(50), mode int, area float)",
        "create table prj_floor (floornum nvarchar(20))",
        "create table Prj_TQD_CPTType (type nvarchar(50), class nvarchar(50), countitem nvarchar(50))",
        "create table prj_cpt_TQD (type nvarchar(50), layerfrom int, layerto int, value nvarchar(20))",
        "create table pub_fb (id int, name nvarchar(100), orderid int)",
        "create table pub_qdk (pid int, is_cs int, qd_no nvarchar(20), qd_na nvarchar(100), dw nvarchar(10), orderid int)",
        "create table pub_dek (fx_no nvarchar(20), de_no nvarchar(20), de_na nvarchar(100), de_dw nvarchar(10), orderid int)",
        "create table sys_qd_xmtz2 (fx_no nvarchar(20), tz_na nvarchar(50), tz_nr nvarchar(100), islook bit, orderid int)",
        "create table pub_cpt_type (id int, cpttype nvarchar(50))",
        "create table pub_cpt_class (pid int, id int, typename nvarchar(50))",
        "create table pub_cpt_item (pid int, id int, name nvarchar(50), descript nvarchar(50), orderid int)",
        "create table pub_cpt_item_detail (id int, pid int, parent_id int, qd_no nvarchar(20), qd_name nvarchar(100), qd_dw nvarchar(10), countitem nvarchar(50), property nvarchar(10))",
        "create table ins_compute_result (pid int, floorfrom int, floorto int, papername nvarchar(50), cptclass nvarchar(50), fno int, fid int, name nvarchar(50), position nvarchar(50), formula nvarchar(200), result float, pfid int, orderid int, remark nvarchar(200), TQD nvarchar(20))",
        "create table pub_cpt_gj (id int, name nvarchar(50))",
        "create table pub_cpt_formula (id int, pid int, qd_no nvarchar(20), result nvarchar(20), formula nvarchar(200), property nvarchar(10), parent_id int, parent_qd_no nvarchar(20))"}

    Public Sub New()
        Folder = Path.Combine(Path.GetTempPath(), "report-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        Project = Open(Path.Combine(Folder, "MainDB.sdf"))
        SystemDb = Open(Path.Combine(Folder, "SysDB.sdf"))
        For Each statement In ProjectTables
            Exec(Project, statement)
        Next
        Exec(Project, "insert into prj_project values ('办公楼', '设计院', '建设单位', '造价所', '张三', 0, 100)")
        Exec(Project, "insert into prj_floor values ('1')")
        Exec(Project, "insert into prj_floor values ('2~3')")
        ' the libraries: a bill item with one quota under the concrete section, a measure bill item under the measures
        Exec(Project, "insert into pub_fb values (1, '混凝土及钢筋混凝土工程', 1)")
        Exec(Project, "insert into pub_fb values (2, '措施项目', 2)")
        Exec(Project, "insert into pub_qdk values (1, 0, '010502001', '矩形柱', 'm3', 1)")
        Exec(Project, "insert into pub_qdk values (2, 1, '011702002', '矩形柱模板', 'm2', 2)")
        Exec(Project, "insert into pub_dek values ('010502001', '10-1', '现浇混凝土矩形柱', 'm3', 1)")
        Exec(Project, "insert into pub_dek values ('011702002', '17-1', '矩形柱模板', 'm2', 2)")
        Exec(Project, "insert into sys_qd_xmtz2 values ('010502001', '混凝土强度等级', 'C30', 1, 1)")
        ' the component class 框架柱 (type 柱) and its calculation items: the bill item 11, its quota 12, the measure 13 and
        ' its quota 14
        Exec(Project, "insert into pub_cpt_type values (1, '柱')")
        Exec(Project, "insert into pub_cpt_class values (1, 1, '框架柱')")
        Exec(Project, "insert into pub_cpt_class values (1, 2, '构造柱')")
        Exec(Project, "insert into pub_cpt_item values (1, 30, 'KZ1', '框架柱', 1)")
        Exec(Project, "insert into pub_cpt_item_detail values (11, 30, 0, '010502001', '矩形柱', 'm3', '体积', '清单')")
        Exec(Project, "insert into pub_cpt_item_detail values (12, 30, 11, '10-1', '现浇混凝土矩形柱', 'm3', '体积', '定额')")
        Exec(Project, "insert into pub_cpt_item_detail values (13, 30, 0, '011702002', '矩形柱模板', 'm2', '模板面积', '清单')")
        Exec(Project, "insert into pub_cpt_item_detail values (14, 30, 13, '17-1', '矩形柱模板', 'm2', '模板面积', '定额')")
        ' KZ1 at A/1 on floor 1 (0.5 x 0.5 x 3) and at B/1 on floors 2 to 3 (0.5 x 0.6 x 3 on each floor)
        Result(11, 1, 1, 101, "A/1", "0.5*0.5*3", 0.75)
        Result(12, 1, 1, 101, "A/1", "0.5*0.5*3", 0.75)
        Result(13, 1, 1, 101, "A/1", "(0.5+0.5)*2*3", 6)
        Result(14, 1, 1, 101, "A/1", "(0.5+0.5)*2*3", 6)
        Result(11, 2, 3, 102, "B/1", "0.5*0.6*3", 0.9)
        Result(12, 2, 3, 102, "B/1", "0.5*0.6*3", 0.9)
        ' the index types of the system database (指标汇总)
        Exec(SystemDb, "create table pub_zb_type (id int, type nvarchar(50), orderid int)")
        Exec(SystemDb, "create table pub_zb_pro_type (id int, pid int)")
        Exec(SystemDb, "insert into pub_zb_type values (1, '住宅', 1)")
        Exec(SystemDb, "insert into pub_zb_type values (2, '办公', 2)")
        Exec(SystemDb, "create table pub_zb_name (id int, pid int, name nvarchar(50), min_value nvarchar(20), max_value nvarchar(20))")
        Exec(SystemDb, "create table pub_zb_countitem (zb_pid int, pid int, countitem nvarchar(50), gjname nvarchar(50))")
        ' 办公: concrete of the framed columns per m2 of floor area (0.3 to 0.5), and their formwork (0.01 to 0.1)
        Exec(SystemDb, "insert into pub_zb_name values (21, 2, '柱混凝土含量', '0.3', '0.5')")
        Exec(SystemDb, "insert into pub_zb_name values (22, 2, '柱模板含量', '0.01', '0.1')")
        Exec(SystemDb, "insert into pub_zb_countitem values (21, 2, '体积', '框架柱')")
        Exec(SystemDb, "insert into pub_zb_countitem values (22, 2, '模板面积', '框架柱')")
        ' 住宅 counts the same concrete under another name
        Exec(SystemDb, "insert into pub_zb_name values (11, 1, '住宅柱混凝土', '0.01', '0.05')")
        Exec(SystemDb, "insert into pub_zb_countitem values (11, 1, '体积', '框架柱')")
        Call New Func.Init().Init(Project, Folder)
    End Sub

    Private Sub Result(pid As Integer, floorfrom As Integer, floorto As Integer, fid As Integer, position As String, formula As String, value As Double)
        Exec(Project, "insert into ins_compute_result values (?, ?, ?, '', '框架柱', 1, ?, 'KZ1', ?, ?, ?, 0, 1, '', '')",
             pid, floorfrom, floorto, fid, position, formula, value)
    End Sub

    Private Shared Function Open(file As String) As SqlDB.DbClass
        Using engine As New SqlCeEngine("Data Source=" & file)
            engine.CreateDatabase()
        End Using
        Dim db As New SqlDB.DbClass()
        db.DbLogin(file, "")
        Return db
    End Function

    Public Shared Sub Exec(db As SqlDB.DbClass, sql As String, ParamArray values() As Object)
        db.SqlParameters.Clear()
        For Each v In values
            db.SqlParameters.Add(v)
        Next
        If Not db.ExecSQLPara(sql, True, "") Then Throw New InvalidOperationException(sql)
    End Sub

    Public Shared Function Rows(db As SqlDB.DbClass, sql As String) As DataRowCollection
        Dim ds As DataSet = Nothing
        db.SqlParameters.Clear()
        If Not db.QueryInterfacePara(sql, ds, "") Then Throw New InvalidOperationException(sql)
        Return ds.Tables(0).Rows
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        report.ReportModule.g_db = Nothing
        report.ReportModule.db = Nothing
        Project.Dispose()
        SystemDb.Dispose()
        Try
            Directory.Delete(Folder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
