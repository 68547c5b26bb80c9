' Lets the user edit, for one HvacKindProject, which summation formulas are shown and the
' conversion parameters of each pipe and duct category. The constructor loads the check boxes from
' the project document's OptionsShowSumFormula and the project's SumConditionManager. It gives the
' same kindProject to every tab editor and removes tabs whose parameter object is missing.
' Changing the tab sets the shared Add and Delete buttons, and those buttons forward to the editor
' of the selected tab. OK writes the check boxes back, calls Save on every editor and
' SaveConditonData on the condition editor, and Cancel writes nothing itself.
Imports RaldaZa.AzBase3D.Document
Imports RaldaZa.AzBase3D.BaseData
Imports RaldaZa.AzCommon3D.AzData

Namespace AzControl
Public Class HvacSumParamForm
    Inherits Form
#Region "成员"
    ''' <summary>
    ''' The project being edited; set once in the constructor and never Nothing after it.
    ''' </summary>
    Private ReadOnly kindProject As HvacKindProject
#End Region
    Public Sub New(ByVal kindProject As HvacKindProject)
        ' Every later line dereferences kindProject, so a null argument is rejected here rather
        ' than failing partway through setup.
        If kindProject Is Nothing Then
            Throw New Exception("构造函数参数""kindProject""不能为Nothing(C#为null)！")
        End If

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Me.kindProject = kindProject
        ' Appends the speciality to the designer caption, e.g. a caption "Params" becomes
        ' "Params-[<SpecialityCategory>]".
        Me.Text &= "-[" & Me.kindProject.SpecialityCategory.ToString & "]"

        ' These flags live on the project document reached through SingleProject, not on
        ' kindProject itself; btnOk_Click writes the same object back.
        Dim optionsShowSumFormula As OptionsShowSumFormula = kindProject.SingleProject.ProjectDocument.OptionsShowSumFormula
        Me.chkPhysicalFormula.Checked = optionsShowSumFormula.ShowHvacPhysicalSumFormula
        Me.chkAirDuctArea.Checked = optionsShowSumFormula.ShowAirDuctAreaFormula
        Me.chkAirDuctHanger.Checked = optionsShowSumFormula.ShowAirDuctHangerFormula
        Me.chkAirDuctHangerPaint.Checked = optionsShowSumFormula.ShowAirDuctHangerPaintFormula
        Me.chkAirDuctInsulate.Checked = optionsShowSumFormula.ShowAirDuctInsulateFormula
        Me.chkAirDuctPaint.Checked = optionsShowSumFormula.ShowAirDuctPaintFormula
        Me.chkAirDuctProectiveLayer.Checked = optionsShowSumFormula.ShowAirDuctProtectiveLayerFormula
        Me.chkHvacPipeHanger.Checked = optionsShowSumFormula.ShowHvacPipeHangerFormula
        Me.chkHvacPipePaint.Checked = optionsShowSumFormula.ShowHvacPipePaintFormula
        Me.chkHvacPipeInsulate.Checked = optionsShowSumFormula.ShowHvacPipeInsulateFormula
        Me.chkHvacPipeProtective.Checked = optionsShowSumFormula.ShowHvacPipeProtectiveLayerFormula
        ' Read from the live manager; only btnOk_Click writes this flag back.
        Me.chkSumCondition.Checked = Me.kindProject.SumConditionManager.IsSumByCondition

        ' Editors must receive KindProject before the handler call below, because that handler
        ' reads each editor's KindProject to decide whether Add and Delete appear.
        Me.AirDuctHangerEditor.KindProject = kindProject
        Me.AirDuctValveDeductEditor.KindProject = kindProject
        Me.AirDuctHangerPaintEditor.KindProject = kindProject
        Me.ConduitHangerEditor.KindProject = kindProject
        Me.ConduitPaintEditor.KindProject = kindProject
        Me.ConduitInsulationEditor.KindProject = kindProject
        ' Calls the handler directly so the buttons match the tab selected when the form opens,
        ' before any user tab change has raised the event.
        tacConvertParam_SelectedIndexChanged(Me.tacConvertparam, New EventArgs)


        ' If the conduit hanger tab was selected, the handler call above has already shown both
        ' buttons for it, so they are hidden again when that tab is removed.
        If kindProject.ConduitHanger Is Nothing Then
            Me.tacConvertparam.TabPages.Remove(Me.tapConduitHanger)
            Me.btnAdd.Visible = False
            Me.btnDelete.Visible = False
        End If

        ' The insulate tab is dropped both when the parameter is absent and when its FormatType is
        ' "A"; the paint tab below follows the same rule.
        If kindProject.ConduitInsulate Is Nothing OrElse kindProject.ConduitInsulate.FormatType = "A" Then
            Me.tacConvertparam.TabPages.Remove(Me.tapConduitInsulate)
        End If

        If kindProject.ConduitPaint Is Nothing OrElse kindProject.ConduitPaint.FormatType = "A" Then
            Me.tacConvertparam.TabPages.Remove(Me.tapConduitPaint)
        End If

        ' The air duct hanger, hanger paint and valve deduct tabs are removed only when their
        ' parameter is Nothing, whatever their FormatType.
        If kindProject.AirDuctHanger Is Nothing Then
            Me.tacConvertparam.TabPages.Remove(Me.tapAirDuctHanger)
        End If

        If kindProject.AirDuctHangerPaint Is Nothing Then
            Me.tacConvertparam.TabPages.Remove(Me.tapAirDuctHangerPaint)
        End If

        If kindProject.AirDuctValveDeduct Is Nothing Then
            Me.tacConvertparam.TabPages.Remove(Me.tapAirDuctValve)
        End If

        Me.cheSumCondition.KindProject = Me.kindProject

        ' The condition editor is given a deep copy, so its edits are not made on the project's
        ' own manager.
        Dim shadowSumConditionManager As SumConditionManager = kindProject.SumConditionManager.DeepClone
        Me.cheSumCondition.SumConditionManager = shadowSumConditionManager
    End Sub

    ''' <summary>
    ''' Both buttons start hidden and each branch may only turn them on. A conduit hanger tab always
    ''' shows them, a valve deduct tab shows them whenever its parameter exists, and the other tabs
    ''' show them only when FormatType is "B". Example: an air duct hanger with FormatType "A"
    ''' leaves both hidden.
    ''' </summary>
    Private Sub tacConvertParam_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tacConvertparam.SelectedIndexChanged
        Me.btnAdd.Visible = False
        Me.btnDelete.Visible = False
        If Me.tacConvertparam.SelectedTab.Equals(Me.tapConduitHanger) Then
            Me.btnAdd.Visible = True
            Me.btnDelete.Visible = True
        ElseIf Me.tacConvertparam.SelectedTab.Equals(Me.tapAirDuctHanger) Then
            ' An editor without KindProject or a missing parameter returns early, which leaves the
            ' buttons hidden from the reset above.
            If Me.AirDuctHangerEditor.KindProject Is Nothing Then
                Return
            End If
            Dim shadowIConvertParam As IConvertParam = Me.AirDuctHangerEditor.KindProject.AirDuctHanger
            If shadowIConvertParam Is Nothing Then
                Return
            End If
            If shadowIConvertParam.FormatType = "B" Then
                Me.btnAdd.Visible = True
                Me.btnDelete.Visible = True
            End If

        ElseIf Me.tacConvertparam.SelectedTab.Equals(Me.tapConduitInsulate) Then
            If Me.ConduitInsulationEditor.KindProject Is Nothing Then
                Return
            End If
            Dim shadowIConvertParam As IConvertParam = Me.ConduitInsulationEditor.KindProject.ConduitInsulate
            If shadowIConvertParam Is Nothing Then
                Return
            End If
            If shadowIConvertParam.FormatType = "B" Then
                Me.btnAdd.Visible = True
                Me.btnDelete.Visible = True
            End If
        ElseIf Me.tacConvertparam.SelectedTab.Equals(Me.tapAirDuctHangerPaint) Then
            If Me.AirDuctHangerPaintEditor.KindProject Is Nothing Then
                Return
            End If
            Dim shadowIConvertParam As IConvertParam = Me.AirDuctHangerPaintEditor.KindProject.AirDuctHangerPaint
            If shadowIConvertParam Is Nothing Then
                Return
            End If
            If shadowIConvertParam.FormatType = "B" Then
                Me.btnAdd.Visible = True
                Me.btnDelete.Visible = True
            End If

        ElseIf Me.tacConvertparam.SelectedTab.Equals(Me.tapConduitPaint) Then
            If Me.ConduitPaintEditor.KindProject Is Nothing Then
                Return
            End If
            Dim shadowIConvertParam As IConvertParam = Me.ConduitPaintEditor.KindProject.ConduitPaint
            If shadowIConvertParam Is Nothing Then
                Return
            End If
            If shadowIConvertParam.FormatType = "B" Then
                Me.btnAdd.Visible = True
                Me.btnDelete.Visible = True
            End If

        ElseIf Me.tacConvertparam.SelectedTab.Equals(Me.tapAirDuctHanger) Then

            If Me.AirDuctHangerEditor.KindProject Is Nothing Then
                Return
            End If
            Dim shadowIConvertParam As IConvertParam = Me.AirDuctHangerEditor.KindProject.AirDuctHanger
            If shadowIConvertParam Is Nothing Then
                Return
            End If
            If shadowIConvertParam.FormatType = "B" Then
                Me.btnAdd.Visible = True
                Me.btnDelete.Visible = True
            End If

        ElseIf Me.tacConvertparam.SelectedTab.Equals(Me.tapAirDuctValve) Then

            If Me.AirDuctValveDeductEditor.KindProject Is Nothing Then
                Return
            End If

            Dim shadowIConvertParam As IConvertParam = Me.AirDuctValveDeductEditor.KindProject.AirDuctValveDeduct
            If shadowIConvertParam Is Nothing Then
                Return
            End If
            Me.btnAdd.Visible = True
            Me.btnDelete.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Forwards Add to the editor whose tab is selected; the button is visible only on tabs the
    ''' selection handler allowed.
    ''' </summary>
    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        If Me.tacConvertparam.SelectedTab.Equals(Me.tapConduitHanger) Then
            Me.ConduitHangerEditor.Add()
        ElseIf Me.tacConvertparam.SelectedTab.Equals(Me.tapConduitInsulate) Then
            Me.ConduitInsulationEditor.Add()
        ElseIf Me.tacConvertparam.SelectedTab.Equals(Me.tapConduitPaint) Then
            Me.ConduitPaintEditor.Add()
        ElseIf Me.tacConvertparam.SelectedTab.Equals(Me.tapAirDuctHanger) Then
            Me.AirDuctHangerEditor.Add()
        ElseIf Me.tacConvertparam.SelectedTab.Equals(Me.tapAirDuctHangerPaint) Then
            Me.AirDuctHangerPaintEditor.Add()
        ElseIf Me.tacConvertparam.SelectedTab.Equals(Me.tapAirDuctValve) Then
            Me.AirDuctValveDeductEditor.Add()
        End If
    End Sub

    ''' <summary>
    ''' Mirrors btnAdd_Click: the selected tab decides which editor removes an entry.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        If Me.tacConvertparam.SelectedTab.Equals(Me.tapConduitHanger) Then
            Me.ConduitHangerEditor.Delete()
        ElseIf Me.tacConvertparam.SelectedTab.Equals(Me.tapConduitInsulate) Then
            Me.ConduitInsulationEditor.Delete()
        ElseIf Me.tacConvertparam.SelectedTab.Equals(Me.tapConduitPaint) Then
            Me.ConduitPaintEditor.Delete()
        ElseIf Me.tacConvertparam.SelectedTab.Equals(Me.tapAirDuctHanger) Then
            Me.AirDuctHangerEditor.Delete()
        ElseIf Me.tacConvertparam.SelectedTab.Equals(Me.tapAirDuctHangerPaint) Then
            Me.AirDuctHangerPaintEditor.Delete()
        ElseIf Me.tacConvertparam.SelectedTab.Equals(Me.tapAirDuctValve) Then
            Me.AirDuctValveDeductEditor.Delete()
        End If
    End Sub

    ''' <summary>
    ''' Copies each check box into the shared options object, the reverse of the constructor's
    ''' loading.
    ''' </summary>
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click

        Dim optionsShowSumFormula As OptionsShowSumFormula = kindProject.SingleProject.ProjectDocument.OptionsShowSumFormula
        optionsShowSumFormula.ShowHvacPhysicalSumFormula = Me.chkPhysicalFormula.Checked
        optionsShowSumFormula.ShowAirDuctAreaFormula = Me.chkAirDuctArea.Checked
        optionsShowSumFormula.ShowAirDuctHangerFormula = Me.chkAirDuctHanger.Checked
        optionsShowSumFormula.ShowAirDuctHangerPaintFormula = Me.chkAirDuctHangerPaint.Checked
        optionsShowSumFormula.ShowAirDuctInsulateFormula = Me.chkAirDuctInsulate.Checked
        optionsShowSumFormula.ShowAirDuctPaintFormula = Me.chkAirDuctPaint.Checked
        optionsShowSumFormula.ShowAirDuctProtectiveLayerFormula = Me.chkAirDuctProectiveLayer.Checked
        optionsShowSumFormula.ShowHvacPipeHangerFormula = Me.chkHvacPipeHanger.Checked
        optionsShowSumFormula.ShowHvacPipePaintFormula = Me.chkHvacPipePaint.Checked
        optionsShowSumFormula.ShowHvacPipeProtectiveLayerFormula = Me.chkHvacPipeProtective.Checked
        optionsShowSumFormula.ShowHvacPipeInsulateFormula = Me.chkHvacPipeInsulate.Checked
        ' Save is called on all six editors, including those whose tabs the constructor removed.
        Me.ConduitHangerEditor.Save()
        Me.ConduitInsulationEditor.Save()
        Me.ConduitPaintEditor.Save()
        Me.AirDuctHangerEditor.Save()
        Me.AirDuctHangerPaintEditor.Save()
        Me.AirDuctValveDeductEditor.Save()

        ' Commits the condition editor's data before the flag below is set.
        Me.cheSumCondition.SaveConditonData()
        ' Because the flag is set after SaveConditonData, it lands on whatever manager kindProject
        ' holds once that save has run.
        kindProject.SumConditionManager.IsSumByCondition = Me.chkSumCondition.Checked


        ' DialogResult OK lets a ShowDialog caller tell a confirmed edit from a cancelled one.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes with Cancel and leaves the options, flag and editors unsaved by this form.
    ''' </summary>
    Private Sub btnCannel_Click(sender As Object, e As EventArgs) Handles btnCannel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
End Namespace
