Public Class BoardKD

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub BoardKD_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Rectangle is preselected, so a shape is always chosen when the dialog opens.
        Me.Rectangle.Checked = True
        ' The left edge is measured from the primary monitor's width and the top edge from its working
        ' area, so the whole form sits above the bottom of the screen. On a 1920x1080 screen the form opens at x 1620.
        Me.Left = SystemInformation.PrimaryMonitorSize.Width - 300
        Me.Top = Screen.PrimaryScreen.WorkingArea.Bottom - Me.Height
    End Sub

    Private Sub Circle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Circle.CheckedChanged

    End Sub

    Private Sub Rectangle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rectangle.CheckedChanged

    End Sub

    Private Sub Shape_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Shape.CheckedChanged

    End Sub
   
End Class
