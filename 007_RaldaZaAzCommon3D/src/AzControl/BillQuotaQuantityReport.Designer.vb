Namespace AzControl
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BillQuotaQuantityReport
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

    '注意:    以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BillQuotaQuantityReport))
        Me.tlBillAndQuota = New DevExpress.XtraTreeList.TreeList()
        Me.tlcItemCode = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tlcItemName = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tlcWorkCharacter = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.metItemName = New DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit()
        Me.tlcItemUnit = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tlcItemQuantity = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tlcItemPrice = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tlcSumPrice = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.cmsBillAndQuota = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsrMnuBillQuotaDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsrMnuResetBillCode = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsrMnuCollapseAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsrMnuExpandAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsrBillAndQuota = New System.Windows.Forms.ToolStrip()
        Me.tsrBillQuotaDelete = New System.Windows.Forms.ToolStripButton()
        Me.tsrResetBillCode = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsrExpandAll = New System.Windows.Forms.ToolStripButton()
        Me.tsrCollapseAll = New System.Windows.Forms.ToolStripButton()
        Me.tacBillAndQuota = New System.Windows.Forms.TabControl()
        Me.tapBillNavigation = New System.Windows.Forms.TabPage()
        Me.billNavigateControl = New RaldaZa.AzCommon3D.AzControl.BillNavigateControl()
        Me.tapQuotaNavigation = New System.Windows.Forms.TabPage()
        Me.quotaNavigateControl = New RaldaZa.AzCommon3D.AzControl.QuotaNavigateControl()
        Me.grpWorkCharacter = New System.Windows.Forms.GroupBox()
        Me.rtxComponentCharacter = New System.Windows.Forms.RichTextBox()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.SplitterEx1 = New RaldaZa.NetExtension.ControlEx.SplitterEx()
        CType(Me.tlBillAndQuota, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.metItemName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsBillAndQuota.SuspendLayout()
        Me.tsrBillAndQuota.SuspendLayout()
        Me.tacBillAndQuota.SuspendLayout()
        Me.tapBillNavigation.SuspendLayout()
        Me.tapQuotaNavigation.SuspendLayout()
        Me.grpWorkCharacter.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlBillAndQuota
        '
        Me.tlBillAndQuota.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.tlcItemCode, Me.tlcItemName, Me.tlcWorkCharacter, Me.tlcItemUnit, Me.tlcItemQuantity, Me.tlcItemPrice, Me.tlcSumPrice})
        Me.tlBillAndQuota.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlBillAndQuota.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlBillAndQuota.Font = New System.Drawing.Font("微软雅黑", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.tlBillAndQuota.IndicatorWidth = 35
        Me.tlBillAndQuota.Location = New System.Drawing.Point(0, 25)
        Me.tlBillAndQuota.LookAndFeel.UseDefaultLookAndFeel = False
        Me.tlBillAndQuota.LookAndFeel.UseWindowsXPTheme = True
        Me.tlBillAndQuota.Name = "tlBillAndQuota"
        Me.tlBillAndQuota.OptionsMenu.EnableColumnMenu = False
        Me.tlBillAndQuota.OptionsSelection.MultiSelect = True
        Me.tlBillAndQuota.OptionsSelection.SelectNodesOnRightClick = True
        Me.tlBillAndQuota.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.metItemName})
        Me.tlBillAndQuota.Size = New System.Drawing.Size(997, 265)
        Me.tlBillAndQuota.TabIndex = 31
        '
        'tlcItemCode
        '
        Me.tlcItemCode.AppearanceHeader.Options.UseTextOptions = True
        Me.tlcItemCode.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tlcItemCode.Caption = "项目编码"
        Me.tlcItemCode.FieldName = "ItemCode"
        Me.tlcItemCode.Name = "tlcItemCode"
        Me.tlcItemCode.OptionsColumn.AllowEdit = False
        Me.tlcItemCode.OptionsColumn.AllowSort = False
        Me.tlcItemCode.OptionsColumn.FixedWidth = True
        Me.tlcItemCode.OptionsFilter.AllowAutoFilter = False
        Me.tlcItemCode.OptionsFilter.AllowFilter = False
        Me.tlcItemCode.Visible = True
        Me.tlcItemCode.VisibleIndex = 0
        Me.tlcItemCode.Width = 150
        '
        'tlcItemName
        '
        Me.tlcItemName.AppearanceCell.Options.UseTextOptions = True
        Me.tlcItemName.AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.tlcItemName.AppearanceHeader.Options.UseTextOptions = True
        Me.tlcItemName.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tlcItemName.Caption = "项目名称"
        Me.tlcItemName.FieldName = "ItemName"
        Me.tlcItemName.MinWidth = 150
        Me.tlcItemName.Name = "tlcItemName"
        Me.tlcItemName.OptionsColumn.AllowSort = False
        Me.tlcItemName.OptionsFilter.AllowAutoFilter = False
        Me.tlcItemName.OptionsFilter.AllowFilter = False
        Me.tlcItemName.Visible = True
        Me.tlcItemName.VisibleIndex = 1
        Me.tlcItemName.Width = 431
        '
        'tlcWorkCharacter
        '
        Me.tlcWorkCharacter.AppearanceHeader.Options.UseTextOptions = True
        Me.tlcWorkCharacter.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tlcWorkCharacter.Caption = "工作特征"
        Me.tlcWorkCharacter.ColumnEdit = Me.metItemName
        Me.tlcWorkCharacter.FieldName = "ItemWorkCharacter"
        Me.tlcWorkCharacter.MinWidth = 16
        Me.tlcWorkCharacter.Name = "tlcWorkCharacter"
        Me.tlcWorkCharacter.OptionsColumn.AllowSort = False
        Me.tlcWorkCharacter.OptionsFilter.AllowAutoFilter = False
        Me.tlcWorkCharacter.OptionsFilter.AllowFilter = False
        Me.tlcWorkCharacter.Visible = True
        Me.tlcWorkCharacter.VisibleIndex = 2
        Me.tlcWorkCharacter.Width = 173
        '
        'metItemName
        '
        Me.metItemName.Name = "metItemName"
        '
        'tlcItemUnit
        '
        Me.tlcItemUnit.AppearanceHeader.Options.UseTextOptions = True
        Me.tlcItemUnit.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tlcItemUnit.Caption = "单位"
        Me.tlcItemUnit.FieldName = "ItemUnit"
        Me.tlcItemUnit.Name = "tlcItemUnit"
        Me.tlcItemUnit.OptionsColumn.AllowEdit = False
        Me.tlcItemUnit.OptionsColumn.AllowSort = False
        Me.tlcItemUnit.OptionsFilter.AllowAutoFilter = False
        Me.tlcItemUnit.OptionsFilter.AllowFilter = False
        Me.tlcItemUnit.Visible = True
        Me.tlcItemUnit.VisibleIndex = 3
        Me.tlcItemUnit.Width = 33
        '
        'tlcItemQuantity
        '
        Me.tlcItemQuantity.AppearanceHeader.Options.UseTextOptions = True
        Me.tlcItemQuantity.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tlcItemQuantity.Caption = "工程量"
        Me.tlcItemQuantity.FieldName = "ItemQuantity"
        Me.tlcItemQuantity.Name = "tlcItemQuantity"
        Me.tlcItemQuantity.OptionsColumn.AllowEdit = False
        Me.tlcItemQuantity.OptionsColumn.AllowSort = False
        Me.tlcItemQuantity.OptionsFilter.AllowAutoFilter = False
        Me.tlcItemQuantity.OptionsFilter.AllowFilter = False
        Me.tlcItemQuantity.Visible = True
        Me.tlcItemQuantity.VisibleIndex = 4
        Me.tlcItemQuantity.Width = 60
        '
        'tlcItemPrice
        '
        Me.tlcItemPrice.AppearanceCell.Options.UseTextOptions = True
        Me.tlcItemPrice.AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.tlcItemPrice.AppearanceHeader.Options.UseTextOptions = True
        Me.tlcItemPrice.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tlcItemPrice.Caption = "综合单价"
        Me.tlcItemPrice.FieldName = "ItemPrice"
        Me.tlcItemPrice.Name = "tlcItemPrice"
        Me.tlcItemPrice.OptionsColumn.AllowSort = False
        Me.tlcItemPrice.OptionsFilter.AllowAutoFilter = False
        Me.tlcItemPrice.OptionsFilter.AllowFilter = False
        Me.tlcItemPrice.Visible = True
        Me.tlcItemPrice.VisibleIndex = 5
        Me.tlcItemPrice.Width = 63
        '
        'tlcSumPrice
        '
        Me.tlcSumPrice.AppearanceHeader.Options.UseTextOptions = True
        Me.tlcSumPrice.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tlcSumPrice.Caption = "合计"
        Me.tlcSumPrice.FieldName = "SumPrice"
        Me.tlcSumPrice.Name = "tlcSumPrice"
        Me.tlcSumPrice.OptionsColumn.AllowEdit = False
        Me.tlcSumPrice.OptionsColumn.AllowSort = False
        Me.tlcSumPrice.OptionsFilter.AllowAutoFilter = False
        Me.tlcSumPrice.OptionsFilter.AllowFilter = False
        Me.tlcSumPrice.Visible = True
        Me.tlcSumPrice.VisibleIndex = 6
        Me.tlcSumPrice.Width = 50
        '
        'cmsBillAndQuota
        '
        Me.cmsBillAndQuota.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.cmsBillAndQuota.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsrMnuBillQuotaDelete, Me.tsrMnuResetBillCode, Me.ToolStripSeparator9, Me.tsrMnuCollapseAll, Me.tsrMnuExpandAll})
        Me.cmsBillAndQuota.Name = "cmsBillAndQuota"
        Me.cmsBillAndQuota.Size = New System.Drawing.Size(125, 98)
        '
        'tsrMnuBillQuotaDelete
        '
        Me.tsrMnuBillQuotaDelete.Name = "tsrMnuBillQuotaDelete"
        Me.tsrMnuBillQuotaDelete.Size = New System.Drawing.Size(124, 22)
        Me.tsrMnuBillQuotaDelete.Text = "删除"
        '
        'tsrMnuResetBillCode
        '
        Me.tsrMnuResetBillCode.Name = "tsrMnuResetBillCode"
        Me.tsrMnuResetBillCode.Size = New System.Drawing.Size(124, 22)
        Me.tsrMnuResetBillCode.Text = "重置编码"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(121, 6)
        '
        'tsrMnuCollapseAll
        '
        Me.tsrMnuCollapseAll.Name = "tsrMnuCollapseAll"
        Me.tsrMnuCollapseAll.Size = New System.Drawing.Size(124, 22)
        Me.tsrMnuCollapseAll.Text = "收缩所有"
        '
        'tsrMnuExpandAll
        '
        Me.tsrMnuExpandAll.Name = "tsrMnuExpandAll"
        Me.tsrMnuExpandAll.Size = New System.Drawing.Size(124, 22)
        Me.tsrMnuExpandAll.Text = "展开所有"
        '
        'tsrBillAndQuota
        '
        Me.tsrBillAndQuota.BackColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.tsrBillAndQuota.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.tsrBillAndQuota.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsrBillQuotaDelete, Me.tsrResetBillCode, Me.ToolStripSeparator10, Me.tsrExpandAll, Me.tsrCollapseAll})
        Me.tsrBillAndQuota.Location = New System.Drawing.Point(0, 0)
        Me.tsrBillAndQuota.Name = "tsrBillAndQuota"
        Me.tsrBillAndQuota.Padding = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.tsrBillAndQuota.Size = New System.Drawing.Size(997, 25)
        Me.tsrBillAndQuota.TabIndex = 30
        Me.tsrBillAndQuota.Text = "ToolStrip1"
        '
        'tsrBillQuotaDelete
        '
        Me.tsrBillQuotaDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsrBillQuotaDelete.Image = CType(resources.GetObject("tsrBillQuotaDelete.Image"), System.Drawing.Image)
        Me.tsrBillQuotaDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsrBillQuotaDelete.Name = "tsrBillQuotaDelete"
        Me.tsrBillQuotaDelete.Size = New System.Drawing.Size(36, 22)
        Me.tsrBillQuotaDelete.Text = "删除"
        Me.tsrBillQuotaDelete.ToolTipText = "删除选定的定额项目"
        '
        'tsrResetBillCode
        '
        Me.tsrResetBillCode.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsrResetBillCode.Image = CType(resources.GetObject("tsrResetBillCode.Image"), System.Drawing.Image)
        Me.tsrResetBillCode.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsrResetBillCode.Name = "tsrResetBillCode"
        Me.tsrResetBillCode.Size = New System.Drawing.Size(60, 22)
        Me.tsrResetBillCode.Text = "重置编码"
        Me.tsrResetBillCode.ToolTipText = "重新排列当前分项工程的清单编号"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(6, 25)
        '
        'tsrExpandAll
        '
        Me.tsrExpandAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsrExpandAll.Image = CType(resources.GetObject("tsrExpandAll.Image"), System.Drawing.Image)
        Me.tsrExpandAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsrExpandAll.Name = "tsrExpandAll"
        Me.tsrExpandAll.Size = New System.Drawing.Size(60, 22)
        Me.tsrExpandAll.Text = "展开所有"
        Me.tsrExpandAll.ToolTipText = "展开所有的清单项目节点"
        '
        'tsrCollapseAll
        '
        Me.tsrCollapseAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsrCollapseAll.Image = CType(resources.GetObject("tsrCollapseAll.Image"), System.Drawing.Image)
        Me.tsrCollapseAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsrCollapseAll.Name = "tsrCollapseAll"
        Me.tsrCollapseAll.Size = New System.Drawing.Size(60, 22)
        Me.tsrCollapseAll.Text = "收缩所有"
        Me.tsrCollapseAll.ToolTipText = "收缩所有的清单项目节点"
        '
        'tacBillAndQuota
        '
        Me.tacBillAndQuota.Controls.Add(Me.tapBillNavigation)
        Me.tacBillAndQuota.Controls.Add(Me.tapQuotaNavigation)
        Me.tacBillAndQuota.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tacBillAndQuota.Location = New System.Drawing.Point(0, 0)
        Me.tacBillAndQuota.Margin = New System.Windows.Forms.Padding(0)
        Me.tacBillAndQuota.Name = "tacBillAndQuota"
        Me.tacBillAndQuota.Padding = New System.Drawing.Point(0, 0)
        Me.tacBillAndQuota.SelectedIndex = 0
        Me.tacBillAndQuota.Size = New System.Drawing.Size(796, 285)
        Me.tacBillAndQuota.TabIndex = 31
        '
        'tapBillNavigation
        '
        Me.tapBillNavigation.Controls.Add(Me.billNavigateControl)
        Me.tapBillNavigation.Location = New System.Drawing.Point(4, 22)
        Me.tapBillNavigation.Name = "tapBillNavigation"
        Me.tapBillNavigation.Padding = New System.Windows.Forms.Padding(3)
        Me.tapBillNavigation.Size = New System.Drawing.Size(788, 259)
        Me.tapBillNavigation.TabIndex = 0
        Me.tapBillNavigation.Text = "清单导航"
        Me.tapBillNavigation.UseVisualStyleBackColor = True
        '
        'billNavigateControl
        '
        Me.billNavigateControl.BillQuotaManager = Nothing
        Me.billNavigateControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.billNavigateControl.Location = New System.Drawing.Point(3, 3)
        Me.billNavigateControl.Name = "billNavigateControl"
        Me.billNavigateControl.Size = New System.Drawing.Size(782, 253)
        Me.billNavigateControl.TabIndex = 0
        '
        'tapQuotaNavigation
        '
        Me.tapQuotaNavigation.Controls.Add(Me.quotaNavigateControl)
        Me.tapQuotaNavigation.Location = New System.Drawing.Point(4, 22)
        Me.tapQuotaNavigation.Name = "tapQuotaNavigation"
        Me.tapQuotaNavigation.Padding = New System.Windows.Forms.Padding(3)
        Me.tapQuotaNavigation.Size = New System.Drawing.Size(788, 259)
        Me.tapQuotaNavigation.TabIndex = 1
        Me.tapQuotaNavigation.Text = "定额导航"
        Me.tapQuotaNavigation.UseVisualStyleBackColor = True
        '
        'quotaNavigateControl
        '
        Me.quotaNavigateControl.BillQuotaManager = Nothing
        Me.quotaNavigateControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.quotaNavigateControl.Location = New System.Drawing.Point(3, 3)
        Me.quotaNavigateControl.Name = "quotaNavigateControl"
        Me.quotaNavigateControl.Size = New System.Drawing.Size(782, 253)
        Me.quotaNavigateControl.TabIndex = 0
        '
        'grpWorkCharacter
        '
        Me.grpWorkCharacter.Controls.Add(Me.rtxComponentCharacter)
        Me.grpWorkCharacter.Dock = System.Windows.Forms.DockStyle.Right
        Me.grpWorkCharacter.Location = New System.Drawing.Point(796, 0)
        Me.grpWorkCharacter.Name = "grpWorkCharacter"
        Me.grpWorkCharacter.Size = New System.Drawing.Size(201, 285)
        Me.grpWorkCharacter.TabIndex = 30
        Me.grpWorkCharacter.TabStop = False
        Me.grpWorkCharacter.Text = "工作特征"
        '
        'rtxComponentCharacter
        '
        Me.rtxComponentCharacter.BackColor = System.Drawing.Color.White
        Me.rtxComponentCharacter.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtxComponentCharacter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtxComponentCharacter.Location = New System.Drawing.Point(3, 17)
        Me.rtxComponentCharacter.Name = "rtxComponentCharacter"
        Me.rtxComponentCharacter.ReadOnly = True
        Me.rtxComponentCharacter.Size = New System.Drawing.Size(195, 265)
        Me.rtxComponentCharacter.TabIndex = 30
        Me.rtxComponentCharacter.Text = ""
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.tacBillAndQuota)
        Me.pnlBottom.Controls.Add(Me.grpWorkCharacter)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 298)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(997, 285)
        Me.pnlBottom.TabIndex = 31
        '
        'SplitterEx1
        '
        Me.SplitterEx1.AssociatedControl = Nothing
        Me.SplitterEx1.Cursor = System.Windows.Forms.Cursors.Default
        Me.SplitterEx1.DefaultMinSize = New System.Drawing.Size(0, 0)
        Me.SplitterEx1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SplitterEx1.HotZoneStyle = RaldaZa.NetExtension.ControlEx.CxSplitterHotZoneStyle.XPTaskBar
        Me.SplitterEx1.Location = New System.Drawing.Point(0, 290)
        Me.SplitterEx1.MinSize = 0
        Me.SplitterEx1.Name = "SplitterEx1"
        Me.SplitterEx1.Size = New System.Drawing.Size(997, 8)
        Me.SplitterEx1.SizePercent = 100
        Me.SplitterEx1.TabIndex = 32
        Me.SplitterEx1.TabStop = False
        '
        'BillQuotaQuantityReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tlBillAndQuota)
        Me.Controls.Add(Me.SplitterEx1)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.tsrBillAndQuota)
        Me.Name = "BillQuotaQuantityReport"
        Me.Size = New System.Drawing.Size(997, 583)
        CType(Me.tlBillAndQuota, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.metItemName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsBillAndQuota.ResumeLayout(False)
        Me.tsrBillAndQuota.ResumeLayout(False)
        Me.tsrBillAndQuota.PerformLayout()
        Me.tacBillAndQuota.ResumeLayout(False)
        Me.tapBillNavigation.ResumeLayout(False)
        Me.tapQuotaNavigation.ResumeLayout(False)
        Me.grpWorkCharacter.ResumeLayout(False)
        Me.pnlBottom.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents tlBillAndQuota As DevExpress.XtraTreeList.TreeList
    Friend WithEvents tlcItemCode As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents tlcItemName As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents metItemName As DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit
    Friend WithEvents tlcItemUnit As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents tlcItemQuantity As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents cmsBillAndQuota As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsrMnuBillQuotaDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsrMnuResetBillCode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsrMnuCollapseAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsrMnuExpandAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsrBillAndQuota As System.Windows.Forms.ToolStrip
    Friend WithEvents tsrBillQuotaDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsrResetBillCode As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsrExpandAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsrCollapseAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents tacBillAndQuota As System.Windows.Forms.TabControl
    Friend WithEvents tapBillNavigation As System.Windows.Forms.TabPage
    Friend WithEvents tapQuotaNavigation As System.Windows.Forms.TabPage
    Friend WithEvents grpWorkCharacter As System.Windows.Forms.GroupBox
    Friend WithEvents rtxComponentCharacter As System.Windows.Forms.RichTextBox
    Friend WithEvents tlcWorkCharacter As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents SplitterEx1 As NetExtension.ControlEx.SplitterEx
    Friend WithEvents billNavigateControl As BillNavigateControl
    Friend WithEvents quotaNavigateControl As QuotaNavigateControl
    Friend WithEvents tlcSumPrice As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents tlcItemPrice As DevExpress.XtraTreeList.Columns.TreeListColumn
End Class
End Namespace
