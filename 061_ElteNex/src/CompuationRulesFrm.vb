Imports RaldaZa.Az3D.Base

''' <summary>
''' 计算规则设置. Written from its callers (061 CptRules, 041 SetCalcRule: they hand it the project's
''' CalcuRulesParametersData in CompRulseModelSet and show it) and from its controls, TreeTabControlRulesParametersvb,
''' one for the bill (清单) and one for the quota (定额) rules, parameters and outputs. The window edits a copy; 确定
''' hands the copy to the project document (ProjectDocument3D.AfreshCalcuRulesParametersData, which keeps it and
''' stores its outputs), 取消 drops it. 恢复默认 (the panel) and 恢复当前 (the selected component) take the default
''' rules of the project's bill and quota, as the project database holds them (InitialCalcuRulesParametersData). The
''' panels' import and export buttons have no handler: the tree holds no file layout for them.
''' </summary>
Public Class CompuationRulesFrm
    Inherits Form

    Private _model As CompuationRulesDataModel
    Private ReadOnly tabRules As New TabControl
    Friend WithEvents BillRules As New TreeTabControlRulesParametersvb
    Friend WithEvents QuotaRules As New TreeTabControlRulesParametersvb
    Private WithEvents btnOk As New Button
    Private WithEvents btnCancel As New Button

    ' The title, size, tab names and button texts are chosen here: the tree has no layout of this window.
    Public Sub New()
        Name = "CompuationRulesFrm"
        Text = "计算规则设置"
        Size = New Size(1100, 700)
        StartPosition = FormStartPosition.CenterScreen
        Dim billPage As New TabPage("清单")
        Dim quotaPage As New TabPage("定额")
        BillRules.Dock = DockStyle.Fill
        QuotaRules.Dock = DockStyle.Fill
        billPage.Controls.Add(BillRules)
        quotaPage.Controls.Add(QuotaRules)
        tabRules.TabPages.AddRange({billPage, quotaPage})
        tabRules.Dock = DockStyle.Fill
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 36}
        btnCancel.Text = "取消"
        btnOk.Text = "确定"
        buttons.Controls.AddRange({btnCancel, btnOk})
        Controls.Add(tabRules)
        Controls.Add(buttons)
        AcceptButton = btnOk
        CancelButton = btnCancel
    End Sub

    ''' <summary>
    ''' 计算规则数据: the window shows and edits a copy of it.
    ''' </summary>
    Public Property CompRulseModelSet As CompuationRulesDataModel
        Get
            Return _model
        End Get
        Set(value As CompuationRulesDataModel)
            _model = If(value Is Nothing, Nothing, value.CopyModel())
            BindRules()
        End Set
    End Property

    Private Sub BindRules()
        If _model Is Nothing Then Exit Sub
        BillRules.CalculationParametersDataSource = _model.BillCalculationParametersData
        BillRules.RulesDataSource = _model.BillRulesData
        BillRules.ProjectOutputDataSource = _model.BillCalculationProjectOutputData
        QuotaRules.CalculationParametersDataSource = _model.QuotaCalculationParametersData
        QuotaRules.RulesDataSource = _model.QuotaRulesData
        QuotaRules.ProjectOutputDataSource = _model.QuotaCalculationProjectOutputData
        BillRules.InitUIData()
        QuotaRules.InitUIData()
    End Sub

    Private Shared Function DefaultRules() As CompuationRulesDataModel
        Return AZCommInit.CommInit.ProjectDocment3DManager.InitialCalcuRulesParametersData()
    End Function

    Private Sub Rules_BtnRestoreDefault_ClickEvent(sender As Object, e As EventArgs) Handles BillRules.BtnRestoreDefault_ClickEvent, QuotaRules.BtnRestoreDefault_ClickEvent
        Dim defaults = DefaultRules()
        If tabRules.SelectedIndex = 0 Then
            _model.BillCalculationParametersData = defaults.BillCalculationParametersData
            _model.BillRulesData = defaults.BillRulesData
            _model.BillCalculationProjectOutputData = defaults.BillCalculationProjectOutputData
        Else
            _model.QuotaCalculationParametersData = defaults.QuotaCalculationParametersData
            _model.QuotaRulesData = defaults.QuotaRulesData
            _model.QuotaCalculationProjectOutputData = defaults.QuotaCalculationProjectOutputData
        End If
        BindRules()
    End Sub

    Private Sub Rules_BtnRestoreNow_ClickEvent(sender As Object, e As EventArgs, treeNode As TreeNode) Handles BillRules.BtnRestoreNow_ClickEvent, QuotaRules.BtnRestoreNow_ClickEvent
        Dim defaults = DefaultRules()
        If tabRules.SelectedIndex = 0 Then
            BillRules.GrdRestoreNowData(defaults.BillCalculationParametersData, defaults.BillRulesData, defaults.BillCalculationProjectOutputData)
        Else
            QuotaRules.GrdRestoreNowData(defaults.QuotaCalculationParametersData, defaults.QuotaRulesData, defaults.QuotaCalculationProjectOutputData)
        End If
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        If _model IsNot Nothing Then AZCommInit.CommInit.ProjectDocment3DManager.AfreshCalcuRulesParametersData(_model)
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub
End Class
