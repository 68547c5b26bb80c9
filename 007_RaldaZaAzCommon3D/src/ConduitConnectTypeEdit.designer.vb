<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConduitConnectTypeEdit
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConduitConnectTypeEdit))
        Me.pnConduitConnect = New System.Windows.Forms.Panel()
        Me.tvwConduitConnect = New RaldaZa.NetExtension.ControlEx.TreeViewEx()
        Me.tsrConduitConnect = New System.Windows.Forms.ToolStrip()
        Me.tsrBtnAddConduitConnect = New System.Windows.Forms.ToolStripButton()
        Me.tsrBtnDeleteConduitConnect = New System.Windows.Forms.ToolStripButton()
        Me.tsrBtnConduitConnectCopy = New System.Windows.Forms.ToolStripButton()
        Me.tsrBtnConduitConnectRename = New System.Windows.Forms.ToolStripButton()
        Me.gcConduitConnectType = New DevExpress.XtraGrid.GridControl()
        Me.gvwConduitConnectMaterial = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gdcSizeRange = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcConnectType = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.cboConnectType = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.beSizeRange = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
        Me.pnConduitConnect.SuspendLayout()
        Me.tsrConduitConnect.SuspendLayout()
        CType(Me.gcConduitConnectType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvwConduitConnectMaterial, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboConnectType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.beSizeRange, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnConduitConnect
        '
        Me.pnConduitConnect.Controls.Add(Me.tvwConduitConnect)
        Me.pnConduitConnect.Controls.Add(Me.tsrConduitConnect)
        Me.pnConduitConnect.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnConduitConnect.Location = New System.Drawing.Point(0, 0)
        Me.pnConduitConnect.Name = "pnConduitConnect"
        Me.pnConduitConnect.Size = New System.Drawing.Size(153, 303)
        Me.pnConduitConnect.TabIndex = 0
        '
        'tvwConduitConnect
        '
        Me.tvwConduitConnect.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwConduitConnect.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawText
        Me.tvwConduitConnect.HideSelection = False
        Me.tvwConduitConnect.LabelEdit = True
        Me.tvwConduitConnect.Location = New System.Drawing.Point(0, 25)
        Me.tvwConduitConnect.Name = "tvwConduitConnect"
        Me.tvwConduitConnect.Size = New System.Drawing.Size(153, 278)
        Me.tvwConduitConnect.TabIndex = 4
        '
        'tsrConduitConnect
        '
        Me.tsrConduitConnect.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.tsrConduitConnect.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsrConduitConnect.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsrBtnAddConduitConnect, Me.tsrBtnDeleteConduitConnect, Me.tsrBtnConduitConnectCopy, Me.tsrBtnConduitConnectRename})
        Me.tsrConduitConnect.Location = New System.Drawing.Point(0, 0)
        Me.tsrConduitConnect.Name = "tsrConduitConnect"
        Me.tsrConduitConnect.Size = New System.Drawing.Size(153, 25)
        Me.tsrConduitConnect.TabIndex = 3
        Me.tsrConduitConnect.Text = "ToolStrip1"
        '
        'tsrBtnAddConduitConnect
        '
        Me.tsrBtnAddConduitConnect.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsrBtnAddConduitConnect.Image = CType(resources.GetObject("tsrBtnAddConduitConnect.Image"), System.Drawing.Image)
        Me.tsrBtnAddConduitConnect.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsrBtnAddConduitConnect.Name = "tsrBtnAddConduitConnect"
        Me.tsrBtnAddConduitConnect.Size = New System.Drawing.Size(36, 22)
        Me.tsrBtnAddConduitConnect.Text = "增加"
        '
        'tsrBtnDeleteConduitConnect
        '
        Me.tsrBtnDeleteConduitConnect.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsrBtnDeleteConduitConnect.Image = CType(resources.GetObject("tsrBtnDeleteConduitConnect.Image"), System.Drawing.Image)
        Me.tsrBtnDeleteConduitConnect.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsrBtnDeleteConduitConnect.Name = "tsrBtnDeleteConduitConnect"
        Me.tsrBtnDeleteConduitConnect.Size = New System.Drawing.Size(36, 22)
        Me.tsrBtnDeleteConduitConnect.Text = "删除"
        '
        'tsrBtnConduitConnectCopy
        '
        Me.tsrBtnConduitConnectCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsrBtnConduitConnectCopy.Image = CType(resources.GetObject("tsrBtnConduitConnectCopy.Image"), System.Drawing.Image)
        Me.tsrBtnConduitConnectCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsrBtnConduitConnectCopy.Name = "tsrBtnConduitConnectCopy"
        Me.tsrBtnConduitConnectCopy.Size = New System.Drawing.Size(36, 22)
        Me.tsrBtnConduitConnectCopy.Text = "复制"
        '
        'tsrBtnConduitConnectRename
        '
        Me.tsrBtnConduitConnectRename.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsrBtnConduitConnectRename.Image = CType(resources.GetObject("tsrBtnConduitConnectRename.Image"), System.Drawing.Image)
        Me.tsrBtnConduitConnectRename.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsrBtnConduitConnectRename.Name = "tsrBtnConduitConnectRename"
        Me.tsrBtnConduitConnectRename.Size = New System.Drawing.Size(36, 21)
        Me.tsrBtnConduitConnectRename.Text = "改名"
        '
        'gcConduitConnectType
        '
        Me.gcConduitConnectType.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcConduitConnectType.Location = New System.Drawing.Point(153, 0)
        Me.gcConduitConnectType.MainView = Me.gvwConduitConnectMaterial
        Me.gcConduitConnectType.Name = "gcConduitConnectType"
        Me.gcConduitConnectType.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.beSizeRange, Me.cboConnectType})
        Me.gcConduitConnectType.Size = New System.Drawing.Size(443, 303)
        Me.gcConduitConnectType.TabIndex = 1
        Me.gcConduitConnectType.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvwConduitConnectMaterial})
        '
        'gvwConduitConnectMaterial
        '
        Me.gvwConduitConnectMaterial.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gdcSizeRange, Me.gdcConnectType})
        Me.gvwConduitConnectMaterial.GridControl = Me.gcConduitConnectType
        Me.gvwConduitConnectMaterial.Name = "gvwConduitConnectMaterial"
        Me.gvwConduitConnectMaterial.OptionsCustomization.AllowColumnMoving = False
        Me.gvwConduitConnectMaterial.OptionsCustomization.AllowFilter = False
        Me.gvwConduitConnectMaterial.OptionsCustomization.AllowSort = False
        Me.gvwConduitConnectMaterial.OptionsView.ShowGroupPanel = False
        '
        'gdcSizeRange
        '
        Me.gdcSizeRange.Caption = "管径(mm)"
        Me.gdcSizeRange.FieldName = "SizeRange"
        Me.gdcSizeRange.Name = "gdcSizeRange"
        Me.gdcSizeRange.Visible = True
        Me.gdcSizeRange.VisibleIndex = 0
        '
        'gdcConnectType
        '
        Me.gdcConnectType.Caption = "连接方式"
        Me.gdcConnectType.ColumnEdit = Me.cboConnectType
        Me.gdcConnectType.FieldName = "ConnectType"
        Me.gdcConnectType.Name = "gdcConnectType"
        Me.gdcConnectType.Visible = True
        Me.gdcConnectType.VisibleIndex = 1
        '
        'cboConnectType
        '
        Me.cboConnectType.AutoComplete = False
        Me.cboConnectType.AutoHeight = False
        Me.cboConnectType.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboConnectType.Name = "cboConnectType"
        '
        'beSizeRange
        '
        Me.beSizeRange.AutoHeight = False
        Me.beSizeRange.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.beSizeRange.Name = "beSizeRange"
        '
        'ConduitConnectTypeEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.gcConduitConnectType)
        Me.Controls.Add(Me.pnConduitConnect)
        Me.Name = "ConduitConnectTypeEdit"
        Me.Size = New System.Drawing.Size(596, 303)
        Me.pnConduitConnect.ResumeLayout(False)
        Me.pnConduitConnect.PerformLayout()
        Me.tsrConduitConnect.ResumeLayout(False)
        Me.tsrConduitConnect.PerformLayout()
        CType(Me.gcConduitConnectType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvwConduitConnectMaterial, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboConnectType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.beSizeRange, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnConduitConnect As Panel
    Friend WithEvents tsrConduitConnect As ToolStrip
    Friend WithEvents tsrBtnAddConduitConnect As ToolStripButton
    Friend WithEvents tsrBtnDeleteConduitConnect As ToolStripButton
    Friend WithEvents tsrBtnConduitConnectCopy As ToolStripButton
    Friend WithEvents tsrBtnConduitConnectRename As ToolStripButton
    Friend WithEvents tvwConduitConnect As NetExtension.ControlEx.TreeViewEx
    Friend WithEvents gcConduitConnectType As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvwConduitConnectMaterial As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gdcSizeRange As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcConnectType As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents cboConnectType As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents beSizeRange As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
End Class
