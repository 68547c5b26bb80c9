<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SystemListControl
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not isDisposing Then
            isDisposing = True
            RaiseEvent BeginDispose(Me, New EventArgs)
        End If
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
        Me.cmsSystemList = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsrMnuNodeCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsrMnuNodeClip = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsrMnuNodePaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsrMnuNodeRename = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsrMnuEditSystem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsrMnuExpandChildNode = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsrMnuCollapseChildNode = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsrMnuNodeMoveUp = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsrMnuNodeMoveDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsrMnuDeleteNode = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsrMnuAddSystem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsrMnuAddChildNode = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsrMnuAddParentNode = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsrMnuInsertNodeBefore = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsrMnuInsertNodeAfter = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsrPowerEdit = New System.Windows.Forms.ToolStrip()
        Me.tsrBtnAddSystem = New System.Windows.Forms.ToolStripButton()
        Me.tsrBtnInsertNodeAfter = New System.Windows.Forms.ToolStripButton()
        Me.tsrBtnAddChildNode = New System.Windows.Forms.ToolStripButton()
        Me.tsrBtnNodeRename = New System.Windows.Forms.ToolStripButton()
        Me.tsrBtnNodeMoveUp = New System.Windows.Forms.ToolStripButton()
        Me.tsrBtnNodeMoveDown = New System.Windows.Forms.ToolStripButton()
        Me.tsrBtnDeleteNode = New System.Windows.Forms.ToolStripButton()
        Me.tlSystemList = New DevExpress.XtraTreeList.TreeList()
        Me.tlcSystemName = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.riTxtSystemName = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.prgSystem = New System.Windows.Forms.PropertyGrid()
        Me.cmsSystemList.SuspendLayout()
        Me.tsrPowerEdit.SuspendLayout()
        CType(Me.tlSystemList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.riTxtSystemName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmsSystemList
        '
        Me.cmsSystemList.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsrMnuNodeCopy, Me.tsrMnuNodeClip, Me.tsrMnuNodePaste, Me.ToolStripSeparator2, Me.tsrMnuNodeRename, Me.tsrMnuEditSystem, Me.ToolStripSeparator4, Me.tsrMnuExpandChildNode, Me.tsrMnuCollapseChildNode, Me.ToolStripSeparator5, Me.tsrMnuNodeMoveUp, Me.tsrMnuNodeMoveDown, Me.ToolStripSeparator1, Me.tsrMnuDeleteNode, Me.ToolStripSeparator3, Me.tsrMnuAddSystem, Me.tsrMnuAddChildNode, Me.tsrMnuAddParentNode, Me.tsrMnuInsertNodeBefore, Me.tsrMnuInsertNodeAfter})
        Me.cmsSystemList.Name = "cmsPowerEdit"
        Me.cmsSystemList.Size = New System.Drawing.Size(149, 364)
        '
        'tsrMnuNodeCopy
        '
        Me.tsrMnuNodeCopy.Image = Global.RaldaZa.AzCommon3D.My.Resources.Resources._01_Copy
        Me.tsrMnuNodeCopy.Name = "tsrMnuNodeCopy"
        Me.tsrMnuNodeCopy.Size = New System.Drawing.Size(148, 22)
        Me.tsrMnuNodeCopy.Text = "复制"
        '
        'tsrMnuNodeClip
        '
        Me.tsrMnuNodeClip.Image = Global.RaldaZa.AzCommon3D.My.Resources.Resources._02_Clip
        Me.tsrMnuNodeClip.Name = "tsrMnuNodeClip"
        Me.tsrMnuNodeClip.Size = New System.Drawing.Size(148, 22)
        Me.tsrMnuNodeClip.Text = "剪切"
        '
        'tsrMnuNodePaste
        '
        Me.tsrMnuNodePaste.Image = Global.RaldaZa.AzCommon3D.My.Resources.Resources._03_Paste
        Me.tsrMnuNodePaste.Name = "tsrMnuNodePaste"
        Me.tsrMnuNodePaste.Size = New System.Drawing.Size(148, 22)
        Me.tsrMnuNodePaste.Text = "粘贴"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(145, 6)
        '
        'tsrMnuNodeRename
        '
        Me.tsrMnuNodeRename.Image = Global.RaldaZa.AzCommon3D.My.Resources.Resources._11_Rename
        Me.tsrMnuNodeRename.Name = "tsrMnuNodeRename"
        Me.tsrMnuNodeRename.Size = New System.Drawing.Size(148, 22)
        Me.tsrMnuNodeRename.Text = "重命名"
        '
        'tsrMnuEditSystem
        '
        Me.tsrMnuEditSystem.Name = "tsrMnuEditSystem"
        Me.tsrMnuEditSystem.Size = New System.Drawing.Size(148, 22)
        Me.tsrMnuEditSystem.Text = "编辑"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(145, 6)
        '
        'tsrMnuExpandChildNode
        '
        Me.tsrMnuExpandChildNode.Name = "tsrMnuExpandChildNode"
        Me.tsrMnuExpandChildNode.Size = New System.Drawing.Size(148, 22)
        Me.tsrMnuExpandChildNode.Text = "展开子级"
        '
        'tsrMnuCollapseChildNode
        '
        Me.tsrMnuCollapseChildNode.Name = "tsrMnuCollapseChildNode"
        Me.tsrMnuCollapseChildNode.Size = New System.Drawing.Size(148, 22)
        Me.tsrMnuCollapseChildNode.Text = "收缩子级"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(145, 6)
        '
        'tsrMnuNodeMoveUp
        '
        Me.tsrMnuNodeMoveUp.Image = Global.RaldaZa.AzCommon3D.My.Resources.Resources._06_MoveUp
        Me.tsrMnuNodeMoveUp.Name = "tsrMnuNodeMoveUp"
        Me.tsrMnuNodeMoveUp.Size = New System.Drawing.Size(148, 22)
        Me.tsrMnuNodeMoveUp.Text = "上移"
        '
        'tsrMnuNodeMoveDown
        '
        Me.tsrMnuNodeMoveDown.Image = Global.RaldaZa.AzCommon3D.My.Resources.Resources._05_MoveDown
        Me.tsrMnuNodeMoveDown.Name = "tsrMnuNodeMoveDown"
        Me.tsrMnuNodeMoveDown.Size = New System.Drawing.Size(148, 22)
        Me.tsrMnuNodeMoveDown.Text = "下移"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(145, 6)
        '
        'tsrMnuDeleteNode
        '
        Me.tsrMnuDeleteNode.Image = Global.RaldaZa.AzCommon3D.My.Resources.Resources._04_Delete
        Me.tsrMnuDeleteNode.Name = "tsrMnuDeleteNode"
        Me.tsrMnuDeleteNode.Size = New System.Drawing.Size(148, 22)
        Me.tsrMnuDeleteNode.Text = "删除"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(145, 6)
        '
        'tsrMnuAddSystem
        '
        Me.tsrMnuAddSystem.Image = Global.RaldaZa.AzCommon3D.My.Resources.Resources._12_NewSystem
        Me.tsrMnuAddSystem.Name = "tsrMnuAddSystem"
        Me.tsrMnuAddSystem.Size = New System.Drawing.Size(148, 22)
        Me.tsrMnuAddSystem.Text = "新增系统"
        '
        'tsrMnuAddChildNode
        '
        Me.tsrMnuAddChildNode.Image = Global.RaldaZa.AzCommon3D.My.Resources.Resources._09_NewChild
        Me.tsrMnuAddChildNode.Name = "tsrMnuAddChildNode"
        Me.tsrMnuAddChildNode.Size = New System.Drawing.Size(148, 22)
        Me.tsrMnuAddChildNode.Text = "添加子节点"
        '
        'tsrMnuAddParentNode
        '
        Me.tsrMnuAddParentNode.Image = Global.RaldaZa.AzCommon3D.My.Resources.Resources._10_NewParent
        Me.tsrMnuAddParentNode.Name = "tsrMnuAddParentNode"
        Me.tsrMnuAddParentNode.Size = New System.Drawing.Size(148, 22)
        Me.tsrMnuAddParentNode.Text = "添加父节点"
        '
        'tsrMnuInsertNodeBefore
        '
        Me.tsrMnuInsertNodeBefore.Image = Global.RaldaZa.AzCommon3D.My.Resources.Resources._08_NewBefore
        Me.tsrMnuInsertNodeBefore.Name = "tsrMnuInsertNodeBefore"
        Me.tsrMnuInsertNodeBefore.Size = New System.Drawing.Size(148, 22)
        Me.tsrMnuInsertNodeBefore.Text = "前面插入节点"
        '
        'tsrMnuInsertNodeAfter
        '
        Me.tsrMnuInsertNodeAfter.Image = Global.RaldaZa.AzCommon3D.My.Resources.Resources._07_NewAfter
        Me.tsrMnuInsertNodeAfter.Name = "tsrMnuInsertNodeAfter"
        Me.tsrMnuInsertNodeAfter.Size = New System.Drawing.Size(148, 22)
        Me.tsrMnuInsertNodeAfter.Text = "后面插入节点"
        '
        'tsrPowerEdit
        '
        Me.tsrPowerEdit.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsrPowerEdit.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsrBtnAddSystem, Me.tsrBtnInsertNodeAfter, Me.tsrBtnAddChildNode, Me.tsrBtnNodeRename, Me.tsrBtnNodeMoveUp, Me.tsrBtnNodeMoveDown, Me.tsrBtnDeleteNode})
        Me.tsrPowerEdit.Location = New System.Drawing.Point(0, 0)
        Me.tsrPowerEdit.Name = "tsrPowerEdit"
        Me.tsrPowerEdit.Size = New System.Drawing.Size(166, 25)
        Me.tsrPowerEdit.TabIndex = 2
        Me.tsrPowerEdit.Text = "toolStrip1"
        '
        'tsrBtnAddSystem
        '
        Me.tsrBtnAddSystem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsrBtnAddSystem.Enabled = False
        Me.tsrBtnAddSystem.Image = Global.RaldaZa.AzCommon3D.My.Resources.Resources._12_NewSystem
        Me.tsrBtnAddSystem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsrBtnAddSystem.Name = "tsrBtnAddSystem"
        Me.tsrBtnAddSystem.Size = New System.Drawing.Size(23, 22)
        Me.tsrBtnAddSystem.Text = "添加系统"
        Me.tsrBtnAddSystem.ToolTipText = "添加一个新的系统或者回路"
        '
        'tsrBtnInsertNodeAfter
        '
        Me.tsrBtnInsertNodeAfter.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsrBtnInsertNodeAfter.Image = Global.RaldaZa.AzCommon3D.My.Resources.Resources._07_NewAfter
        Me.tsrBtnInsertNodeAfter.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsrBtnInsertNodeAfter.Name = "tsrBtnInsertNodeAfter"
        Me.tsrBtnInsertNodeAfter.Size = New System.Drawing.Size(23, 22)
        Me.tsrBtnInsertNodeAfter.Text = "ToolStripButton1"
        Me.tsrBtnInsertNodeAfter.ToolTipText = "在当前位置的后面插入一个新的节点"
        '
        'tsrBtnAddChildNode
        '
        Me.tsrBtnAddChildNode.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsrBtnAddChildNode.Image = Global.RaldaZa.AzCommon3D.My.Resources.Resources._09_NewChild
        Me.tsrBtnAddChildNode.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsrBtnAddChildNode.Name = "tsrBtnAddChildNode"
        Me.tsrBtnAddChildNode.Size = New System.Drawing.Size(23, 22)
        Me.tsrBtnAddChildNode.Text = "ToolStripButton1"
        Me.tsrBtnAddChildNode.ToolTipText = "在当前节点插入一个子节点"
        '
        'tsrBtnNodeRename
        '
        Me.tsrBtnNodeRename.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsrBtnNodeRename.Image = Global.RaldaZa.AzCommon3D.My.Resources.Resources._11_Rename
        Me.tsrBtnNodeRename.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsrBtnNodeRename.Name = "tsrBtnNodeRename"
        Me.tsrBtnNodeRename.Size = New System.Drawing.Size(23, 22)
        Me.tsrBtnNodeRename.Text = "改"
        Me.tsrBtnNodeRename.ToolTipText = "对当前选中的节点进行重命名"
        '
        'tsrBtnNodeMoveUp
        '
        Me.tsrBtnNodeMoveUp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsrBtnNodeMoveUp.Image = Global.RaldaZa.AzCommon3D.My.Resources.Resources._06_MoveUp
        Me.tsrBtnNodeMoveUp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsrBtnNodeMoveUp.Name = "tsrBtnNodeMoveUp"
        Me.tsrBtnNodeMoveUp.Size = New System.Drawing.Size(23, 22)
        Me.tsrBtnNodeMoveUp.Text = "上移"
        Me.tsrBtnNodeMoveUp.ToolTipText = "将当前节点上移一个位置"
        '
        'tsrBtnNodeMoveDown
        '
        Me.tsrBtnNodeMoveDown.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsrBtnNodeMoveDown.Image = Global.RaldaZa.AzCommon3D.My.Resources.Resources._05_MoveDown
        Me.tsrBtnNodeMoveDown.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsrBtnNodeMoveDown.Name = "tsrBtnNodeMoveDown"
        Me.tsrBtnNodeMoveDown.Size = New System.Drawing.Size(23, 22)
        Me.tsrBtnNodeMoveDown.Text = "下移"
        Me.tsrBtnNodeMoveDown.ToolTipText = "将当前节点下移一个位置"
        '
        'tsrBtnDeleteNode
        '
        Me.tsrBtnDeleteNode.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsrBtnDeleteNode.Image = Global.RaldaZa.AzCommon3D.My.Resources.Resources._04_Delete
        Me.tsrBtnDeleteNode.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsrBtnDeleteNode.Name = "tsrBtnDeleteNode"
        Me.tsrBtnDeleteNode.Size = New System.Drawing.Size(23, 20)
        Me.tsrBtnDeleteNode.Text = "删"
        Me.tsrBtnDeleteNode.ToolTipText = "删除当前选中的节点"
        '
        'tlSystemList
        '
        Me.tlSystemList.Appearance.FocusedCell.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.tlSystemList.Appearance.FocusedCell.Options.UseFont = True
        Me.tlSystemList.Appearance.SelectedRow.BackColor = System.Drawing.Color.White
        Me.tlSystemList.Appearance.SelectedRow.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tlSystemList.Appearance.SelectedRow.ForeColor = System.Drawing.Color.Black
        Me.tlSystemList.Appearance.SelectedRow.Options.UseBackColor = True
        Me.tlSystemList.Appearance.SelectedRow.Options.UseFont = True
        Me.tlSystemList.Appearance.SelectedRow.Options.UseForeColor = True
        Me.tlSystemList.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.tlcSystemName})
        Me.tlSystemList.ContextMenuStrip = Me.cmsSystemList
        Me.tlSystemList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlSystemList.Location = New System.Drawing.Point(0, 0)
        Me.tlSystemList.LookAndFeel.UseDefaultLookAndFeel = False
        Me.tlSystemList.LookAndFeel.UseWindowsXPTheme = True
        Me.tlSystemList.Name = "tlSystemList"
        Me.tlSystemList.OptionsBehavior.EditorShowMode = DevExpress.XtraTreeList.TreeListEditorShowMode.DoubleClick
        Me.tlSystemList.OptionsCustomization.AllowColumnMoving = False
        Me.tlSystemList.OptionsCustomization.AllowFilter = False
        Me.tlSystemList.OptionsCustomization.AllowSort = False
        Me.tlSystemList.OptionsSelection.MultiSelect = True
        Me.tlSystemList.OptionsSelection.SelectNodesOnRightClick = True
        Me.tlSystemList.OptionsView.ShowColumns = False
        Me.tlSystemList.OptionsView.ShowHorzLines = False
        Me.tlSystemList.OptionsView.ShowIndicator = False
        Me.tlSystemList.OptionsView.ShowVertLines = False
        Me.tlSystemList.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.riTxtSystemName})
        Me.tlSystemList.Size = New System.Drawing.Size(166, 127)
        Me.tlSystemList.TabIndex = 3
        '
        'tlcSystemName
        '
        Me.tlcSystemName.Caption = "TreeListColumn1"
        Me.tlcSystemName.ColumnEdit = Me.riTxtSystemName
        Me.tlcSystemName.FieldName = "Name"
        Me.tlcSystemName.Name = "tlcSystemName"
        Me.tlcSystemName.Visible = True
        Me.tlcSystemName.VisibleIndex = 0
        '
        'riTxtSystemName
        '
        Me.riTxtSystemName.AutoHeight = False
        Me.riTxtSystemName.Name = "riTxtSystemName"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 25)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.tlSystemList)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.prgSystem)
        Me.SplitContainer1.Size = New System.Drawing.Size(166, 256)
        Me.SplitContainer1.SplitterDistance = 127
        Me.SplitContainer1.TabIndex = 4
        '
        'prgSystem
        '
        Me.prgSystem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.prgSystem.HelpVisible = False
        Me.prgSystem.Location = New System.Drawing.Point(0, 0)
        Me.prgSystem.Name = "prgSystem"
        Me.prgSystem.Size = New System.Drawing.Size(166, 125)
        Me.prgSystem.TabIndex = 0
        Me.prgSystem.ToolbarVisible = False
        '
        'SystemListControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.tsrPowerEdit)
        Me.Name = "SystemListControl"
        Me.Size = New System.Drawing.Size(166, 281)
        Me.cmsSystemList.ResumeLayout(False)
        Me.tsrPowerEdit.ResumeLayout(False)
        Me.tsrPowerEdit.PerformLayout()
        CType(Me.tlSystemList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.riTxtSystemName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents cmsSystemList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsrMnuNodeRename As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsrMnuNodeMoveUp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsrMnuNodeMoveDown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsrMnuDeleteNode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsrMnuAddChildNode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsrMnuAddParentNode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsrMnuInsertNodeBefore As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsrMnuInsertNodeAfter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsrMnuNodeCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsrMnuNodeClip As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsrMnuNodePaste As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tsrPowerEdit As System.Windows.Forms.ToolStrip
    Private WithEvents tsrBtnNodeRename As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsrBtnInsertNodeAfter As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsrBtnAddChildNode As System.Windows.Forms.ToolStripButton
    Private WithEvents tsrBtnNodeMoveUp As System.Windows.Forms.ToolStripButton
    Private WithEvents tsrBtnNodeMoveDown As System.Windows.Forms.ToolStripButton
    Private WithEvents tsrBtnDeleteNode As System.Windows.Forms.ToolStripButton
    Private WithEvents tlSystemList As DevExpress.XtraTreeList.TreeList
    Private WithEvents tlcSystemName As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents tsrMnuAddSystem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsrBtnAddSystem As System.Windows.Forms.ToolStripButton
    Friend WithEvents riTxtSystemName As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents tsrMnuEditSystem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsrMnuExpandChildNode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsrMnuCollapseChildNode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents prgSystem As System.Windows.Forms.PropertyGrid

End Class
