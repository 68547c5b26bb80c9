Imports System.Data.SqlServerCe
Imports System.IO
Imports CadLib
Imports NUnit.Framework
Imports RebarEngine
Imports RebarEngine.CxTool

''' <summary>
''' 028 RebarEngine over a project database that the test makes (SQL Server Compact through its stand-in), handed on
''' as the add-in does (SqlDbOperating.InitClass): the rebar tool's views and bars of a member, and the bar sketches
''' that the drawing of a bar is keyed and stored by.
''' </summary>
<TestFixture>
Public Class RebarToolDatabaseTests
    Private _folder As String
    Private _db As SqlDB.DbClass

    Private Shared ReadOnly Tables As String() = {
        "create table CxTool_PX (id int, name nvarchar(50), eid int, isOverLook int, x1 float, y1 float, x2 float, y2 float)",
        "create table CxTool_Steel_Propterty (pid int, id int, gjmc nvarchar(50), gjxx nvarchar(50), gjlx nvarchar(50), bzfs nvarchar(50), " &
            "qbjl nvarchar(50), djfs nvarchar(50), jsjd nvarchar(50), shook nvarchar(50), ehook nvarchar(50), colorID nvarchar(50), " &
            "showGraphy nvarchar(50), rangeView nvarchar(50), qdyscd nvarchar(50), zdyscd nvarchar(50), qdysfx nvarchar(50), " &
            "zdysfx nvarchar(50), qdwzcd nvarchar(50), zdwzcd nvarchar(50), qdwzfx nvarchar(50), zdwzfx nvarchar(50))",
        "create table CxTool_cjinfo (id int, linexh nvarchar(50), dfb float, isjj int, linexh1 nvarchar(50), dfb1 float, ratio float, " &
            "isShow int, pid nvarchar(20), pxId int, radius int, caption nvarchar(50), textSize int)",
        "create table CxTool_gjinfo (id int, cjxh nvarchar(50), beginCjxh nvarchar(50), endCjxh nvarchar(50), pid nvarchar(20), pxId int, " &
            "showGraphy nvarchar(50), rangeView nvarchar(50))",
        "create table sys_rebar_graphy_name (id int, keyvalue nvarchar(100), sori int, sangle int, eori int, eangle int)",
        "create table sys_rebar_graphy (pid int, xh int, isLine int, x1 float, y1 float, x2 float, y2 float, x3 float, y3 float)"}

    <SetUp>
    Public Sub CreateProjectDatabase()
        _folder = Path.Combine(Path.GetTempPath(), "rebar-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(_folder)
        Dim file As String = Path.Combine(_folder, "MainDB.sdf")
        Using engine As New SqlCeEngine("Data Source=" & file)
            engine.CreateDatabase()
        End Using
        _db = New SqlDB.DbClass()
        _db.DbLogin(file, "")
        For Each statement As String In Tables
            Assert.That(_db.ExecSQLPara(statement, True, ""), [Is].True, statement)
        Next
        Call New SqlDbOperating.InitClass().Init(_db)
    End Sub

    <TearDown>
    Public Sub RemoveProjectDatabase()
        SqlDbOperating.SqlPublicModule.g_db = Nothing
        _db.Dispose()
        Directory.Delete(_folder, True)
    End Sub

    Private Shared Function Bar(viewId As Integer, id As Integer, name As String, sHook As String) As CxToolRebar
        Return New CxToolRebar With {.pid = viewId, .Id = id, .Name = name, .gjxx = "C25", .gjlx = "1", .bzfs = "根数",
            .qbjl = "50", .djfs = "绑扎", .jsjd = "1", .sHook = sHook, .eHook = sHook, .ColorID = "2", .ShowGraphy = "1",
            .RangeView = "", .qdyscd = "15*d"}
    End Function

    <Test>
    Public Sub AMembersViewsAndBarsAreSavedLoadedAndClearedTogether()
        ' member 77: a section with one bar and one point bar; member 78: a plan with a bar of its own
        Dim cutId As Integer = CxToolDBClass.Get_CxTool_PX_NextID()
        Assert.That(CxToolDBClass.Add_CxTool_PX(cutId, 77, 100, 200, 5100, 200, "1-1", 0), [Is].True)
        Dim planId As Integer = CxToolDBClass.Get_CxTool_PX_NextID()
        Assert.That(planId, [Is].EqualTo(cutId + 1))
        Assert.That(CxToolDBClass.Add_CxTool_PX(planId, 78, "平面", 1, 3000, 0), [Is].True)
        Assert.That(CxToolDBClass.Insert_CxTool_Steel_Propterty(Bar(cutId, 1, "上部通长筋", "箍筋-135度")), [Is].True)
        Assert.That(CxToolDBClass.Insert_CxTool_Steel_Propterty(Bar(planId, 2, "底筋", "")), [Is].True)
        Dim point As New CxToolPointRebar With {.id = CxToolDBClass.Get_CxTool_cjinfo_NextID(cutId), .Pid = 1, .PxId = cutId}
        point.cjCaption.linexh = "1" : point.cjCaption.dfb = 0.25 : point.cjCaption.linexh1 = "2" : point.cjCaption.dfb1 = 0.5
        point.cjCaption.ratio = 1 : point.cjCaption.isShow = 1
        CxToolDBClass.Insert_CxTool_cjinfo(point)

        Dim views As List(Of CxView) = CxToolDBClass.LoadDbCxViews(77)
        Assert.That(views.Count, [Is].EqualTo(1))
        Dim cut As CutView = CType(views(0), CutView)
        Assert.That(cut.Name, [Is].EqualTo("1-1"))
        Assert.That({cut.Pt1.X, cut.Pt1.Y, cut.Pt2.X, cut.Pt2.Y}, [Is].EqualTo({100.0, 200.0, 5100.0, 200.0}))
        Assert.That(cut.ListRebar.Select(Function(r) r.Name), [Is].EqualTo({"上部通长筋"}))
        Assert.That(cut.ListRebar(0).sHook, [Is].EqualTo("箍筋-135度"))
        Assert.That(cut.ListRebar(0).qdyscd, [Is].EqualTo("15*d"))
        Dim plan As PlaneView = CType(CxToolDBClass.LoadDbCxViews(78)(0), PlaneView)
        Assert.That({plan.TopLevel, plan.BottonLevel}, [Is].EqualTo({3000.0, 0.0}))
        Dim points As List(Of CxToolPointRebar) = CxToolDBClass.Load_CxTool_cjinfo_pxId(cutId)
        Assert.That(points.Count, [Is].EqualTo(1))
        Assert.That({points(0).cjCaption.dfb, points(0).cjCaption.dfb1}, [Is].EqualTo({0.25, 0.5}))

        ' a bar saved again under its id replaces the old one
        Assert.That(CxToolDBClass.Insert_CxTool_Steel_Propterty(Bar(cutId, 1, "上部通长筋", "箍筋-90度")), [Is].True)
        Dim again = CxToolDBClass.Load_CxTool_Steel_Propterty(cutId)
        Assert.That(again.Select(Function(r) r.sHook), [Is].EqualTo({"箍筋-90度"}))

        ' clearing member 77 takes its view, bars and point bars, and leaves member 78 alone
        CxToolDBClass.ClearingRebarTool(77)
        Assert.That(CxToolDBClass.HasDbCxViews(77), [Is].False)
        Assert.That(CxToolDBClass.Load_CxTool_Steel_Propterty(cutId), [Is].Empty)
        Assert.That(CxToolDBClass.Load_CxTool_cjinfo_pxId(cutId), [Is].Empty)
        Assert.That(CxToolDBClass.HasDbCxViews(78), [Is].True)
        Assert.That(CxToolDBClass.Load_CxTool_Steel_Propterty(planId).Count, [Is].EqualTo(1))
    End Sub

    <Test>
    Public Sub ABarSketchIsKeyedByItsBendsAndHooksAndStoredPieceByPiece()
        ' an L-shaped bar, 1000 along X and 500 up, ending in a half-round bend of radius 100 over the top; the key
        ' holds the turn between the legs as the drawing measures it (a left turn is 270) and the bend's sweep
        Dim pieces As GraphicsBlock() = {
            GraphicsMathLib.LayerObjectClass.ConstructGraphy(New PointDouble(100, 100), New PointDouble(1100, 100)),
            GraphicsMathLib.LayerObjectClass.ConstructGraphy(New PointDouble(1100, 100), New PointDouble(1100, 600)),
            GraphicsMathLib.LayerObjectClass.ConstructGraphy(New PointDouble(1200, 600), 100, 0, 180)}
        Dim sHook As New SqlDbOperating.HookClass(135, 1)
        Dim eHook As New SqlDbOperating.HookClass(90, -1)

        Assert.That(BitmapUtility.CalcLineAngleKey(pieces, sHook, eHook, "2:1"), [Is].EqualTo("270,180;1;135;-1;90;2:1"))

        Assert.That(BitmapUtility.SaveCoordinatesPointDouble(12, pieces, sHook, eHook, "2:1"), [Is].EqualTo(12))
        Dim ds As DataSet = Nothing
        _db.SqlParameters.Clear()
        Assert.That(_db.QueryInterfacePara("select * from sys_rebar_graphy where pid=12 order by xh", ds, ""), [Is].True)
        Dim rows = ds.Tables(0).Rows
        Assert.That(rows.Count, [Is].EqualTo(3))
        ' a line keeps its two ends; an arc its start, middle and end
        Assert.That({CDbl(rows(1)("isLine")), CDbl(rows(1)("x2")), CDbl(rows(1)("y2"))}, [Is].EqualTo({1.0, 1100.0, 600.0}))
        Assert.That(CInt(rows(2)("isLine")), [Is].EqualTo(0))
        Assert.That({CDbl(rows(2)("x2")), CDbl(rows(2)("y2"))}, [Is].EqualTo({1200.0, 700.0}).Within(0.001))
        _db.SqlParameters.Clear()
        Assert.That(_db.QueryInterfacePara("select keyvalue, sangle, eori from sys_rebar_graphy_name where id=12", ds, ""), [Is].True)
        Assert.That(ds.Tables(0).Rows(0)("keyvalue"), [Is].EqualTo("270,180;1;135;-1;90;2:1"))
    End Sub

    <Test>
    Public Sub AHookIsReadAsItsTypeAndAngle()
        Dim bar As New CxShapeRebar()
        bar.InitData(CxRebarStyle.StirrupTie, 5, "箍筋", "", "HRB", Nothing, Nothing, Nothing, " 箍筋-135 度", "直筋-90", Nothing)
        Assert.That({bar.StartHookType, bar.EndHookType}, [Is].EqualTo({"箍筋", "直筋"}))
        Assert.That({bar.StartHookAng, bar.EndHookAng}, [Is].EqualTo({135, 90}))
        ' a hook without an angle is no hook
        Dim straight As New CxShapeRebar()
        straight.InitData(CxRebarStyle.Standard, 5, "纵筋", "", "HRB", Nothing, Nothing, Nothing, "无", "", Nothing)
        Assert.That({straight.StartHookAng, straight.EndHookAng}, [Is].EqualTo({0, 0}))
        Assert.That(straight.StartHookType, [Is].Empty)
    End Sub

    <Test>
    Public Sub ASketchWithoutHooksKeepsItsNameAsNoHook()
        BitmapUtility.Insert_Sys_Rebar_Graphy_Name(13, "0;2:1")
        Dim ds As DataSet = Nothing
        _db.SqlParameters.Clear()
        Assert.That(_db.QueryInterfacePara("select keyvalue, sangle, eangle from sys_rebar_graphy_name where id=13", ds, ""), [Is].True)
        Assert.That(ds.Tables(0).Rows.Count, [Is].EqualTo(1))
        Assert.That({CInt(ds.Tables(0).Rows(0)("sangle")), CInt(ds.Tables(0).Rows(0)("eangle"))}, [Is].EqualTo({0, 0}))
    End Sub
End Class
