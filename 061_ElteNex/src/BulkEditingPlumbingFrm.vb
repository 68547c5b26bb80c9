' Lets the user choose plumbing attributes and hands them back to the caller as a PlumbingModel
' through ConfirmEvent. On load the speciality box is filled; each speciality choice refills the
' system-type box. Confirm checks that material and connection are filled in, then raises the
' event and closes.
Imports RaldaZa.ArrangeWpf.UI.Pm
Imports RaldaZa.AzBase3D
Public Class BulkEditingPlumbingFrm
    Public Delegate Sub ConfirmDelegateEvent(m As PlumbingModel)
    Public Event ConfirmEvent As ConfirmDelegateEvent

    Private Sub sbtnCancel_Click(sender As Object, e As EventArgs) Handles sbtnCancel.Click
        Me.Close()
    End Sub

    Private Sub sbtnConfirm_Click(sender As Object, e As EventArgs) Handles sbtnConfirm.Click
        Dim model As New PlumbingModel
        ' Only material and connection are checked because both type boxes are filled with a first
        ' item already selected.
        If String.IsNullOrEmpty(cmboxMaterial.Text) Then
            MsgBox("请输入材质！", MsgBoxStyle.OkOnly, "提示")
            cmboxMaterial.Focus()
        ElseIf String.IsNullOrEmpty(cmboxConnect.Text) Then
            MsgBox("请选择管道连接！", MsgBoxStyle.OkOnly, "提示")
            cmboxConnect.Focus()
        Else

            model.SpecialityType = CByte(cmboxSpecialityType.SelectedItem)
            model.SystemType = CByte(cmboxSystemType.SelectedItem)
            model.Material = cmboxMaterial.Text
            model.JunctionType = cmboxConnect.Text

            ' Subscribers run before Close. If input is invalid, the form stays open with focus on
            ' the empty field.
            RaiseEvent ConfirmEvent(model)
            Me.Close()
        End If
    End Sub

    Private Sub BulkEditingPlumbingFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim spe As AzSpecialityType() = ComponentMethod.GetSpecialitiesByCategory(AzSpecialityCategory.水暖工程)

        FillDataByCmbox(Me.cmboxSpecialityType, spe)

    End Sub

    Private Sub cmboxSpecialityType_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmboxSpecialityType.SelectedValueChanged
        If cmboxSpecialityType.SelectedItem Is Nothing Then Return
        ' The selected item is converted to Byte and then to AzSpecialityType to look up the
        ' system types that match it.
        FillDataByCmbox(Me.cmboxSystemType, ComponentMethod.GetSystemTypes(CType(CByte(Me.cmboxSpecialityType.SelectedItem), AzSpecialityType)))
    End Sub

    '将list的内容添加到cmbox的List控件中，并选中第一项
    Private Sub FillDataByCmbox(cmbox As DevExpress.XtraEditors.ComboBoxEdit, list As Object)
        Dim index As Integer = 0
        cmbox.Properties.Items.Clear()
        For Each item In list
            cmbox.Properties.Items.Add(item)
            ' Selecting index 0 on the first add changes the selection, which fires the change
            ' handler above. An empty list leaves the box cleared with nothing selected.
            If index = 0 Then cmbox.SelectedIndex = index
            index += 1
        Next
    End Sub
End Class
