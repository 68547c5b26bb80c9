<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DiameterCondition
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DiameterCondition))
        Me.gcConduitDiameter = New DevExpress.XtraGrid.GridControl()
        Me.gvwConduitDiameter = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gdcNormalDiameter = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcOutsideDiameter = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.tvwConduitDiameter = New RaldaZa.NetExtension.ControlEx.TreeViewEx()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.bmMenu = New DevExpress.XtraBars.BarManager(Me.components)
        Me.pmTreeNodeEdit = New DevExpress.XtraBars.PopupMenu(Me.components)
        Me.barbtnKeyEdit = New DevExpress.XtraBars.BarButtonItem()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.panelPipeMaterial = New System.Windows.Forms.Panel()
        Me.tsrConduitDiameter = New System.Windows.Forms.ToolStrip()
        Me.tsrBtnAirDuctThicknessAdd = New System.Windows.Forms.ToolStripButton()
        Me.tsrBtnAirDuctThicknessDelete = New System.Windows.Forms.ToolStripButton()
        Me.tsrBtnAirDuctThicknessCopy = New System.Windows.Forms.ToolStripButton()
        Me.tsrBtnAirDuctThicknessRename = New System.Windows.Forms.ToolStripButton()
        CType(Me.gcConduitDiameter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvwConduitDiameter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tvwConduitDiameter.SuspendLayout()
        CType(Me.bmMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pmTreeNodeEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelPipeMaterial.SuspendLayout()
        Me.tsrConduitDiameter.SuspendLayout()
        Me.SuspendLayout()
        '
        'gcConduitDiameter
        '
        Me.gcConduitDiameter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcConduitDiameter.Location = New System.Drawing.Point(145, 0)
        Me.gcConduitDiameter.MainView = Me.gvwConduitDiameter
        Me.gcConduitDiameter.Name = "gcConduitDiameter"
        Me.gcConduitDiameter.Size = New System.Drawing.Size(458, 334)
        Me.gcConduitDiameter.TabIndex = 6
        Me.gcConduitDiameter.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvwConduitDiameter})
        '
        'gvwConduitDiameter
        '
        Me.gvwConduitDiameter.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gdcNormalDiameter, Me.gdcOutsideDiameter})
        Me.gvwConduitDiameter.GridControl = Me.gcConduitDiameter
        Me.gvwConduitDiameter.Name = "gvwConduitDiameter"
        Me.gvwConduitDiameter.OptionsCustomization.AllowColumnMoving = False
        Me.gvwConduitDiameter.OptionsCustomization.AllowGroup = False
        Me.gvwConduitDiameter.OptionsCustomization.AllowSort = False
        Me.gvwConduitDiameter.OptionsView.ShowGroupPanel = False
        '
        'gdcNormalDiameter
        '
        Me.gdcNormalDiameter.AppearanceCell.Options.UseTextOptions = True
        Me.gdcNormalDiameter.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.gdcNormalDiameter.Caption = "公称直径(mm)"
        Me.gdcNormalDiameter.FieldName = "NominalDiameter"
        Me.gdcNormalDiameter.Name = "gdcNormalDiameter"
        Me.gdcNormalDiameter.Visible = True
        Me.gdcNormalDiameter.VisibleIndex = 0
        Me.gdcNormalDiameter.Width = 295
        '
        'gdcOutsideDiameter
        '
        Me.gdcOutsideDiameter.AppearanceCell.Options.UseTextOptions = True
        Me.gdcOutsideDiameter.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.gdcOutsideDiameter.Caption = "管外径(mm)"
        Me.gdcOutsideDiameter.FieldName = "OutsideDiameter"
        Me.gdcOutsideDiameter.Name = "gdcOutsideDiameter"
        Me.gdcOutsideDiameter.Visible = True
        Me.gdcOutsideDiameter.VisibleIndex = 1
        Me.gdcOutsideDiameter.Width = 298
        '
        'tvwConduitDiameter
        '
        Me.tvwConduitDiameter.Controls.Add(Me.barDockControlLeft)
        Me.tvwConduitDiameter.Controls.Add(Me.barDockControlRight)
        Me.tvwConduitDiameter.Controls.Add(Me.barDockControlBottom)
        Me.tvwConduitDiameter.Controls.Add(Me.barDockControlTop)
        Me.tvwConduitDiameter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwConduitDiameter.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawText
        Me.tvwConduitDiameter.HideSelection = False
        Me.tvwConduitDiameter.Location = New System.Drawing.Point(0, 25)
        Me.tvwConduitDiameter.Name = "tvwConduitDiameter"
        Me.bmMenu.SetPopupContextMenu(Me.tvwConduitDiameter, Me.pmTreeNodeEdit)
        Me.tvwConduitDiameter.Size = New System.Drawing.Size(145, 309)
        Me.tvwConduitDiameter.TabIndex = 7
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlLeft.Manager = Me.bmMenu
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 305)
        '
        'bmMenu
        '
        Me.bmMenu.DockControls.Add(Me.barDockControlTop)
        Me.bmMenu.DockControls.Add(Me.barDockControlBottom)
        Me.bmMenu.DockControls.Add(Me.barDockControlLeft)
        Me.bmMenu.DockControls.Add(Me.barDockControlRight)
        Me.bmMenu.Form = Me.panelPipeMaterial
        Me.bmMenu.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.barbtnKeyEdit})
        Me.bmMenu.MaxItemId = 1
        '
        'pmTreeNodeEdit
        '
        Me.pmTreeNodeEdit.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.barbtnKeyEdit)})
        Me.pmTreeNodeEdit.Manager = Me.bmMenu
        Me.pmTreeNodeEdit.Name = "pmTreeNodeEdit"
        '
        'barbtnKeyEdit
        '
        Me.barbtnKeyEdit.Caption = "关键字编辑"
        Me.barbtnKeyEdit.Id = 0
        Me.barbtnKeyEdit.Name = "barbtnKeyEdit"
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Manager = Me.bmMenu
        Me.barDockControlTop.Size = New System.Drawing.Size(141, 0)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 305)
        Me.barDockControlBottom.Manager = Me.bmMenu
        Me.barDockControlBottom.Size = New System.Drawing.Size(141, 0)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(141, 0)
        Me.barDockControlRight.Manager = Me.bmMenu
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 305)
        '
        'panelPipeMaterial
        '
        Me.panelPipeMaterial.Controls.Add(Me.tvwConduitDiameter)
        Me.panelPipeMaterial.Controls.Add(Me.tsrConduitDiameter)
        Me.panelPipeMaterial.Dock = System.Windows.Forms.DockStyle.Left
        Me.panelPipeMaterial.Location = New System.Drawing.Point(0, 0)
        Me.panelPipeMaterial.Name = "panelPipeMaterial"
        Me.panelPipeMaterial.Size = New System.Drawing.Size(145, 334)
        Me.panelPipeMaterial.TabIndex = 8
        '
        'tsrConduitDiameter
        '
        Me.tsrConduitDiameter.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsrConduitDiameter.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsrBtnAirDuctThicknessAdd, Me.tsrBtnAirDuctThicknessDelete, Me.tsrBtnAirDuctThicknessCopy, Me.tsrBtnAirDuctThicknessRename})
        Me.tsrConduitDiameter.Location = New System.Drawing.Point(0, 0)
        Me.tsrConduitDiameter.Name = "tsrConduitDiameter"
        Me.tsrConduitDiameter.Size = New System.Drawing.Size(145, 25)
        Me.tsrConduitDiameter.TabIndex = 1
        '
        'tsrBtnAirDuctThicknessAdd
        '
        Me.tsrBtnAirDuctThicknessAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsrBtnAirDuctThicknessAdd.Image = CType(resources.GetObject("tsrBtnAirDuctThicknessAdd.Image"), System.Drawing.Image)
        Me.tsrBtnAirDuctThicknessAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsrBtnAirDuctThicknessAdd.Name = "tsrBtnAirDuctThicknessAdd"
        Me.tsrBtnAirDuctThicknessAdd.Size = New System.Drawing.Size(36, 22)
        Me.tsrBtnAirDuctThicknessAdd.Text = "增加"
        '
        'tsrBtnAirDuctThicknessDelete
        '
        Me.tsrBtnAirDuctThicknessDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsrBtnAirDuctThicknessDelete.Image = CType(resources.GetObject("tsrBtnAirDuctThicknessDelete.Image"), System.Drawing.Image)
        Me.tsrBtnAirDuctThicknessDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsrBtnAirDuctThicknessDelete.Name = "tsrBtnAirDuctThicknessDelete"
        Me.tsrBtnAirDuctThicknessDelete.Size = New System.Drawing.Size(36, 22)
        Me.tsrBtnAirDuctThicknessDelete.Text = "删除"
        '
        'tsrBtnAirDuctThicknessCopy
        '
        Me.tsrBtnAirDuctThicknessCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsrBtnAirDuctThicknessCopy.Image = CType(resources.GetObject("tsrBtnAirDuctThicknessCopy.Image"), System.Drawing.Image)
        Me.tsrBtnAirDuctThicknessCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsrBtnAirDuctThicknessCopy.Name = "tsrBtnAirDuctThicknessCopy"
        Me.tsrBtnAirDuctThicknessCopy.Size = New System.Drawing.Size(36, 22)
        Me.tsrBtnAirDuctThicknessCopy.Text = "复制"
        '
        'tsrBtnAirDuctThicknessRename
        '
        Me.tsrBtnAirDuctThicknessRename.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsrBtnAirDuctThicknessRename.Image = CType(resources.GetObject("tsrBtnAirDuctThicknessRename.Image"), System.Drawing.Image)
        Me.tsrBtnAirDuctThicknessRename.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsrBtnAirDuctThicknessRename.Name = "tsrBtnAirDuctThicknessRename"
        Me.tsrBtnAirDuctThicknessRename.Size = New System.Drawing.Size(36, 22)
        Me.tsrBtnAirDuctThicknessRename.Text = "改名"
        '
        'DiameterCondition
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.gcConduitDiameter)
        Me.Controls.Add(Me.panelPipeMaterial)
        Me.Name = "DiameterCondition"
        Me.Size = New System.Drawing.Size(603, 334)
        CType(Me.gcConduitDiameter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvwConduitDiameter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tvwConduitDiameter.ResumeLayout(False)
        Me.tvwConduitDiameter.PerformLayout()
        CType(Me.bmMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pmTreeNodeEdit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelPipeMaterial.ResumeLayout(False)
        Me.panelPipeMaterial.PerformLayout()
        Me.tsrConduitDiameter.ResumeLayout(False)
        Me.tsrConduitDiameter.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gcConduitDiameter As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvwConduitDiameter As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gdcNormalDiameter As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcOutsideDiameter As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents tvwConduitDiameter As RaldaZa.NetExtension.ControlEx.TreeViewEx
    Friend WithEvents tsrConduitDiameter As System.Windows.Forms.ToolStrip
    Friend WithEvents tsrBtnAirDuctThicknessAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsrBtnAirDuctThicknessDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsrBtnAirDuctThicknessCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsrBtnAirDuctThicknessRename As System.Windows.Forms.ToolStripButton
    Friend WithEvents panelPipeMaterial As System.Windows.Forms.Panel
    Friend WithEvents bmMenu As DevExpress.XtraBars.BarManager
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barbtnKeyEdit As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents pmTreeNodeEdit As DevExpress.XtraBars.PopupMenu
End Class
