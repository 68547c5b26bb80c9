<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ElementReplaceReportForm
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

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.treeReport = New DevExpress.XtraTreeList.TreeList()
        Me.tlcId = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tlcOriginName = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tlcName = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.cbxNewName = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.lblElementCount = New System.Windows.Forms.Label()
        Me.lblChangedCount = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblUnchangeCount = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnMultiEdit = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.rdoUnchanged = New System.Windows.Forms.RadioButton()
        Me.rdoChanged = New System.Windows.Forms.RadioButton()
        Me.rdoAll = New System.Windows.Forms.RadioButton()
        CType(Me.treeReport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbxNewName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'treeReport
        '
        Me.treeReport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.treeReport.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.tlcId, Me.tlcOriginName, Me.tlcName})
        Me.treeReport.Cursor = System.Windows.Forms.Cursors.Default
        Me.treeReport.Location = New System.Drawing.Point(6, 47)
        Me.treeReport.Name = "treeReport"
        Me.treeReport.OptionsSelection.MultiSelect = True
        Me.treeReport.OptionsView.ShowIndicator = False
        Me.treeReport.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.cbxNewName})
        Me.treeReport.Size = New System.Drawing.Size(435, 420)
        Me.treeReport.TabIndex = 0
        '
        'tlcId
        '
        Me.tlcId.Caption = "ID"
        Me.tlcId.FieldName = "Text"
        Me.tlcId.Name = "tlcId"
        Me.tlcId.OptionsColumn.AllowEdit = False
        Me.tlcId.OptionsColumn.AllowFocus = False
        Me.tlcId.OptionsColumn.AllowMove = False
        Me.tlcId.OptionsFilter.AllowAutoFilter = False
        Me.tlcId.OptionsFilter.AllowFilter = False
        Me.tlcId.Visible = True
        Me.tlcId.VisibleIndex = 0
        Me.tlcId.Width = 140
        '
        'tlcOriginName
        '
        Me.tlcOriginName.Caption = "原名称"
        Me.tlcOriginName.FieldName = "Tag"
        Me.tlcOriginName.Name = "tlcOriginName"
        Me.tlcOriginName.OptionsColumn.AllowEdit = False
        Me.tlcOriginName.OptionsColumn.AllowMove = False
        Me.tlcOriginName.OptionsColumn.ReadOnly = True
        Me.tlcOriginName.OptionsFilter.AllowAutoFilter = False
        Me.tlcOriginName.OptionsFilter.AllowFilter = False
        Me.tlcOriginName.Visible = True
        Me.tlcOriginName.VisibleIndex = 1
        Me.tlcOriginName.Width = 128
        '
        'tlcName
        '
        Me.tlcName.Caption = "新名称"
        Me.tlcName.ColumnEdit = Me.cbxNewName
        Me.tlcName.FieldName = "Tag1"
        Me.tlcName.Name = "tlcName"
        Me.tlcName.OptionsColumn.AllowMove = False
        Me.tlcName.Visible = True
        Me.tlcName.VisibleIndex = 2
        Me.tlcName.Width = 115
        '
        'cbxNewName
        '
        Me.cbxNewName.AutoHeight = False
        Me.cbxNewName.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbxNewName.ImmediatePopup = True
        Me.cbxNewName.Name = "cbxNewName"
        '
        'lblElementCount
        '
        Me.lblElementCount.AutoSize = True
        Me.lblElementCount.Location = New System.Drawing.Point(6, 22)
        Me.lblElementCount.Name = "lblElementCount"
        Me.lblElementCount.Size = New System.Drawing.Size(107, 12)
        Me.lblElementCount.TabIndex = 1
        Me.lblElementCount.Text = "共有构件数量：0个"
        '
        'lblChangedCount
        '
        Me.lblChangedCount.AutoSize = True
        Me.lblChangedCount.Location = New System.Drawing.Point(137, 22)
        Me.lblChangedCount.Name = "lblChangedCount"
        Me.lblChangedCount.Size = New System.Drawing.Size(95, 12)
        Me.lblChangedCount.TabIndex = 2
        Me.lblChangedCount.Text = "已修改名称：0个"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.lblUnchangeCount)
        Me.GroupBox1.Controls.Add(Me.lblElementCount)
        Me.GroupBox1.Controls.Add(Me.lblChangedCount)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(449, 49)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "修改结果"
        '
        'lblUnchangeCount
        '
        Me.lblUnchangeCount.AutoSize = True
        Me.lblUnchangeCount.Location = New System.Drawing.Point(255, 22)
        Me.lblUnchangeCount.Name = "lblUnchangeCount"
        Me.lblUnchangeCount.Size = New System.Drawing.Size(95, 12)
        Me.lblUnchangeCount.TabIndex = 3
        Me.lblUnchangeCount.Text = "未修改名称：0个"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.btnMultiEdit)
        Me.GroupBox2.Controls.Add(Me.btnRefresh)
        Me.GroupBox2.Controls.Add(Me.rdoUnchanged)
        Me.GroupBox2.Controls.Add(Me.rdoChanged)
        Me.GroupBox2.Controls.Add(Me.rdoAll)
        Me.GroupBox2.Controls.Add(Me.treeReport)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 67)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(449, 473)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "核查列表"
        '
        'btnMultiEdit
        '
        Me.btnMultiEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMultiEdit.Location = New System.Drawing.Point(308, 18)
        Me.btnMultiEdit.Name = "btnMultiEdit"
        Me.btnMultiEdit.Size = New System.Drawing.Size(67, 23)
        Me.btnMultiEdit.TabIndex = 5
        Me.btnMultiEdit.Text = "批量改名"
        Me.btnMultiEdit.UseVisualStyleBackColor = True
        '
        'btnRefresh
        '
        Me.btnRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRefresh.Location = New System.Drawing.Point(381, 18)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(60, 23)
        Me.btnRefresh.TabIndex = 4
        Me.btnRefresh.Text = "刷新"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'rdoUnchanged
        '
        Me.rdoUnchanged.AutoSize = True
        Me.rdoUnchanged.Location = New System.Drawing.Point(125, 21)
        Me.rdoUnchanged.Name = "rdoUnchanged"
        Me.rdoUnchanged.Size = New System.Drawing.Size(59, 16)
        Me.rdoUnchanged.TabIndex = 3
        Me.rdoUnchanged.TabStop = True
        Me.rdoUnchanged.Text = "未修改"
        Me.rdoUnchanged.UseVisualStyleBackColor = True
        '
        'rdoChanged
        '
        Me.rdoChanged.AutoSize = True
        Me.rdoChanged.Location = New System.Drawing.Point(60, 21)
        Me.rdoChanged.Name = "rdoChanged"
        Me.rdoChanged.Size = New System.Drawing.Size(59, 16)
        Me.rdoChanged.TabIndex = 2
        Me.rdoChanged.TabStop = True
        Me.rdoChanged.Text = "已修改"
        Me.rdoChanged.UseVisualStyleBackColor = True
        '
        'rdoAll
        '
        Me.rdoAll.AutoSize = True
        Me.rdoAll.Checked = True
        Me.rdoAll.Location = New System.Drawing.Point(7, 21)
        Me.rdoAll.Name = "rdoAll"
        Me.rdoAll.Size = New System.Drawing.Size(47, 16)
        Me.rdoAll.TabIndex = 1
        Me.rdoAll.TabStop = True
        Me.rdoAll.Text = "全部"
        Me.rdoAll.UseVisualStyleBackColor = True
        '
        'ElementReplaceReportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(473, 541)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ElementReplaceReportForm"
        Me.ShowIcon = False
        Me.Text = "核查列表"
        CType(Me.treeReport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbxNewName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents treeReport As DevExpress.XtraTreeList.TreeList
    Friend WithEvents lblElementCount As System.Windows.Forms.Label
    Friend WithEvents lblChangedCount As System.Windows.Forms.Label
    Friend WithEvents tlcId As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblUnchangeCount As System.Windows.Forms.Label
    Friend WithEvents tlcOriginName As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents tlcName As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents cbxNewName As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rdoUnchanged As System.Windows.Forms.RadioButton
    Friend WithEvents rdoChanged As System.Windows.Forms.RadioButton
    Friend WithEvents rdoAll As System.Windows.Forms.RadioButton
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnMultiEdit As System.Windows.Forms.Button
End Class
