Imports NUnit.Framework
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AZCommInit

''' <summary>
''' 061 ElteNex, quick element view and filter (快速图元查看与过滤, command AZFilterClass): the selection is grouped by
''' family type and size (the "DN" of the size label dropped) into the rows that the filter window lists.
''' </summary>
<TestFixture>
Public Class ElteNexFilterTests
    <OneTimeSetUp>
    Public Sub Session()
        ElteNexWindows.NoUpdateCheck()
    End Sub

    Private Shared Function Pipe(id As Integer, y As Integer, size As String) As XElement
        Return <Pipe id=<%= id %> level="2" from=<%= "0," & y & ",3000" %> to=<%= "6000," & y & ",3000" %> diameter="100">
                   <Param name="族与类型" type="Text" value="管道类型: 镀锌钢管"/>
                   <Param name="类型名称" type="Text" value="镀锌钢管"/>
                   <Param name="风管管件尺寸标注" type="Text" value=<%= size %>/>
               </Pipe>
    End Function

    <Test>
    Public Sub TheSelectionIsListedByTypeAndSize()
        AzProjects.UseShippedFiles()
        Dim doc = AzProjects.OpenModel(<Model version="2019">
                                           <Level id="2" name="F1" elevation="0"/>
                                           <%= Pipe(10, 0, "DN100") %>
                                           <%= Pipe(11, 1000, "DN100") %>
                                           <%= Pipe(12, 2000, "DN150") %>
                                       </Model>, "Filter")
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        data.Application.ActiveUIDocument.Selection.SetElementIds({New ElementId(10), New ElementId(11), New ElementId(12)})

        Dim rows As List(Of Object) = Nothing
        Dim answer = ElteNexWindows.Answer(Of ElteNex.filterFrm)(
            Sub(frm)
                Dim tree = CType(frm.Controls.Find("treeListType", True).Single(), DevExpress.XtraTreeList.TreeList)
                rows = CType(tree.DataSource, IEnumerable).Cast(Of Object)().ToList()
                frm.Close()
            End Sub)
        Using box As New MessageBoxWatcher()
            Assert.That(New ElteNex.AZFilterClass().Execute(data, "", Nothing), [Is].EqualTo(Result.Succeeded))
        End Using
        answer.Dispose()

        Assert.That(rows, [Is].Not.Null, "the filter window did not open")
        Assert.That(rows.Select(Function(r) CStr(ElteNexWindows.Prop(r, "SizeStr"))), [Is].EqualTo({"100", "150"}))
        Assert.That(rows.Select(Function(r) CType(ElteNexWindows.Prop(r, "ChildrenList"), IList).Count), [Is].EqualTo({2, 1}))
        Assert.That(rows.Select(Function(r) CStr(ElteNexWindows.Prop(r, "TypeName"))).Distinct(), [Is].EqualTo({"镀锌钢管"}))
        CommInit.ProjecDBDispose(doc)
    End Sub

    <Test>
    Public Sub AnElementWithoutASizeIsNotListedUnderThePreviousOnesSize()
        AzProjects.UseShippedFiles()
        Dim bare = Pipe(11, 1000, "")
        bare.<Param>.Single(Function(p) p.@name = "风管管件尺寸标注").Remove()
        Dim doc = AzProjects.OpenModel(<Model version="2019">
                                           <Level id="2" name="F1" elevation="0"/>
                                           <%= Pipe(10, 0, "DN100") %>
                                           <%= bare %>
                                       </Model>, "FilterBare")
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        data.Application.ActiveUIDocument.Selection.SetElementIds({New ElementId(10), New ElementId(11)})

        Dim rows As List(Of Object) = Nothing
        Dim answer = ElteNexWindows.Answer(Of ElteNex.filterFrm)(
            Sub(frm)
                rows = CType(CType(frm.Controls.Find("treeListType", True).Single(), DevExpress.XtraTreeList.TreeList).DataSource, IEnumerable).Cast(Of Object)().ToList()
                frm.Close()
            End Sub)
        Using box As New MessageBoxWatcher()
            Assert.That(New ElteNex.AZFilterClass().Execute(data, "", Nothing), [Is].EqualTo(Result.Succeeded))
        End Using
        answer.Dispose()

        Assert.That(rows, [Is].Not.Null, "the filter window did not open")
        Assert.That(rows.Select(Function(r) CStr(ElteNexWindows.Prop(r, "SizeStr"))), [Is].EqualTo({"100", ""}))
        Assert.That(rows.Select(Function(r) CType(ElteNexWindows.Prop(r, "ChildrenList"), IList).Count), [Is].EqualTo({1, 1}))
        CommInit.ProjecDBDispose(doc)
    End Sub
End Class
