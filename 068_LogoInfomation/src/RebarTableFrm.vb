''' <summary>
''' 表格设置: the cut list's columns, ticked where shown. OK keeps the ticked captions (in their order) as the
''' "visibleColumn" setting that RebarTable.StteingTableColunmVibie applies. Written from its callers (RebarTable,
''' rebartablej), which fill TreeList1 with one node per column.
''' </summary>
Public Class RebarTableFrm
    Inherits System.Windows.Forms.Form

    Public WithEvents TreeList1 As New DevExpress.XtraTreeList.TreeList
    Private WithEvents BtnOk As New System.Windows.Forms.Button With {.Text = "确定", .DialogResult = System.Windows.Forms.DialogResult.OK}
    Private WithEvents BtnCancel As New System.Windows.Forms.Button With {.Text = "取消", .DialogResult = System.Windows.Forms.DialogResult.Cancel}

    Public Sub New()
        Text = "表格设置"
        Size = New System.Drawing.Size(300, 420)
        StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        TreeList1.Columns.Add(New DevExpress.XtraTreeList.Columns.TreeListColumn With {.Caption = "列名", .Visible = True})
        TreeList1.OptionsView.ShowCheckBoxes = True
        TreeList1.Dock = System.Windows.Forms.DockStyle.Fill
        Dim bottom As New System.Windows.Forms.FlowLayoutPanel With {.Dock = System.Windows.Forms.DockStyle.Bottom, .Height = 34, .FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft}
        bottom.Controls.Add(BtnCancel)
        bottom.Controls.Add(BtnOk)
        Controls.Add(TreeList1)
        Controls.Add(bottom)
        AcceptButton = BtnOk
        CancelButton = BtnCancel
    End Sub

    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles BtnOk.Click
        Dim shown As New List(Of String)
        For Each node As DevExpress.XtraTreeList.Nodes.TreeListNode In TreeList1.Nodes
            If node.Checked Then shown.Add(CStr(node.GetValue(0)))
        Next
        PublicClass.RebarTableStteingDic("visibleColumn") = String.Join(",", shown)
    End Sub
End Class
