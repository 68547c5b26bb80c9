' Written for the build from its caller (CreateSheet's 查找替换 button: New FindReplace with PicHost, Text_Find,
' Replace_Find, ShowDialog = OK): the window that asks what to find in the sheet numbers and what to put in its place.
' Its title, size and label texts are chosen here.
Imports System.Windows.Forms

Public Class FindReplace
    Inherits Form

    ''' <summary>the sheet grid of the calling window</summary>
    Public PicHost As DevExpress.XtraGrid.GridControl
    Public WithEvents Text_Find As New TextBox
    Public WithEvents Replace_Find As New TextBox
    Private WithEvents BtnOk As New Button
    Private WithEvents BtnCancel As New Button

    Public Sub New()
        Text = "查找替换"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Drawing.Size(300, 110)
        Controls.Add(New Label With {.Text = "查找内容", .Location = New Drawing.Point(12, 15), .AutoSize = True})
        Controls.Add(New Label With {.Text = "替换为", .Location = New Drawing.Point(12, 45), .AutoSize = True})
        Text_Find.Name = "Text_Find"
        Text_Find.SetBounds(80, 12, 205, 21)
        Replace_Find.Name = "Replace_Find"
        Replace_Find.SetBounds(80, 42, 205, 21)
        BtnOk.Name = "BtnOk"
        BtnOk.Text = "替换"
        BtnOk.SetBounds(129, 75, 75, 25)
        BtnCancel.Name = "BtnCancel"
        BtnCancel.Text = "取消"
        BtnCancel.SetBounds(210, 75, 75, 25)
        Controls.AddRange(New Control() {Text_Find, Replace_Find, BtnOk, BtnCancel})
        AcceptButton = BtnOk
        CancelButton = BtnCancel
    End Sub

    ''' <summary>Only a search text can be replaced: with none, the window stays open.</summary>
    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles BtnOk.Click
        If Text_Find.Text = "" Then Return
        DialogResult = DialogResult.OK
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        DialogResult = DialogResult.Cancel
    End Sub
End Class
