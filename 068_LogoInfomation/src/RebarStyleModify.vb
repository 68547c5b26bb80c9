''' <summary>
''' 批量修改: the new rebar style and remark for the chosen rows of the cut list. The caller sets the component
''' type (getTypeName) and the rows' common style (ComboBox1First, empty when they differ) and reads ComboBox1.Text
''' and TextBox1.Text after OK. The styles offered are those the program draws for that type (钢筋样式 rows of
''' the type's rebar in the cut list are free text otherwise). Written from its callers (RebarTable, rebartablej).
''' </summary>
Public Class RebarStyleModify
    Inherits System.Windows.Forms.Form

    Public getTypeName As String = ""
    Public ComboBox1First As String = ""
    Public ComboBox1 As New System.Windows.Forms.ComboBox With {.Left = 80, .Top = 16, .Width = 180}
    Public TextBox1 As New System.Windows.Forms.TextBox With {.Left = 80, .Top = 50, .Width = 180}
    Private WithEvents BtnOk As New System.Windows.Forms.Button With {.Text = "确定", .Left = 104, .Top = 90, .DialogResult = System.Windows.Forms.DialogResult.OK}
    Private WithEvents BtnCancel As New System.Windows.Forms.Button With {.Text = "取消", .Left = 186, .Top = 90, .DialogResult = System.Windows.Forms.DialogResult.Cancel}

    Public Sub New()
        Text = "批量修改"
        ClientSize = New System.Drawing.Size(280, 126)
        StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Controls.Add(New System.Windows.Forms.Label With {.Text = "钢筋样式:", .Left = 8, .Top = 20, .AutoSize = True})
        Controls.Add(New System.Windows.Forms.Label With {.Text = "备注:", .Left = 8, .Top = 54, .AutoSize = True})
        Controls.AddRange(New System.Windows.Forms.Control() {ComboBox1, TextBox1, BtnOk, BtnCancel})
        AcceptButton = BtnOk
        CancelButton = BtnCancel
    End Sub

    Private Sub RebarStyleModify_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ComboBox1.Text = ComboBox1First
    End Sub
End Class
