Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes

''' <summary>
''' The batch-export dialog of the water-supply report window (ChaKanReportForm's 多主体的导出), written from its caller
''' (the class is not in the tree) and laid out as 048's BatchExportForm: tlType lists, under the root of the window's
''' section tree, each of its first-level nodes with the two reports the window exports for it (汇总工程量清单表,
''' 台账工程量清单表); a checked report is exported.
''' </summary>
Public Class WaterBatchExportForm
    Inherits Form

    Public tlType As New TreeList()
    Private ReadOnly colName As New TreeListColumn()
    Private WithEvents btnOK As New Button()
    Private WithEvents btnCancel As New Button()

    Public Sub New()
        Text = "批量导出Excel"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(340, 360)

        colName.Caption = "报表"
        colName.FieldName = "报表"
        colName.VisibleIndex = 0
        tlType.Columns.Add(colName)
        tlType.OptionsView.ShowCheckBoxes = True
        tlType.OptionsView.ShowColumns = False
        tlType.OptionsBehavior.Editable = False
        tlType.SetBounds(12, 12, 316, 300)

        btnOK.Text = "确定"
        btnOK.SetBounds(172, 322, 75, 26)
        btnCancel.Text = "取消"
        btnCancel.SetBounds(253, 322, 75, 26)
        Controls.AddRange(New Control() {tlType, btnOK, btnCancel})
        AcceptButton = btnOK
        CancelButton = btnCancel
    End Sub

    ''' <summary>Lists in tl, every one checked: the root of tv, its first-level nodes, and under each the two reports.</summary>
    Public Sub AddExportType(tl As TreeList, tv As TreeView)
        tl.BeginUpdate()
        Try
            tl.Nodes.Clear()
            If tv Is Nothing OrElse tv.Nodes.Count = 0 Then Return
            Dim root = AddReport(tl, tv.Nodes(0).Text, Nothing)
            For Each sub1 As TreeNode In tv.Nodes(0).Nodes
                Dim subNode = AddReport(tl, sub1.Text, root)
                AddReport(tl, "汇总工程量清单表", subNode)
                AddReport(tl, "台账工程量清单表", subNode)
            Next
        Finally
            tl.EndUpdate()
        End Try
    End Sub

    Private Shared Function AddReport(tl As TreeList, name As String, parent As TreeListNode) As TreeListNode
        Dim node = tl.AppendNode(New Object() {name}, parent)
        node.Checked = True
        Return node
    End Function

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = DialogResult.Cancel
    End Sub
End Class
