Imports System.Threading
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports BridgeModelChange
Imports NUnit.Framework

''' <summary>
''' The route commands: 桥梁线路 (BridgeCurveChangeCmd, ThreeDimensionalCurveFrm) turns a table of plane-curve and
''' vertical-curve rows into a 3D line family placed in the project.
''' </summary>
<TestFixture, Apartment(ApartmentState.STA)>
Public Class RouteCurveTests

    Private Shared Function Frm(Of T As Form)() As T
        Return OpenFormsNow().OfType(Of T)().Single()
    End Function

    ''' <summary>
    ''' Plane rows: two straights through stations 0, 50 and 100 m; vertical rows: 10 m, 12 m at 50 m (radius 500 m),
    ''' 10 m. The line family "主线" holds one line per straight, the last one first, with X and Y of the table
    ''' exchanged and each station's height from the vertical curve (at 50 m the curve rounds 12 m down to 11.6 m).
    ''' </summary>
    <Test>
    Public Sub BridgeCurve_TableBecomesA3DLineFamilyInTheProject()
        Using project As New BridgeProject(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>)
            project.WriteTemplate()
            Dim xls = project.Workbook(
                ("平曲线", {New Object() {"Id", "类型", "桩号", "方位角", "X", "Y", "距离", "R1", "R2", "接线类型"},
                            New Object() {1, "直线", 0, "", 0, 0, 0, 0, 0, 1},
                            New Object() {2, "直线", 50, "", 50, 0, 0, 0, 0, 1},
                            New Object() {3, "终点", 100, "", 80, 40, 0, 0, 0, 0}}),
                ("竖曲线", {New Object() {"Id", "桩号", "高程", "半径"},
                            New Object() {1, 0, 10, 0},
                            New Object() {2, 50, 12, 500},
                            New Object() {3, 100, 10, 0}}))
            Using boxes As New MessageBoxWatcher()
                Assert.That(New BridgeCurveChangeCmd().Execute(project.CommandData, "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
                Dim form = Frm(Of ThreeDimensionalCurveFrm)()
                Using New FileDialogDriver(xls)
                    form.btnImport.PerformClick()
                End Using
                form.tbRoadName.Text = "主线"
                form.btnGenerateCurve.PerformClick()
                Assert.That(boxes.Texts, [Is].Empty)
            End Using

            Dim route = project.InstancesOf("主线").Single()
            Dim ends = BridgeProject.CurvesOf(route).Select(Function(c) {c.GetEndPoint(0), c.GetEndPoint(1)}).ToList()
            Assert.That(ends.Count, [Is].EqualTo(2))
            AssertPoint(ends(0)(0), BridgeProject.Pt(40000, 80000, 10000))
            AssertPoint(ends(0)(1), BridgeProject.Pt(0, 50000, 11600))
            AssertPoint(ends(1)(0), BridgeProject.Pt(0, 50000, 11600))
            AssertPoint(ends(1)(1), BridgeProject.Pt(0, 0, 10000))
        End Using
    End Sub

    ''' <summary>
    ''' 道路识别 from a 线元法 table (RoadCurveChangeCmd, RoadChangeFrm): start at station 0 heading 0°, one straight of
    ''' 100 m, the vertical profile 10 m, 12 m at 50 m (radius 500 m), 10 m. The family "三维线" holds one spline through
    ''' the straight's 11 samples (every 10 m), last sample first, X and Y exchanged, each at its height on the profile.
    ''' </summary>
    <Test>
    Public Sub RoadCurve_ElementTableBecomesA3DLineFamily()
        Using project As New BridgeProject(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>)
            project.WriteTemplate()
            Dim heading As String = "0°0'0"""
            Dim xls = project.Workbook(
                ("线元法起点", {New Object() {"项目", "值"}, New Object() {"起点桩号", 0}, New Object() {"X", 0}, New Object() {"Y", 0},
                               New Object() {"方位角", heading}}),
                ("线元法平面", {New Object() {"序号", "转向", "起点半径", "长度", "终点半径", "方位角"},
                               New Object() {"1", "无", -1, 100, -1, heading}}),
                ("纵断面", {New Object() {"序号", "桩号", "高程", "半径"},
                            New Object() {1, 0, 10, 0}, New Object() {2, 50, 12, 500}, New Object() {3, 100, 10, 0}}))
            Using boxes As New MessageBoxWatcher()
                Assert.That(New RoadCurveChangeCmd().Execute(project.CommandData, "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
                Using New FileDialogDriver(xls)
                    Frm(Of RoadChangeFrm)().btnImportTable.PerformClick()
                End Using
                Assert.That(boxes.Texts.Single(), [Does].StartWith("生成成功"))
            End Using

            Dim spline = CType(BridgeProject.CurvesOf(project.InstancesOf("三维线").Single()).Single(), HermiteSpline)
            Dim pts = spline.ControlPoints
            Dim heights = {10000, 10400, 10800, 11200, 11500, 11600, 11500, 11200, 10800, 10400, 10000}
            Assert.That(pts.Count, [Is].EqualTo(11))
            For i As Integer = 0 To 10
                AssertPoint(pts(i), BridgeProject.Pt(0, 100000 - 10000 * i, heights(10 - i)))
            Next
        End Using
    End Sub

    ''' <summary>
    ''' 道路识别 from a 桥梁表格: one transition of 100 m from the straight (start radius 0) into a right-hand curve of
    ''' 200 m, heading 0°. It bends to the right, so its end lies L² / 6R less the series' next term (8.296 m) to the
    ''' side; the family exchanges X and Y and puts that end first.
    ''' </summary>
    <Test>
    Public Sub RoadCurve_BridgeTransitionIntoARightCurveBendsRight()
        Using project As New BridgeProject(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>)
            project.WriteTemplate()
            Dim heading As String = "0°0'0"""
            Dim xls = project.Workbook(
                ("桥梁表格", {New Object() {"序号", "名称", "", "方位角", "Y", "X", "长度", "起点半径", "终点半径", "类型"},
                             New Object() {"1", "A", "", heading, 0, 0, 100, 0, 200, "3"},
                             New Object() {"2", "B", "", heading, 0, 0, 0, 0, 0, "1"}}))
            Using New MessageBoxWatcher()
                Call New RoadCurveChangeCmd().Execute(project.CommandData, "", New ElementSet())
                Frm(Of RoadChangeFrm)().rbBridge.Checked = True
                Using New FileDialogDriver(xls)
                    Frm(Of RoadChangeFrm)().btnImportTable.PerformClick()
                End Using
            End Using
            Dim pts = CType(BridgeProject.CurvesOf(project.InstancesOf("三维线").Single()).Single(), HermiteSpline).ControlPoints
            Assert.That(pts.First().X, [Is].EqualTo(BridgeProject.Pt(8296, 0, 0).X).Within(BridgeProject.Pt(10, 0, 0).X))
        End Using
    End Sub

    ''' <summary>Running a route command again while its window is open brings that window to the top instead of
    ''' opening a second one; generating without a route name is refused and builds nothing.</summary>
    <Test>
    Public Sub BridgeCurve_OneWindowAndARouteNameIsNeeded()
        Using project As New BridgeProject(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>)
            project.WriteTemplate()
            Using boxes As New MessageBoxWatcher()
                Dim cmd As New BridgeCurveChangeCmd()
                cmd.Execute(project.CommandData, "", New ElementSet())
                Assert.That(cmd.Execute(project.CommandData, "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
                Dim form = Frm(Of ThreeDimensionalCurveFrm)()
                Assert.That(form.TopMost, [Is].True)
                form.btnGenerateCurve.PerformClick()
                Assert.That(boxes.Texts, [Is].EqualTo({"请先输入路径名称"}))
            End Using
            Assert.That(New FilteredElementCollector(project.Doc).OfClass(GetType(Family)).Count(), [Is].EqualTo(0))
        End Using
    End Sub

    Friend Shared Sub AssertPoint(actual As XYZ, expected As XYZ)
        Assert.That(actual.DistanceTo(expected), [Is].LessThan(0.000001), actual.ToString() & " <> " & expected.ToString())
    End Sub
End Class
