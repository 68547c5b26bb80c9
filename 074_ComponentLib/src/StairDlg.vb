''' <summary>
''' Dialog placed at the lower-right corner of the screen's working area that edits the stair
''' rotation angle in the shared StairAngle, so the value outlasts each dialog instance.
''' </summary>
Public Class StairDlg
    '楼梯的旋转角度

    Public Shared StairAngle As Double = 0
    
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub StairDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Rect As New Rectangle
        Rect = SystemInformation.WorkingArea
        ' The right and bottom edges are aligned with the working area's edges, which leaves the
        ' taskbar uncovered.
        Me.Left = Rect.Right - Me.Size.Width
        Me.Top = Rect.Bottom - Me.Size.Height
        txtSetAngle.Text = StairAngle
    End Sub

    Private Sub txtSetAngle_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSetAngle.LostFocus
        ' Non-numeric text sets the angle to 0 instead of keeping the previous value.
        If Not IsNumeric(txtSetAngle.Text) Then StairAngle = 0 : Return
        StairAngle = txtSetAngle.Text
    End Sub
End Class
