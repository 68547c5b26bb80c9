Imports Autodesk.Revit.DB
Imports NUnit.Framework
Imports WelreMex
Imports P = VbTests.WelreMexProject

''' <summary>
''' 040 WelreMex, assemblies: 部件生成 makes one assembly of each picked element in order along the model, numbers
''' them on from the highest number there is and makes each new assembly type its views; 核查列表 closes the gaps in the
''' numbering. Then the rule that a type still used by an assembly not picked keeps its name.
''' </summary>
<TestFixture>
Public Class AssemblyTests
    Private Shared Function Model() As P
        Return New P(P.GenericFamily(30, "预制件", "预制件"),
                     P.Instance(40, 31, "0,0,0"), P.Instance(41, 31, "3000,0,0"), P.Instance(42, 31, "6000,0,0"), P.Instance(43, 31, "9000,0,0"))
    End Function

    ''' <summary>What 部件生成 does with the elements picked (AssemblyInstanceForm.ExecuteCreate, one assembly each).</summary>
    Private Shared Function CreateAssemblies(p As P, bll As AssemblyInstanceBLL, ParamArray ids As Integer()) As List(Of AssemblyInstance)
        Dim created As New List(Of AssemblyInstance)
        Using trans As New Transaction(p.Doc)
            trans.Start("create assemblyInstance")
            Dim initNumbers As Integer = bll.GetMaxNumber(bll.Prefix)
            For Each kv In bll.OrderElements(ids.Select(Function(i) p.Element(i)).ToList())
                created.Add(AssemblyInstance.Create(p.Doc, {kv.Value.Id}, kv.Value.Category.Id))
            Next
            trans.Commit()
            trans.Start("rename and view")
            bll.RenameInstances(created, bll.Prefix, initNumbers)
            bll.CreateViews(created)
            trans.Commit()
        End Using
        Return created
    End Function

    Private Shared Function TypeNames(p As P) As String()
        Return New FilteredElementCollector(p.Doc).OfClass(GetType(AssemblyType)).Select(Function(t) t.Name).OrderBy(Function(n) n).ToArray()
    End Function

    <Test>
    Public Sub AssembliesAreNumberedOnAndGetTheirViews()
        Dim p = Model()
        Dim bll As New AssemblyInstanceBLL(p.Doc)
        ' an assembly numbered 2 is there already
        Dim first = CreateAssemblies(p, bll, 43)
        Using t As New Transaction(p.Doc, "x")
            t.Start()
            first(0).AssemblyTypeName = "部件 002"
            t.Commit()
        End Using
        Assert.That(bll.GetMaxNumber("部件"), [Is].EqualTo(2))

        ' picked in another order than they stand
        Dim made = CreateAssemblies(p, bll, 42, 40)
        Assert.That(made.Select(Function(a) a.GetMemberIds().Single().IntegerValue), [Is].EqualTo({40, 42}), "in order along x")
        Assert.That(made.Select(Function(a) a.AssemblyTypeName), [Is].EqualTo({"部件 003", "部件 004"}))
        ' ten views for each new type, none again for the type that had them
        Dim views = New FilteredElementCollector(p.Doc).OfClass(GetType(View)).Cast(Of View)().Where(Function(v) v.IsAssemblyView).ToList()
        Assert.That(views.Count, [Is].EqualTo(30))
        Assert.That(views.Where(Function(v) v.AssociatedAssemblyInstanceId = made(1).Id).Count(), [Is].EqualTo(10))
        Assert.That(views.All(Function(v) v.DetailLevel = ViewDetailLevel.Coarse))

        ' 核查列表 renumbers the types without gaps once 部件 003 is gone
        Using t As New Transaction(p.Doc, "x")
            t.Start()
            p.Doc.Delete(made(0).Id)
            p.Doc.Delete(made(0).GetTypeId())
            t.Commit()
        End Using
        bll.ReorderAssemblyType()
        Assert.That(TypeNames(p), [Is].EqualTo({"部件 001", "部件 002"}))
        Assert.That(made(1).AssemblyTypeName, [Is].EqualTo("部件 002"))
    End Sub

    <Test>
    Public Sub ATypeSharedWithAnAssemblyNotPickedKeepsItsName()
        Dim p = Model()
        Dim bll As New AssemblyInstanceBLL(p.Doc)
        Dim made = CreateAssemblies(p, bll, 40, 41)
        ' the two assemblies are alike: one type
        Using t As New Transaction(p.Doc, "x")
            t.Start()
            made(1).AssemblyTypeName = made(0).AssemblyTypeName
            t.Commit()
        End Using
        Dim sharedName As String = made(0).AssemblyTypeName
        Using t As New Transaction(p.Doc, "x")
            t.Start()
            bll.RenameInstances({made(0)}.ToList(), "构件", 0)
            t.Commit()
        End Using
        Assert.That(made(0).AssemblyTypeName, [Is].EqualTo(sharedName))
        ' both picked: the type takes the new name
        Using t As New Transaction(p.Doc, "x")
            t.Start()
            bll.RenameInstances(made, "构件", 0)
            t.Commit()
        End Using
        Assert.That(made.Select(Function(a) a.AssemblyTypeName), [Is].EqualTo({"构件 001", "构件 001"}))
    End Sub

    <Test>
    Public Sub TwoPickedOfATypeSharedWithOneNotPickedKeepItsName()
        Dim p = Model()
        Dim bll As New AssemblyInstanceBLL(p.Doc)
        Dim made = CreateAssemblies(p, bll, 40, 41, 42)
        Using t As New Transaction(p.Doc, "x")
            t.Start()
            made(1).AssemblyTypeName = made(0).AssemblyTypeName
            made(2).AssemblyTypeName = made(0).AssemblyTypeName
            t.Commit()
        End Using
        Dim sharedName As String = made(0).AssemblyTypeName
        ' two of the three picked: the type is still shared, so it keeps its name
        Using t As New Transaction(p.Doc, "x")
            t.Start()
            bll.RenameInstances({made(0), made(1)}.ToList(), "构件", 0)
            t.Commit()
        End Using
        Assert.That(made.Select(Function(a) a.AssemblyTypeName), [Is].All.EqualTo(sharedName))
    End Sub
End Class
