Imports System.Data.SqlServerCe
Imports System.IO
Imports NUnit.Framework

''' <summary>
''' 078 Func over a project database that the test makes (SQL Server Compact through its stand-in): the library is
''' handed the database by Func.Init (081 MainForm, 076 CPT3D), and the component sizes it reads are the ones the
''' quantity and drawing jobs take their heights and widths from.
''' </summary>
<TestFixture>
Public Class FuncDatabaseTests
    Private _folder As String
    Private _db As SqlDB.DbClass

    ' the component tables that MemoryProperDataClass keeps in memory (ProperDataClass reads all 14)
    Private Shared ReadOnly Tables As String() = {
        "create table pub_cpt_type (id int, cpttype nvarchar(50), offerstuff int)",
        "create table pub_cpt_class (pid int, id int, typename nvarchar(50), prename nvarchar(50), descript nvarchar(50))",
        "create table pub_cpt_item (pid int, id int, name nvarchar(50), descript nvarchar(50), graphytype int, orderid int)",
        "create table pub_cpt_graphy (pid int, id int, name nvarchar(50))",
        "create table pub_cpt_item_param (pid int, id int, value int)",
        "create table ins_cpt_item (pid int, id int, pub_id int)",
        "create table ins_cpt_item_property (pid int, id int, name nvarchar(50), value nvarchar(50))",
        "create table lay_param (pid int, isproper int, name nvarchar(50), value nvarchar(50))",
        "create table pub_cpt_item_property (pid int, id int, name nvarchar(50), value nvarchar(50), reid int)",
        "create table Lay_cpt_item (pid int, id1 int, id2 int, id3 int, id4 int)",
        "create table lay_pole_Param (pid int, ptx float, pty float, rotate float, jxAng float)",
        "create table lay_cpt_property (pid int, pt1x float, pt1y float, upheight1 nvarchar(20), upheight2 nvarchar(20), pt2x float, pt2y float, downheight nvarchar(20), isproper int, zcdHeight nvarchar(20))",
        "create table lay_tipBoard_param (pid int, x1 float, y1 float, x2 float, y2 float, angle float, height float)",
        "create table prj_layer_sub (id int, name nvarchar(50), pencode int, layername nvarchar(50))"}

    <SetUp>
    Public Sub CreateProjectDatabase()
        _folder = Path.Combine(Path.GetTempPath(), "func-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(_folder)
        Dim file As String = Path.Combine(_folder, "MainDB.sdf")
        Using engine As New SqlCeEngine("Data Source=" & file)
            engine.CreateDatabase()
        End Using
        _db = New SqlDB.DbClass()
        _db.DbLogin(file, "")
        For Each statement As String In Tables
            Exec(statement)
        Next
        ' a rectangular beam type (graphytype 16) 250 wide and 600 high, and one instance of it (type 7)
        Exec("insert into pub_cpt_item values (1, 30, 'KL1', '框架梁', 16, 1)")
        Exec("insert into pub_cpt_item_param values (30, 1, 250)")
        Exec("insert into pub_cpt_item_param values (30, 2, 600)")
        Exec("insert into ins_cpt_item values (5, 7, 30)")
        ' an L-shaped column type (graphytype 18) keeps its height first
        Exec("insert into pub_cpt_item values (2, 31, 'Z1', '柱', 18, 2)")
        Exec("insert into pub_cpt_item_param values (31, 3, 450)")
        Exec("insert into pub_cpt_item_param values (31, 4, 300)")
        Exec("insert into ins_cpt_item values (5, 8, 31)")
        Call New Func.Init().Init(_db, _folder)
    End Sub

    <TearDown>
    Public Sub RemoveProjectDatabase()
        Call New Func.Init().ClearProperData()
        Func.MemoryProperDataClass.IsSingleCalc = False
        _db.Dispose()
        Directory.Delete(_folder, True)
    End Sub

    Private Sub Exec(sql As String)
        Assert.That(_db.ExecSQLPara(sql, True, ""), [Is].True, sql)
    End Sub

    <Test>
    Public Sub BeamSizesReadTheSameFromTheDatabaseAndFromMemory()
        Dim init As New Func.Init()

        ' one component at a time: every lookup asks the database (GraphySizeClass)
        init.InitProperData(True)
        Assert.That(Func.MemoryProperDataClass.GetGirderHeightBytype(7), [Is].EqualTo(600))
        Assert.That(Func.MemoryProperDataClass.GetGirderWidthBytype(7), [Is].EqualTo(250))

        ' a whole calculation: the tables are read once into memory, the database is no longer asked
        init.InitProperData(False)
        Assert.That(Func.MemoryProperDataClass.ProperData, [Is].Not.Null)
        Exec("update pub_cpt_item_param set value = 999 where pid = 30")
        Assert.That(Func.MemoryProperDataClass.GetGirderHeightBytype(7), [Is].EqualTo(600))
        Assert.That(Func.MemoryProperDataClass.GetGirderWidthBytype(7), [Is].EqualTo(250))

        init.ClearProperData()
        Assert.That(Func.MemoryProperDataClass.ProperData, [Is].Null)
    End Sub

    <Test>
    Public Sub ATurnedColumnKeepsTheTurnItWasPlacedWith()
        ' 024 LayParamClass.EditLayParam, as the rotate command copies a placed column's rows: a column placed at 30
        ' degrees and turned by a further 90 stands at 120
        Exec("insert into lay_pole_Param values (3, 500, 0, 30, 0)")
        Exec("insert into lay_cpt_item values (50, 0, 3, 0, 0)")
        Using d As New CadLibTests.Drawing()
            Dim column As New CadLib.PolyLineBlock With {.ps = {New CadLib.PointDouble(0, 0), New CadLib.PointDouble(1000, 0)}}
            d.Cad.AppendObject(CadLibTests.Drawing.Fno, column, New CadLib.GraphyRec With {.fid = 1, .status = 50})
            Dim item As Integer = FuncIxreVik.LayParamClass.EditLayParam(d.Cad, CadLibTests.Drawing.Fno, 1, New CadLib.PointDouble(0, 0), 90)
            Dim propertyId, poleId, boardId, paramId As Integer
            Assert.That(Func.LayParamClass.Getlay_cpt_itemIds(item, propertyId, poleId, boardId, paramId), [Is].True)
            Dim x, y, turn, jxAng As Double
            Assert.That(Func.LayParamClass.GetLay_pole_param(poleId, x, y, turn, jxAng), [Is].True)
            Assert.That(turn, [Is].EqualTo(120).Within(0.001))
        End Using
    End Sub

    <Test>
    Public Sub APointOnASlopedComponentGivesBothTopHeights()
        ' LayParamClass.GetLayParam by block and item (024, and 078's as the wall and strip copies call it): a top
        ' rising from 3000 to 4000 is 3500 halfway, and the far end keeps its stored 4000
        Exec("insert into lay_cpt_property values (60, 100, 0, '3000', '4000', 1100, 0, '0', 0, '0')")
        Exec("insert into lay_cpt_item values (51, 60, 0, 0, 0)")
        Dim up1, up2, down, zcd As String
        Assert.That(FuncIxreVik.LayParamClass.GetLayParam(New CadLib.PolyLineBlock, 51, New CadLib.PointDouble(600, 0), up1, New CadLib.PointDouble(1100, 0), up2, down, zcd), [Is].True)
        Assert.That({up1, up2}, [Is].EqualTo({"3500", "4000"}))
        up2 = ""
        Assert.That(Func.LayParamClass.GetLayParam(New CadLib.PolyLineBlock, 51, New CadLib.PointDouble(600, 0), up1, New CadLib.PointDouble(1100, 0), up2, down, zcd), [Is].True)
        Assert.That({up1, up2}, [Is].EqualTo({"3500", "4000"}))
    End Sub

    <Test>
    Public Sub GirderHeightFollowsTheShapeKind()
        ' beams keep the height second, columns (18, 19, 20) first, other shapes have none
        Assert.That(Func.GraphySizeClass.GetGirderHeightBytype(7), [Is].EqualTo(600))
        Assert.That(Func.GraphySizeClass.GetGirderHeightBytype(8), [Is].EqualTo(450))
        Exec("update pub_cpt_item set graphytype = 1 where id = 30")
        Assert.That(Func.GraphySizeClass.GetGirderHeightBytype(7), [Is].EqualTo(0))
        ' a type without sizes has no height
        Exec("insert into ins_cpt_item values (5, 9, 40)")
        Assert.That(Func.GraphySizeClass.GetGirderHeightBytype(9), [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub ARectangularTypeWithoutSizesHasNoSizeText()
        ' the size text of a type comes from its shape (pub_cpt_graphy.path) and its sizes
        Exec("alter table pub_cpt_graphy add path nvarchar(50)")
        Exec("insert into pub_cpt_graphy values (0, 16, '矩形梁', '矩形')")
        Assert.That(Func.DBOperationClass.GetCptDestring(30), [Is].EqualTo("250×600"))
        ' a new rectangular type whose sizes are not entered yet
        Exec("insert into pub_cpt_item values (1, 32, 'KL2', '框架梁', 16, 3)")
        Assert.That(Func.DBOperationClass.GetCptDestring(32), [Is].EqualTo(""))
    End Sub

    <Test>
    Public Sub RepairKeepsTheCountItemsOfTheProjectsOwnShapes()
        ' RePairClass.RePairProject as a project opens (081 MainForm): when the project holds another number of count
        ' items of the library shapes (pid below 1000) than the master, the master's replace them; the items of the
        ' project's own shapes (pid 1000 and up) stay
        Dim file As String = Path.Combine(_folder, "Master.sdf")
        Using engine As New SqlCeEngine("Data Source=" & file)
            engine.CreateDatabase()
        End Using
        Dim master As New SqlDB.DbClass()
        master.DbLogin(file, "")
        For Each db As SqlDB.DbClass In {master, _db}
            Assert.That(db.ExecSQLPara("create table pub_cpt_count (pid int, id int, name nvarchar(50), condition int)", True, ""), [Is].True)
            Assert.That(db.ExecSQLPara("insert into pub_cpt_count values (5, 1, '体积', 0)", True, ""), [Is].True)
        Next
        Assert.That(master.ExecSQLPara("insert into pub_cpt_count values (5, 2, '模板面积', 0)", True, ""), [Is].True)
        Exec("insert into pub_cpt_count values (1001, 3, '体积', 0)")
        Func.RePairClass.RePairpub_cpt_count(master, _db)
        master.Dispose()
        Dim ds As DataSet = Nothing
        _db.SqlParameters.Clear()
        Assert.That(_db.QueryInterfacePara("select pid, name from pub_cpt_count order by pid, id", ds, ""), [Is].True)
        Assert.That(ds.Tables(0).Rows.Count, [Is].EqualTo(3))
        Assert.That(ds.Tables(0).Rows(1)("name"), [Is].EqualTo("模板面积"))
        Assert.That(ds.Tables(0).Rows(2)("pid"), [Is].EqualTo(1001))
    End Sub

    <Test>
    Public Sub BasementFloorsStayInOneGroup()
        ' PaperClass.ResolveFloor (the floor groups of the reports and the floor filter): floors -3 to -1 share their
        ' papers and 1 to 2 theirs; there is no floor 0
        Exec("create table prj_floor (floornum nvarchar(20))")
        Exec("create table prj_paper (id int, pid int, layerfrom int, layerto int)")
        For Each floor As String In {"基础层", "-3", "-2", "-1", "1", "2"}
            Exec("insert into prj_floor values ('" & floor & "')")
        Next
        For t As Integer = 1 To 3
            Exec("insert into prj_paper values (" & (10 + t) & ", " & t & ", -3, -1)")
            Exec("insert into prj_paper values (" & (20 + t) & ", " & t & ", 1, 2)")
        Next
        Dim floors As New ArrayList
        Func.PaperClass.ResolveFloor(floors)
        Assert.That(floors, [Is].EqualTo({"基础层", "-3~-1", "1~2"}))
    End Sub
End Class
