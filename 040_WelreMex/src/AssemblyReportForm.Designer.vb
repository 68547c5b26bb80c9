<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AssemblyReportForm
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.treeReport = New DevExpress.XtraTreeList.TreeList()
        Me.tlcParentID = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tlcName = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tlcTypeName = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tlcId = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.txtSearch = New System.Windows.Forms.TextBox()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnReorder = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        CType(Me.treeReport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.treeReport)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(378, 445)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "核查列表"
        '
        'treeReport
        '
        Me.treeReport.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.tlcParentID, Me.tlcName, Me.tlcTypeName, Me.tlcId})
        Me.treeReport.Cursor = System.Windows.Forms.Cursors.Default
        Me.treeReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeReport.Location = New System.Drawing.Point(3, 17)
        Me.treeReport.Name = "treeReport"
        Me.treeReport.OptionsView.ShowIndicator = False
        Me.treeReport.Size = New System.Drawing.Size(372, 425)
        Me.treeReport.TabIndex = 0
        '
        'tlcParentID
        '
        Me.tlcParentID.Caption = "TreeListColumn1"
        Me.tlcParentID.FieldName = "ParentID"
        Me.tlcParentID.Name = "tlcParentID"
        '
        'tlcName
        '
        Me.tlcName.Caption = "构件名称"
        Me.tlcName.FieldName = "Text"
        Me.tlcName.Name = "tlcName"
        Me.tlcName.OptionsColumn.AllowEdit = False
        Me.tlcName.OptionsColumn.AllowMove = False
        Me.tlcName.OptionsColumn.ReadOnly = True
        Me.tlcName.Visible = True
        Me.tlcName.VisibleIndex = 0
        Me.tlcName.Width = 167
        '
        'tlcTypeName
        '
        Me.tlcTypeName.Caption = "族类型"
        Me.tlcTypeName.FieldName = "Tag"
        Me.tlcTypeName.Name = "tlcTypeName"
        Me.tlcTypeName.OptionsColumn.AllowEdit = False
        Me.tlcTypeName.OptionsColumn.AllowMove = False
        Me.tlcTypeName.OptionsColumn.ReadOnly = True
        Me.tlcTypeName.Visible = True
        Me.tlcTypeName.VisibleIndex = 1
        Me.tlcTypeName.Width = 89
        '
        'tlcId
        '
        Me.tlcId.Caption = "ID"
        Me.tlcId.FieldName = "ID"
        Me.tlcId.Name = "tlcId"
        Me.tlcId.OptionsColumn.AllowEdit = False
        Me.tlcId.OptionsColumn.AllowMove = False
        Me.tlcId.OptionsColumn.ReadOnly = True
        Me.tlcId.Visible = True
        Me.tlcId.VisibleIndex = 2
        Me.tlcId.Width = 90
        '
        'txtSearch
        '
        Me.txtSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtSearch.Location = New System.Drawing.Point(13, 490)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(100, 21)
        Me.txtSearch.TabIndex = 1
        '
        'btnSearch
        '
        Me.btnSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSearch.Location = New System.Drawing.Point(119, 490)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(53, 23)
        Me.btnSearch.TabIndex = 2
        Me.btnSearch.Text = "搜索"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'btnRefresh
        '
        Me.btnRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRefresh.Location = New System.Drawing.Point(234, 490)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(75, 23)
        Me.btnRefresh.TabIndex = 3
        Me.btnRefresh.Text = "刷新"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'btnReorder
        '
        Me.btnReorder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReorder.Location = New System.Drawing.Point(315, 490)
        Me.btnReorder.Name = "btnReorder"
        Me.btnReorder.Size = New System.Drawing.Size(75, 23)
        Me.btnReorder.TabIndex = 4
        Me.btnReorder.Text = "序号重排"
        Me.btnReorder.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 466)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(281, 12)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "提示：相同部件类型只显示一个部件实例所含的构件"
        '
        'AssemblyReportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(402, 523)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnReorder)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btnSearch)
        Me.Controls.Add(Me.txtSearch)
        Me.Controls.Add(Me.GroupBox1)
        Me.MinimumSize = New System.Drawing.Size(410, 540)
        Me.Name = "AssemblyReportForm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "核查列表"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.treeReport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents txtSearch As TextBox
    Friend WithEvents btnSearch As Button
    Friend WithEvents btnRefresh As Button
    Friend WithEvents btnReorder As Button
    Friend WithEvents treeReport As DevExpress.XtraTreeList.TreeList
    Friend WithEvents tlcParentID As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents tlcName As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents tlcTypeName As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents tlcId As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents Label1 As Label
End Class
