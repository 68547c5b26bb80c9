Imports NUnit.Framework
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AZCommInit

''' <summary>
''' 061 ElteNex, quick component class update (command AZQuickCptUpdate, window ClassUpdateToolFrm): the first selected
''' component's type, and every component of that type, are given the chosen class's property set, whose 分类 is the
''' discipline; a discipline itself can't be chosen.
''' </summary>
<TestFixture>
Public Class ElteNexClassUpdateTests
    <OneTimeSetUp>
    Public Sub Session()
        ElteNexWindows.NoUpdateCheck()
    End Sub

    Private Const PipeGuid As String = "6a3c1c55-8d0e-4a53-9d55-2b8f0b3a7c02"

    ''' <summary>A valve family with one type (10), two valves of it (14, 15) and one of another type (16).</summary>
    Private Shared Function Model() As XElement
        Return <Model version="2019">
                   <Level id="2" name="F1" elevation="0"/>
                   <Family id="9" name="闸阀" category="OST_PipeAccessory"><Symbol id="10" name="DN50"/><Symbol id="11" name="DN80"/></Family>
                   <FamilyInstance id="14" symbol="10" level="2" at="1000,1000,0"/>
                   <FamilyInstance id="15" symbol="10" level="2" at="3000,1000,0"/>
                   <FamilyInstance id="16" symbol="11" level="2" at="5000,1000,0"/>
               </Model>
    End Function

    Private Shared Function Run(pick As Func(Of TreeView, TreeNode), ByRef texts As List(Of String)) As Document
        AzProjects.UseShippedFiles()
        AzProjects.WriteConfig(ElteNexWindows.Config())
        Dim doc = AzProjects.OpenModel(Model(), "Valves")
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        data.Application.ActiveUIDocument.Selection.SetElementIds({New ElementId(14)})
        Dim answer = ElteNexWindows.Answer(Of ElteNex.ClassUpdateToolFrm)(
            Sub(frm)
                Dim tree = CType(frm.Controls.Find("tvwClass", True).Single(), TreeView)
                tree.SelectedNode = pick(tree)
                CType(frm.Controls.Find("btnConfirm", True).Single(), Button).PerformClick()
                If frm.Visible Then frm.Close()
            End Sub)
        Using box As New MessageBoxWatcher()
            Assert.That(New ElteNex.AZQuickCptUpdate().Execute(data, "", Nothing), [Is].EqualTo(Result.Succeeded))
            texts = box.Texts
        End Using
        answer.Dispose()
        Return doc
    End Function

    <Test>
    Public Sub TheChosenClassIsGivenToTheTypeAndAllItsComponents()
        Dim texts As List(Of String) = Nothing
        Dim doc = Run(Function(tree) tree.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "给排水").Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "管道"), texts)

        Dim classified = CommInit.PropertyOperate.GetElementIdListWhereByTypeName("管道").Select(Function(i) i.IntegerValue).OrderBy(Function(i) i)
        Assert.That(classified, [Is].EqualTo({10, 14, 15}))
        Assert.That(CommInit.PropertyOperate.GetPropertyValue(doc.GetElement(New ElementId(15)), "分类"), [Is].EqualTo("给排水"))
        Assert.That(texts.Last(), [Is].EqualTo("分类类型修改成功!"))
        CommInit.ProjecDBDispose(doc)
    End Sub

    <Test>
    Public Sub ADisciplineCannotBeChosen()
        Dim texts As List(Of String) = Nothing
        Dim doc = Run(Function(tree) tree.Nodes(0), texts)

        Assert.That(texts, [Is].EqualTo({"不能选择专业名称进行修改,请选择分类名称后再进行该操作！"}))
        Assert.That(CommInit.PropertyOperate.GetElementIdListWhereByTypeName("管道"), [Is].Empty)
        CommInit.ProjecDBDispose(doc)
    End Sub

    <Test>
    Public Sub WithNothingSelectedNoWindowOpens()
        AzProjects.UseShippedFiles()
        AzProjects.WriteConfig(ElteNexWindows.Config())
        Dim doc = AzProjects.OpenModel(Model(), "NoPick")
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        Dim opened As Boolean = False
        Dim answer = ElteNexWindows.Answer(Of ElteNex.ClassUpdateToolFrm)(Sub(frm)
                                                                             opened = True
                                                                             frm.Close()
                                                                         End Sub)
        Using box As New MessageBoxWatcher()
            Assert.That(New ElteNex.AZQuickCptUpdate().Execute(data, "", Nothing), [Is].EqualTo(Result.Succeeded))
            ' the prompt's text is one of the hidden strings, which give back no text here
            Assert.That(box.Texts, [Is].EqualTo({""}))
        End Using
        answer.Dispose()
        Assert.That(opened, [Is].False)
        Assert.That(CommInit.PropertyOperate.GetElementIdListWhereByTypeName("管道"), [Is].Empty)
        CommInit.ProjecDBDispose(doc)
    End Sub
End Class
