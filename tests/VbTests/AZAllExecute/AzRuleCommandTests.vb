Imports System.IO
Imports NUnit.Framework
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AZCommInit
Imports RaldaZa.Az3D.Base

''' <summary>
''' 041's 钢筋属性设置 (RabarPropertySetting): binds the ten shared parameters it creates (through the version layer's
''' ExternalDefinitionCreationOptions) in the host's shared parameter file to rebar and fabric, then lets the user pick
''' rebar until cancelled. 041's 设置计算规则 (SetCalcRule): sets up the installation project, then edits its
''' calculation rules in CompuationRulesFrm (shown modally). Neither has a licence check.
''' </summary>
<TestFixture>
Public Class AzRuleCommandTests
    <Test>
    Public Sub RebarMarkSettingBindsItsSharedParameterToRebarAndFabric()
        Dim doc = AzProjects.OpenModel(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>, "Marks")
        ' the host's shared parameter file (its option), holding the group the command looks for
        Dim file As String = Path.Combine(Path.GetTempPath(), "shared-" & Guid.NewGuid().ToString("N") & ".txt")
        IO.File.WriteAllLines(file, {"*META" & vbTab & "VERSION" & vbTab & "MINVERSION", "META" & vbTab & "2" & vbTab & "1",
                                     "*GROUP" & vbTab & "ID" & vbTab & "NAME", "GROUP" & vbTab & "1" & vbTab & "3D_Modeling"})
        doc.Application.SharedParametersFilename = file
        Dim result As Result
        Dim host = ElteNexWindows.HostWindow()
        Try
            ' no rebar is picked: the pick is cancelled, which closes the window and ends the command
            result = New AZAllExecuteCommand.RabarPropertySetting().Execute(New ExternalCommandData(New UIApplication(doc.Application)), "", Nothing)
        Finally
            host.Close()
        End Try
        Assert.That(result, [Is].EqualTo(Result.Succeeded))

        Dim bound As New List(Of Tuple(Of Definition, Binding))
        Dim it = doc.ParameterBindings.ForwardIterator()
        While it.MoveNext()
            bound.Add(Tuple.Create(it.Key, CType(it.Current, Binding)))
        End While
        Assert.That(bound.Select(Function(b) b.Item1.Name), [Is].EqualTo({"绘制方式", "楼层开放", "地下标记", "基点标记", "楼板标记", "基坑", "残疾坡道", "初绘状态", "外部分栋", "设置分栋"}))
        Assert.That(CType(bound(0).Item1, ExternalDefinition).ParameterType, [Is].EqualTo(ParameterType.Text))
        Dim categories = CType(bound(0).Item2, InstanceBinding).Categories
        For Each c In {BuiltInCategory.OST_Rebar, BuiltInCategory.OST_FabricAreas, BuiltInCategory.OST_FabricReinforcement}
            Assert.That(categories.Contains(doc.Settings.Categories.Item(c)), [Is].True, c.ToString())
        Next
        IO.File.Delete(file)
    End Sub

    <Test>
    Public Sub CalculationRuleSettingStoresTheEditedRulesOnOk()
        ElteNexWindows.NoUpdateCheck()
        AzProjects.UseShippedFiles()
        Dim doc = AzProjects.OpenModel(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>, "CalcRules")
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        Assert.That(CommInit.InitIncludeFuncAndProperty(data, New ElteNex.Init()), [Is].True)
        ' one bill rule of the project: 给排水 / 管道 length, with 加弯头 taken in
        Dim rules = CommInit.ProjectDocment3DManager.CalcuRulesParametersData
        rules.BillRulesData = New List(Of CalcuRulesModel) From {
            New CalcuRulesModel(RaldaZa.AzBase3D.AzSpecialityType.给排水, "管道", "长度", "加弯头、加三通、加阀门", "加弯头", "加弯头", "")}
        rules.QuotaRulesData = New List(Of CalcuRulesModel)
        rules.BillCalculationParametersData = New List(Of CalculationParametersModel)
        rules.QuotaCalculationParametersData = New List(Of CalculationParametersModel)
        rules.BillCalculationProjectOutputData = New List(Of CalculationProjectOutputModel)
        rules.QuotaCalculationProjectOutputData = New List(Of CalculationProjectOutputModel)
        Dim before = rules.BillRulesData(0)

        Dim tree As List(Of String) = Nothing
        Using box As New MessageBoxWatcher(),
              editor As New ModalFormDriver(Of ElteNex.CompuationRulesFrm)(
                  Sub(frm)
                      Dim panel = frm.BillRules
                      Dim treeView = panel.Controls.Find("treeCpt_QD", True).OfType(Of TreeView)().First()
                      tree = treeView.Nodes.Cast(Of TreeNode)().SelectMany(Function(n) {n.Text}.Concat(n.Nodes.Cast(Of TreeNode)().Select(Function(c) c.Text))).ToList()
                      ' the rules tab lists the component's rule; 加三通 is moved to the taken side by a double click
                      Dim tabs = panel.Controls.Find("tabContRulesParameters", True).OfType(Of ElteNex.TabControlRulesParameters)().First()
                      tabs.Controls.Find("tabRulseParameter", True).OfType(Of TabControl)().First().SelectedIndex = 0
                      Dim lists = frm.Controls.Find("dmsListBox", True).OfType(Of ElteNex.DoubleMoveSelectionListbox)().First().Controls.OfType(Of ListBox)().ToList()
                      lists(0).SelectedItem = "加三通"
                      lists(0).GetType().GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(lists(0), {EventArgs.Empty})
                      frm.Controls.OfType(Of FlowLayoutPanel)().First().Controls.OfType(Of Button)().First(Function(b) b.Text = "确定").PerformClick()
                  End Sub)
            Assert.That(New AZAllExecuteCommand.SetCalcRule().Execute(data, "", Nothing), [Is].EqualTo(Result.Succeeded))
            Assert.That(editor.Failure, [Is].Null)
            Assert.That(editor.Seen, [Is].True)
        End Using
        Assert.That(tree, [Is].EqualTo({"给排水", "管道"}))
        ' the project now holds the edited copy; the rule the window was handed is as it was
        Dim after = CommInit.ProjectDocment3DManager.CalcuRulesParametersData
        Assert.That(after, [Is].Not.SameAs(rules))
        Dim taken = after.BillRulesData.Single()
        Assert.That(taken.ChangeValue.Split(","c, "、"c), [Is].EqualTo({"加弯头", "加三通"}))
        Assert.That(taken.IsUpdateChangeValue(), [Is].True)
        Assert.That(before.ChangeValue, [Is].EqualTo("加弯头"))
        CommInit.ProjecDBDispose(doc)
    End Sub
End Class
