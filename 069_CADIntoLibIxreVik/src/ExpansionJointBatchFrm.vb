''' <summary>
''' Modal dialog for a batch change. Init must be called before the form is shown, because the load
''' handler fills the combo box with "不修改" at index 0 and then the given type names. OK and Cancel
''' only set DialogResult.
''' </summary>
Public Class ExpansionJointBatchFrm

    Dim typeNames As List(Of String)

    Public Sub Init(typeNames As List(Of String))

        Me.typeNames = typeNames

    End Sub

    Private Sub ExpansionJointBatchFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ComboBoxEdit1.Properties.Items.Add("不修改")
        ComboBoxEdit1.Properties.Items.AddRange(typeNames)
        ComboBoxEdit1.SelectedIndex = 0
    End Sub

    Private Sub btn_cel_Click(sender As Object, e As EventArgs) Handles btn_cel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btn_ok_Click(sender As Object, e As EventArgs) Handles btn_ok.Click
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

End Class
