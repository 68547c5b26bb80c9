' A dialog that lets the user choose which parts of an XML template to import into a project
' document. The constructor adds three fixed root nodes to the tree. The Load handler then adds
' one branch for each kind project, with that branch's calculation-parameter names taken from the
' template. OK reads the check marks back by node position and key to build an
' OptionsTemplateImport, then hands it and the template to ProjectDocument.ImportTemplate. The
' root nodes must therefore keep the order they are built in.
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.Document
Imports RaldaZa.AzCommon3D.AzData

Namespace AzControl
Public Class TemplateImportForm
    ''' <summary>
    ''' The template is kept unchanged from construction until OK passes it to ImportTemplate; Load
    ''' only reads it.
    ''' </summary>
    Private ReadOnly xmlTemplate As Xml.XmlDocument
    Private ReadOnly projectDocument As ProjectDocument
    Public Sub New(ByVal projecDoc As ProjectDocument, ByVal xmlTemplate As Xml.XmlDocument)
        If projecDoc Is Nothing Then
            Throw New Exception("构造函数参数""projectDoc""不能为null！")
        End If
        If xmlTemplate Is Nothing Then
            Throw New Exception("构造函数参数""xmlTemplate""不能为null！")
        End If
        Me.InitializeComponent()
        Me.projectDocument = projecDoc
        ' Root node 0 depends on the document pattern. OK tells the two variants apart by the
        ' node's Name, so those key strings must match the checks there.
        If projectDocument.Pattern = ProjectDocumentPattern.PunctualFee Then
            tvwImportParam.Nodes.Add("GlobalCalcParam", "全局计算参数")
        Else
            tvwImportParam.Nodes.Add("ComponentMarkFormat", "构件图元文本格式")
        End If
        ' Roots 1 and 2 are read by index in btnOK_Click, and kind-project branches begin at index
        ' 3.
        tvwImportParam.Nodes.Add("UserMatchData", "清单、定额套用")
        tvwImportParam.Nodes.Add("OptionsShowSumFormula", "汇总计算式选项")
        '-----------------------------------------------------------------------------------
        Me.xmlTemplate = xmlTemplate
    End Sub
    Private Sub TemplateImportForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Each child of KindProjectItem contributes one list of calculation-parameter names,
        ' chosen by its SpecialityCategory attribute.
        Dim xmlNodeUnderXmlDocument = xmlTemplate.SelectSingleNode("/Template/KindProjectItem")
        Dim specialityCategory As AzSpecialityCategory = Nothing
        Dim listOfCivilCalcParam As List(Of String) = Nothing
        Dim listOfFittingCalcParam As List(Of String) = Nothing
        Dim listOfExactInstaCalcParam As List(Of String) = Nothing
        For Each xmlElementUnderKindProjectItem As Xml.XmlElement In xmlNodeUnderXmlDocument
            ' Elements whose attribute is missing or does not parse as AzSpecialityCategory are
            ' ignored. A later element of the same category replaces the list of an earlier one.
            If Not [Enum].TryParse(xmlElementUnderKindProjectItem.GetAttribute("SpecialityCategory"), specialityCategory) Then
                Continue For
            End If
            Dim listOfCalcParam As New List(Of String)
            Dim xmlNodeUnderKindProjctTemplate As Xml.XmlNode = xmlElementUnderKindProjectItem.SelectSingleNode("./CalculateParameter")
            For Each xmlElementUnderCalcParam As Xml.XmlElement In xmlNodeUnderKindProjctTemplate
                listOfCalcParam.Add(xmlElementUnderCalcParam.GetAttribute("DataName"))
            Next
            ' Only two categories get their own list; every other parsed category fills the third
            ' list.
            If specialityCategory = AzSpecialityCategory.电气工程 Then
                listOfCivilCalcParam = listOfCalcParam
            ElseIf specialityCategory = AzSpecialityCategory.水暖工程 Then
                listOfFittingCalcParam = listOfCalcParam
            Else
                listOfExactInstaCalcParam = listOfCalcParam
            End If
        Next
        For Each singleProject In projectDocument.SingleProjectItem
            For Each kindProject In singleProject.KindProjectItem
                Select Case kindProject.SpecialityCategory
                    Case AzSpecialityCategory.电气工程
                        ' In VB, Continue For here continues the kindProject loop, not the Select.
                        ' A kind project of these three categories is left out of the tree when
                        ' the template has no parameter list for it.
                        If listOfCivilCalcParam Is Nothing Then
                            Continue For
                        End If
                    Case AzSpecialityCategory.水暖工程
                        If listOfFittingCalcParam Is Nothing Then
                            Continue For
                        End If
                    Case AzSpecialityCategory.通风空调
                        If listOfExactInstaCalcParam Is Nothing Then
                            Continue For
                        End If
                End Select
                ' The node key is the kind-project ID as text. OK converts it back with CByte, so
                ' IDs must lie in 0 to 255.
                Dim treeNodeUnderKindProjectItem = tvwImportParam.Nodes.Add(kindProject.ID.ToString, kindProject.Name & "(" & kindProject.SpecialityCategory.ToString & ")")
                ' Child order matters, because OK reads index 0 as grouping, 1 as summary
                ' condition, 2 as system setting and 3 as calculation parameters.
                Dim treeNodeUnderGroderParamItem = treeNodeUnderKindProjectItem.Nodes.Add("自定义分级")
                Dim treeNodeUnderSumcondItem = treeNodeUnderKindProjectItem.Nodes.Add("汇总条件")
                Dim treeNodeUnderSystemItem = treeNodeUnderKindProjectItem.Nodes.Add("系统设置")
                treeNodeUnderGroderParamItem.ToolTipText = "实物量报表自定义分级设置"
                treeNodeUnderSumcondItem.ToolTipText = "汇总量报表自定义汇总条件数据"
                treeNodeUnderSystemItem.ToolTipText = "系统设置自定义数据"
                Dim listOfConcerningProject As List(Of String) = Nothing
                Dim treeNodeUnderCalcParamItem = treeNodeUnderKindProjectItem.Nodes.Add("计算参数")
                ' This uses the same category-to-list mapping as the template scan, so a
                ' third-list category other than 通风空调 shares that list.
                If kindProject.SpecialityCategory = AzSpecialityCategory.电气工程 Then
                    listOfConcerningProject = listOfCivilCalcParam
                ElseIf kindProject.SpecialityCategory = AzSpecialityCategory.水暖工程 Then
                    listOfConcerningProject = listOfFittingCalcParam
                Else
                    listOfConcerningProject = listOfExactInstaCalcParam
                End If
                For Each singleParamText In listOfConcerningProject
                    treeNodeUnderCalcParamItem.Nodes.Add(singleParamText)
                Next
            Next
        Next
        tvwImportParam.ExpandAll()
    End Sub
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim optionsTemplateImport As New OptionsTemplateImport
        ' For example, with a PunctualFee document the node is named GlobalCalcParam, so checking
        ' it sets GlobalCalcParam True and ComponentGraphicMarkFormat False. Leaving it unchecked
        ' clears both flags.
        If tvwImportParam.Nodes.Item(0).Checked Then
            'Global calc param
            If tvwImportParam.Nodes.Item(0).Name = "GlobalCalcParam" Then
                optionsTemplateImport.GlobalCalcParam = True
                optionsTemplateImport.ComponentGraphicMarkFormat = False
            Else
                optionsTemplateImport.GlobalCalcParam = False
                optionsTemplateImport.ComponentGraphicMarkFormat = True
            End If
        Else
            optionsTemplateImport.GlobalCalcParam = False
            optionsTemplateImport.ComponentGraphicMarkFormat = False
        End If
        optionsTemplateImport.UserMatchData = tvwImportParam.Nodes.Item(1).Checked
        optionsTemplateImport.OptionsShowSumFormula = tvwImportParam.Nodes.Item(2).Checked
        If tvwImportParam.Nodes.Count > 3 Then
            Dim calcParamResult As CalculateParameterType
            For indexOfNode = 3 To tvwImportParam.Nodes.Count - 1
                Dim treeNodeUnderKindProjectItem = tvwImportParam.Nodes.Item(indexOfNode)
                Dim optionKindProjectTemplateImport As New OptionKindProjectTemplateImport
                ' The key set in Load is converted back into an ID to find the matching kind
                ' project.
                Dim singleKindProject = projectDocument.GetKindProjectById(CByte(treeNodeUnderKindProjectItem.Name))
                optionKindProjectTemplateImport.PhysicalGroupParam = treeNodeUnderKindProjectItem.Nodes.Item(0).Checked
                optionKindProjectTemplateImport.SumCondition = treeNodeUnderKindProjectItem.Nodes.Item(1).Checked
                optionKindProjectTemplateImport.SystemItem = treeNodeUnderKindProjectItem.Nodes.Item(2).Checked
                For Each singleCalcParamNode As TreeNode In treeNodeUnderKindProjectItem.Nodes.Item(3).Nodes
                    If Not singleCalcParamNode.Checked Then
                        Continue For
                    End If
                    ' The node text is the template's DataName. Names that are not
                    ' CalculateParameterType members are skipped silently, even when checked.
                    If Not [Enum].TryParse(singleCalcParamNode.Text, calcParamResult) Then
                        Continue For
                    End If
                    optionKindProjectTemplateImport.CalcParamItem.Add(calcParamResult)
                Next
                ' Kind projects with nothing selected are not added, so the import receives only
                ' entries that carry work.
                If optionKindProjectTemplateImport.ExistImportItem Then
                    optionsTemplateImport.KindProjectItem.Add(singleKindProject, optionKindProjectTemplateImport)
                End If
            Next
        End If
        ' The dialog closes with OK only after an import has run. With nothing selected it warns
        ' and stays open so the user can adjust the selection.
        If optionsTemplateImport.ExistImportItem Then
            projectDocument.ImportTemplate(xmlTemplate, optionsTemplateImport)
            MessageBox.Show(Me, "导入完成！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Else
            MessageBox.Show(Me, "导入失败，未选择任何导入项！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' No DialogResult is set here. Closing a form shown modally reports Cancel, and the
        ' document is left untouched.
        Me.Close()
    End Sub

    Private Sub tsrMnuSelectAll_Click(sender As Object, e As EventArgs) Handles tsrMnuSelectAll.Click
        ' The three menu commands only change check marks; nothing is imported until OK reads
        ' them.
        tvwImportParam.SetAllNodeCheckState(True)
    End Sub

    Private Sub tsrMnuSelectOther_Click(sender As Object, e As EventArgs) Handles tsrMnuSelectOther.Click
        tvwImportParam.InvertAllNodeChecked()
    End Sub

    Private Sub tsrMnuClearSelected_Click(sender As Object, e As EventArgs) Handles tsrMnuClearSelected.Click
        tvwImportParam.SetAllNodeCheckState(False)
    End Sub
End Class
End Namespace
