Imports System.Data.SqlServerCe
Imports System.IO
Imports System.Reflection
Imports NUnit.Framework
Imports RebarEngine

''' <summary>
''' The rebar settings as the pages of 026 RebarUseControl keep them: each page shows the defaults of its settings
''' file under the system folder (GjConfig) with the project's changed values over them, and writes an edit to the
''' project database. The test makes the project database (SQL Server Compact through its stand-in), hands it on as
''' the add-in does (SqlDbOperating.InitClass), makes the system folder and starts the engine on them (InitRebarEngine).
''' </summary>
<TestFixture>
Public Class RebarSettingsTests
    Private _folder As String
    Private _db As SqlDB.DbClass

    Private Shared ReadOnly Tables As String() = {
        "create table prj_project (code nvarchar(10))",
        "create table ins_cpt_item_rebar_bhchd (ID int, name nvarchar(200), caption nvarchar(100), value nvarchar(100))",
        "create table ins_cpt_item_rebar_wghd (name nvarchar(200), caption nvarchar(100), value nvarchar(100))",
        "create table ins_cpt_item_rebar_wghd1 (ID int, name nvarchar(200), caption nvarchar(100), value nvarchar(100))",
        "create table ins_cpt_item_rebar_lab (id int, name nvarchar(100), caption nvarchar(100), value nvarchar(100))",
        "create table gj_calcPrecision (id nvarchar(10), name nvarchar(100), value nvarchar(100))",
        "create table pub_cpt_GridSetting (className nvarchar(50), defaultName nvarchar(200), canName nvarchar(200))",
        "create table tbl_category_sort_rules (Id nvarchar(50), 名称 nvarchar(50), [Key] nvarchar(200))",
        "create table ins_cpt_item_rebar_dcjtcd (id int, name nvarchar(200), caption nvarchar(100), value nvarchar(100))",
        "create table ins_cpt_item_rebar_proportion (id int, name nvarchar(50), value nvarchar(50), classify int)"}

    ''' <summary>The document of the open project, as the host part makes it (027 CalculateDocument); no model is open.</summary>
    Friend Class ProjectDocument
        Inherits CalculateDocumentBase
        Public Sub New(info As ProjectFileInfo)
            MyBase.New(info)
        End Sub
        Protected Overrides Function OnCreateCalBase(id As Integer, isFunction As Boolean) As Calculate.CalBase
            Return Nothing
        End Function
        Public Overrides Function CreateCalBaseType(obj As Integer, Optional levelId As Integer = -1) As Calculate.CalBaseType
            Return Nothing
        End Function
        Protected Overrides Function OnCreateCalBeam(griderObj As Integer, Optional isTs As Boolean = False) As Calculate.CalBeam
            Return Nothing
        End Function
        Protected Overrides Function OnCreateCptCalBase(Cbase As Calculate.CalBase, className As String) As CptCalBase
            Return Nothing
        End Function
        Protected Overrides Function GetCalLevelManager() As CalLevelManager
            Return New CalLevelManager
        End Function
        Public Overrides Function GetLimbObjByEle(ele As Calculate.CalBase) As CadLib.GraphicsBlock
            Return Nothing
        End Function
        Public Overrides Function GetIssPro(symbol As Calculate.CalBase, pubid As Integer, className As String) As Boolean
            Return False
        End Function
    End Class

    <SetUp>
    Public Sub CreateProject()
        _folder = Path.Combine(Path.GetTempPath(), "rebarset-" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(Path.Combine(_folder, "GjConfig"))
        Dim file As String = Path.Combine(_folder, "MainDB.sdf")
        Using engine As New SqlCeEngine("Data Source=" & file)
            engine.CreateDatabase()
        End Using
        _db = New SqlDB.DbClass()
        _db.DbLogin(file, "")
        For Each statement As String In Tables
            Assert.That(_db.ExecSQLPara(statement, True, ""), [Is].True, statement)
        Next
        Exec("insert into pub_cpt_GridSetting values(?,?,?)", "框架梁", "框架柱,剪力墙", "KL")
        Exec("insert into tbl_category_sort_rules values(?,?,?)", "柱", "框架柱", "kz")
        Call New SqlDbOperating.InitClass().Init(_db)
        InitRebarEngine(New ProjectDocument(ProjectFileInfo.Create(_folder, Path.Combine(_folder, "工程1.rvt"))))
    End Sub

    <TearDown>
    Public Sub RemoveProject()
        SqlDbOperating.SqlPublicModule.g_db = Nothing
        _db.Dispose()
        Directory.Delete(_folder, True)
    End Sub

    Private Sub Exec(sql As String, ParamArray values As Object())
        _db.SqlParameters.Clear()
        For Each v In values
            _db.SqlParameters.Add(v)
        Next
        Assert.That(_db.ExecSQLPara(sql, True, ""), [Is].True, sql)
    End Sub

    Private Function Rows(sql As String) As DataRowCollection
        Dim ds As DataSet = Nothing
        _db.SqlParameters.Clear()
        Assert.That(_db.QueryInterfacePara(sql, ds, ""), [Is].True, sql)
        Return ds.Tables(0).Rows
    End Function

    Private Sub WriteConfig(name As String, xml As String)
        File.WriteAllText(Path.Combine(_folder, "GjConfig", name), xml)
    End Sub

    ''' <summary>A designer control of a page (the pages keep them Friend).</summary>
    Private Shared Function Part(Of T)(page As Object, name As String) As T
        Return CType(page.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(page), T)
    End Function

    ''' <summary>
    ''' 保护层厚度: the cover page shows the file's defaults by environment class with the project's changed value over
    ''' them; an edit rewrites the project's table, and "restore defaults" empties it.
    ''' </summary>
    <Test>
    Public Sub ACoverThicknessEditIsKeptByTheProjectAndRestoredToTheFilesDefault()
        WriteConfig("保护层厚度.xml",
            "<root Describe=""保护层厚度\n单位mm""><criterion>" &
            "<Params Caption=""一""><Node typeCaption=""柱(砼强度)""><Param Name=""HBCZ1"" default=""20""/><Param Name=""HBCZ2"" default=""25""/></Node></Params>" &
            "<Params Caption=""二a""><Node typeCaption=""柱(砼强度)""><Param Name=""HBCZ1"" default=""25""/><Param Name=""HBCZ2"" default=""30""/></Node></Params>" &
            "</criterion></root>")
        Exec("insert into ins_cpt_item_rebar_bhchd values(?,?,?,?)", 1, "一_柱(砼强度)_HBCZ2", "", "30")

        Using page As New RebarUseControl.BHCSettingForm, boxes As New MessageBoxWatcher
            page.Init()
            Dim table As DataTable = CType(Part(Of DevExpress.XtraGrid.GridControl)(page, "GridControl1").DataSource, DataTable)
            Assert.That(table.Rows.Cast(Of DataRow).Select(Function(r) r("hjlb").ToString), [Is].EqualTo({"一类", "二a类"}))
            Assert.That({table.Rows(0)("柱(砼强度)_HBCZ1"), table.Rows(0)("柱(砼强度)_HBCZ2"), table.Rows(1)("柱(砼强度)_HBCZ2")}, [Is].EqualTo({"20", "30", "30"}))
            Assert.That(Part(Of Label)(page, "Label1").Text, [Is].EqualTo("保护层厚度" & vbCrLf & "单位mm"))

            Part(Of DevExpress.XtraGrid.Views.BandedGrid.BandedGridView)(page, "BandedGridView1").SetRowCellValue(1, "柱(砼强度)_HBCZ1", "35")
            Dim saved = Rows("select name, value from ins_cpt_item_rebar_bhchd").Cast(Of DataRow).ToDictionary(Function(r) r("name").ToString, Function(r) r("value").ToString)
            Assert.That(saved("二a_柱(砼强度)_HBCZ1"), [Is].EqualTo("35"))
            Assert.That(saved("一_柱(砼强度)_HBCZ2"), [Is].EqualTo("30"), "the whole table is written again")

            Part(Of Button)(page, "BtnDefault").PerformClick()
            Assert.That(Rows("select * from ins_cpt_item_rebar_bhchd").Count, [Is].EqualTo(0))
            table = CType(Part(Of DevExpress.XtraGrid.GridControl)(page, "GridControl1").DataSource, DataTable)
            Assert.That({table.Rows(0)("柱(砼强度)_HBCZ2"), table.Rows(1)("柱(砼强度)_HBCZ1")}, [Is].EqualTo({"25", "25"}))
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
    End Sub

    ''' <summary>
    ''' 弯钩增加值: the hook page opens on the table the project chose (prj_project.code); the stirrup-angle table shows the
    ''' file's hook lengths, and an edit is kept by the project and read back over the default on the next load.
    ''' </summary>
    <Test>
    Public Sub BAHookLengthByStirrupAngleIsKeptByTheProjectAndShownOnTheNextLoad()
        WriteConfig("弯钩增加值表二.xml",
            "<root Describe=""箍筋弯钩""><criterion>" &
            "<Node caption=""135°""><Param caption=""抗震"" default=""10d""/><Param caption=""非抗震"" default=""5d""/><Param caption=""受扭"" default=""10d""/></Node>" &
            "<Node caption=""90°""><Param caption=""抗震"" default=""PZD"" type=""list"" list=""PZD,10d""/><Param caption=""非抗震"" default=""5d""/><Param caption=""受扭"" default=""10d""/></Node>" &
            "</criterion></root>")
        Exec("insert into prj_project values(?)", "2")

        Using page As New RebarUseControl.HookSettingForm, boxes As New MessageBoxWatcher
            page.init()
            Assert.That(Part(Of RadioButton)(page, "RadioButton2").Checked, [Is].True, "the project's choice: table two")
            Dim grid As DevExpress.XtraGrid.Views.Grid.GridView = Part(Of DevExpress.XtraGrid.Views.Grid.GridView)(page, "GridView1")
            Dim table As DataTable = CType(Part(Of DevExpress.XtraGrid.GridControl)(page, "GridControl2").DataSource, DataTable)
            Assert.That(table.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)), [Is].EqualTo({"135°|10d|5d|10d", "90°|PZD|5d|10d"}))

            grid.SetRowCellValue(0, "非抗震", "75")
            Assert.That(Rows("select * from ins_cpt_item_rebar_wghd").Count, [Is].EqualTo(6), "the whole table is written")

            page.init()
            table = CType(Part(Of DevExpress.XtraGrid.GridControl)(page, "GridControl2").DataSource, DataTable)
            Assert.That(table.Rows(0)("非抗震"), [Is].EqualTo("75"))
            Assert.That(table.Rows(1)("抗震"), [Is].EqualTo("PZD"))
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
    End Sub

    ''' <summary>
    ''' 基本锚固长度 lab: the anchorage page writes the file's table into the project on its first load, then shows and
    ''' keeps the project's values.
    ''' </summary>
    <Test>
    Public Sub CAnchorageTableIsTakenIntoTheProjectOnFirstLoadAndEditedThere()
        WriteConfig("基本锚固长度lab表格.xml",
            "<root Describe=""受拉钢筋基本锚固长度""><criterion>" &
            "<Params Name=""HPB300"" Classify=""1""><Param Caption=""C20"" default=""39""/><Param Caption=""C25"" default=""34""/></Params>" &
            "<Params Name=""HRB400"" Classify=""3""><Param Caption=""C20"" default=""-""/><Param Caption=""C25"" default=""40""/></Params>" &
            "</criterion></root>")

        Using page As New RebarUseControl.AnchorSettingForm, boxes As New MessageBoxWatcher
            Part(Of RadioButton)(page, "rabLab").Checked = True
            Assert.That(Rows("select * from ins_cpt_item_rebar_lab").Count, [Is].EqualTo(4))
            Dim table As DataTable = CType(Part(Of DevExpress.XtraGrid.GridControl)(page, "GridControlLab").DataSource, DataTable)
            Assert.That(table.Rows.Cast(Of DataRow).Select(Function(r) r("钢筋种类") & ":" & r("C20") & "," & r("C25")), [Is].EqualTo({"HPB300:39,34", "HRB400:-,40"}))

            Part(Of DevExpress.XtraGrid.Views.BandedGrid.BandedGridView)(page, "BandedGridLab").SetRowCellValue(1, "C25", "41")
            Exec("update ins_cpt_item_rebar_lab set value=? where name=? and caption=?", "36", "1", "C20")
            page.loadLab()
            table = CType(Part(Of DevExpress.XtraGrid.GridControl)(page, "GridControlLab").DataSource, DataTable)
            Assert.That(table.Rows.Cast(Of DataRow).Select(Function(r) r("钢筋种类") & ":" & r("C20") & "," & r("C25")), [Is].EqualTo({"HPB300:36,34", "HRB400:-,41"}))
            Assert.That(Rows("select * from ins_cpt_item_rebar_lab").Count, [Is].EqualTo(4), "the defaults are taken in once")
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
    End Sub

    ''' <summary>
    ''' 计算精度: the accuracy page shows each member class's settings from the file with the project's value over the
    ''' default; an edit is stored under the class's number.
    ''' </summary>
    <Test>
    Public Sub DCalculationAccuracyOfAMemberClassIsShownAndStoredUnderItsClass()
        WriteConfig("计算精度.xml",
            "<root><criterion>" &
            "<Params Caption=""柱""><Param Name=""ZGJGS"" Caption=""箍筋根数"" default=""向上取整+1"" Describe=""柱箍筋根数""/></Params>" &
            "<Params Caption=""框架梁""><Param Name=""LGJGS"" Caption=""箍筋根数"" default=""向上取整+1""/></Params>" &
            "</criterion></root>")
        Exec("insert into gj_calcPrecision(id,name,value) values(?,?,?)", "3", "LGJGS", "四舍五入+1")

        ' the settings window shows the page inside its panel
        Using window As New Form, page As New RebarUseControl.CalcPrecisionSet With {.TopLevel = False}, boxes As New MessageBoxWatcher
            window.Controls.Add(page)
            window.Show()
            page.Show()
            Dim table As DataTable = CType(Part(Of DevExpress.XtraGrid.GridControl)(page, "GridControl1").DataSource, DataTable)
            Assert.That(table.Rows.Cast(Of DataRow).Select(Function(r) r("name") & "=" & r("value")), [Is].EqualTo({"箍筋根数=向上取整+1"}))

            Part(Of RadioButton)(page, "FrameBeamRadioBtn").Checked = True
            table = CType(Part(Of DevExpress.XtraGrid.GridControl)(page, "GridControl1").DataSource, DataTable)
            Assert.That(table.Rows.Cast(Of DataRow).Select(Function(r) r("value") & "/" & r("defalueValue")), [Is].EqualTo({"四舍五入+1/向上取整+1"}))

            Part(Of RadioButton)(page, "PoleRadioBtn").Checked = True
            Part(Of DevExpress.XtraGrid.Views.Grid.GridView)(page, "GridView1").SetRowCellValue(0, "value", "向下取整+1")
            Assert.That(Rows("select id, name, value from gj_calcPrecision order by name").Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)),
                        [Is].EqualTo({"3|LGJGS|四舍五入+1", "1|ZGJGS|向下取整+1"}))
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
    End Sub

    ''' <summary>
    ''' 报表导出项: the Excel export of the rebar report offers the items of ProductConfig.xml; an area selection
    ''' leaves out the groups that don't serve it, and OK hands on the checked items.
    ''' </summary>
    <Test>
    Public Sub EReportExportOffersTheConfiguredItemsAndHandsOnTheCheckedOnes()
        Directory.CreateDirectory(Path.Combine(_folder, "config"))
        File.WriteAllText(Path.Combine(_folder, "config", "ProductConfig.xml"),
            "<root><diameter name=""钢筋汇总表""><parameter name=""钢筋级别直径汇总表""/><parameter name=""构件汇总表"" check=""false""/></diameter>" &
            "<diameter name=""钢筋明细表"" AreaSelect=""false""><parameter name=""构件钢筋明细表""/></diameter></root>")

        Using frm As New RebarPort.PortExcelFrm, boxes As New MessageBoxWatcher
            frm.Init(True, False)
            frm.Show()
            Dim tree As DevExpress.XtraTreeList.TreeList = Part(Of DevExpress.XtraTreeList.TreeList)(frm, "TreeList_ReportItem")
            Assert.That(tree.Nodes.Count, [Is].EqualTo(1), "the detail group serves no area selection")
            Assert.That(tree.Nodes(0).Nodes.Cast(Of DevExpress.XtraTreeList.Nodes.TreeListNode).Select(Function(n) n.GetValue(0) & "=" & n.Checked), [Is].EqualTo({"钢筋级别直径汇总表=True", "构件汇总表=False"}))
            Part(Of Button)(frm, "Button_Ok").PerformClick()
            Assert.That(frm.DialogResult, [Is].EqualTo(DialogResult.OK))
            Assert.That(frm.listNode.Select(Function(n) n.GetValue(0).ToString), [Is].EqualTo({"钢筋级别直径汇总表"}))
        End Using
    End Sub

    ''' <summary>
    ''' Starting the engine loads what the beam and member rules rest on: each member type's supporting types and
    ''' names (pub_cpt_GridSetting) and the category rules (tbl_category_sort_rules).
    ''' </summary>
    <Test>
    Public Sub FStartingTheEngineLoadsTheBeamSupportsAndCategoryRules()
        Assert.That(RebarDbUtility.SupportCol("框架梁"), [Is].EqualTo("框架柱,剪力墙"))
        Assert.That(RebarDbUtility.CanNameCol("框架梁"), [Is].EqualTo("KL"))
        Assert.That(RebarDbUtility.SupportCol.Contains("板"), [Is].False)
        Assert.That(CType(RebarDbUtility.m_TypeRuleCol(1), String()), [Is].EqualTo({"柱", "框架柱", "KZ"}))
    End Sub

    ''' <summary>
    ''' The cover page takes a whole number of millimetres from 1 to 1000; anything else is refused with a message and the
    ''' cell keeps its value, so nothing is written.
    ''' </summary>
    <Test>
    Public Sub GCoverThicknessTakesWholeMillimetresFrom1To1000Only()
        WriteConfig("保护层厚度.xml",
            "<root><criterion><Params Caption=""一""><Node typeCaption=""柱(砼强度)""><Param Name=""HBCZ1"" default=""20""/></Node></Params></criterion></root>")
        Using page As New RebarUseControl.BHCSettingForm, boxes As New MessageBoxWatcher
            page.Init()
            Dim view = Part(Of DevExpress.XtraGrid.Views.BandedGrid.BandedGridView)(page, "BandedGridView1")
            For Each refused In {"2.5", "0", "1001", "二十", ""}
                view.SetRowCellValue(0, "柱(砼强度)_HBCZ1", refused)
                Assert.That(view.GetRowCellValue(0, "柱(砼强度)_HBCZ1"), [Is].EqualTo("20"), refused)
            Next
            Assert.That(boxes.Texts, [Is].EqualTo({"请输入[1,1000]之间的整数！", "请输入[1,1000]之间的整数！", "请输入[1,1000]之间的整数！", "请输入[1,1000]之间的整数！", "输入的值应不为空值！"}))
            view.SetRowCellValue(0, "柱(砼强度)_HBCZ1", "1000")
            Assert.That(Rows("select value from ins_cpt_item_rebar_bhchd where name='一_柱(砼强度)_HBCZ1'")(0)(0), [Is].EqualTo("1000"))
        End Using
    End Sub

    ''' <summary>
    ''' The hook lengths by bar grade (table one) take a whole number, a multiple of d and, where the hook is seismic,
    ''' PZD, each at most once and joined by +; a refused value puts the cell back to the project's value or the file's
    ''' default, and choosing table one is kept by the project.
    ''' </summary>
    <Test>
    Public Sub HHookLengthByGradeTakesEachKindOfTermOnceAndPzdOnlyWhereSeismic()
        WriteConfig("弯钩增加值表一.xml",
            "<root Describe=""表一""><criterion><Node caption=""HPB300"">" &
            "<Param gjtype=""抗震"" CD=""箍筋90°"" default=""10d""/><Param gjtype=""抗震"" CD=""箍筋135°"" default=""10d+PZD""/>" &
            "<Param gjtype=""抗震"" CD=""箍筋180°"" default=""10d""/><Param gjtype=""抗震"" CD=""直筋180°"" default=""3d""/>" &
            "<Param gjtype=""非抗震"" CD=""箍筋90°"" default=""5d""/></Node></criterion></root>")
        Exec("insert into prj_project values(?)", "2")
        Using page As New RebarUseControl.HookSettingForm, boxes As New MessageBoxWatcher
            page.init()
            Part(Of RadioButton)(page, "RadioButton1").Checked = True
            Assert.That(Rows("select code from prj_project")(0)(0), [Is].EqualTo("1"))
            Dim view = Part(Of DevExpress.XtraGrid.Views.BandedGrid.BandedGridView)(page, "BandedGridView1")

            view.SetRowCellValue(0, "抗震箍筋90°", "1.5*D+pzd+50")
            Assert.That(view.GetRowCellValue(0, "抗震箍筋90°"), [Is].EqualTo("1.5*d+PZD+50"))
            view.SetRowCellValue(0, "抗震箍筋135°", "100+20")
            Assert.That(view.GetRowCellValue(0, "抗震箍筋135°"), [Is].EqualTo("10d+PZD"), "two whole numbers")
            view.SetRowCellValue(0, "非抗震箍筋90°", "5d+PZD")
            Assert.That(view.GetRowCellValue(0, "非抗震箍筋90°"), [Is].EqualTo("5d"), "no PZD where not seismic")
            view.SetRowCellValue(0, "抗震箍筋90°", "d+d")
            Assert.That(view.GetRowCellValue(0, "抗震箍筋90°"), [Is].EqualTo("1.5*d+PZD+50"), "back to the project's value")
            Assert.That(boxes.Texts.Count, [Is].EqualTo(3))
            Assert.That(Rows("select name, caption, value from ins_cpt_item_rebar_wghd1").Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)),
                        [Is].EqualTo({"HPB300|抗震箍筋90°|1.5*d+PZD+50"}))
        End Using
    End Sub

    ''' <summary>
    ''' An anchorage length is a number from 0 to 5000 (a multiple of d); "-" (no value) stands only where the file has
    ''' none either.
    ''' </summary>
    <Test>
    Public Sub IAnchorageLengthIsANumberUpTo5000AndADashOnlyWhereTheFileHasNone()
        WriteConfig("基本锚固长度lab表格.xml",
            "<root><criterion><Params Name=""HPB300"" Classify=""1""><Param Caption=""C20"" default=""39""/></Params>" &
            "<Params Name=""HRB500"" Classify=""4""><Param Caption=""C20"" default=""-""/></Params></criterion></root>")
        Using page As New RebarUseControl.AnchorSettingForm, boxes As New MessageBoxWatcher
            Part(Of RadioButton)(page, "rabLab").Checked = True
            Dim view = Part(Of DevExpress.XtraGrid.Views.BandedGrid.BandedGridView)(page, "BandedGridLab")
            For Each refused In {"-", "5001", "39d"}
                view.SetRowCellValue(0, "C20", refused)
                Assert.That(view.GetRowCellValue(0, "C20"), [Is].EqualTo("39"), refused)
            Next
            Assert.That(boxes.Texts.Distinct(), [Is].EqualTo({"请输入[0,5000]范围内的数字。"}))
            view.SetRowCellValue(1, "C20", "60")
            view.SetRowCellValue(1, "C20", "-")
            view.SetRowCellValue(0, "C20", "(40)")
            Assert.That(Rows("select name, value from ins_cpt_item_rebar_lab order by name").Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)),
                        [Is].EqualTo({"1|(40)", "4|-"}))
            Assert.That(boxes.Texts.Count, [Is].EqualTo(3))
        End Using
    End Sub

    ''' <summary>
    ''' 梁支座设置: the beam-support page lists each member type's supports (chosen, and the others the settings file
    ''' allows); moving a support over is kept by the project, and "restore" takes the shipped database's list again.
    ''' </summary>
    <Test>
    Public Sub JBeamSupportsAreChosenFromTheFilesListAndRestoredFromTheShippedDatabase()
        Dim shipped As String = Path.Combine(_folder, "Data", "Default", "MainDB.cxt")
        Directory.CreateDirectory(Path.GetDirectoryName(shipped))
        Using engine As New SqlCeEngine("Data Source=" & shipped)
            engine.CreateDatabase()
        End Using
        Dim db As New SqlDB.DbClass()
        db.DbLogin(shipped, "")
        Assert.That(db.ExecSQLPara("create table pub_cpt_GridSetting (className nvarchar(50), defaultName nvarchar(200), canName nvarchar(200))", True, ""), [Is].True)
        Assert.That(db.ExecSQLPara("insert into pub_cpt_GridSetting values('框架梁','框架柱','KL')", True, ""), [Is].True)
        db.Dispose()
        WriteConfig("梁支座设置.XML", "<root Describe=""梁的支座""><checks><check 构件类型=""框架梁"" 默认支座=""框架柱、剪力墙、框架梁。""/></checks></root>")

        Using window As New Form, page As New RebarUseControl.BeamSupportSettingForm, boxes As New MessageBoxWatcher
            window.Controls.Add(page)
            window.Show()
            Dim members = Part(Of DevExpress.XtraGrid.Views.Grid.GridView)(page, "gvGridSetting")
            Assert.That(members.GetRowCellValue(0, "defaultName"), [Is].EqualTo("框架柱；剪力墙"))
            members.FocusedRowHandle = -1
            members.FocusedRowHandle = 0
            Dim chosen = CType(Part(Of DevExpress.XtraGrid.GridControl)(page, "gcFormula").DataSource, DataTable)
            Dim others = CType(Part(Of DevExpress.XtraGrid.GridControl)(page, "GridControl2").DataSource, DataTable)
            Assert.That(chosen.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString), [Is].EqualTo({"框架柱", "剪力墙"}))
            Assert.That(others.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString), [Is].EqualTo({"框架梁"}))

            Part(Of DevExpress.XtraGrid.Views.Grid.GridView)(page, "GvDefalutformula").FocusedRowHandle = 0
            Part(Of Button)(page, "btnAdd").PerformClick()
            Assert.That(Rows("select defaultName from pub_cpt_GridSetting")(0)(0), [Is].EqualTo("框架柱,剪力墙,框架梁"))

            Part(Of Button)(page, "Button1").PerformClick()
            Assert.That(Rows("select defaultName from pub_cpt_GridSetting")(0)(0), [Is].EqualTo("框架柱"))
            Assert.That(Part(Of Label)(page, "Label1").Text, [Is].EqualTo("梁的支座"))
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
    End Sub
    ''' <summary>
    ''' 定尺长度: the cut-length page shows the file's diameter ranges with the project's common cut length (钢筋参数 dccd)
    ''' until the project keeps its own; a range is checked against the diameters of its own group of the rebar standard
    ''' (冷轧带肋: group 2), an edit rewrites the project's table, and the next load shows the kept values.
    ''' </summary>
    <Test>
    Public Sub KCutLengthsAreCheckedByTheirGroupsDiametersAndKeptByTheProject()
        Dim groups As String() = {"HPB235,HPB300", "HRB335,HRB335E,HRBF335,HRBF335E", "HRB400,HRB400E,HRBF400,HRBF400E,RRB400,HRB500,HRB500E,HRBF500,HRBF500E", "冷轧带肋钢筋", "冷轧扭钢筋"}
        Dim row = Function(caption As String) "<Params>" & String.Concat(groups.Select(Function(g) "<Param Name=""" & g & """ Caption=""" & caption & """ default=""6~10"" CD=""8000""/>")) & "</Params>"
        WriteConfig("定尺长度.xml", "<root Describe=""定尺长度""><criterion>" & row("直螺纹") & row("绑扎") & "</criterion></root>")
        WriteConfig("钢筋参数.xml", "<root><Param Name=""dccd"" Caption=""定尺长度"" default=""9000""/></root>")
        WriteConfig("钢筋比重.xml", "<root><Params Classify=""1""><Param Name=""6"" default=""0.222""/><Param Name=""32"" default=""6.31""/><Param Name=""10"" default=""0.617""/></Params>" &
            "<Params Classify=""2""><Param Name=""4"" default=""0.099""/><Param Name=""12"" default=""0.888""/></Params></root>")

        Using host As New Form, boxes As New MessageBoxWatcher
            Dim page As New RebarUseControl.CutLengthsForm
            host.Controls.Add(page)
            host.Show()
            Dim view = Part(Of DevExpress.XtraGrid.Views.BandedGrid.BandedGridView)(page, "BandedGridView1")
            Dim table As DataTable = CType(Part(Of DevExpress.XtraGrid.GridControl)(page, "GridControl1").DataSource, DataTable)
            Assert.That(table.Rows.Cast(Of DataRow).Select(Function(r) r("钢筋类型").ToString), [Is].EqualTo({"直螺纹", "绑扎"}))
            Assert.That({table.Rows(1)("冷轧扭钢筋直径范围"), table.Rows(1)("冷轧扭钢筋长度")}, [Is].EqualTo({"6~10", "9000"}), "the project's common cut length")

            view.SetRowCellValue(1, "HPB235,HPB300直径范围", "4~10")
            Assert.That(table.Rows(1)("HPB235,HPB300直径范围"), [Is].EqualTo("6~10"), "ordinary bars begin at 6")
            Assert.That(boxes.Texts, [Is].EqualTo({"直径不不能小于6！"}))
            view.SetRowCellValue(0, "冷轧带肋钢筋直径范围", "4~12")
            Assert.That(boxes.Texts.Count, [Is].EqualTo(1), "cold-rolled ribbed bars by their own diameters")
            Dim saved = Rows("select name, caption, value from ins_cpt_item_rebar_dcjtcd order by id").Cast(Of DataRow).ToList()
            Assert.That(saved.Count, [Is].EqualTo(10))
            Assert.That({saved(3)("name"), saved(3)("caption"), saved(3)("value")}, [Is].EqualTo({"冷轧带肋钢筋_直螺纹", "4~12", "9000"}))
        End Using

        Using host As New Form
            Dim page As New RebarUseControl.CutLengthsForm
            host.Controls.Add(page)
            host.Show()
            Dim table As DataTable = CType(Part(Of DevExpress.XtraGrid.GridControl)(page, "GridControl1").DataSource, DataTable)
            Assert.That({table.Rows(0)("冷轧带肋钢筋直径范围"), table.Rows(1)("冷轧带肋钢筋直径范围")}, [Is].EqualTo({"4~12", "6~10"}))
        End Using
    End Sub

    ''' <summary>
    ''' A grade that has no hook length in a column of table one: a refused value there leaves the cell empty, as the file
    ''' gives it no default, and nothing is kept.
    ''' </summary>
    <Test>
    Public Sub LARefusedHookLengthWhereTheGradeHasNoDefaultLeavesTheCellEmpty()
        WriteConfig("弯钩增加值表一.xml",
            "<root><criterion><Node caption=""HPB300""><Param gjtype=""抗震"" CD=""箍筋90°"" default=""10d""/></Node>" &
            "<Node caption=""HRB400""><Param gjtype=""非抗震"" CD=""箍筋90°"" default=""5d""/></Node></criterion></root>")
        Using page As New RebarUseControl.HookSettingForm, boxes As New MessageBoxWatcher
            page.init()
            Dim view = Part(Of DevExpress.XtraGrid.Views.BandedGrid.BandedGridView)(page, "BandedGridView1")
            view.FocusedRowHandle = 1
            view.SetRowCellValue(1, "抗震箍筋90°", "d+d")
            Assert.That(view.GetRowCellValue(1, "抗震箍筋90°"), [Is].EqualTo(""))
            Assert.That(boxes.Texts.Count, [Is].EqualTo(1))
            Assert.That(Rows("select * from ins_cpt_item_rebar_wghd1").Count, [Is].EqualTo(0))
        End Using
    End Sub
End Class
