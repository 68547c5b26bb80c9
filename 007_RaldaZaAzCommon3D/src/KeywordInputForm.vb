' Edits the keyword of a match view: the constructor loads it into the combo box, loading centres
' the form on the mouse, and OK writes the trimmed text back, while Cancel leaves the view
' unchanged.
Imports RaldaZa.AzBase3D

Friend Class KeywordInputForm
    Private ReadOnly viewData As Document.BillQuotaMatchView
    Public Sub New(viewData As Document.BillQuotaMatchView)
        If viewData Is Nothing Then Throw New Exception("构造函数参数""viewData""不能为null！")

        InitializeComponent()

        Me.viewData = viewData
        cboKeyword.Text = Me.viewData.Keyword
    End Sub
    Private Sub KeywordInputForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' 创建完成居中显示
        Dim moveLeft As Integer = Math.Max(CInt(MousePosition.X - Me.Width / 2), 0)
        Dim moveTop As Integer = Math.Max(CInt(MousePosition.Y - Me.Height / 2), 0)
        ' Clamping at 0 keeps the form on screen; for example, mouse X 100 with width 400 gives
        ' -100, so the form sits at 0.
        Location = New Point(moveLeft, moveTop)

        cboKeyword.SelectAll()

        ActiveControl = cboKeyword
    End Sub
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Trimming means input of only spaces stores an empty keyword.
        viewData.Keyword = cboKeyword.Text.Trim()
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub
End Class
