''' <summary>
''' Dialog that lets the user pick a layout style and writes it straight into the shared
''' DJCTClass.DJCTStyle as each radio button changes. OK and Cancel only set the dialog result and
''' close, so the caller reads DJCTStyle afterwards, and Cancel keeps whatever style was last
''' selected.
''' </summary>
Public Class LayStyleDlg

    Private Sub BtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub LayStyleDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Style 3 is the default on every load.
        RadioBtn3.Checked = True
    End Sub

    Private Sub RadioBtn1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtn1.CheckedChanged
        DJCTClass.DJCTStyle = 1
    End Sub

    Private Sub RadioBtn3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtn3.CheckedChanged
        DJCTClass.DJCTStyle = 3
    End Sub

    Private Sub RadioBtn4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtn4.CheckedChanged
        DJCTClass.DJCTStyle = 4
    End Sub

    Private Sub RadioButton5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DJCTClass.DJCTStyle = 5
    End Sub

End Class
