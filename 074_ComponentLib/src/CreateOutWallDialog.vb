''' <summary>
''' Modal dialog for choosing how an outer-wall decoration is produced: three radio buttons write 1,
''' 2 or 3 into OutWallDecoClass.Style, and OK or Cancel sets the DialogResult that the caller reads
''' once the dialog closes.
''' </summary>
Public Class CreateOutWallDialog

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub CreateOutWallDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Checking the default option fires its CheckedChanged handler, so Style is 1 before any
        ' user choice.
        RadioBtnAutoCreate.Checked = True
    End Sub

    Private Sub RadioBtnAutoCreate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnAutoCreate.CheckedChanged
        ' Style is written through the class name, so the choice is still readable after this
        ' dialog instance is gone.
        OutWallDecoClass.Style = 1
    End Sub

    Private Sub RadioBtnLay_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnLay.CheckedChanged
        OutWallDecoClass.Style = 2
    End Sub

    Private Sub RadioBtnDraw_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnDraw.CheckedChanged
        OutWallDecoClass.Style = 3
    End Sub

    Private Sub CreateOutWallDialog_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

    End Sub
End Class
