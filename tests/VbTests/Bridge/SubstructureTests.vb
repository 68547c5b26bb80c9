Imports System.IO
Imports System.Threading
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports BridgeModelChange
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util
Imports NUnit.Framework

''' <summary>
''' 桥梁下部 (SubStructureClass, SubstructureForm): picks the bridge's route line (a 3D line family), loads the bridge
''' families the add-in ships in RFA\2019\桥梁族, reads a coordinate workbook (each pile, pier and tie beam by station,
''' offset from the route and elevation) and places the families along the route.
''' </summary>
<TestFixture, Apartment(ApartmentState.STA)>
Public Class SubstructureTests
    Private Const TRANS As Double = 1000 / 304.8

    ''' <summary>The route along +X from 0 to 200 m, as the route commands make it.</summary>
    Private Shared Function OpenBridge() As BridgeProject
        Dim project As New BridgeProject(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>)
        project.WriteTemplate()
        ' the add-in registers its stored properties when it starts; the placed parts are marked with 桥梁
        RevitModels.ShippedPropertyClasses(project.Doc)
        PublicModule.doc = project.Doc
        RoadCommonClass.CreateThreeLine(New List(Of List(Of XYZ)) From {New List(Of XYZ) From {XYZ.Zero, BridgeProject.Pt(200000, 0, 0)}})
        Dim route = project.InstancesOf("三维线").Single()
        project.CommandData.Application.ActiveUIDocument.Selection.SetElementIds(New List(Of ElementId) From {route.Id})
        Return project
    End Function

    ''' <summary>The coordinate sheet (column A, the bridge, merged over the rows) and the parameter sheet.</summary>
    Private Shared Function CoordinateBook(file As String, bridge As String, rows As String()(), parameters As (Family As String, Name As String, Value As Double)()) As String
        Dim book As New HSSFWorkbook()
        Dim coords As ISheet = book.CreateSheet("坐标")
        Dim header As IRow = coords.CreateRow(0)
        For Each t In {"桥", "编号", "族", "桩号", "偏距", "高程"}.Select(Function(s, i) (s, i))
            header.CreateCell(t.i).SetCellValue(t.s)
        Next
        For r As Integer = 0 To rows.Length - 1
            Dim row As IRow = coords.CreateRow(r + 1)
            row.CreateCell(0).SetCellValue(If(r = 0, bridge, ""))
            For c As Integer = 0 To rows(r).Length - 1
                row.CreateCell(c + 1).SetCellValue(rows(r)(c))
            Next
        Next
        coords.AddMergedRegion(New CellRangeAddress(1, rows.Length, 0, 0))
        Dim paras As ISheet = book.CreateSheet("参数")
        paras.CreateRow(0).CreateCell(0).SetCellValue("族")
        For r As Integer = 0 To parameters.Length - 1
            Dim row As IRow = paras.CreateRow(r + 1)
            row.CreateCell(0).SetCellValue(parameters(r).Family)
            row.CreateCell(1).SetCellValue(parameters(r).Name)
            row.CreateCell(2).SetCellValue(parameters(r).Value)
        Next
        If parameters.Length > 0 Then paras.AddMergedRegion(New CellRangeAddress(1, parameters.Length, 0, 0))
        Using fs As New FileStream(file, FileMode.Create)
            book.Write(fs)
        End Using
        Return file
    End Function

    ''' <summary>Opens the window as the command does and imports a pier group at station 50 m: two piles 3 m either
    ''' side of the route, their piers and the tie beam between them.</summary>
    Private Shared Function OpenAndImportPierGroup(project As BridgeProject) As SubstructureForm
        Dim xls = CoordinateBook(Path.Combine(Path.GetTempPath(), "bridge-sub-" & Guid.NewGuid().ToString("N") & ".xls"), "左桥",
            {New String() {"桩-1.1号桩基", "典型桩", "ZK0+050", "3", "100"},
             New String() {"桩-1.2号桩基", "典型桩", "ZK0+050", "-3", "100"},
             New String() {"墩-1.1号桥墩", "典型桥墩", "ZK0+050", "3", "110"},
             New String() {"墩-1.2号桥墩", "典型桥墩", "ZK0+050", "-3", "110"},
             New String() {"系梁-1号桩基", "典型桩系梁", "ZK0+050", "0", "105"}},
            {("典型桩系梁", "桩基间距", 0), ("典型桩系梁", "系梁高", 1.2)})
        Try
            Assert.That(New SubStructureClass().Execute(project.CommandData, "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
            Dim form = OpenFormsNow().OfType(Of SubstructureForm)().Single()
            Using New FileDialogDriver(xls)
                form.importExcel.PerformClick()
            End Using
            Return form
        Finally
            File.Delete(xls)
        End Try
    End Function

    ''' <summary>
    ''' The route is walked from its far end, so station 50 m lies 150 m along X, and the offset is to the right of
    ''' that direction (+Y). Each row is placed at its plan point (feet, to 3 decimals) and elevation (metres): piles
    ''' at 100 m, piers at 110 m on their piles, the tie beam at 105 m midway, turned a quarter turn, with the pile
    ''' spacing (6 m) as its 桩基间距.
    ''' </summary>
    <Test>
    Public Sub Substructure_CoordinateTablePlacesPilesPiersAndTieBeamAlongTheRoute()
        Using project = OpenBridge()
            Using boxes As New MessageBoxWatcher()
                Dim form = OpenAndImportPierGroup(project)
                Dim rows = CType(form.GridControl1.DataSource, List(Of PipeCapClass))
                Assert.That(rows.Select(Function(r) r.Familytype), [Is].EqualTo({"典型桩", "典型桥墩", "典型桩", "典型桥墩", "典型桩系梁"}))
                Dim tie = rows.Last()
                Assert.That(CDbl(form.DealWithInfo(tie.ParaInfo).Single(Function(p) p.Para = "桩基间距").Dataval), [Is].EqualTo(6).Within(0.000001))
                Assert.That(form.DealWithInfo(tie.ParaInfo).Single(Function(p) p.Para = "系梁高").Dataval, [Is].EqualTo("1.2"))

                form.applyBtn.PerformClick()
                Assert.That(boxes.Texts, [Is].EqualTo({"生成成功"}))
            End Using

            Dim piles = project.InstancesOf("典型桩").Select(Function(i) CType(i.Location, LocationPoint).Point).OrderBy(Function(p) p.Y).ToList()
            AssertNear(piles(0), 150 * TRANS, -3 * TRANS, 100 * TRANS)
            AssertNear(piles(1), 150 * TRANS, 3 * TRANS, 100 * TRANS)
            Dim piers = project.InstancesOf("典型桥墩").Select(Function(i) CType(i.Location, LocationPoint).Point).OrderBy(Function(p) p.Y).ToList()
            AssertNear(piers(0), 150 * TRANS, -3 * TRANS, 110 * TRANS)
            AssertNear(piers(1), 150 * TRANS, 3 * TRANS, 110 * TRANS)
            Dim tieBeam = CType(project.InstancesOf("典型桩系梁").Single().Location, LocationPoint)
            AssertNear(tieBeam.Point, 150 * TRANS, 0, 105 * TRANS)
            Assert.That(tieBeam.Rotation, [Is].EqualTo(1.571).Within(0.000001))
        End Using
    End Sub

    ''' <summary>The parts a run places carry the stored property 桥梁 = 1; the next run removes them first, so applying
    ''' again leaves one set of parts.</summary>
    <Test>
    Public Sub Substructure_ApplyingAgainReplacesThePartsOfTheLastRun()
        Using project = OpenBridge()
            Using New MessageBoxWatcher()
                Dim form = OpenAndImportPierGroup(project)
                form.applyBtn.PerformClick()
                Dim first = project.InstancesOf("典型桩").Select(Function(i) i.Id).ToList()
                form.applyBtn.PerformClick()
                Assert.That(first.Select(Function(id) project.Doc.GetElement(id)), [Is].All.Null)
            End Using
            Assert.That(project.InstancesOf("典型桩").Count, [Is].EqualTo(2))
            Assert.That(project.InstancesOf("典型桥墩").Count, [Is].EqualTo(2))
            Assert.That(project.InstancesOf("典型桩系梁").Count, [Is].EqualTo(1))
        End Using
    End Sub

    ''' <summary>A row whose part type the project lacks ends the run with its error alone, no success message, and
    ''' the run's placing is rolled back.</summary>
    <Test>
    Public Sub Substructure_UnknownPartTypeReportsNoSuccess()
        Using project = OpenBridge()
            Using boxes As New MessageBoxWatcher()
                Dim form = OpenAndImportPierGroup(project)
                CType(form.GridControl1.DataSource, List(Of PipeCapClass)).Last().Familytype = "无此构件"
                form.applyBtn.PerformClick()
                Assert.That(boxes.Texts.Count, [Is].EqualTo(1))
                Assert.That(boxes.Texts.Single(), [Is].Not.EqualTo("生成成功"))
            End Using
            Assert.That(project.InstancesOf("典型桩"), [Is].Empty)
        End Using
    End Sub

    ''' <summary>Plan coordinates are kept to 3 decimals of a foot.</summary>
    Private Shared Sub AssertNear(p As XYZ, x As Double, y As Double, z As Double)
        Assert.That(p.DistanceTo(New XYZ(x, y, z)), [Is].LessThan(0.001), p.ToString())
    End Sub
End Class
