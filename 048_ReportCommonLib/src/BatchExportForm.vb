Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes

''' <summary>
''' The batch-export dialog of the installation report window (034 ChaKanForm's 批量导出Excel), written from its caller
''' (the class is not in the tree): tlType lists the reports by the names the window exports them under, the
''' 清单定额明细 and 清单定额汇总表 groups with their tables, and 自定义报表 with the custom reports of m_tvZdyType
''' (product, then report); a checked node is exported. rbtnQDRule chooses the rule of the custom quantities.
''' </summary>
Public Class BatchExportForm
    Inherits Form

    ''' <summary>The custom reports that AddExportType listed: report name to its product.</summary>
    Public Shared s_dicZdyhzType As Dictionary(Of String, String)

    Public tlType As New TreeList()
    ''' <summary>The custom summary tree (products, their reports) that the window hands in before AddExportType.</summary>
    Public m_tvZdyType As TreeView
    Public ReadOnly rbtnQDRule As New RadioButton()
    Friend ReadOnly rbtnDERule As New RadioButton()
    Private ReadOnly colName As New TreeListColumn()
    Private ReadOnly grpRule As New GroupBox()
    Private WithEvents btnOK As New Button()
    Private WithEvents btnCancel As New Button()

    Public Sub New()
        Text = "批量导出Excel"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(340, 430)

        colName.Caption = "报表"
        colName.FieldName = "报表"
        colName.VisibleIndex = 0
        tlType.Columns.Add(colName)
        tlType.OptionsView.ShowCheckBoxes = True
        tlType.OptionsView.ShowColumns = False
        tlType.OptionsBehavior.Editable = False
        tlType.SetBounds(12, 12, 316, 290)

        grpRule.Text = "自定义工程量"
        grpRule.SetBounds(12, 310, 316, 70)
        rbtnQDRule.Text = "清单规则"
        rbtnQDRule.SetBounds(16, 28, 100, 22)
        rbtnQDRule.Checked = True
        rbtnDERule.Text = "定额规则"
        rbtnDERule.SetBounds(160, 28, 100, 22)
        grpRule.Controls.Add(rbtnQDRule)
        grpRule.Controls.Add(rbtnDERule)

        btnOK.Text = "确定"
        btnOK.SetBounds(172, 392, 75, 26)
        btnCancel.Text = "取消"
        btnCancel.SetBounds(253, 392, 75, 26)
        Controls.AddRange(New Control() {tlType, grpRule, btnOK, btnCancel})
        AcceptButton = btnOK
        CancelButton = btnCancel
    End Sub

    ''' <summary>Lists the reports in tl, every one checked; the custom reports come from m_tvZdyType.</summary>
    Public Sub AddExportType(tl As TreeList)
        tl.BeginUpdate()
        Try
            tl.Nodes.Clear()
            AddReport(tl, "实物量明细", Nothing)
            AddReport(tl, "实物量汇总", Nothing)
            AddReport(tl, "清单定额构件明细", Nothing)
            Dim detail = AddReport(tl, "清单定额明细", Nothing)
            For Each reportName In {"分部分项清单", "分部分项清单与定额", "措施清单", "措施清单与定额", "措施定额计价"}
                AddReport(tl, reportName, detail)
            Next
            Dim sum = AddReport(tl, "清单定额汇总表", Nothing)
            For Each reportName In {"分部清单-汇总表", "分部清单含定额-汇总表", "措施清单-汇总表", "措施清单含定额-汇总表"}
                AddReport(tl, reportName, sum)
            Next
            AddReport(tl, "装饰汇总表", Nothing)
            AddReport(tl, "门窗洞汇总表", Nothing)
            s_dicZdyhzType = New Dictionary(Of String, String)
            If m_tvZdyType IsNot Nothing AndAlso m_tvZdyType.Nodes.Count > 0 Then
                Dim custom = AddReport(tl, "自定义报表", Nothing)
                For Each product As TreeNode In m_tvZdyType.Nodes
                    Dim productNode = AddReport(tl, product.Text, custom)
                    For Each report As TreeNode In product.Nodes
                        AddReport(tl, report.Text, productNode)
                        s_dicZdyhzType(report.Text) = product.Text
                    Next
                Next
            End If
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
