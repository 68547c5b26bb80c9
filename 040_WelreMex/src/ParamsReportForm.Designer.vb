<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ParamsReportForm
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
        Me.btnCloseAll = New System.Windows.Forms.Button()
        Me.btnExpandAll = New System.Windows.Forms.Button()
        Me.treeFloorLevel = New DevExpress.XtraTreeList.TreeList()
        Me.tlcLevelText = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.treeReport = New DevExpress.XtraTreeList.TreeList()
        Me.tlcId = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tlcLevelName = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tlcOriginName = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tlcName = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.cbxElemTypes = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.lblUnchangeCount = New System.Windows.Forms.Label()
        Me.lblElementCount = New System.Windows.Forms.Label()
        Me.lblChangedCount = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        CType(Me.treeFloorLevel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.treeReport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbxElemTypes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.btnCloseAll)
        Me.GroupBox1.Controls.Add(Me.btnExpandAll)
        Me.GroupBox1.Controls.Add(Me.treeFloorLevel)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(209, 439)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "楼层选择"
        '
        'btnCloseAll
        '
        Me.btnCloseAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCloseAll.Location = New System.Drawing.Point(106, 410)
        Me.btnCloseAll.Name = "btnCloseAll"
        Me.btnCloseAll.Size = New System.Drawing.Size(75, 23)
        Me.btnCloseAll.TabIndex = 2
        Me.btnCloseAll.Text = "收缩"
        Me.btnCloseAll.UseVisualStyleBackColor = True
        '
        'btnExpandAll
        '
        Me.btnExpandAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnExpandAll.Location = New System.Drawing.Point(25, 410)
        Me.btnExpandAll.Name = "btnExpandAll"
        Me.btnExpandAll.Size = New System.Drawing.Size(75, 23)
        Me.btnExpandAll.TabIndex = 1
        Me.btnExpandAll.Text = "展开"
        Me.btnExpandAll.UseVisualStyleBackColor = True
        '
        'treeFloorLevel
        '
        Me.treeFloorLevel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.treeFloorLevel.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.tlcLevelText})
        Me.treeFloorLevel.Location = New System.Drawing.Point(9, 20)
        Me.treeFloorLevel.Name = "treeFloorLevel"
        Me.treeFloorLevel.OptionsView.ShowColumns = False
        Me.treeFloorLevel.OptionsView.ShowFirstLines = False
        Me.treeFloorLevel.OptionsView.ShowHorzLines = False
        Me.treeFloorLevel.OptionsView.ShowIndicator = False
        Me.treeFloorLevel.OptionsView.ShowTreeLines = DevExpress.Utils.DefaultBoolean.[True]
        Me.treeFloorLevel.OptionsView.ShowVertLines = False
        Me.treeFloorLevel.Size = New System.Drawing.Size(194, 384)
        Me.treeFloorLevel.TabIndex = 0
        '
        'tlcLevelText
        '
        Me.tlcLevelText.Caption = "标高"
        Me.tlcLevelText.FieldName = "Text"
        Me.tlcLevelText.Name = "tlcLevelText"
        Me.tlcLevelText.OptionsColumn.AllowEdit = False
        Me.tlcLevelText.OptionsColumn.AllowSort = False
        Me.tlcLevelText.OptionsColumn.ReadOnly = True
        Me.tlcLevelText.Visible = True
        Me.tlcLevelText.VisibleIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.treeReport)
        Me.GroupBox2.Controls.Add(Me.btnRefresh)
        Me.GroupBox2.Controls.Add(Me.lblUnchangeCount)
        Me.GroupBox2.Controls.Add(Me.lblElementCount)
        Me.GroupBox2.Controls.Add(Me.lblChangedCount)
        Me.GroupBox2.Location = New System.Drawing.Point(218, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(579, 439)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "修改结果"
        '
        'treeReport
        '
        Me.treeReport.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.treeReport.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.tlcId, Me.tlcLevelName, Me.tlcOriginName, Me.tlcName})
        Me.treeReport.Cursor = System.Windows.Forms.Cursors.Default
        Me.treeReport.Location = New System.Drawing.Point(6, 49)
        Me.treeReport.Name = "treeReport"
        Me.treeReport.OptionsView.ShowIndicator = False
        Me.treeReport.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.cbxElemTypes})
        Me.treeReport.Size = New System.Drawing.Size(567, 384)
        Me.treeReport.TabIndex = 8
        '
        'tlcId
        '
        Me.tlcId.Caption = "ID"
        Me.tlcId.FieldName = "Text"
        Me.tlcId.Name = "tlcId"
        Me.tlcId.OptionsColumn.AllowEdit = False
        Me.tlcId.OptionsColumn.ReadOnly = True
        Me.tlcId.Visible = True
        Me.tlcId.VisibleIndex = 0
        '
        'tlcLevelName
        '
        Me.tlcLevelName.Caption = "标高"
        Me.tlcLevelName.FieldName = "LevelName"
        Me.tlcLevelName.Name = "tlcLevelName"
        Me.tlcLevelName.OptionsColumn.AllowEdit = False
        Me.tlcLevelName.OptionsColumn.ReadOnly = True
        Me.tlcLevelName.Visible = True
        Me.tlcLevelName.VisibleIndex = 1
        '
        'tlcOriginName
        '
        Me.tlcOriginName.Caption = "原名称"
        Me.tlcOriginName.FieldName = "Tag"
        Me.tlcOriginName.Name = "tlcOriginName"
        Me.tlcOriginName.OptionsColumn.AllowEdit = False
        Me.tlcOriginName.OptionsColumn.ReadOnly = True
        Me.tlcOriginName.Visible = True
        Me.tlcOriginName.VisibleIndex = 2
        '
        'tlcName
        '
        Me.tlcName.Caption = "新名称"
        Me.tlcName.ColumnEdit = Me.cbxElemTypes
        Me.tlcName.FieldName = "Tag1"
        Me.tlcName.Name = "tlcName"
        Me.tlcName.Visible = True
        Me.tlcName.VisibleIndex = 3
        '
        'cbxElemTypes
        '
        Me.cbxElemTypes.AutoHeight = False
        Me.cbxElemTypes.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbxElemTypes.ImmediatePopup = True
        Me.cbxElemTypes.Name = "cbxElemTypes"
        '
        'btnRefresh
        '
        Me.btnRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRefresh.Location = New System.Drawing.Point(495, 15)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(75, 23)
        Me.btnRefresh.TabIndex = 7
        Me.btnRefresh.Text = "刷新"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'lblUnchangeCount
        '
        Me.lblUnchangeCount.AutoSize = True
        Me.lblUnchangeCount.Location = New System.Drawing.Point(268, 20)
        Me.lblUnchangeCount.Name = "lblUnchangeCount"
        Me.lblUnchangeCount.Size = New System.Drawing.Size(95, 12)
        Me.lblUnchangeCount.TabIndex = 6
        Me.lblUnchangeCount.Text = "未修改名称：0个"
        '
        'lblElementCount
        '
        Me.lblElementCount.AutoSize = True
        Me.lblElementCount.Location = New System.Drawing.Point(19, 20)
        Me.lblElementCount.Name = "lblElementCount"
        Me.lblElementCount.Size = New System.Drawing.Size(107, 12)
        Me.lblElementCount.TabIndex = 4
        Me.lblElementCount.Text = "共有构件数量：0个"
        '
        'lblChangedCount
        '
        Me.lblChangedCount.AutoSize = True
        Me.lblChangedCount.Location = New System.Drawing.Point(150, 20)
        Me.lblChangedCount.Name = "lblChangedCount"
        Me.lblChangedCount.Size = New System.Drawing.Size(95, 12)
        Me.lblChangedCount.TabIndex = 5
        Me.lblChangedCount.Text = "已修改名称：0个"
        '
        'ParamsReportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ParamsReportForm"
        Me.ShowIcon = False
        Me.Text = "核查列表"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.treeFloorLevel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.treeReport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbxElemTypes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents treeFloorLevel As DevExpress.XtraTreeList.TreeList
    Friend WithEvents btnCloseAll As System.Windows.Forms.Button
    Friend WithEvents btnExpandAll As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents lblUnchangeCount As System.Windows.Forms.Label
    Friend WithEvents lblElementCount As System.Windows.Forms.Label
    Friend WithEvents lblChangedCount As System.Windows.Forms.Label
    Friend WithEvents treeReport As DevExpress.XtraTreeList.TreeList
    Friend WithEvents tlcId As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents tlcLevelName As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents tlcOriginName As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents tlcName As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents cbxElemTypes As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents tlcLevelText As DevExpress.XtraTreeList.Columns.TreeListColumn
End Class
