<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class HandCalculationFrm
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.sbtnNodeDelete = New DevExpress.XtraEditors.SimpleButton()
        Me.sbtnNodeAdd = New DevExpress.XtraEditors.SimpleButton()
        Me.trvCPT = New PeltaTia.TreeViewExtension()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.添加节点ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.删除节点ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.CptPropertyVGrid1 = New ElteNex.CptPropertyVGrid()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.sbtnProjerImport = New DevExpress.XtraEditors.SimpleButton()
        Me.sbtnProjerExport = New DevExpress.XtraEditors.SimpleButton()
        Me.sbtnReportPrint = New DevExpress.XtraEditors.SimpleButton()
        Me.sbtnInfoDown = New DevExpress.XtraEditors.SimpleButton()
        Me.sbtnInfoUp = New DevExpress.XtraEditors.SimpleButton()
        Me.sbtnInfoCopy = New DevExpress.XtraEditors.SimpleButton()
        Me.sbtnInfoDelete = New DevExpress.XtraEditors.SimpleButton()
        Me.sbtnInfoAdd = New DevExpress.XtraEditors.SimpleButton()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.RepositoryItemTreeListLookUpEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemTreeListLookUpEdit()
        Me.sbtnSave = New DevExpress.XtraEditors.SimpleButton()
        Me.sbtnClose = New DevExpress.XtraEditors.SimpleButton()
        Me.Panel1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTreeListLookUpEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.sbtnNodeDelete)
        Me.Panel1.Controls.Add(Me.sbtnNodeAdd)
        Me.Panel1.Controls.Add(Me.trvCPT)
        Me.Panel1.Location = New System.Drawing.Point(12, 12)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(235, 330)
        Me.Panel1.TabIndex = 0
        '
        'sbtnNodeDelete
        '
        Me.sbtnNodeDelete.Location = New System.Drawing.Point(121, 299)
        Me.sbtnNodeDelete.Name = "sbtnNodeDelete"
        Me.sbtnNodeDelete.Size = New System.Drawing.Size(43, 23)
        Me.sbtnNodeDelete.TabIndex = 3
        Me.sbtnNodeDelete.Text = "删除"
        '
        'sbtnNodeAdd
        '
        Me.sbtnNodeAdd.Location = New System.Drawing.Point(35, 299)
        Me.sbtnNodeAdd.Name = "sbtnNodeAdd"
        Me.sbtnNodeAdd.Size = New System.Drawing.Size(42, 23)
        Me.sbtnNodeAdd.TabIndex = 1
        Me.sbtnNodeAdd.Text = "新增"
        '
        'trvCPT
        '
        Me.trvCPT.ContextMenuStrip = Me.ContextMenuStrip1
        Me.trvCPT.Location = New System.Drawing.Point(0, 0)
        Me.trvCPT.Name = "trvCPT"
        Me.trvCPT.Size = New System.Drawing.Size(231, 293)
        Me.trvCPT.TabIndex = 0
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.添加节点ToolStripMenuItem, Me.删除节点ToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(153, 70)
        '
        '添加节点ToolStripMenuItem
        '
        Me.添加节点ToolStripMenuItem.Name = "添加节点ToolStripMenuItem"
        Me.添加节点ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.添加节点ToolStripMenuItem.Text = "新增"
        '
        '删除节点ToolStripMenuItem
        '
        Me.删除节点ToolStripMenuItem.Name = "删除节点ToolStripMenuItem"
        Me.删除节点ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.删除节点ToolStripMenuItem.Text = "删除"
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.CptPropertyVGrid1)
        Me.Panel2.Location = New System.Drawing.Point(12, 348)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(235, 326)
        Me.Panel2.TabIndex = 1
        '
        'CptPropertyVGrid1
        '
        Me.CptPropertyVGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CptPropertyVGrid1.Location = New System.Drawing.Point(0, 0)
        Me.CptPropertyVGrid1.Name = "CptPropertyVGrid1"
        Me.CptPropertyVGrid1.Size = New System.Drawing.Size(231, 322)
        Me.CptPropertyVGrid1.TabIndex = 0
        '
        'Panel3
        '
        Me.Panel3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.Add(Me.sbtnProjerImport)
        Me.Panel3.Controls.Add(Me.sbtnProjerExport)
        Me.Panel3.Controls.Add(Me.sbtnReportPrint)
        Me.Panel3.Controls.Add(Me.sbtnInfoDown)
        Me.Panel3.Controls.Add(Me.sbtnInfoUp)
        Me.Panel3.Controls.Add(Me.sbtnInfoCopy)
        Me.Panel3.Controls.Add(Me.sbtnInfoDelete)
        Me.Panel3.Controls.Add(Me.sbtnInfoAdd)
        Me.Panel3.Controls.Add(Me.GridControl1)
        Me.Panel3.Location = New System.Drawing.Point(253, 12)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(865, 662)
        Me.Panel3.TabIndex = 2
        '
        'sbtnProjerImport
        '
        Me.sbtnProjerImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sbtnProjerImport.Location = New System.Drawing.Point(770, 7)
        Me.sbtnProjerImport.Name = "sbtnProjerImport"
        Me.sbtnProjerImport.Size = New System.Drawing.Size(75, 23)
        Me.sbtnProjerImport.TabIndex = 8
        Me.sbtnProjerImport.Text = "导入数据"
        '
        'sbtnProjerExport
        '
        Me.sbtnProjerExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sbtnProjerExport.Location = New System.Drawing.Point(689, 7)
        Me.sbtnProjerExport.Name = "sbtnProjerExport"
        Me.sbtnProjerExport.Size = New System.Drawing.Size(75, 23)
        Me.sbtnProjerExport.TabIndex = 7
        Me.sbtnProjerExport.Text = "导出数据"
        '
        'sbtnReportPrint
        '
        Me.sbtnReportPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sbtnReportPrint.Location = New System.Drawing.Point(608, 7)
        Me.sbtnReportPrint.Name = "sbtnReportPrint"
        Me.sbtnReportPrint.Size = New System.Drawing.Size(75, 23)
        Me.sbtnReportPrint.TabIndex = 6
        Me.sbtnReportPrint.Text = "报告预览"
        Me.sbtnReportPrint.Visible = False
        '
        'sbtnInfoDown
        '
        Me.sbtnInfoDown.Location = New System.Drawing.Point(259, 7)
        Me.sbtnInfoDown.Name = "sbtnInfoDown"
        Me.sbtnInfoDown.Size = New System.Drawing.Size(75, 23)
        Me.sbtnInfoDown.TabIndex = 5
        Me.sbtnInfoDown.Text = "下移"
        '
        'sbtnInfoUp
        '
        Me.sbtnInfoUp.Location = New System.Drawing.Point(178, 7)
        Me.sbtnInfoUp.Name = "sbtnInfoUp"
        Me.sbtnInfoUp.Size = New System.Drawing.Size(75, 23)
        Me.sbtnInfoUp.TabIndex = 4
        Me.sbtnInfoUp.Text = "上移"
        '
        'sbtnInfoCopy
        '
        Me.sbtnInfoCopy.Location = New System.Drawing.Point(416, 7)
        Me.sbtnInfoCopy.Name = "sbtnInfoCopy"
        Me.sbtnInfoCopy.Size = New System.Drawing.Size(75, 23)
        Me.sbtnInfoCopy.TabIndex = 3
        Me.sbtnInfoCopy.Text = "复制"
        Me.sbtnInfoCopy.Visible = False
        '
        'sbtnInfoDelete
        '
        Me.sbtnInfoDelete.Location = New System.Drawing.Point(92, 7)
        Me.sbtnInfoDelete.Name = "sbtnInfoDelete"
        Me.sbtnInfoDelete.Size = New System.Drawing.Size(75, 23)
        Me.sbtnInfoDelete.TabIndex = 2
        Me.sbtnInfoDelete.Text = "删除"
        '
        'sbtnInfoAdd
        '
        Me.sbtnInfoAdd.Location = New System.Drawing.Point(11, 7)
        Me.sbtnInfoAdd.Name = "sbtnInfoAdd"
        Me.sbtnInfoAdd.Size = New System.Drawing.Size(75, 23)
        Me.sbtnInfoAdd.TabIndex = 1
        Me.sbtnInfoAdd.Text = "新增"
        '
        'GridControl1
        '
        Me.GridControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridControl1.Location = New System.Drawing.Point(0, 35)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemTextEdit1, Me.RepositoryItemTreeListLookUpEdit2})
        Me.GridControl1.Size = New System.Drawing.Size(863, 623)
        Me.GridControl1.TabIndex = 0
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsCustomization.AllowColumnMoving = False
        Me.GridView1.OptionsCustomization.AllowColumnResizing = False
        Me.GridView1.OptionsView.ShowGroupPanel = False
        '
        'RepositoryItemTextEdit1
        '
        Me.RepositoryItemTextEdit1.AutoHeight = False
        Me.RepositoryItemTextEdit1.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.RegEx
        Me.RepositoryItemTextEdit1.Name = "RepositoryItemTextEdit1"
        '
        'RepositoryItemTreeListLookUpEdit2
        '
        Me.RepositoryItemTreeListLookUpEdit2.AutoHeight = False
        Me.RepositoryItemTreeListLookUpEdit2.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemTreeListLookUpEdit2.Name = "RepositoryItemTreeListLookUpEdit2"
        '
        'sbtnSave
        '
        Me.sbtnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sbtnSave.Location = New System.Drawing.Point(944, 683)
        Me.sbtnSave.Name = "sbtnSave"
        Me.sbtnSave.Size = New System.Drawing.Size(75, 23)
        Me.sbtnSave.TabIndex = 3
        Me.sbtnSave.Text = "保存数据"
        '
        'sbtnClose
        '
        Me.sbtnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sbtnClose.Location = New System.Drawing.Point(1025, 683)
        Me.sbtnClose.Name = "sbtnClose"
        Me.sbtnClose.Size = New System.Drawing.Size(75, 23)
        Me.sbtnClose.TabIndex = 4
        Me.sbtnClose.Text = "关闭"
        '
        'HandCalculationFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1130, 718)
        Me.Controls.Add(Me.sbtnClose)
        Me.Controls.Add(Me.sbtnSave)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.MinimumSize = New System.Drawing.Size(1146, 756)
        Me.Name = "HandCalculationFrm"
        Me.ShowIcon = False
        Me.Text = "手工计算"
        Me.Panel1.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTreeListLookUpEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel1 As Panel
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Panel3 As Panel
    Friend WithEvents trvCPT As PeltaTia.TreeViewExtension
    Friend WithEvents sbtnNodeAdd As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbtnProjerImport As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbtnProjerExport As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbtnReportPrint As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbtnInfoDown As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbtnInfoUp As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbtnInfoCopy As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbtnInfoDelete As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbtnInfoAdd As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents 添加节点ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 删除节点ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents sbtnSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbtnClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents RepositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemTreeListLookUpEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemTreeListLookUpEdit
    Friend WithEvents CptPropertyVGrid1 As CptPropertyVGrid
    Friend WithEvents sbtnNodeDelete As DevExpress.XtraEditors.SimpleButton
End Class
