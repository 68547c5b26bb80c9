<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserDefineReportSettingFrm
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
        Me.components = New System.ComponentModel.Container()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnResetCountItem = New System.Windows.Forms.Button()
        Me.btnImportZdyhzStyle = New System.Windows.Forms.Button()
        Me.btnExportZdyhzStyle = New System.Windows.Forms.Button()
        Me.btnResetCharacter = New System.Windows.Forms.Button()
        Me.btnParamSetting = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.tlCharacter = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.cmsCharacter = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.全选ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.全清ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.反选ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnCharacterDown = New System.Windows.Forms.Button()
        Me.btnCharacterUp = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.tlCountItem = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn2 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.cmsCountItem = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.全选ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.全清ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.反选ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnCountItemDown = New System.Windows.Forms.Button()
        Me.btnCountItemUp = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnCollapseAll = New System.Windows.Forms.Button()
        Me.btnExpandAll = New System.Windows.Forms.Button()
        Me.tvType = New System.Windows.Forms.TreeView()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnResetAll = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.tlCharacter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsCharacter.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.tlCountItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsCountItem.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.GroupBox2)
        Me.Panel1.Controls.Add(Me.GroupBox3)
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(591, 545)
        Me.Panel1.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.btnResetCountItem)
        Me.Panel2.Controls.Add(Me.btnImportZdyhzStyle)
        Me.Panel2.Controls.Add(Me.btnExportZdyhzStyle)
        Me.Panel2.Controls.Add(Me.btnResetCharacter)
        Me.Panel2.Controls.Add(Me.btnParamSetting)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(591, 34)
        Me.Panel2.TabIndex = 4
        '
        'btnResetCountItem
        '
        Me.btnResetCountItem.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnResetCountItem.Location = New System.Drawing.Point(465, 2)
        Me.btnResetCountItem.Name = "btnResetCountItem"
        Me.btnResetCountItem.Size = New System.Drawing.Size(114, 25)
        Me.btnResetCountItem.TabIndex = 14
        Me.btnResetCountItem.Text = "恢复默认计算项目"
        Me.btnResetCountItem.UseVisualStyleBackColor = True
        '
        'btnImportZdyhzStyle
        '
        Me.btnImportZdyhzStyle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnImportZdyhzStyle.Location = New System.Drawing.Point(99, 3)
        Me.btnImportZdyhzStyle.Name = "btnImportZdyhzStyle"
        Me.btnImportZdyhzStyle.Size = New System.Drawing.Size(85, 25)
        Me.btnImportZdyhzStyle.TabIndex = 1
        Me.btnImportZdyhzStyle.Text = "导入样板"
        Me.btnImportZdyhzStyle.UseVisualStyleBackColor = True
        '
        'btnExportZdyhzStyle
        '
        Me.btnExportZdyhzStyle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnExportZdyhzStyle.Location = New System.Drawing.Point(8, 3)
        Me.btnExportZdyhzStyle.Name = "btnExportZdyhzStyle"
        Me.btnExportZdyhzStyle.Size = New System.Drawing.Size(85, 25)
        Me.btnExportZdyhzStyle.TabIndex = 0
        Me.btnExportZdyhzStyle.Text = "导出样板"
        Me.btnExportZdyhzStyle.UseVisualStyleBackColor = True
        '
        'btnResetCharacter
        '
        Me.btnResetCharacter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnResetCharacter.Location = New System.Drawing.Point(286, 3)
        Me.btnResetCharacter.Name = "btnResetCharacter"
        Me.btnResetCharacter.Size = New System.Drawing.Size(95, 25)
        Me.btnResetCharacter.TabIndex = 13
        Me.btnResetCharacter.Text = "恢复默认特征"
        Me.btnResetCharacter.UseVisualStyleBackColor = True
        '
        'btnParamSetting
        '
        Me.btnParamSetting.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnParamSetting.Enabled = False
        Me.btnParamSetting.Location = New System.Drawing.Point(193, 3)
        Me.btnParamSetting.Name = "btnParamSetting"
        Me.btnParamSetting.Size = New System.Drawing.Size(85, 25)
        Me.btnParamSetting.TabIndex = 12
        Me.btnParamSetting.Text = "参数设置"
        Me.btnParamSetting.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.tlCharacter)
        Me.GroupBox2.Controls.Add(Me.btnCharacterDown)
        Me.GroupBox2.Controls.Add(Me.btnCharacterUp)
        Me.GroupBox2.Location = New System.Drawing.Point(195, 40)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(190, 503)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "可选的特征字段(按顺序排列)"
        '
        'tlCharacter
        '
        Me.tlCharacter.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1})
        Me.tlCharacter.ContextMenuStrip = Me.cmsCharacter
        Me.tlCharacter.Dock = System.Windows.Forms.DockStyle.Top
        Me.tlCharacter.Location = New System.Drawing.Point(3, 17)
        Me.tlCharacter.Name = "tlCharacter"
        Me.tlCharacter.OptionsView.ShowColumns = False
        Me.tlCharacter.Size = New System.Drawing.Size(184, 446)
        Me.tlCharacter.TabIndex = 5
        '
        'TreeListColumn1
        '
        Me.TreeListColumn1.Caption = "TreeListColumn1"
        Me.TreeListColumn1.FieldName = "TreeListColumn1"
        Me.TreeListColumn1.Name = "TreeListColumn1"
        Me.TreeListColumn1.Visible = True
        Me.TreeListColumn1.VisibleIndex = 0
        '
        'cmsCharacter
        '
        Me.cmsCharacter.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.全选ToolStripMenuItem, Me.全清ToolStripMenuItem, Me.反选ToolStripMenuItem})
        Me.cmsCharacter.Name = "cmsCharacter"
        Me.cmsCharacter.Size = New System.Drawing.Size(101, 70)
        '
        '全选ToolStripMenuItem
        '
        Me.全选ToolStripMenuItem.Name = "全选ToolStripMenuItem"
        Me.全选ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.全选ToolStripMenuItem.Text = "全选"
        '
        '全清ToolStripMenuItem
        '
        Me.全清ToolStripMenuItem.Name = "全清ToolStripMenuItem"
        Me.全清ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.全清ToolStripMenuItem.Text = "全清"
        '
        '反选ToolStripMenuItem
        '
        Me.反选ToolStripMenuItem.Name = "反选ToolStripMenuItem"
        Me.反选ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.反选ToolStripMenuItem.Text = "反选"
        '
        'btnCharacterDown
        '
        Me.btnCharacterDown.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCharacterDown.Location = New System.Drawing.Point(99, 469)
        Me.btnCharacterDown.Name = "btnCharacterDown"
        Me.btnCharacterDown.Size = New System.Drawing.Size(88, 25)
        Me.btnCharacterDown.TabIndex = 7
        Me.btnCharacterDown.Text = "下 移"
        Me.btnCharacterDown.UseVisualStyleBackColor = True
        '
        'btnCharacterUp
        '
        Me.btnCharacterUp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCharacterUp.Location = New System.Drawing.Point(6, 469)
        Me.btnCharacterUp.Name = "btnCharacterUp"
        Me.btnCharacterUp.Size = New System.Drawing.Size(85, 25)
        Me.btnCharacterUp.TabIndex = 6
        Me.btnCharacterUp.Text = "上 移"
        Me.btnCharacterUp.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.tlCountItem)
        Me.GroupBox3.Controls.Add(Me.btnCountItemDown)
        Me.GroupBox3.Controls.Add(Me.btnCountItemUp)
        Me.GroupBox3.Location = New System.Drawing.Point(391, 40)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(195, 503)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "可选的计算项目(按顺序排列)"
        '
        'tlCountItem
        '
        Me.tlCountItem.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn2})
        Me.tlCountItem.ContextMenuStrip = Me.cmsCountItem
        Me.tlCountItem.Dock = System.Windows.Forms.DockStyle.Top
        Me.tlCountItem.Location = New System.Drawing.Point(3, 17)
        Me.tlCountItem.Name = "tlCountItem"
        Me.tlCountItem.OptionsView.ShowColumns = False
        Me.tlCountItem.Size = New System.Drawing.Size(189, 446)
        Me.tlCountItem.TabIndex = 8
        '
        'TreeListColumn2
        '
        Me.TreeListColumn2.Caption = "TreeListColumn2"
        Me.TreeListColumn2.FieldName = "TreeListColumn2"
        Me.TreeListColumn2.Name = "TreeListColumn2"
        Me.TreeListColumn2.Visible = True
        Me.TreeListColumn2.VisibleIndex = 0
        '
        'cmsCountItem
        '
        Me.cmsCountItem.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.全选ToolStripMenuItem1, Me.全清ToolStripMenuItem1, Me.反选ToolStripMenuItem1})
        Me.cmsCountItem.Name = "cmsCountItem"
        Me.cmsCountItem.Size = New System.Drawing.Size(101, 70)
        '
        '全选ToolStripMenuItem1
        '
        Me.全选ToolStripMenuItem1.Name = "全选ToolStripMenuItem1"
        Me.全选ToolStripMenuItem1.Size = New System.Drawing.Size(100, 22)
        Me.全选ToolStripMenuItem1.Text = "全选"
        '
        '全清ToolStripMenuItem1
        '
        Me.全清ToolStripMenuItem1.Name = "全清ToolStripMenuItem1"
        Me.全清ToolStripMenuItem1.Size = New System.Drawing.Size(100, 22)
        Me.全清ToolStripMenuItem1.Text = "全清"
        '
        '反选ToolStripMenuItem1
        '
        Me.反选ToolStripMenuItem1.Name = "反选ToolStripMenuItem1"
        Me.反选ToolStripMenuItem1.Size = New System.Drawing.Size(100, 22)
        Me.反选ToolStripMenuItem1.Text = "反选"
        '
        'btnCountItemDown
        '
        Me.btnCountItemDown.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCountItemDown.Location = New System.Drawing.Point(104, 469)
        Me.btnCountItemDown.Name = "btnCountItemDown"
        Me.btnCountItemDown.Size = New System.Drawing.Size(85, 25)
        Me.btnCountItemDown.TabIndex = 10
        Me.btnCountItemDown.Text = "下 移"
        Me.btnCountItemDown.UseVisualStyleBackColor = True
        '
        'btnCountItemUp
        '
        Me.btnCountItemUp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCountItemUp.Location = New System.Drawing.Point(6, 469)
        Me.btnCountItemUp.Name = "btnCountItemUp"
        Me.btnCountItemUp.Size = New System.Drawing.Size(85, 25)
        Me.btnCountItemUp.TabIndex = 9
        Me.btnCountItemUp.Text = "上 移"
        Me.btnCountItemUp.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnCollapseAll)
        Me.GroupBox1.Controls.Add(Me.btnExpandAll)
        Me.GroupBox1.Controls.Add(Me.tvType)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 40)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(186, 503)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "构件类型"
        '
        'btnCollapseAll
        '
        Me.btnCollapseAll.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCollapseAll.Location = New System.Drawing.Point(97, 469)
        Me.btnCollapseAll.Name = "btnCollapseAll"
        Me.btnCollapseAll.Size = New System.Drawing.Size(85, 25)
        Me.btnCollapseAll.TabIndex = 4
        Me.btnCollapseAll.Text = "全部收缩"
        Me.btnCollapseAll.UseVisualStyleBackColor = True
        '
        'btnExpandAll
        '
        Me.btnExpandAll.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnExpandAll.Location = New System.Drawing.Point(6, 469)
        Me.btnExpandAll.Name = "btnExpandAll"
        Me.btnExpandAll.Size = New System.Drawing.Size(85, 25)
        Me.btnExpandAll.TabIndex = 3
        Me.btnExpandAll.Text = "全部展开"
        Me.btnExpandAll.UseVisualStyleBackColor = True
        '
        'tvType
        '
        Me.tvType.Dock = System.Windows.Forms.DockStyle.Top
        Me.tvType.Location = New System.Drawing.Point(3, 17)
        Me.tvType.Name = "tvType"
        Me.tvType.Size = New System.Drawing.Size(180, 444)
        Me.tvType.TabIndex = 2
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(495, 551)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(85, 25)
        Me.btnOK.TabIndex = 14
        Me.btnOK.Text = "确 定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(397, 551)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(85, 25)
        Me.btnCancel.TabIndex = 15
        Me.btnCancel.Text = "取 消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(7, 557)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(167, 12)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "按住Ctrl或者Shift键支持多选"
        '
        'btnResetAll
        '
        Me.btnResetAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnResetAll.Location = New System.Drawing.Point(242, 550)
        Me.btnResetAll.Name = "btnResetAll"
        Me.btnResetAll.Size = New System.Drawing.Size(85, 25)
        Me.btnResetAll.TabIndex = 15
        Me.btnResetAll.Text = "所有恢复默认"
        Me.btnResetAll.UseVisualStyleBackColor = True
        Me.btnResetAll.Visible = False
        '
        'UserDefineReportSettingFrm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(591, 580)
        Me.Controls.Add(Me.btnResetAll)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UserDefineReportSettingFrm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "自定义报表设置"
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.tlCharacter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsCharacter.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.tlCountItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsCountItem.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tlCharacter As DevExpress.XtraTreeList.TreeList
    Friend WithEvents btnCharacterDown As System.Windows.Forms.Button
    Friend WithEvents btnCharacterUp As System.Windows.Forms.Button
    Friend WithEvents btnCountItemDown As System.Windows.Forms.Button
    Friend WithEvents btnCountItemUp As System.Windows.Forms.Button
    Friend WithEvents btnCollapseAll As System.Windows.Forms.Button
    Friend WithEvents btnExpandAll As System.Windows.Forms.Button
    Friend WithEvents tvType As System.Windows.Forms.TreeView
    Friend WithEvents tlCountItem As DevExpress.XtraTreeList.TreeList
    Friend WithEvents btnParamSetting As System.Windows.Forms.Button
    Friend WithEvents TreeListColumn1 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn2 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents btnImportZdyhzStyle As System.Windows.Forms.Button
    Friend WithEvents btnExportZdyhzStyle As System.Windows.Forms.Button
    Friend WithEvents btnResetCharacter As System.Windows.Forms.Button
    Friend WithEvents cmsCharacter As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 全选ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 全清ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 反选ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmsCountItem As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 全选ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 全清ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 反选ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnResetCountItem As System.Windows.Forms.Button
    Friend WithEvents btnResetAll As System.Windows.Forms.Button
End Class
