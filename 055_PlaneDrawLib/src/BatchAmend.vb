''' <summary>
''' Dialog for batch-editing sheet properties: loading fills the major and title-block lists, each
''' with "无" and "不修改" options, and shows SheetPro's current values. OK copies the edited direction,
''' major and title into newSheetPro for the caller to read.
''' </summary>
Public Class BatchAmend

    Public SheetPro As New CreateSheet.SheetProperty
    Public newSheetPro As New CreateSheet.SheetProperty

    Private Sub BatchAmend_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim major_list As New List(Of String) From {
               "建筑", "结构", "无", "不修改"
               }
        For Each major_name In major_list
            Com_amend.Properties.Items.Add(major_name)
        Next
        CreateSheet.AddTitleBlock(Title_amend, Nothing, FuncIxreVik.PubModule.doc)
        Title_amend.Properties.Items.Add("无")
        Title_amend.Properties.Items.Add("不修改")
        ' Values that match no list item are still shown as typed text.
        Com_amend.Text = SheetPro.major
        Title_amend.Text = SheetPro.title
        Direc_amend.Text = SheetPro.direction
    End Sub

    Private Sub BtnCancel_amend_Click(sender As Object, e As EventArgs) Handles BtnCancel_amend.Click
        Me.Close()
    End Sub

    Private Sub BtnOk_amend_Click(sender As Object, e As EventArgs) Handles BtnOk_amend.Click
        ' The modal dialog closes only after this handler returns, so the following assignments
        ' still run.
        Me.DialogResult = DialogResult.OK
        newSheetPro.direction = Direc_amend.Text
        newSheetPro.major = Com_amend.Text
        newSheetPro.title = Title_amend.Text
    End Sub
End Class
