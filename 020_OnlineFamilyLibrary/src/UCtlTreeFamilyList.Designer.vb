<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UCtlTreeFamilyList
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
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
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.sbtnCollapse = New System.Windows.Forms.Button()
        Me.sbtnExpansion = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.trvDirectory = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn2 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.cmsSystemList = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsrMnuNodeRename = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsrMnuNodeMoveUp = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsrMnuNodeMoveDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsrMnuDeleteNode = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsrMnuAddChildNode = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsrMnuAddParentNode = New System.Windows.Forms.ToolStripMenuItem()
        Me.panPage = New System.Windows.Forms.Panel()
        Me.lbPageInfo = New System.Windows.Forms.Label()
        Me.txtSkip = New DevExpress.XtraEditors.TextEdit()
        Me.btnPreviousPage = New System.Windows.Forms.Button()
        Me.btnNextPage = New System.Windows.Forms.Button()
        Me.btnSkip = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnUpdateClass = New System.Windows.Forms.Button()
        Me.chkAllSelect = New System.Windows.Forms.CheckBox()
        Me.panFamilyInfoItem = New System.Windows.Forms.Panel()
        Me.tablPnlFamilyItem = New System.Windows.Forms.TableLayoutPanel()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.trvDirectory, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsSystemList.SuspendLayout()
        Me.panPage.SuspendLayout()
        CType(Me.txtSkip.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panFamilyInfoItem.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.sbtnCollapse)
        Me.SplitContainer1.Panel1.Controls.Add(Me.sbtnExpansion)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.panPage)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnDelete)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnUpdateClass)
        Me.SplitContainer1.Panel2.Controls.Add(Me.chkAllSelect)
        Me.SplitContainer1.Panel2.Controls.Add(Me.panFamilyInfoItem)
        Me.SplitContainer1.Size = New System.Drawing.Size(968, 609)
        Me.SplitContainer1.SplitterDistance = 197
        Me.SplitContainer1.TabIndex = 1
        '
        'sbtnCollapse
        '
        Me.sbtnCollapse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.sbtnCollapse.Location = New System.Drawing.Point(106, 578)
        Me.sbtnCollapse.Name = "sbtnCollapse"
        Me.sbtnCollapse.Size = New System.Drawing.Size(75, 23)
        Me.sbtnCollapse.TabIndex = 2
        Me.sbtnCollapse.Text = "收缩"
        Me.sbtnCollapse.UseVisualStyleBackColor = True
        '
        'sbtnExpansion
        '
        Me.sbtnExpansion.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.sbtnExpansion.Location = New System.Drawing.Point(11, 578)
        Me.sbtnExpansion.Name = "sbtnExpansion"
        Me.sbtnExpansion.Size = New System.Drawing.Size(75, 23)
        Me.sbtnExpansion.TabIndex = 1
        Me.sbtnExpansion.Text = "展开"
        Me.sbtnExpansion.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.trvDirectory)
        Me.Panel1.Location = New System.Drawing.Point(0, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(194, 569)
        Me.Panel1.TabIndex = 0
        '
        'trvDirectory
        '
        Me.trvDirectory.Appearance.Empty.BackColor = System.Drawing.Color.White
        Me.trvDirectory.Appearance.Empty.Options.UseBackColor = True
        Me.trvDirectory.Appearance.EvenRow.BackColor = System.Drawing.Color.White
        Me.trvDirectory.Appearance.EvenRow.Options.UseBackColor = True
        Me.trvDirectory.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn2})
        Me.trvDirectory.ContextMenuStrip = Me.cmsSystemList
        Me.trvDirectory.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvDirectory.Location = New System.Drawing.Point(0, 0)
        Me.trvDirectory.LookAndFeel.UseDefaultLookAndFeel = False
        Me.trvDirectory.LookAndFeel.UseWindowsXPTheme = True
        Me.trvDirectory.Name = "trvDirectory"
        Me.trvDirectory.OptionsBehavior.AllowBoundCheckBoxesInVirtualMode = True
        Me.trvDirectory.OptionsBehavior.AllowRecursiveNodeChecking = True
        Me.trvDirectory.OptionsBehavior.Editable = False
        Me.trvDirectory.OptionsBehavior.EditorShowMode = DevExpress.XtraTreeList.TreeListEditorShowMode.DoubleClick
        Me.trvDirectory.OptionsCustomization.AllowColumnMoving = False
        Me.trvDirectory.OptionsCustomization.AllowFilter = False
        Me.trvDirectory.OptionsCustomization.AllowSort = False
        Me.trvDirectory.OptionsView.ShowColumns = False
        Me.trvDirectory.OptionsView.ShowFirstLines = False
        Me.trvDirectory.OptionsView.ShowHorzLines = False
        Me.trvDirectory.OptionsView.ShowIndicator = False
        Me.trvDirectory.OptionsView.ShowVertLines = False
        Me.trvDirectory.Size = New System.Drawing.Size(194, 569)
        Me.trvDirectory.TabIndex = 11
        '
        'TreeListColumn2
        '
        Me.TreeListColumn2.Caption = "TreeListColumn2"
        Me.TreeListColumn2.FieldName = "Name"
        Me.TreeListColumn2.Name = "TreeListColumn2"
        Me.TreeListColumn2.Visible = True
        Me.TreeListColumn2.VisibleIndex = 0
        '
        'cmsSystemList
        '
        Me.cmsSystemList.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator2, Me.tsrMnuNodeRename, Me.ToolStripSeparator5, Me.tsrMnuNodeMoveUp, Me.tsrMnuNodeMoveDown, Me.ToolStripSeparator1, Me.tsrMnuDeleteNode, Me.ToolStripSeparator3, Me.tsrMnuAddChildNode, Me.tsrMnuAddParentNode})
        Me.cmsSystemList.Name = "cmsPowerEdit"
        Me.cmsSystemList.Size = New System.Drawing.Size(137, 160)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(133, 6)
        '
        'tsrMnuNodeRename
        '
        Me.tsrMnuNodeRename.Image = Global.OnlineFamilyLibrary.My.Resources.Resources._11_rename
        Me.tsrMnuNodeRename.Name = "tsrMnuNodeRename"
        Me.tsrMnuNodeRename.Size = New System.Drawing.Size(136, 22)
        Me.tsrMnuNodeRename.Text = "重命名"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(133, 6)
        '
        'tsrMnuNodeMoveUp
        '
        Me.tsrMnuNodeMoveUp.Image = Global.OnlineFamilyLibrary.My.Resources.Resources._06_moveup
        Me.tsrMnuNodeMoveUp.Name = "tsrMnuNodeMoveUp"
        Me.tsrMnuNodeMoveUp.Size = New System.Drawing.Size(136, 22)
        Me.tsrMnuNodeMoveUp.Text = "上移"
        '
        'tsrMnuNodeMoveDown
        '
        Me.tsrMnuNodeMoveDown.Image = Global.OnlineFamilyLibrary.My.Resources.Resources._05_movedown
        Me.tsrMnuNodeMoveDown.Name = "tsrMnuNodeMoveDown"
        Me.tsrMnuNodeMoveDown.Size = New System.Drawing.Size(136, 22)
        Me.tsrMnuNodeMoveDown.Text = "下移"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(133, 6)
        '
        'tsrMnuDeleteNode
        '
        Me.tsrMnuDeleteNode.Image = Global.OnlineFamilyLibrary.My.Resources.Resources._04_delete
        Me.tsrMnuDeleteNode.Name = "tsrMnuDeleteNode"
        Me.tsrMnuDeleteNode.Size = New System.Drawing.Size(136, 22)
        Me.tsrMnuDeleteNode.Text = "删除"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(133, 6)
        '
        'tsrMnuAddChildNode
        '
        Me.tsrMnuAddChildNode.Image = Global.OnlineFamilyLibrary.My.Resources.Resources._09_newchild
        Me.tsrMnuAddChildNode.Name = "tsrMnuAddChildNode"
        Me.tsrMnuAddChildNode.Size = New System.Drawing.Size(136, 22)
        Me.tsrMnuAddChildNode.Text = "添加子节点"
        '
        'tsrMnuAddParentNode
        '
        Me.tsrMnuAddParentNode.Image = Global.OnlineFamilyLibrary.My.Resources.Resources._10_newparent
        Me.tsrMnuAddParentNode.Name = "tsrMnuAddParentNode"
        Me.tsrMnuAddParentNode.Size = New System.Drawing.Size(136, 22)
        Me.tsrMnuAddParentNode.Text = "添加父节点"
        '
        'panPage
        '
        Me.panPage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.panPage.Controls.Add(Me.lbPageInfo)
        Me.panPage.Controls.Add(Me.txtSkip)
        Me.panPage.Controls.Add(Me.btnPreviousPage)
        Me.panPage.Controls.Add(Me.btnNextPage)
        Me.panPage.Controls.Add(Me.btnSkip)
        Me.panPage.Location = New System.Drawing.Point(85, 574)
        Me.panPage.Name = "panPage"
        Me.panPage.Size = New System.Drawing.Size(473, 30)
        Me.panPage.TabIndex = 0
        '
        'lbPageInfo
        '
        Me.lbPageInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbPageInfo.AutoSize = True
        Me.lbPageInfo.Location = New System.Drawing.Point(305, 9)
        Me.lbPageInfo.Name = "lbPageInfo"
        Me.lbPageInfo.Size = New System.Drawing.Size(161, 12)
        Me.lbPageInfo.TabIndex = 5
        Me.lbPageInfo.Text = "1/1页，共0条记录，每页18条"
        '
        'txtSkip
        '
        Me.txtSkip.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtSkip.Location = New System.Drawing.Point(247, 6)
        Me.txtSkip.Name = "txtSkip"
        Me.txtSkip.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        Me.txtSkip.Properties.Mask.EditMask = "[0-9]*"
        Me.txtSkip.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.RegEx
        Me.txtSkip.Properties.Mask.UseMaskAsDisplayFormat = True
        Me.txtSkip.Size = New System.Drawing.Size(53, 20)
        Me.txtSkip.TabIndex = 8
        '
        'btnPreviousPage
        '
        Me.btnPreviousPage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPreviousPage.Location = New System.Drawing.Point(3, 4)
        Me.btnPreviousPage.Name = "btnPreviousPage"
        Me.btnPreviousPage.Size = New System.Drawing.Size(75, 23)
        Me.btnPreviousPage.TabIndex = 2
        Me.btnPreviousPage.Text = "上一页"
        Me.btnPreviousPage.UseVisualStyleBackColor = True
        '
        'btnNextPage
        '
        Me.btnNextPage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnNextPage.Location = New System.Drawing.Point(84, 4)
        Me.btnNextPage.Name = "btnNextPage"
        Me.btnNextPage.Size = New System.Drawing.Size(75, 23)
        Me.btnNextPage.TabIndex = 2
        Me.btnNextPage.Text = "下一页"
        Me.btnNextPage.UseVisualStyleBackColor = True
        '
        'btnSkip
        '
        Me.btnSkip.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSkip.Location = New System.Drawing.Point(165, 4)
        Me.btnSkip.Name = "btnSkip"
        Me.btnSkip.Size = New System.Drawing.Size(75, 23)
        Me.btnSkip.TabIndex = 3
        Me.btnSkip.Text = "跳转"
        Me.btnSkip.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Location = New System.Drawing.Point(665, 578)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnDelete.TabIndex = 7
        Me.btnDelete.Text = "删除"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnUpdateClass
        '
        Me.btnUpdateClass.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUpdateClass.Location = New System.Drawing.Point(584, 578)
        Me.btnUpdateClass.Name = "btnUpdateClass"
        Me.btnUpdateClass.Size = New System.Drawing.Size(75, 23)
        Me.btnUpdateClass.TabIndex = 6
        Me.btnUpdateClass.Text = "修改分类"
        Me.btnUpdateClass.UseVisualStyleBackColor = True
        '
        'chkAllSelect
        '
        Me.chkAllSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkAllSelect.AutoSize = True
        Me.chkAllSelect.Location = New System.Drawing.Point(16, 581)
        Me.chkAllSelect.Name = "chkAllSelect"
        Me.chkAllSelect.Size = New System.Drawing.Size(48, 16)
        Me.chkAllSelect.TabIndex = 1
        Me.chkAllSelect.Text = "全选"
        Me.chkAllSelect.UseVisualStyleBackColor = True
        '
        'panFamilyInfoItem
        '
        Me.panFamilyInfoItem.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panFamilyInfoItem.Controls.Add(Me.tablPnlFamilyItem)
        Me.panFamilyInfoItem.Location = New System.Drawing.Point(3, 3)
        Me.panFamilyInfoItem.Name = "panFamilyInfoItem"
        Me.panFamilyInfoItem.Size = New System.Drawing.Size(761, 566)
        Me.panFamilyInfoItem.TabIndex = 0
        '
        'tablPnlFamilyItem
        '
        Me.tablPnlFamilyItem.ColumnCount = 6
        Me.tablPnlFamilyItem.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.tablPnlFamilyItem.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.tablPnlFamilyItem.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.tablPnlFamilyItem.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.tablPnlFamilyItem.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.tablPnlFamilyItem.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.tablPnlFamilyItem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tablPnlFamilyItem.Location = New System.Drawing.Point(0, 0)
        Me.tablPnlFamilyItem.Name = "tablPnlFamilyItem"
        Me.tablPnlFamilyItem.RowCount = 3
        Me.tablPnlFamilyItem.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tablPnlFamilyItem.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tablPnlFamilyItem.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tablPnlFamilyItem.Size = New System.Drawing.Size(761, 566)
        Me.tablPnlFamilyItem.TabIndex = 1
        '
        'UCtlTreeFamilyList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "UCtlTreeFamilyList"
        Me.Size = New System.Drawing.Size(968, 609)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.trvDirectory, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsSystemList.ResumeLayout(False)
        Me.panPage.ResumeLayout(False)
        Me.panPage.PerformLayout()
        CType(Me.txtSkip.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panFamilyInfoItem.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents sbtnCollapse As System.Windows.Forms.Button
    Friend WithEvents sbtnExpansion As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnSkip As System.Windows.Forms.Button
    Friend WithEvents btnNextPage As System.Windows.Forms.Button
    Friend WithEvents btnPreviousPage As System.Windows.Forms.Button
    Friend WithEvents chkAllSelect As System.Windows.Forms.CheckBox
    Friend WithEvents panFamilyInfoItem As System.Windows.Forms.Panel
    Friend WithEvents lbPageInfo As System.Windows.Forms.Label
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnUpdateClass As System.Windows.Forms.Button
    Friend WithEvents trvDirectory As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn2 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents txtSkip As DevExpress.XtraEditors.TextEdit
    Private WithEvents cmsSystemList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsrMnuNodeRename As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsrMnuNodeMoveUp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsrMnuNodeMoveDown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsrMnuDeleteNode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsrMnuAddChildNode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsrMnuAddParentNode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents panPage As System.Windows.Forms.Panel
    Friend WithEvents tablPnlFamilyItem As System.Windows.Forms.TableLayoutPanel

End Class
