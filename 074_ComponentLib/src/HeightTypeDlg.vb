' Lets the user choose one of two height types with radio buttons, storing the choice in a shared
' flag that outlives each dialog instance. On load the dialog moves to the bottom-right corner of
' the screen's working area and checks the button matching the flag.
Imports System.Windows
Public Partial Class HeightTypeDlg
    ''' <summary>
    ''' Shared, so the last choice carries over to the next dialog; defaults to True, which checks
    ''' RadioBtnXD.
    ''' </summary>
    Public Shared IsxdHeight As Boolean = True

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub HeightTypeDlg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim F As Drawing.Rectangle
        F = New Drawing.Rectangle
        F = SystemInformation.WorkingArea
        Me.Left = F.Right - Me.Size.Width
        Me.Top = F.Bottom - Me.Size.Height
        If HeightTypeDlg.IsxdHeight Then
            RadioBtnXD.Checked = True
        Else
            RadioBtnjd.Checked = True
        End If
    End Sub

    Private Sub RadioBtnXD_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioBtnXD.CheckedChanged
        HeightTypeDlg.IsxdHeight = True
    End Sub

    Private Sub RadioBtnjd_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioBtnjd.CheckedChanged
        HeightTypeDlg.IsxdHeight = False
    End Sub
End Class
