Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NUnit.Framework
Imports WelreMex
Imports P = VbTests.WelreMexProject

''' <summary>
''' 040 WelreMex, 支管支架 at picked points (PickBranchPipeSupportClass): the command loads its two support
''' families (侧抱支架, 防晃支架) from the add-in's RFA\&lt;version&gt;\支吊架族 folder (the shipped files) before the user
''' picks; then a support goes on each pipe picked (a pick needs the point of its click, which the test queues).
''' </summary>
<TestFixture>
Public Class BranchSupportTests
    <TearDown>
    Public Sub CloseWindows()
        For Each f In OpenFormsNow().OfType(Of PickBranchPipeSupportForm)().ToList()
            f.Close()
        Next
    End Sub

    <Test>
    Public Sub TheSupportFamiliesAreLoadedFromTheAddInsFolder()
        Dim p As New P(P.Pipe(10, "0,0,3000", "6000,0,3000"))
        ' the user presses Esc at the first pick
        Dim message As String = ""
        Assert.That(New PickBranchPipeSupportClass().Execute(p.CommandData, message, New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Dim symbols = New FilteredElementCollector(p.Doc).OfClass(GetType(FamilySymbol)).Cast(Of FamilySymbol)().ToList()
        Assert.That(symbols.Select(Function(s) s.Family.Name).OrderBy(Function(n) n), [Is].EqualTo({"侧抱支架", "防晃支架"}))
        Assert.That(symbols.All(Function(s) s.IsActive), "ready to be placed")
        Assert.That(New FilteredElementCollector(p.Doc).OfClass(GetType(FamilyInstance)).Count(), [Is].EqualTo(0))
        ' a second run finds them in the model and loads nothing again
        Assert.That(New PickBranchPipeSupportClass().Execute(p.CommandData, message, New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Assert.That(New FilteredElementCollector(p.Doc).OfClass(GetType(Family)).Count(), [Is].EqualTo(2))
    End Sub

    ''' <summary>A duct (no 直径) picked after a pipe is refused and the user picks again: the command keeps the support
    ''' placed on the pipe (a failed command's changes are rolled back).</summary>
    <Test>
    Public Sub ADuctPickedAfterAPipeIsRefusedAndTheSupportStays()
        Dim p As New P(<Pipe id="10" level="2" from="0,0,3000" to="6000,0,3000" diameter="50"><Param name="直径" type="Length" value="50"/></Pipe>,
                       <Duct id="20" level="2" from="0,2000,3000" to="6000,2000,3000" width="400" height="200"/>)
        ' the user picks the pipe, then the duct, then presses Esc
        p.UIApp.ActiveUIDocument.Selection.QueueClicks({New ElementId(10), New ElementId(20)}, {New XYZ(1000, 0, 3000) * P.Mm, New XYZ(1000, 2000, 3000) * P.Mm})
        Using w As New MessageBoxWatcher()
            Assert.That(New PickBranchPipeSupportClass().Execute(p.CommandData, "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
            Assert.That(w.Texts, [Is].EqualTo({"请选择合适的管道"}))
        End Using
        Assert.That(New FilteredElementCollector(p.Doc).OfClass(GetType(FamilyInstance)).Count(), [Is].EqualTo(1))
    End Sub

    ''' <summary>On a pipe running at 45° the support lies along the pipe, as on one along an axis.</summary>
    <Test>
    Public Sub TheSupportLiesAlongADiagonalPipe()
        Dim p As New P(P.Pipe(10, "0,0,3000", "3000,3000,3000"), P.GenericFamily(30, "侧抱支架", "侧抱支架"))
        Dim form As New PickBranchPipeSupportForm()
        form.usesymbol = CType(p.Element(31), FamilySymbol)
        Dim direction = CType(CType(p.Element(10).Location, LocationCurve).Curve, Line).Direction
        Dim ins As FamilyInstance
        Using t As New Transaction(p.Doc, "place")
            t.Start()
            ins = form.CreateInstance(p.Doc, New XYZ(5, 5, 10), direction, CType(p.Element(10), Plumbing.Pipe))
            t.Commit()
        End Using
        Assert.That(ins.FacingOrientation.CrossProduct(direction).GetLength(), [Is].LessThan(0.000001))
    End Sub
End Class
