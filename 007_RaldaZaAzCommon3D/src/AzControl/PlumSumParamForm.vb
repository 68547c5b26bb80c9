' Dialog for a plumbing kind project's summary settings. The constructor copies the document's
' show-formula options and the sum-by-condition flag into checkboxes, and hands the project to the
' hanger, paint, insulation and sum-condition editors. The sum-condition editor gets a deep clone
' rather than the project's own manager. The OK button writes the checkboxes back, saves every
' editor and then closes. The tab-change handler shows Add/Delete only for tabs whose parameter
' format allows editing rows.
Namespace AzControl
Friend Class PlumSumParamForm
#Region "结构函数"

    Public Sub New(kindProject As AzData.PlumbingKindProject)
        ' The guard runs before InitializeComponent, so a null project fails before any control is
        ' built.
        If kindProject Is Nothing Then Throw New Exception("构造函数参数""kindProject""不能为Nothing(C#为null)！")
        InitializeComponent()
        Me.kindProject = kindProject

        ' Appends the category to the designer title, e.g. "Title" becomes "Title-[category]".
        Me.Text &= $"-[{Me.kindProject.SpecialityCategory}]"

        ' The checkboxes start from the document options; the options are written back only in
        ' btnOK_Click.
        Dim [option] = kindProject.SingleProject.ProjectDocument.OptionsShowSumFormula
        chkPhysicalFormula.Checked = [option].ShowPlumPhysicalSumFormula    '实物量汇总
        chkPlumPipeHanger.Checked = [option].ShowPlumPipeHangerFormula     '管道支架
        chkPlumPipePaint.Checked = [option].ShowPlumPipePaintFormula      '管道刷漆
        chkPlumPipeInsulate.Checked = [option].ShowPlumPipeInsulateFormula   '管道保温
        chkPlumPipeProtective.Checked = [option].ShowPlumPipeProtectiveLayerFormula  '管道保护层
        chkSumCondition.Checked = Me.kindProject.SumConditionManager.IsSumByCondition  '按条件汇总

        cheConduitHanger.KindProject = kindProject    ' 管道支架
        cheConduitPaint.KindProject = kindProject     ' 管道刷漆
        cheConduitInsulation.KindProject = kindProject   ' 管道保温

        cheSumCondition.KindProject = kindProject     ' 汇总条件

        '深度克隆，用于 取消 时的回滚。
        Dim sumConditionManagerClone = kindProject.SumConditionManager.DeepClone()
        ' The editor works on the copy, so the project's own SumConditionManager is not the object
        ' it edits.
        cheSumCondition.SumConditionManager = sumConditionManagerClone

        ' Calls the handler directly so Add/Delete visibility matches the initially selected tab
        ' before any user tab change.
        tacConvertParam_SelectedIndexChanged(tacConvertParam, New EventArgs)

        ' With no hanger parameters the hanger tab is removed and Add/Delete are hidden outright.
        If kindProject.ConduitHanger Is Nothing Then
            tacConvertParam.TabPages.Remove(tapConduitHanger)
            btnAdd.Visible = False
            btnDelete.Visible = False
        End If
        ' A missing insulation or paint parameter, or format "A", drops the tab. The hanger tab is
        ' kept for "A", but the handler leaves its buttons hidden.
        If kindProject.ConduitInsulate Is Nothing OrElse kindProject.ConduitInsulate.FormatType = "A" Then  'A类不显示
            tacConvertParam.TabPages.Remove(tapConduitInsulation)
        End If
        If kindProject.ConduitPaint Is Nothing OrElse kindProject.ConduitPaint.FormatType = "A" Then  'A类不显示
            tacConvertParam.TabPages.Remove(tapConduitPaint)
        End If
    End Sub

#End Region

#Region "字段"

    Private ReadOnly kindProject As AzData.PlumbingKindProject ' 水暖类别工程

#End Region

#Region "事件处理函数"

    ''' <summary>
    ''' Routes Add to the editor on the selected tab; any other tab does nothing.
    ''' </summary>
    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        If tacConvertParam.SelectedTab.Equals(tapConduitHanger) Then
            cheConduitHanger.Add()
        ElseIf tacConvertParam.SelectedTab.Equals(tapConduitPaint) Then
            cheConduitPaint.Add()
        ElseIf tacConvertParam.SelectedTab.Equals(tapConduitInsulation) Then
            cheConduitInsulation.Add()
        End If
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        If tacConvertParam.SelectedTab.Equals(tapConduitHanger) Then  '管道支架
            cheConduitHanger.Delete()
        ElseIf tacConvertParam.SelectedTab.Equals(tapConduitPaint) Then  '管道刷漆
            cheConduitPaint.Delete()
        ElseIf tacConvertParam.SelectedTab.Equals(tapConduitInsulation) Then  '管道保温
            cheConduitInsulation.Delete()
        End If
    End Sub


    ''' <summary>
    ''' Commit order: document options, then the three editors, then the condition data, then the
    ''' sum-by-condition flag.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

        '汇总选项
        Dim [option] = kindProject.SingleProject.ProjectDocument.OptionsShowSumFormula


        [option].ShowPlumPhysicalSumFormula = chkPhysicalFormula.Checked  '实物量汇总
        [option].ShowPlumPipeHangerFormula = chkPlumPipeHanger.Checked '管道支架
        [option].ShowPlumPipePaintFormula = chkPlumPipePaint.Checked  '管道刷漆
        [option].ShowPlumPipeInsulateFormula = chkPlumPipeInsulate.Checked   '管道保温
        [option].ShowPlumPipeProtectiveLayerFormula = chkPlumPipeProtective.Checked  '管道保护层

        cheConduitHanger.Save()     '管道支架
        cheConduitInsulation.Save() '管道保温
        cheConduitPaint.Save()      '管道刷漆
        Me.cheSumCondition.SaveConditonData()   '汇总条件保存

        '按条件汇总
        kindProject.SumConditionManager.IsSumByCondition = Me.chkSumCondition.Checked

        '关闭窗体
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Nothing from the checkboxes or the cloned condition manager is written back on cancel.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Buttons are hidden first, so any tab not matched below, or an editor without a project,
    ''' leaves them hidden.
    ''' </summary>
    Private Sub tacConvertParam_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tacConvertParam.SelectedIndexChanged
        btnAdd.Visible = False
        btnDelete.Visible = False

        If tacConvertParam.SelectedTab.Equals(tapConduitHanger) Then  '管道支架
            If cheConduitHanger.KindProject Is Nothing Then Return

            Dim paramRatio = cheConduitHanger.KindProject.ConduitHanger

            ' Hanger rows can be added or deleted for format "B" or "C".
            If (paramRatio IsNot Nothing) AndAlso (paramRatio.FormatType = "B" OrElse paramRatio.FormatType = "C") Then 'A类不显示
                btnAdd.Visible = True
                btnDelete.Visible = True
            End If
        ElseIf (tacConvertParam.SelectedTab.Equals(tapConduitPaint)) Then  '管道刷漆
            If cheConduitPaint.KindProject Is Nothing Then Return

            Dim paramRatio = cheConduitPaint.KindProject.ConduitPaint
            ' Paint allows editing only for format "B".
            If (paramRatio IsNot Nothing) AndAlso paramRatio.FormatType = "B" Then 'A类不显示
                btnAdd.Visible = True
                btnDelete.Visible = True
            End If
        ElseIf (tacConvertParam.SelectedTab.Equals(tapConduitInsulation)) Then  '管道保温
            If cheConduitInsulation.KindProject Is Nothing Then Return

            Dim paramRatio = cheConduitPaint.KindProject.ConduitInsulate
            ' Insulation, like paint, allows editing only for format "B".
            If (paramRatio IsNot Nothing) AndAlso paramRatio.FormatType = "B" Then 'A类不显示
                btnAdd.Visible = True
                btnDelete.Visible = True
            End If
        End If
    End Sub


#End Region

End Class
End Namespace
