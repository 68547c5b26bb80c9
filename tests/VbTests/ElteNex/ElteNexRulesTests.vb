Imports NUnit.Framework
Imports Autodesk.Revit.UI
Imports AZCommInit
Imports RaldaZa.Az3D.Base

''' <summary>
''' 061's 构件计算规则 (CptRules): sets up the installation project, then opens the calculation-rules window
''' (CompuationRulesFrm, modeless) on the project's rules; 确定 stores the edited copy in the project document and its
''' project outputs in the project database. No licence check.
''' </summary>
<TestFixture>
Public Class ElteNexRulesTests
    <Test>
    Public Sub AnOutputAddedToAComponentIsStoredInTheProjectDatabaseOnOk()
        ElteNexWindows.NoUpdateCheck()
        AzProjects.UseShippedFiles()
        Dim doc = AzProjects.OpenModel(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>, "Outputs")
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        Assert.That(CommInit.InitIncludeFuncAndProperty(data, New ElteNex.Init()), [Is].True)
        ' the project's bill rules hold one component, 给排水 / 管道, with no project output yet
        Dim rules = CommInit.ProjectDocment3DManager.CalcuRulesParametersData
        rules.Province = "全国"
        rules.BillRulesData = New List(Of CalcuRulesModel) From {
            New CalcuRulesModel(RaldaZa.AzBase3D.AzSpecialityType.给排水, "管道", "长度", "加弯头", "加弯头", "加弯头", "")}
        rules.QuotaRulesData = New List(Of CalcuRulesModel)
        rules.BillCalculationParametersData = New List(Of CalculationParametersModel)
        rules.QuotaCalculationParametersData = New List(Of CalculationParametersModel)
        rules.BillCalculationProjectOutputData = New List(Of CalculationProjectOutputModel)
        rules.QuotaCalculationProjectOutputData = New List(Of CalculationProjectOutputModel)
        Dim file As String = doc.PathName.Replace("\", "/").Replace(".rvt", ".sdf")

        Dim host = ElteNexWindows.HostWindow()
        Try
            Assert.That(New ElteNex.CptRules().Execute(data, "", Nothing), [Is].EqualTo(Result.Succeeded))
            Dim frm = OpenFormsNow().OfType(Of ElteNex.CompuationRulesFrm)().Single()
            Application.DoEvents()
            ' 项目输出 tab of the bill panel: the component is selected, 添加 gives it a numbered output
            Dim tabs = frm.BillRules.Controls.Find("tabRulseParameter", True).OfType(Of TabControl)().First()
            tabs.SelectedTab = tabs.TabPages.Cast(Of TabPage)().First(Function(p) p.Text = "项目输出")
            Application.DoEvents()
            Dim add = frm.BillRules.Controls.Find("btnProjectOutputAdd", True).First()
            add.GetType().GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(add, {EventArgs.Empty})
            frm.Controls.OfType(Of FlowLayoutPanel)().First().Controls.OfType(Of Button)().First(Function(b) b.Text = "确定").PerformClick()
            Application.DoEvents()
        Finally
            host.Close()
        End Try

        Dim outputs = CommInit.ProjectDocment3DManager.CalcuRulesParametersData.BillCalculationProjectOutputData
        Assert.That(outputs.Select(Function(o) o.CptName & " " & o.ProjectCode), [Is].EqualTo({"管道 PC1"}))
        Assert.That(rules.BillCalculationProjectOutputData, [Is].Empty)
        Assert.That(AzProjects.Scalar(file, "select count(*) from Proj_CalculationProjectOutput_Bill where CptName = '管道' and ProjectCode = 'PC1' and SpecialtyName = '给排水'"), [Is].EqualTo(1))
        CommInit.ProjecDBDispose(doc)
    End Sub

    Private Shared Sub Click(control As Control)
        control.GetType().GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(control, {EventArgs.Empty})
    End Sub

    <Test>
    Public Sub RestoreDefaultTakesBackTheDefaultRulesOfTheProjectDatabase()
        ElteNexWindows.NoUpdateCheck()
        AzProjects.UseShippedFiles()
        ' the project database's bill rules (national bill of 2013, the project's default): 给排水 / 管道 takes 加弯头
        Dim template As String = IO.Path.Combine(AzProjects.AddInFolder, "Data", "Default", "MainDB.sdf")
        AzProjects.Execute(template,
            "create table Az_ComputationRules_Bill (SpecialtyName nvarchar(50), CptName nvarchar(50), CalcuItem nvarchar(50), IncreaseAndDecrease nvarchar(200), Value nvarchar(100), Description nvarchar(100), ProvinceName nvarchar(10), Year int, Remark nvarchar(100))",
            "insert into Az_ComputationRules_Bill values ('给排水', '管道', '长度', '加弯头、加三通', '加弯头', '', '全国', 2013, '')",
            "create table Az_CalculationParameters_Bill (SpecialtyName nvarchar(50), CptName nvarchar(50), RulesClassificationName nvarchar(50), RulesAttributeName nvarchar(50), RulesAttributeValue nvarchar(50), AttributeName nvarchar(50), AttributeValue nvarchar(50), AliasAttributeValue nvarchar(50), Size nvarchar(50), RuleName nvarchar(50), IncreaseAndDecreaseValue nvarchar(50), Value nvarchar(100), Description nvarchar(100), ProvinceName nvarchar(10), Year int, Remark nvarchar(100))",
            "create table Az_CalculationProjectOutput_Bill (SpecialtyName nvarchar(50), CptName nvarchar(50), ProjectCode nvarchar(50), ProjectName nvarchar(50), Dw nvarchar(50), CalcuItem nvarchar(50), Description nvarchar(100), Fjcc nvarchar(100), ProvinceName nvarchar(10), Year int, Remark nvarchar(100), orderId int)")
        Dim doc = AzProjects.OpenModel(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>, "Restore")
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        Assert.That(CommInit.InitIncludeFuncAndProperty(data, New ElteNex.Init()), [Is].True)
        Assert.That(CommInit.ProjectDocment3DManager.CalcuRulesParametersData.BillRulesData.Single().ChangeValue, [Is].EqualTo("加弯头"))

        Dim edited As String = Nothing
        Dim host = ElteNexWindows.HostWindow()
        Try
            Assert.That(New ElteNex.CptRules().Execute(data, "", Nothing), [Is].EqualTo(Result.Succeeded))
            Dim frm = OpenFormsNow().OfType(Of ElteNex.CompuationRulesFrm)().Single()
            Application.DoEvents()
            ' 加三通 is taken in, then 恢复默认 puts back the default rule
            Dim lists = frm.BillRules.Controls.Find("dmsListBox", True).OfType(Of ElteNex.DoubleMoveSelectionListbox)().First().Controls.OfType(Of ListBox)().ToList()
            lists(0).SelectedItem = "加三通"
            Click(lists(0).Parent.Controls.OfType(Of Button)().First(Function(b) b.Text = ">"))
            edited = CType(frm.BillRules.RulesDataSource.Single(), CalcuRulesModel).ChangeValue
            Click(frm.BillRules.Controls.Find("sbtnRestoreDefault_QD", True).First())
            frm.Controls.OfType(Of FlowLayoutPanel)().First().Controls.OfType(Of Button)().First(Function(b) b.Text = "确定").PerformClick()
            Application.DoEvents()
        Finally
            host.Close()
        End Try

        Assert.That(edited.Split(","c, "、"c), [Is].EqualTo({"加弯头", "加三通"}))
        Assert.That(CommInit.ProjectDocment3DManager.CalcuRulesParametersData.BillRulesData.Single().ChangeValue, [Is].EqualTo("加弯头"))
        CommInit.ProjecDBDispose(doc)
    End Sub
End Class
