''' <summary>
''' Dialog that stores a number for one of three radio buttons in the public Style field and closes
''' with OK or Cancel. The caller can then read Style and check DialogResult.
''' </summary>
Public Class DrawStyleDlg
    ''' <summary>
    ''' Stays 0 if no radio button's checked state changes while the dialog is open.
    ''' </summary>
    Public Style As Integer = 0
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DrawStyleDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioBtn1.CheckedChanged
        ' Runs when RadioBtn1 is checked or unchecked, because CheckedChanged fires in both
        ' directions.
        Style = 1

    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioBtn2.CheckedChanged
        Style = 2
    End Sub

    Private Sub RadioButton3_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioBtn3.CheckedChanged
        Style = 3

    End Sub
End Class
