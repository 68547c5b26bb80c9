Imports System.IO
Imports System.Threading
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NUnit.Framework

''' <summary>
''' 029 RoadAndBridge's commands (road, rail and bridge modelling; none has a licence check) run on a small model of
''' the Revit stand-in, as the host runs them. The placement commands open the window of what they place; 布线
''' (SetDrawingClass) draws model lines through the points of a surveyed point file.
''' </summary>
<TestFixture, Apartment(ApartmentState.STA)>
Public Class RoadAndBridgeTests
    Private _file As String
    Private _data As ExternalCommandData
    Private _doc As Document

    <SetUp>
    Public Sub OpenModel()
        _file = Path.Combine(Path.GetTempPath(), "road-" & Guid.NewGuid().ToString("N") & ".xml")
        Call <Model version="2019"><Level id="1" name="F1" elevation="0"/></Model>.Save(_file)
        Dim app As New Application("2019")
        Dim ui As New UIApplication(app)
        RevitLibIxreVik.RevitVersion.Init(app)
        _doc = app.OpenDocumentFile(_file)
        _data = New ExternalCommandData(ui)
    End Sub

    <TearDown>
    Public Sub CloseModel()
        For Each f As Form In OpenFormsNow()
            If f.GetType().Assembly Is GetType(RoadAndBridge.SetDrawingClass).Assembly Then f.Close()
        Next
        File.Delete(_file)
    End Sub

    Private Function Run(command As IExternalCommand) As Result
        Return command.Execute(_data, "", New ElementSet())
    End Function

    ''' <summary>Each placement command shows the shared window of what it places, on the active model, modeless.</summary>
    <TestCase(GetType(RoadAndBridge.CreateRailWayClass), GetType(RoadAndBridge.CreateMetroForm), "布置轨枕", "轨枕")>
    <TestCase(GetType(RoadAndBridge.CreateTelegraphClass), GetType(RoadAndBridge.CreateMetroForm), "布置接触网", "接触网")>
    <TestCase(GetType(RoadAndBridge.CreateMarkingClass), GetType(RoadAndBridge.CreateMetroForm), "布置标线", "标线")>
    <TestCase(GetType(RoadAndBridge.CreateRoadSignClass), GetType(RoadAndBridge.CreateMetroForm), "布置标志", "标志")>
    <TestCase(GetType(RoadAndBridge.CreateRoadLampClass), GetType(RoadAndBridge.CreateMetroForm), "布置路灯", "路灯")>
    <TestCase(GetType(RoadAndBridge.CreateRailGdClass), GetType(RoadAndBridge.CreateRailGdForm), "布置钢轨", "钢轨")>
    <TestCase(GetType(RoadAndBridge.CreateRailDzClass), GetType(RoadAndBridge.CreateRailGdForm), "布置道砟", "道砟")>
    <TestCase(GetType(RoadAndBridge.CreateRoadLJClass), GetType(RoadAndBridge.CreateRailGdForm), "布置路基", "路基")>
    <TestCase(GetType(RoadAndBridge.CreateRoadLCClass), GetType(RoadAndBridge.CreateRailGdForm), "布置路床", "路床")>
    <TestCase(GetType(RoadAndBridge.CreateRoadLMClass), GetType(RoadAndBridge.CreateRailGdForm), "布置路面", "路面")>
    Public Sub PlacementCommand_OpensItsWindowOnTheModel(command As Type, window As Type, title As String, key As String)
        Assert.That(Run(CType(Activator.CreateInstance(command), IExternalCommand)), [Is].EqualTo(Result.Succeeded))
        Dim form As Object = OpenFormsNow().Single(Function(f) f.GetType() Is window)
        Assert.That(form.Visible, [Is].True)
        Assert.That(form.Text, [Is].EqualTo(title))
        Assert.That(form.Key, [Is].EqualTo(key))
        Assert.That(form.Doc, [Is].SameAs(_doc))
    End Sub

    ''' <summary>布置公路族 and 选线布置族 show the same window, the latter in 选线 mode.</summary>
    <TestCase(GetType(RoadAndBridge.CreateHighwayAllFamilyClass), "布置公路族", "")>
    <TestCase(GetType(RoadAndBridge.GentleLinesClass), "选线布置族", "选线")>
    Public Sub HighwayCommand_OpensTheHighwayFamilyWindow(command As Type, title As String, mode As String)
        Assert.That(Run(CType(Activator.CreateInstance(command), IExternalCommand)), [Is].EqualTo(Result.Succeeded))
        Dim form = OpenFormsNow().OfType(Of RoadAndBridge.CreateHighwayAllFamilyForm)().Single()
        Assert.That(form.Visible, [Is].True)
        Assert.That((form.Text, form.Key, form.Mode), [Is].EqualTo((title, "", mode)))
        Assert.That(form.Doc, [Is].SameAs(_doc))
    End Sub

    Private Function ModelLines() As List(Of Line)
        Return New FilteredElementCollector(_doc).OfClass(GetType(ModelCurve)).Cast(Of ModelCurve)() _
            .Select(Function(c) CType(c.GeometryCurve, Line)).ToList()
    End Function

    ''' <summary>
    ''' 布线: the points (metres; a header line, a point number before each) are joined nearest first from the first
    ''' point, which lands at the origin: (1000, 2000), (1006, 2008), (1003, 2004) give 0→(3, 4) then (3, 4)→(6, 8) m;
    ''' with elevations kept, the rise of 2 m to the third point shows. A repeated point draws no line.
    ''' </summary>
    <Test>
    Public Sub SetDrawing_DrawsLinesThroughTheNearestPointsFromTheFirst()
        Dim points = Path.Combine(Path.GetTempPath(), "road-" & Guid.NewGuid().ToString("N") & ".txt")
        File.WriteAllLines(points, {"点号,X,Y,H", "1,1000,2000,50", "2,1006,2008,52", "3,1003,2004,50", "4,1003,2004,50"})
        Try
            Using boxes As New MessageBoxWatcher(DialogResult.Yes), files As New FileDialogDriver(points)
                Assert.That(Run(New RoadAndBridge.SetDrawingClass()), [Is].EqualTo(Result.Succeeded))
                Assert.That(boxes.Texts, [Is].EqualTo({"是否提取高程？"}))
            End Using
        Finally
            File.Delete(points)
        End Try
        Dim m = 1000 / 304.8
        Dim lines = ModelLines()
        Assert.That(lines.Count, [Is].EqualTo(2))
        Assert.That(lines(0).GetEndPoint(0).IsAlmostEqualTo(XYZ.Zero), [Is].True)
        Assert.That(lines(0).GetEndPoint(1).IsAlmostEqualTo(New XYZ(3 * m, 4 * m, 0)), [Is].True, lines(0).GetEndPoint(1).ToString())
        Assert.That(lines(1).GetEndPoint(0).IsAlmostEqualTo(New XYZ(3 * m, 4 * m, 0)), [Is].True, lines(1).GetEndPoint(0).ToString())
        Assert.That(lines(1).GetEndPoint(1).IsAlmostEqualTo(New XYZ(6 * m, 8 * m, 2 * m)), [Is].True, lines(1).GetEndPoint(1).ToString())
    End Sub

    ''' <summary>Without elevations every line lies flat; a cancelled point file ends the command with no change.</summary>
    <Test>
    Public Sub SetDrawing_FlatWithoutElevationsAndNothingWhenCancelled()
        Dim points = Path.Combine(Path.GetTempPath(), "road-" & Guid.NewGuid().ToString("N") & ".txt")
        File.WriteAllLines(points, {"1000 2000 50", "1003 2004 58"})
        Try
            Using boxes As New MessageBoxWatcher(DialogResult.No), files As New FileDialogDriver(points)
                Run(New RoadAndBridge.SetDrawingClass())
            End Using
        Finally
            File.Delete(points)
        End Try
        Dim m = 1000 / 304.8
        Assert.That(ModelLines().Single().GetEndPoint(1).IsAlmostEqualTo(New XYZ(3 * m, 4 * m, 0)), [Is].True)

        Using boxes As New MessageBoxWatcher(DialogResult.No), files As New FileDialogDriver()
            Assert.That(Run(New RoadAndBridge.SetDrawingClass()), [Is].EqualTo(Result.Succeeded))
        End Using
        Assert.That(ModelLines().Count, [Is].EqualTo(1))
    End Sub
End Class
