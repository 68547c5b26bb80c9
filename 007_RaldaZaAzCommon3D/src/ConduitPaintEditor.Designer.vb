<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConduitPaintEditor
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

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConduitPaintEditor))
        Me.splMain = New System.Windows.Forms.SplitContainer()
        Me.tvwSystemList = New RaldaZa.NetExtension.ControlEx.TreeViewEx()
        Me.tsrSystemList = New System.Windows.Forms.ToolStrip()
        Me.tsrBtnAddMaterial = New System.Windows.Forms.ToolStripButton()
        Me.tsrBtnDeleteMaterial = New System.Windows.Forms.ToolStripButton()
        Me.tsrBtnModifyMaterial = New System.Windows.Forms.ToolStripButton()
        Me.gcConduitPaint = New DevExpress.XtraGrid.GridControl()
        Me.gvwConduitPaint = New DevExpress.XtraGrid.Views.Grid.GridView()
        CType(Me.splMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splMain.Panel1.SuspendLayout()
        Me.splMain.Panel2.SuspendLayout()
        Me.splMain.SuspendLayout()
        Me.tsrSystemList.SuspendLayout()
        CType(Me.gcConduitPaint, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvwConduitPaint, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'splMain
        '
        Me.splMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splMain.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.splMain.Location = New System.Drawing.Point(0, 0)
        Me.splMain.Margin = New System.Windows.Forms.Padding(0)
        Me.splMain.Name = "splMain"
        '
        'splMain.Panel1
        '
        Me.splMain.Panel1.Controls.Add(Me.tvwSystemList)
        Me.splMain.Panel1.Controls.Add(Me.tsrSystemList)
        '
        'splMain.Panel2
        '
        Me.splMain.Panel2.Controls.Add(Me.gcConduitPaint)
        Me.splMain.Size = New System.Drawing.Size(505, 371)
        Me.splMain.SplitterDistance = 140
        Me.splMain.SplitterWidth = 2
        Me.splMain.TabIndex = 1
        '
        'tvwSystemList
        '
        Me.tvwSystemList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwSystemList.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawText
        Me.tvwSystemList.HideSelection = False
        Me.tvwSystemList.IsRaiseDoubleClick = True
        Me.tvwSystemList.IsSelectNodeOnRightClick = False
        Me.tvwSystemList.Location = New System.Drawing.Point(0, 25)
        Me.tvwSystemList.Margin = New System.Windows.Forms.Padding(0)
        Me.tvwSystemList.Name = "tvwSystemList"
        Me.tvwSystemList.Size = New System.Drawing.Size(140, 346)
        Me.tvwSystemList.TabIndex = 2
        '
        'tsrSystemList
        '
        Me.tsrSystemList.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsrBtnAddMaterial, Me.tsrBtnDeleteMaterial, Me.tsrBtnModifyMaterial})
        Me.tsrSystemList.Location = New System.Drawing.Point(0, 0)
        Me.tsrSystemList.Name = "tsrSystemList"
        Me.tsrSystemList.Size = New System.Drawing.Size(140, 25)
        Me.tsrSystemList.TabIndex = 1
        Me.tsrSystemList.Text = "ToolStrip1"
        '
        'tsrBtnAddMaterial
        '
        Me.tsrBtnAddMaterial.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsrBtnAddMaterial.Image = CType(resources.GetObject("tsrBtnAddMaterial.Image"), System.Drawing.Image)
        Me.tsrBtnAddMaterial.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsrBtnAddMaterial.Name = "tsrBtnAddMaterial"
        Me.tsrBtnAddMaterial.Size = New System.Drawing.Size(36, 22)
        Me.tsrBtnAddMaterial.Text = "新增"
        Me.tsrBtnAddMaterial.ToolTipText = "在当前选中系统下新增一个材质节点。"
        '
        'tsrBtnDeleteMaterial
        '
        Me.tsrBtnDeleteMaterial.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsrBtnDeleteMaterial.Image = CType(resources.GetObject("tsrBtnDeleteMaterial.Image"), System.Drawing.Image)
        Me.tsrBtnDeleteMaterial.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsrBtnDeleteMaterial.Name = "tsrBtnDeleteMaterial"
        Me.tsrBtnDeleteMaterial.Size = New System.Drawing.Size(36, 22)
        Me.tsrBtnDeleteMaterial.Text = "删除"
        Me.tsrBtnDeleteMaterial.ToolTipText = "删除当前选中的材质节点"
        '
        'tsrBtnModifyMaterial
        '
        Me.tsrBtnModifyMaterial.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsrBtnModifyMaterial.Image = CType(resources.GetObject("tsrBtnModifyMaterial.Image"), System.Drawing.Image)
        Me.tsrBtnModifyMaterial.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsrBtnModifyMaterial.Name = "tsrBtnModifyMaterial"
        Me.tsrBtnModifyMaterial.Size = New System.Drawing.Size(36, 22)
        Me.tsrBtnModifyMaterial.Text = "改名"
        Me.tsrBtnModifyMaterial.ToolTipText = "修改当前选中的材质节点的名称"
        '
        'gcConduitPaint
        '
        Me.gcConduitPaint.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcConduitPaint.Location = New System.Drawing.Point(0, 0)
        Me.gcConduitPaint.MainView = Me.gvwConduitPaint
        Me.gcConduitPaint.Name = "gcConduitPaint"
        Me.gcConduitPaint.Size = New System.Drawing.Size(363, 371)
        Me.gcConduitPaint.TabIndex = 0
        Me.gcConduitPaint.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvwConduitPaint})
        '
        'gvwConduitPaint
        '
        Me.gvwConduitPaint.Appearance.Row.Options.UseTextOptions = True
        Me.gvwConduitPaint.Appearance.Row.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.gvwConduitPaint.GridControl = Me.gcConduitPaint
        Me.gvwConduitPaint.IndicatorWidth = 40
        Me.gvwConduitPaint.Name = "gvwConduitPaint"
        Me.gvwConduitPaint.OptionsCustomization.AllowColumnMoving = False
        Me.gvwConduitPaint.OptionsCustomization.AllowFilter = False
        Me.gvwConduitPaint.OptionsView.ShowGroupPanel = False
        '
        'ConduitPaintEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.splMain)
        Me.Name = "ConduitPaintEditor"
        Me.Size = New System.Drawing.Size(505, 371)
        Me.splMain.Panel1.ResumeLayout(False)
        Me.splMain.Panel1.PerformLayout()
        Me.splMain.Panel2.ResumeLayout(False)
        CType(Me.splMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splMain.ResumeLayout(False)
        Me.tsrSystemList.ResumeLayout(False)
        Me.tsrSystemList.PerformLayout()
        CType(Me.gcConduitPaint, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvwConduitPaint, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents splMain As SplitContainer
    Friend WithEvents tvwSystemList As NetExtension.ControlEx.TreeViewEx
    Friend WithEvents tsrSystemList As ToolStrip
    Friend WithEvents tsrBtnAddMaterial As ToolStripButton
    Friend WithEvents tsrBtnDeleteMaterial As ToolStripButton
    Friend WithEvents tsrBtnModifyMaterial As ToolStripButton
    Friend WithEvents gcConduitPaint As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvwConduitPaint As DevExpress.XtraGrid.Views.Grid.GridView
End Class
