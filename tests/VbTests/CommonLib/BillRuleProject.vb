Imports System.Data.SqlServerCe
Imports System.IO
Imports System.Reflection

''' <summary>
''' What the bill-rule and template windows of 010 CommonLib open on, made by the tests: a civil (土建) project
''' database (a .sdf, served by the SQL Server Compact stand-in over SQLite) with the bill library, the component
''' types and their calculation items (none of it is in the tree; the tables take the columns in the order the windows'
''' inserts give them), and the tests' own configuration files written over the ones the add-in ships beside
''' CommonLib.dll (with no entries), which Dispose puts back.
''' </summary>
Public NotInheritable Class BillRuleProject
    Implements IDisposable

    Public ReadOnly Folder As String
    Public ReadOnly File As String
    ''' <summary>The project database as the commands hand it to the windows (logged in, one open transaction).</summary>
    Public ReadOnly Db As SqlDB.DbClass

    Public Shared ReadOnly Tables As String() = {
        "create table pub_fb_tj (id int, name nvarchar(200), orderid int)",
        "create table pub_qdk_tj (pid int, qd_id int, is_cs int, zy_no nvarchar(10), zy_na nvarchar(50), fb_no nvarchar(10), fb_na nvarchar(50), qd_no nvarchar(100), qd_na nvarchar(200), dw nvarchar(10), qd_sx nvarchar(50), orderid int)",
        "create table pub_dek_tj (fx_no nvarchar(50), chapter_no int, chapter nvarchar(50), sector_no int, sector nvarchar(50), item_no int, item nvarchar(500), item_id int, de_id nvarchar(100), de_no nvarchar(100), de_na nvarchar(200), de_dw nvarchar(50), de_sx nvarchar(100), orderid int)",
        "create table sys_qd_xmtz2_tj (fx_no nvarchar(100), tz_id int, tz_na nvarchar(200), tz_nr nvarchar(1000), orderid int, islook int, isCheck int)",
        "create table sys_zdy_template_detail (pid int, classid int, id int, parent_id nvarchar(50), qd_no nvarchar(200), qd_name nvarchar(500), qd_dw nvarchar(100), countitem nvarchar(100), property nvarchar(100), addstr nvarchar(200), calcrule nvarchar(100), express nvarchar(100))",
        "create table sys_zdy_template_detail_add (pid int, id int, name nvarchar(50), value nvarchar(50))",
        "create table pub_calc_template (id int, pid int, name nvarchar(500), ruleValue ntext, orderid int)",
        "create table sys_calc_template (id int, pid int, name nvarchar(500), ruleValue ntext, orderid int)",
        "create table sys_qdml (id int, pid int, mc nvarchar(50), pidstr nvarchar(30))",
        "create table sys_qdk (qd_id int, zy_no nvarchar(10), zy_na nvarchar(50), fb_no nvarchar(10), fb_na nvarchar(50), qd_no nvarchar(50), qd_na nvarchar(50), dw nvarchar(50), qd_sx nvarchar(50), IsLock int)",
        "create table sys_qd_xmtz (fx_no nvarchar(50), tz_bm int, tz_na nvarchar(100), nr_bm int, tz_nr nvarchar(1000), tz_id int)",
        "create table sys_deml (id int, pid int, mc nvarchar(50), pidstr nvarchar(100))",
        "create table sys_dek (chapter_no int, chapter nvarchar(50), sector_no int, sector nvarchar(50), item_no int, item nvarchar(50), item_id int, de_id nvarchar(20), de_no nvarchar(50), de_na nvarchar(100), de_dw nvarchar(50), de_sx nvarchar(100), isLock int)",
        "create table pub_qd_rule (qd_no nvarchar(50), ruleValue nvarchar(500))",
        "create table pub_cpt_type (id int, cpttype nvarchar(50))",
        "create table pub_cpt_class (pid int, id int, typename nvarchar(50))",
        "create table pub_cpt_item (pid int, id int, name nvarchar(50), descript nvarchar(50), graphytype int, orderid int)",
        "create table ins_cpt_item (pid int, id int, pub_id int)",
        "create table pub_cpt_count (pid int, id int, name nvarchar(100), dw nvarchar(20))",
        "create table pub_cpt_count_proper (pid int, unit nvarchar(100), keyword nvarchar(100))",
        "create table pub_cpt_addparam (pid int, id int, name nvarchar(50), value nvarchar(50))",
        "create table CustomlRuleData (SystemName nvarchar(50), ComponentName nvarchar(50), AddedProperty nvarchar(2000), AllAddProperty nvarchar(2000))"}

    ''' <summary>
    ''' The library: chapter 混凝土及钢筋混凝土工程 (0105) with 现浇混凝土柱 (010502: 矩形柱 in m3, two features) and
    ''' 现浇混凝土板 (010505: 有梁板, whose unit is m3 or m2); the component type 混凝土 with 矩形柱 (体积 in m3, 模板面积 in m2 with
    ''' the additional size 超高 3.6) and 有梁板 (体积); one quota chapter with C1-1.
    ''' </summary>
    Public Shared ReadOnly Library As String() = {
        "insert into sys_qdml values (1, 0, '混凝土及钢筋混凝土工程', '0105')",
        "insert into sys_qdml values (2, 1, '现浇混凝土柱', '010502')",
        "insert into sys_qdml values (3, 1, '现浇混凝土板', '010505')",
        "insert into sys_qdk values (501, '', '', '', '', '010502001', '矩形柱', 'm3', '010502', 0)",
        "insert into sys_qdk values (502, '', '', '', '', '010505001', '有梁板', 'm3|m2', '010505', 0)",
        "insert into sys_qd_xmtz values ('010502001', 1, '混凝土种类', 1, '商品混凝土', 1)",
        "insert into sys_qd_xmtz values ('010502001', 2, '混凝土强度等级', 2, 'C25,C30', 2)",
        "insert into pub_qd_rule values ('010502001', '按设计图示尺寸以体积计算')",
        "insert into sys_deml values (1, 0, '混凝土', 'C1')",
        "insert into sys_dek values (0, '', 0, '', 0, '', 0, '7001', 'C1-1', '现浇矩形柱', 'm3', 'C1', 0)",
        "insert into pub_cpt_type values (1, '混凝土')",
        "insert into pub_cpt_class values (1, 11, '矩形柱')",
        "insert into pub_cpt_class values (1, 12, '有梁板')",
        "insert into pub_cpt_count values (11, 101, '体积', 'm3')",
        "insert into pub_cpt_count values (11, 102, '模板面积', 'm2')",
        "insert into pub_cpt_count values (12, 103, '体积', 'm3')",
        "insert into pub_cpt_addparam values (102, 1, '超高', '3.6')",
        "insert into pub_cpt_count_proper values (101, 'm3', '')",
        "insert into pub_cpt_count_proper values (102, 'm2', '')",
        "insert into pub_cpt_count_proper values (103, 'm3', '')"}

    ''' <param name="ownConfig">False: the windows read the configuration the add-in ships</param>
    Public Sub New(Optional ownConfig As Boolean = True)
        If ownConfig Then WriteConfig()
        Folder = Path.Combine(Path.GetTempPath(), "billrule-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        File = Path.Combine(Folder, "Project.sdf")
        Using engine As New SqlCeEngine("Data Source=" & File)
            engine.CreateDatabase()
        End Using
        Execute(Tables)
        Execute(Library)
        Db = New SqlDB.DbClass()
        Db.DbLogin(File, "")
    End Sub

    ''' <summary>Runs statements on the database through a connection of its own.</summary>
    Public Sub Execute(ParamArray statements As String())
        Using cn As New SqlCeConnection("Data Source=" & File)
            cn.Open()
            For Each statement In statements
                Using cmd As New SqlCeCommand(statement, cn)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    ''' <summary>The rows of a query, read through a connection of its own.</summary>
    Public Function Query(sql As String) As DataTable
        Using cn As New SqlCeConnection("Data Source=" & File)
            cn.Open()
            Dim table As New DataTable()
            Using adapter As New SqlCeDataAdapter(sql, cn)
                adapter.Fill(table)
            End Using
            Return table
        End Using
    End Function

    Public Shared ReadOnly Property ConfigFolder As String
        Get
            Return Path.Combine(Path.GetDirectoryName(GetType(CommonLib.ApplyBillRuleFrm).Assembly.Location), "PropertyConfig")
        End Get
    End Property

    ''' <summary>The shipped files that WriteConfig wrote over, to be put back.</summary>
    Private Shared ReadOnly Shipped As New Dictionary(Of String, Byte())

    ''' <summary>
    ''' The configuration the windows read beside CommonLib.dll (plain): the component types, the
    ''' features per type, where each library bill belongs (分部 and 清单 kind), the bill kinds, the keywords that
    ''' match a bill to a component type, and the calculation item that a unit and name pick.
    ''' </summary>
    Public Shared Sub WriteConfig()
        Dim files As New Dictionary(Of String, XElement) From {
            {"ComponentType.xml", <root><Type Name="混凝土"/></root>},
            {"土建工程特征.xml", <root IsShowUserProperty="0"><Type Name="矩形柱"><Property Name="截面尺寸"/></Type></root>},
            {"qdkFbfx.xml", <root><qd qd_no="010502001" fb="混凝土及钢筋混凝土工程" cs="0" jz="0"/></root>},
            {"家装分部分项名称.xml", <Root><Item Id="0" Value="分部分项" isjz="0"/><Item Id="1" Value="措施项目" isjz="0"/></Root>},
            {"BillKeyName.xml", <root><param name="混凝土"><param name="矩形柱" tag="矩形柱"/><param name="有梁板" tag="有梁;板"/></param></root>},
            {"匹配计算项目.xml", <root><item name="矩形柱" tag="柱" unit="m3" calcItem="体积"/></root>}}
        For Each kv In files
            Dim target As String = Path.Combine(ConfigFolder, kv.Key)
            If Not Shipped.ContainsKey(target) Then Shipped.Add(target, IO.File.ReadAllBytes(target))
            kv.Value.Save(target)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Db.Dispose()
        For Each kv In Shipped
            IO.File.WriteAllBytes(kv.Key, kv.Value)
        Next
        Shipped.Clear()
        Try
            Directory.Delete(Folder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class

''' <summary>Clicks on grid cells as a user would (the DevExpress stand-in's grid sits on a DataGridView).</summary>
Public Module GridClicks
    Public Sub ClickCell(view As DevExpress.XtraGrid.Views.Grid.GridView, rowHandle As Integer, column As DevExpress.XtraGrid.Columns.GridColumn)
        view.FocusedRowHandle = rowHandle
        Dim surface As DataGridView = CType(view.GetType().GetProperty("Surface", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(view), DataGridView)
        Dim index As Integer = surface.Columns.Cast(Of DataGridViewColumn)().First(Function(c) c.Tag Is column).Index
        Dim args As New DataGridViewCellMouseEventArgs(index, rowHandle, 2, 2, New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0))
        GetType(DataGridView).GetMethod("OnCellMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(surface, New Object() {args})
    End Sub
End Module
