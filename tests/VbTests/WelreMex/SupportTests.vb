Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NUnit.Framework
Imports WelreMex
Imports P = VbTests.WelreMexProject

''' <summary>
''' 040 WelreMex, supports and hangers: placing a support under the runs the user picks, the common settings that
''' the model stores and the layout reads, deleting the hangers on a pipeline; then the rules they rest on (the runs
''' must be parallel, the bars a support needs, hangers known by their names).
''' </summary>
<TestFixture>
Public Class SupportTests
    Private Shared Function Near(a As XYZ, xMm As Double, yMm As Double, zMm As Double) As Boolean
        Return a.IsAlmostEqualTo(New XYZ(xMm, yMm, zMm) * P.Mm, 0.001)
    End Function

    Private Shared Function Runs(p As P, ParamArray ids As Integer()) As List(Of Reference)
        Return ids.Select(Function(i) New Reference(p.Element(i))).ToList()
    End Function

    <Test>
    Public Sub SupportIsPlacedUnderTheParallelRunsItCarries()
        ' two pipes side by side, 300 apart, at 3000; the support goes where the section cuts them (x = 2000)
        Dim p As New P(P.Pipe(10, "0,0,3000", "6000,0,3000"), P.Pipe(11, "0,300,3000", "6000,300,3000"),
                       P.GenericFamily(30, "CX-门型吊架", "CX-门型吊架_单"))
        Dim bll As New MEPCurveSupportBLL(p.Doc, Runs(p, 10, 11), New XYZ(2000, 0, 3000) * P.Mm)
        Assert.That(bll.CheckMEPCurve(), [Is].True)
        Assert.That(bll.HBarCount, [Is].EqualTo(1), "runs at one height share one bar")
        Dim support As FamilyInstance
        Using t As New Transaction(p.Doc, "create support")
            t.Start()
            support = bll.CreateSupportInstance("CX-门型吊架_单")
            t.Commit()
        End Using
        Assert.That(support, [Is].Not.Null)
        Assert.That(support.Symbol.Name, [Is].EqualTo("CX-门型吊架_单"))
        ' across both runs (from the outer side of one to the other: -50..350, middle 150) under their bottoms (2950)
        Assert.That(Near(CType(support.Location, LocationPoint).Point, 2000, 150, 2950), CType(support.Location, LocationPoint).Point.ToString())
        ' turned to face along the runs
        Assert.That(support.FacingOrientation.CrossProduct(XYZ.BasisX).IsZeroLength(), support.FacingOrientation.ToString())
        Assert.That(New FilteredElementCollector(p.Doc).OfClass(GetType(FamilyInstance)).Count(), [Is].EqualTo(1))
    End Sub

    <Test>
    Public Sub RunsThatCrossAreRefused()
        ' a run at 34 degrees to the other (more than the 5 allowed)
        Dim p As New P(P.Pipe(10, "0,0,3000", "6000,0,3000"), P.Pipe(11, "0,-2000,3000", "6000,2000,3000"))
        Dim bll As New MEPCurveSupportBLL(p.Doc, Runs(p, 10, 11), New XYZ(2000, 0, 3000) * P.Mm)
        Assert.That(bll.CheckMEPCurve(), [Is].False)
        ' opposite directions still count as one direction
        p = New P(P.Pipe(10, "0,0,3000", "6000,0,3000"), P.Pipe(11, "6000,300,3000", "0,300,3000"))
        bll = New MEPCurveSupportBLL(p.Doc, Runs(p, 10, 11), New XYZ(3000, 0, 3000) * P.Mm)
        Assert.That(bll.CheckMEPCurve(), [Is].True)
    End Sub

    Private Shared Sub SetSplitDistanceAndOk(splitDistance As String)
        ' the user types the split distance in the settings window and presses OK
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim f = OpenFormsNow().OfType(Of MEPCurveSupportConfigFrom)().FirstOrDefault(Function(x) x.Visible)
                                   If f Is Nothing Then Return
                                   timer.Stop()
                                   f.Controls.Find("txtSplitDistance", True)(0).Text = splitDistance
                                   CType(f.Controls.Find("btnOk", True)(0), Button).PerformClick()
                               End Sub
        timer.Start()
    End Sub

    <Test>
    Public Sub CommonSettingsAreStoredInTheModelAndReadByTheLayout()
        ' runs one above the other: 100 between the top of the lower one and the bottom of the upper one
        Dim p As New P(P.Pipe(10, "0,0,3000", "6000,0,3000"), P.Pipe(11, "0,0,3200", "6000,0,3200"),
                       P.GenericFamily(30, "CX-门型吊架", "CX-门型吊架_1层"), P.GenericFamily(32, "CX-门型吊架2", "CX-门型吊架_2层"))
        ' defaults (split at 50): the runs need a bar each, and the type for one bar gives way to the one for two
        Dim bll As New MEPCurveSupportBLL(p.Doc, Runs(p, 10, 11), New XYZ(2000, 0, 3000) * P.Mm)
        Assert.That(bll.HBarCount, [Is].EqualTo(2))
        Using t As New Transaction(p.Doc, "create support")
            t.Start()
            Assert.That(bll.CreateSupportInstance("CX-门型吊架_1层").Symbol.Name, [Is].EqualTo("CX-门型吊架_2层"))
            t.RollBack()
        End Using

        ' 支吊架通用设置: split at 200, OK
        SetSplitDistanceAndOk("200")
        Dim message As String = ""
        Assert.That(New CommonSettingsClass().Execute(p.CommandData, message, New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Dim stored = RvtDB.GetDataFromDataStorage(Of SupportConfig)(New RevitDevHelper.DataStorageBLL(p.Doc), DataStorageType.MEPCurveSupportConfig)
        Assert.That(stored, [Is].Not.Null)
        Assert.That(stored.SplitDistance, [Is].EqualTo(200))
        Assert.That(stored.HorizontalDistance, [Is].EqualTo(500), "the other settings are kept")

        ' the layout reads the stored settings: now one bar carries both runs
        bll = New MEPCurveSupportBLL(p.Doc, Runs(p, 10, 11), New XYZ(2000, 0, 3000) * P.Mm)
        Assert.That(bll.SupportConfig.SplitDistance, [Is].EqualTo(200))
        Assert.That(bll.HBarCount, [Is].EqualTo(1))
    End Sub

    <Test>
    Public Sub HangersOnAPickedPipelineAreDeleted()
        ' a pipe at 3000; a hanger around it, one on another pipe, and equipment that touches the pipe
        Dim p As New P(P.Pipe(10, "0,0,3000", "6000,0,3000"), P.Pipe(11, "0,3000,3000", "6000,3000,3000"),
                       P.GenericFamily(30, "U型吊架", "U型吊架"), P.GenericFamily(32, "设备", "设备箱"),
                       P.Instance(40, 31, "3000,0,2850"), P.Instance(41, 31, "3000,3000,2850"), P.Instance(42, 33, "1000,0,2850"))
        p.Pick(10)
        Dim handler As New DeleteHangerEventHandler With {.NewDeleteHangerMode = DeleteHangerMode.Pipeline}
        handler.Execute(p.UIApp)
        Assert.That(p.Element(40), [Is].Null, "the hanger on the picked pipe")
        Assert.That(p.Element(41), [Is].Not.Null, "a hanger on another pipe")
        Assert.That(p.Element(42), [Is].Not.Null, "what is not named as a hanger part stays")
        Assert.That(p.Element(10), [Is].Not.Null, "the pipe stays")
    End Sub

    <Test>
    Public Sub DeletingWithNothingPickedChangesNothing()
        Dim p As New P(P.Pipe(10, "0,0,3000", "6000,0,3000"), P.GenericFamily(30, "U型吊架", "U型吊架"), P.Instance(40, 31, "3000,0,2850"))
        ' only runs can be picked in this mode: a picked hanger alone is no pick
        p.Pick(40)
        Dim handler As New DeleteHangerEventHandler With {.NewDeleteHangerMode = DeleteHangerMode.Pipeline}
        handler.Execute(p.UIApp)
        Assert.That(p.Element(40), [Is].Not.Null)
    End Sub
End Class
