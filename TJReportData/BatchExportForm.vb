' TJReportData.BatchExportForm: the dialog in which the user picks the reports of a batch export, written from
' its callers (058 SomeComputeResultForm, RoomComputeResultForm; the library is absent from the first commit).
' Each root node of TreeList1 is one report; its Tag is the number the caller exports it by, and it is exported
' when it is checked. isQDRule is the rule under which the custom (自定义) quantities are exported: the bill
' rule (清单规则) or the quota rule (定额规则), as on the result forms.
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes

Public Class BatchExportForm
    Inherits Form

    Public WithEvents TreeList1 As New TreeList()
    Private ReadOnly colName As New TreeListColumn()
    Private ReadOnly grpRule As New GroupBox()
    Friend ReadOnly rbtnQDRule As New RadioButton()
    Friend ReadOnly rbtnDERule As New RadioButton()
    Friend WithEvents btnOK As New Button()
    Friend WithEvents btnCancel As New Button()

    Public Sub New()
        Text = "批量导出"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(320, 330)

        colName.Caption = "报表"
        colName.FieldName = "报表"
        colName.VisibleIndex = 0
        TreeList1.Columns.Add(colName)
        TreeList1.OptionsView.ShowCheckBoxes = True
        TreeList1.OptionsView.ShowColumns = False
        TreeList1.OptionsView.ShowIndicator = False
        TreeList1.OptionsBehavior.Editable = False
        TreeList1.SetBounds(12, 12, 296, 190)

        grpRule.Text = "自定义工程量"
        grpRule.SetBounds(12, 210, 296, 70)
        rbtnQDRule.Text = "清单规则"
        rbtnQDRule.SetBounds(16, 28, 100, 22)
        rbtnQDRule.Checked = True
        rbtnDERule.Text = "定额规则"
        rbtnDERule.SetBounds(150, 28, 100, 22)
        grpRule.Controls.Add(rbtnQDRule)
        grpRule.Controls.Add(rbtnDERule)

        btnOK.Text = "确定"
        btnOK.SetBounds(152, 292, 75, 26)
        btnCancel.Text = "取消"
        btnCancel.SetBounds(233, 292, 75, 26)
        Controls.AddRange(New Control() {TreeList1, grpRule, btnOK, btnCancel})
        AcceptButton = btnOK
        CancelButton = btnCancel
    End Sub

    ''' <summary>True when the custom quantities are to be exported under the bill rule.</summary>
    Public ReadOnly Property isQDRule As Boolean
        Get
            Return rbtnQDRule.Checked
        End Get
    End Property

    ''' <summary>The reports of the same-calculation results: 0 component bills and quotas, 1 the same merged,
    ''' 2 custom bills and quotas, 3 custom bills.</summary>
    Public Sub AddSameCalcNode()
        AddReport("构件清单定额", 0)
        AddReport("构件合并清单定额", 1)
        AddReport("自定义清单定额", 2)
        AddReport("自定义清单", 3)
    End Sub

    ''' <summary>The reports of the room-calculation results: 0 the components, 1 the designated
    ''' classification.</summary>
    Public Sub AddRoomCalcNode()
        AddReport("构件信息表", 0)
        AddReport("指定原位标注构件信息表", 1)
    End Sub

    Private Sub AddReport(ByVal name As String, ByVal tag As Integer)
        Dim node As TreeListNode = TreeList1.AppendNode(New Object() {name}, CType(Nothing, TreeListNode), tag)
        node.Checked = True
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = DialogResult.Cancel
    End Sub
End Class
