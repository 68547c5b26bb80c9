Imports Autodesk.Revit.DB
Imports NUnit.Framework
Imports WelreMex
Imports P = VbTests.WelreMexProject

''' <summary>
''' 040 WelreMex, renaming components (属性改名 and 图形改名 end in the same replacement): each picked column gets
''' the type named for it, duplicated from its own type once per name; a type of that name in the family, in any case,
''' is taken as it is.
''' </summary>
<TestFixture>
Public Class ReplaceTests
    <Test>
    Public Sub ColumnsAreMovedToTypesOfTheirNewNames()
        Dim column = Function(id As Integer, x As Integer) <Column id=<%= id %> symbol="31" at=<%= x & ",0,0" %> rotation="0" baseLevel="2" baseOffset="0" topLevel="3" topOffset="0"/>
        Dim p As New P(<Family id="30" name="混凝土柱" category="OST_StructuralColumns">
                           <Symbol id="31" name="500x500"><Param name="b" type="Length" value="500"/><Param name="h" type="Length" value="500"/></Symbol>
                           <Symbol id="32" name="kz2"><Param name="b" type="Length" value="500"/><Param name="h" type="Length" value="500"/></Symbol>
                       </Family>,
                       column(40, 0), column(41, 3000), column(42, 6000), column(43, 9000))
        ' what 属性改名 builds from the picked columns: one item for each, with the name made of its parameters
        Dim items As New List(Of ElementReplaceItem)
        For Each e In {(40, "KZ1"), (41, "KZ1"), (42, "KZ2")}
            items.Add(New ElementReplaceItem(New ElementId(e.Item1), e.Item2, "500x500", New ElementId(e.Item1)))
        Next
        Using New MessageBoxWatcher()
            Dim bll As New ElementReplaceBLL(p.Doc, TargetType.柱, items)
            bll.ExecuteReplace()
        End Using
        Dim typeOf_ = Function(id As Integer) CType(p.Element(id), FamilyInstance).Symbol
        Assert.That(typeOf_(40).Name, [Is].EqualTo("KZ1"))
        Assert.That(typeOf_(41).Id, [Is].EqualTo(typeOf_(40).Id), "one new type for one name")
        Assert.That(typeOf_(40).Family.Name, [Is].EqualTo("混凝土柱"))
        Assert.That(typeOf_(42).Id.IntegerValue, [Is].EqualTo(32), "the type there already, named in another case")
        Assert.That(typeOf_(43).Name, [Is].EqualTo("500x500"), "a column not picked keeps its type")
        Assert.That(New FilteredElementCollector(p.Doc).OfClass(GetType(FamilySymbol)).Select(Function(s) s.Name).OrderBy(Function(n) n),
                    [Is].EqualTo({"500x500", "KZ1", "kz2"}))
    End Sub
End Class
