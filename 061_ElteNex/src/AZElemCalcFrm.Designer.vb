<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AZElemCalcFrm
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
        Me.gcCPTInfo = New DevExpress.XtraGrid.GridControl()
        Me.gvCPTInfo = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn5 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn6 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn7 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn9 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemMemoEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit()
        Me.GridColumn8 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.sbtnColse = New DevExpress.XtraEditors.SimpleButton()
        Me.sbtnExpand = New DevExpress.XtraEditors.SimpleButton()
        Me.sbtnCollapse = New DevExpress.XtraEditors.SimpleButton()
        Me.lbMsg = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        CType(Me.gcCPTInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvCPTInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemMemoEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.gcCPTInfo)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(1070, 398)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "构件列表"
        '
        'gcCPTInfo
        '
        Me.gcCPTInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcCPTInfo.Location = New System.Drawing.Point(3, 17)
        Me.gcCPTInfo.MainView = Me.gvCPTInfo
        Me.gcCPTInfo.Name = "gcCPTInfo"
        Me.gcCPTInfo.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemMemoEdit1})
        Me.gcCPTInfo.Size = New System.Drawing.Size(1064, 378)
        Me.gcCPTInfo.TabIndex = 0
        Me.gcCPTInfo.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvCPTInfo})
        '
        'gvCPTInfo
        '
        Me.gvCPTInfo.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn1, Me.GridColumn2, Me.GridColumn3, Me.GridColumn4, Me.GridColumn5, Me.GridColumn6, Me.GridColumn7, Me.GridColumn9, Me.GridColumn8})
        Me.gvCPTInfo.GridControl = Me.gcCPTInfo
        Me.gvCPTInfo.GroupCount = 1
        Me.gvCPTInfo.Name = "gvCPTInfo"
        Me.gvCPTInfo.OptionsSelection.MultiSelect = True
        Me.gvCPTInfo.OptionsView.RowAutoHeight = True
        Me.gvCPTInfo.OptionsView.ShowGroupPanel = False
        Me.gvCPTInfo.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.GridColumn1, DevExpress.Data.ColumnSortOrder.Ascending)})
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "构件专业"
        Me.GridColumn1.FieldName = "Specialty"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.OptionsColumn.AllowEdit = False
        Me.GridColumn1.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 0
        '
        'GridColumn2
        '
        Me.GridColumn2.Caption = "构件类型"
        Me.GridColumn2.FieldName = "CPTType"
        Me.GridColumn2.Name = "GridColumn2"
        Me.GridColumn2.OptionsColumn.AllowEdit = False
        Me.GridColumn2.Visible = True
        Me.GridColumn2.VisibleIndex = 0
        Me.GridColumn2.Width = 93
        '
        'GridColumn3
        '
        Me.GridColumn3.Caption = "构件专业子项"
        Me.GridColumn3.FieldName = "SpecialtySub"
        Me.GridColumn3.Name = "GridColumn3"
        Me.GridColumn3.OptionsColumn.AllowEdit = False
        Me.GridColumn3.Visible = True
        Me.GridColumn3.VisibleIndex = 1
        Me.GridColumn3.Width = 93
        '
        'GridColumn4
        '
        Me.GridColumn4.Caption = "构件族类型"
        Me.GridColumn4.FieldName = "FamilyType"
        Me.GridColumn4.Name = "GridColumn4"
        Me.GridColumn4.OptionsColumn.AllowEdit = False
        '
        'GridColumn5
        '
        Me.GridColumn5.Caption = "构件名称"
        Me.GridColumn5.FieldName = "Name"
        Me.GridColumn5.MinWidth = 100
        Me.GridColumn5.Name = "GridColumn5"
        Me.GridColumn5.OptionsColumn.AllowEdit = False
        Me.GridColumn5.Visible = True
        Me.GridColumn5.VisibleIndex = 2
        Me.GridColumn5.Width = 100
        '
        'GridColumn6
        '
        Me.GridColumn6.Caption = "构件Id"
        Me.GridColumn6.FieldName = "ElemId"
        Me.GridColumn6.MinWidth = 88
        Me.GridColumn6.Name = "GridColumn6"
        Me.GridColumn6.OptionsColumn.AllowEdit = False
        Me.GridColumn6.Visible = True
        Me.GridColumn6.VisibleIndex = 3
        Me.GridColumn6.Width = 88
        '
        'GridColumn7
        '
        Me.GridColumn7.Caption = "计算结果"
        Me.GridColumn7.FieldName = "CalculateResult"
        Me.GridColumn7.MaxWidth = 40
        Me.GridColumn7.MinWidth = 30
        Me.GridColumn7.Name = "GridColumn7"
        Me.GridColumn7.OptionsColumn.AllowEdit = False
        Me.GridColumn7.Visible = True
        Me.GridColumn7.VisibleIndex = 4
        Me.GridColumn7.Width = 40
        '
        'GridColumn9
        '
        Me.GridColumn9.Caption = "计算过程"
        Me.GridColumn9.ColumnEdit = Me.RepositoryItemMemoEdit1
        Me.GridColumn9.FieldName = "CalculateProcess"
        Me.GridColumn9.MinWidth = 300
        Me.GridColumn9.Name = "GridColumn9"
        Me.GridColumn9.OptionsColumn.AllowEdit = False
        Me.GridColumn9.Visible = True
        Me.GridColumn9.VisibleIndex = 5
        Me.GridColumn9.Width = 520
        '
        'RepositoryItemMemoEdit1
        '
        Me.RepositoryItemMemoEdit1.Name = "RepositoryItemMemoEdit1"
        '
        'GridColumn8
        '
        Me.GridColumn8.Caption = "GridColumn8"
        Me.GridColumn8.FieldName = "Process"
        Me.GridColumn8.Name = "GridColumn8"
        Me.GridColumn8.OptionsColumn.AllowEdit = False
        '
        'sbtnColse
        '
        Me.sbtnColse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sbtnColse.Location = New System.Drawing.Point(1007, 416)
        Me.sbtnColse.Name = "sbtnColse"
        Me.sbtnColse.Size = New System.Drawing.Size(75, 23)
        Me.sbtnColse.TabIndex = 1
        Me.sbtnColse.Text = "关闭"
        '
        'sbtnExpand
        '
        Me.sbtnExpand.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.sbtnExpand.Location = New System.Drawing.Point(15, 416)
        Me.sbtnExpand.Name = "sbtnExpand"
        Me.sbtnExpand.Size = New System.Drawing.Size(75, 23)
        Me.sbtnExpand.TabIndex = 2
        Me.sbtnExpand.Text = "展开"
        '
        'sbtnCollapse
        '
        Me.sbtnCollapse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.sbtnCollapse.Location = New System.Drawing.Point(96, 416)
        Me.sbtnCollapse.Name = "sbtnCollapse"
        Me.sbtnCollapse.Size = New System.Drawing.Size(75, 23)
        Me.sbtnCollapse.TabIndex = 3
        Me.sbtnCollapse.Text = "折叠"
        '
        'lbMsg
        '
        Me.lbMsg.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbMsg.AutoSize = True
        Me.lbMsg.Location = New System.Drawing.Point(228, 422)
        Me.lbMsg.Name = "lbMsg"
        Me.lbMsg.Size = New System.Drawing.Size(77, 12)
        Me.lbMsg.TabIndex = 4
        Me.lbMsg.Text = "一共条：0_长度"
        '
        'AZElemCalcFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1094, 451)
        Me.Controls.Add(Me.lbMsg)
        Me.Controls.Add(Me.sbtnCollapse)
        Me.Controls.Add(Me.sbtnExpand)
        Me.Controls.Add(Me.sbtnColse)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "AZElemCalcFrm"
        Me.ShowIcon = False
        Me.Text = "AZElemCalcFrm"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.gcCPTInfo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvCPTInfo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemMemoEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GroupBox1 As Windows.Forms.GroupBox
    Friend WithEvents gcCPTInfo As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvCPTInfo As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn3 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn4 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn5 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn6 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn7 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn8 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents sbtnColse As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbtnExpand As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbtnCollapse As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GridColumn9 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemMemoEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit
    Friend WithEvents lbMsg As Windows.Forms.Label
End Class
