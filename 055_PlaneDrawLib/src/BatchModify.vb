''' <summary>
''' Dialog for editing the fill colour, fill picture, line colour and line style held in fcolor; on
''' OK it writes the edited values into confirmClass for the caller to read. The caller must set
''' fcolor and fill both name lists before the form loads, since Load reads them to fill the editors
''' and drop-down choices.
''' </summary>
Public Class BatchModify
    Public fcolor As newPicNameClass
    Public confirmClass As New newPicNameClass
    Public listLineName As New List(Of String)
    Public listPicName As New List(Of String)
    Private Sub BatchModify_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.btn_fcolor.EditValue = fcolor.FillColor
        Me.btn_fpic.EditValue = fcolor.FillPic
        Me.btn_lcolor.EditValue = fcolor.LineColor
        Me.btn_lstyle.EditValue = fcolor.LineStyle
        Me.btn_fpic.Properties.Items.AddRange(listPicName)
        Me.btn_lstyle.Properties.Items.AddRange(listLineName)
    End Sub

    Private Sub Btn_Batch_Replace_Click(sender As Object, e As EventArgs) Handles Btn_Batch_Replace.Click
        Me.Close()
    End Sub

    Private Sub Btn_Batch_ok_Click(sender As Object, e As EventArgs) Handles Btn_Batch_ok.Click
        confirmClass.FillColor = Me.btn_fcolor.Color
        confirmClass.FillPic = Me.btn_fpic.Text
        confirmClass.LineColor = Me.btn_lcolor.Color
        confirmClass.LineStyle = Me.btn_lstyle.Text
        ' Setting DialogResult closes a modal dialog and tells the caller that confirmClass holds
        ' the new values.
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
