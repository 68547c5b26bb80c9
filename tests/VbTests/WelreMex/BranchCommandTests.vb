Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.UI
Imports NUnit.Framework
Imports WelreMex
Imports P = VbTests.WelreMexProject

''' <summary>
''' 040 WelreMex, branch pipes through the commands: 支管支架 (BranchPipeSupportClass with BranchPipeSupportForm: an
''' anti-sway support 400 from each open end of the picked branch, a side-hold support in the middle of a run between
''' two others) and 支架下料 (BranchPipeCuttingMaterialClass → BranchPipeCuttingMaterialForm: the fitting at the end of
''' a picked pipe is moved so that the pipe comes out at a whole number of modules).
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class BranchCommandTests
    <TearDown>
    Public Sub CloseWindows()
        For Each f In OpenFormsNow()
            f.Close()
        Next
    End Sub

    ''' <summary>A horizontal DN50 pipe at 3000 (x in mm), with its diameter and length as a Chinese host names them.</summary>
    Private Shared Function Pipe(id As Integer, fromX As Integer, toX As Integer) As XElement
        Return <Pipe id=<%= id %> level="2" from=<%= fromX & ",0,3000" %> to=<%= toX & ",0,3000" %> diameter="50">
                   <Param name="直径" type="Length" value="50"/><Param name="长度" type="Length" value=<%= toX - fromX %>/>
               </Pipe>
    End Function

    ''' <summary>Joins the end of one pipe to the start of the next with a union.</summary>
    Private Shared Sub Join(p As P, ParamArray ids As Integer())
        Using t As New Transaction(p.Doc, "join")
            t.Start()
            For i = 0 To ids.Length - 2
                Dim a = CType(p.Element(ids(i)), Pipe).ConnectorManager.Connectors.Cast(Of Connector)().Last()
                Dim b = CType(p.Element(ids(i + 1)), Pipe).ConnectorManager.Connectors.Cast(Of Connector)().First()
                p.Doc.Create.NewUnionFitting(a, b)
            Next
            t.Commit()
        End Using
    End Sub

    Private Shared Function SupportsAt(p As P, familyName As String) As Double()
        Return New FilteredElementCollector(p.Doc).OfClass(GetType(FamilyInstance)).Cast(Of FamilyInstance)() _
            .Where(Function(f) f.Symbol IsNot Nothing AndAlso f.Symbol.Family.Name = familyName) _
            .Select(Function(f) Math.Round(CType(f.Location, LocationPoint).Point.X / P.Mm)).OrderBy(Function(x) x).ToArray()
    End Function

    <Test>
    Public Sub BranchSupportsGoNearTheOpenEndsAndInTheMiddleRun()
        Dim p As New P(Pipe(10, 0, 2000), Pipe(11, 2000, 5000), Pipe(12, 5000, 7000),
                       P.GenericFamily(30, "侧抱支架", "侧抱支架"), P.GenericFamily(32, "防晃支架", "防晃支架"))
        Join(p, 10, 11, 12)
        ' the user clicks the first pipe, then presses Esc
        p.UIApp.ActiveUIDocument.Selection.QueuePicks({New ElementId(10)}, {New XYZ(1000, 0, 3000) * P.Mm})
        Using w As New MessageBoxWatcher()
            Assert.That(New BranchPipeSupportClass().Execute(p.CommandData, "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
            Assert.That(w.Texts, [Is].EqualTo({"生成成功"}))
        End Using
        Assert.That(SupportsAt(p, "防晃支架"), [Is].EqualTo({400, 6600}))
        Assert.That(SupportsAt(p, "侧抱支架"), [Is].EqualTo({3500}))
    End Sub

    <Test>
    Public Sub CuttingMovesTheFittingSoThePipeIsWholeModules()
        ' 2450 long: with modules of 500 it is cut at 2500, so the fitting at its end goes 50 further along it
        Dim p As New P(Pipe(10, 0, 2450), Pipe(11, 2450, 5000))
        Join(p, 10, 11)
        Dim fitting = New FilteredElementCollector(p.Doc).OfCategory(BuiltInCategory.OST_PipeFitting).OfClass(GetType(FamilyInstance)).Single()
        Assert.That(New BranchPipeCuttingMaterialClass().Execute(p.CommandData, "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Dim form = OpenFormsNow().OfType(Of BranchPipeCuttingMaterialForm)().Single()
        form.Controls.Find("ComboBoxEdit1", True).Single().Text = "500"
        ' 单根: the user picks the pipe, then the fitting
        p.UIApp.ActiveUIDocument.Selection.QueuePicks(New ElementId(10), fitting.Id)
        Using w As New MessageBoxWatcher()
            CType(form.Controls.Find("singlebtn", True).Single(), Button).PerformClick()
            Assert.That(w.Texts, [Is].Empty)
        End Using
        Assert.That(CType(fitting.Location, LocationPoint).Point.X / P.Mm, [Is].EqualTo(2500).Within(0.001))
    End Sub

    <Test>
    Public Sub ALongPipeAtASlightSlopeCountsAsHorizontal()
        ' 6000 long, falling 30 (0.5 %)
        Dim p As New P(P.Pipe(10, "0,0,3030", "6000,0,3000"))
        Assert.That(BranchPipeCuttingMaterialForm.IsHorizontalPipe(CType(p.Element(10), Pipe)))
    End Sub
End Class
