Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NUnit.Framework
Imports WelreMex
Imports P = VbTests.WelreMexProject

''' <summary>
''' 040 WelreMex through the commands: 部件生成 (AssemblyInstanceExecute → AssemblyInstanceForm.ExecuteCreate, which
''' picks again after each batch until the user stops), 核查列表 (AssemblyRenameExecute → AssemblyReportForm), and
''' 拾取点 (PickPointExecute, a chain of point picks).
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class AssemblyCommandTests
    <TearDown>
    Public Sub CloseWindows()
        For Each f In OpenFormsNow()
            f.Close()
        Next
    End Sub

    Private Shared Function Model() As P
        Return New P(P.GenericFamily(30, "预制件", "预制件"),
                     P.Instance(40, 31, "0,0,0"), P.Instance(41, 31, "3000,0,0"), P.Instance(42, 31, "6000,0,0"))
    End Function

    Private Shared Function Assemblies(p As P) As List(Of AssemblyInstance)
        Return New FilteredElementCollector(p.Doc).OfClass(GetType(AssemblyInstance)).Cast(Of AssemblyInstance)().ToList()
    End Function

    ''' <summary>The picked elements become one assembly each, numbered along the model; the next pick finds them
    ''' taken (already in an assembly), which ends the picking.</summary>
    <Test>
    Public Sub AssemblyGenerationMakesOneNumberedAssemblyPerPickedElement()
        Dim p = Model()
        p.Pick(42, 40)
        Assert.That(New AssemblyInstanceExecute().Execute(p.CommandData, "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Dim made = Assemblies(p).OrderBy(Function(a) a.AssemblyTypeName).ToList()
        Assert.That(made.Select(Function(a) a.AssemblyTypeName), [Is].EqualTo({"部件 001", "部件 002"}))
        Assert.That(made.Select(Function(a) a.GetMemberIds().Single().IntegerValue), [Is].EqualTo({40, 42}))
        Assert.That(p.Element(40).AssemblyInstanceId, [Is].EqualTo(made(0).Id))
        Assert.That(New FilteredElementCollector(p.Doc).OfClass(GetType(View)).Cast(Of View)().Count(Function(v) v.IsAssemblyView), [Is].EqualTo(20))
    End Sub

    ''' <summary>组合生成 with another prefix: all picked elements make one assembly.</summary>
    <Test>
    Public Sub CombinedGenerationMakesOneAssemblyOfAllPicked()
        Dim p = Model()
        ' the window of a first run stays open (Esc at its pick); the user sets it up and runs the command again
        Assert.That(New AssemblyInstanceExecute().Execute(p.CommandData, "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Dim form = OpenFormsNow().OfType(Of AssemblyInstanceForm)().Single()
        CType(form.Controls.Find("rdoMulti", True).Single(), RadioButton).Checked = True
        form.Controls.Find("txtPrefix", True).Single().Text = "构件"
        p.Pick(40, 41, 42)
        Assert.That(New AssemblyInstanceExecute().Execute(p.CommandData, "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Assert.That(OpenFormsNow().OfType(Of AssemblyInstanceForm)().Count(), [Is].EqualTo(1))
        Dim made = Assemblies(p).Single()
        Assert.That(made.AssemblyTypeName, [Is].EqualTo("构件 001"))
        Assert.That(made.GetMemberIds().Select(Function(i) i.IntegerValue).OrderBy(Function(i) i), [Is].EqualTo({40, 41, 42}))
    End Sub

    ''' <summary>核查列表 lists each assembly type that an assembly uses, by its number (3 before 12), with the members'
    ''' types under it; 重新排序 numbers the types again without gaps and lists them anew.</summary>
    <Test>
    Public Sub CheckListShowsTypesInNumberOrderAndReorderClosesTheGaps()
        Dim p = Model()
        Using t As New Transaction(p.Doc, "x")
            t.Start()
            For Each pair In {(40, "部件 12"), (41, "部件 3"), (42, "部件 7")}
                AssemblyInstance.Create(p.Doc, {New ElementId(pair.Item1)}, p.Element(pair.Item1).Category.Id).AssemblyTypeName = pair.Item2
            Next
            t.Commit()
        End Using
        ' 部件 7's assembly is gone, its type stays
        Using t As New Transaction(p.Doc, "x")
            t.Start()
            p.Doc.Delete(p.Element(42).AssemblyInstanceId)
            t.Commit()
        End Using
        Assert.That(New AssemblyRenameExecute().Execute(p.CommandData, "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Dim form = OpenFormsNow().OfType(Of AssemblyReportForm)().Single()
        Dim tree = CType(form.Controls.Find("treeReport", True).Single(), DevExpress.XtraTreeList.TreeList)
        Dim rows = Function() CType(tree.DataSource, IEnumerable(Of ComponentFunctionLib.TreeNodeItem)).Select(Function(r) If(r.ParentID = -1, "", "  ") & r.Text).ToArray()
        Assert.That(rows(), [Is].EqualTo({"部件 3", "  预制件", "部件 12", "  预制件"}))

        Using New MessageBoxWatcher()
            CType(form.Controls.Find("btnReorder", True).Single(), Button).PerformClick()
        End Using
        Assert.That(New FilteredElementCollector(p.Doc).OfClass(GetType(AssemblyType)).Select(Function(t) t.Name).OrderBy(Function(n) n), [Is].EqualTo({"部件 001", "部件 002", "部件 003"}))
        Assert.That(CType(p.Doc.GetElement(p.Element(40).AssemblyInstanceId), AssemblyInstance).AssemblyTypeName, [Is].EqualTo("部件 003"))
        Assert.That(rows(), [Is].EqualTo({"部件 001", "  预制件", "部件 003", "  预制件"}))
    End Sub
End Class
