Namespace AzControl
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class HvacParameterEdit
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(HvacParameterEdit))
        Me.gcAirDuctThickness = New DevExpress.XtraGrid.GridControl()
        Me.gvwAirDuctThickness = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gdcAirDuctSizeRange = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcAirDuctCrossSection = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcAirDuctThickness = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.beAirDuctSize2 = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
        Me.beAirDuctThickness = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
        Me.pnlOperate = New DevExpress.XtraEditors.PanelControl()
        Me.btnDeleteParam = New DevExpress.XtraEditors.SimpleButton()
        Me.btnAddParam = New DevExpress.XtraEditors.SimpleButton()
        Me.tacHvacParam = New System.Windows.Forms.TabControl()
        Me.tapAirDuctThickness = New System.Windows.Forms.TabPage()
        Me.splAirDuctThickness = New System.Windows.Forms.SplitContainer()
        Me.tvwAirDuctThickness = New RaldaZa.NetExtension.ControlEx.TreeViewEx()
        Me.tsrAirDuctThickness = New System.Windows.Forms.ToolStrip()
        Me.tsrBtnAirDuctThicknessAdd = New System.Windows.Forms.ToolStripButton()
        Me.tsrBtnAirDuctThicknessDelete = New System.Windows.Forms.ToolStripButton()
        Me.tsrBtnAirDuctThicknessCopy = New System.Windows.Forms.ToolStripButton()
        Me.tsrBtnAirDuctThicknessRename = New System.Windows.Forms.ToolStripButton()
        Me.pnlAirDuctInsulateThickness = New DevExpress.XtraEditors.PanelControl()
        Me.lblAirDuctThicknessTip = New System.Windows.Forms.Label()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.txtAirDuctInsulateThickness = New DevExpress.XtraEditors.TextEdit()
        Me.tapAirConditionPipeDiameter = New System.Windows.Forms.TabPage()
        Me.gcAirConditionPipeDiameter = New DevExpress.XtraGrid.GridControl()
        Me.gvwAirConditionPipeDiameter = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gdcGasDiameter = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcFluidDiameter = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.tapPipeCaliber = New System.Windows.Forms.TabPage()
        Me.DiameterCondition = New DiameterCondition()
        Me.tapPipeConnect = New System.Windows.Forms.TabPage()
        Me.hvacConduitConnect = New ConduitConnectTypeEdit()
        Me.tapPipeInsulateThickness = New System.Windows.Forms.TabPage()
        Me.havcConduitInsulateThickness = New ConduitInsulateThicknessEdit()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboBoxEdit1 = New DevExpress.XtraEditors.ComboBoxEdit()
        CType(Me.gcAirDuctThickness, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvwAirDuctThickness, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.beAirDuctSize2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.beAirDuctThickness, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlOperate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlOperate.SuspendLayout()
        Me.tacHvacParam.SuspendLayout()
        Me.tapAirDuctThickness.SuspendLayout()
        CType(Me.splAirDuctThickness, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splAirDuctThickness.Panel1.SuspendLayout()
        Me.splAirDuctThickness.Panel2.SuspendLayout()
        Me.splAirDuctThickness.SuspendLayout()
        Me.tsrAirDuctThickness.SuspendLayout()
        CType(Me.pnlAirDuctInsulateThickness, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlAirDuctInsulateThickness.SuspendLayout()
        CType(Me.txtAirDuctInsulateThickness.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tapAirConditionPipeDiameter.SuspendLayout()
        CType(Me.gcAirConditionPipeDiameter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvwAirConditionPipeDiameter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tapPipeCaliber.SuspendLayout()
        Me.tapPipeConnect.SuspendLayout()
        Me.tapPipeInsulateThickness.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.ComboBoxEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gcAirDuctThickness
        '
        Me.gcAirDuctThickness.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcAirDuctThickness.Location = New System.Drawing.Point(0, 0)
        Me.gcAirDuctThickness.MainView = Me.gvwAirDuctThickness
        Me.gcAirDuctThickness.Name = "gcAirDuctThickness"
        Me.gcAirDuctThickness.Size = New System.Drawing.Size(527, 300)
        Me.gcAirDuctThickness.TabIndex = 1
        Me.gcAirDuctThickness.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvwAirDuctThickness})
        '
        'gvwAirDuctThickness
        '
        Me.gvwAirDuctThickness.Appearance.HeaderPanel.Options.UseTextOptions = True
        Me.gvwAirDuctThickness.Appearance.HeaderPanel.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.gvwAirDuctThickness.Appearance.Row.Options.UseTextOptions = True
        Me.gvwAirDuctThickness.Appearance.Row.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.gvwAirDuctThickness.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gdcAirDuctSizeRange, Me.gdcAirDuctCrossSection, Me.gdcAirDuctThickness})
        Me.gvwAirDuctThickness.GridControl = Me.gcAirDuctThickness
        Me.gvwAirDuctThickness.Name = "gvwAirDuctThickness"
        Me.gvwAirDuctThickness.OptionsCustomization.AllowColumnMoving = False
        Me.gvwAirDuctThickness.OptionsCustomization.AllowFilter = False
        Me.gvwAirDuctThickness.OptionsCustomization.AllowGroup = False
        Me.gvwAirDuctThickness.OptionsCustomization.AllowSort = False
        Me.gvwAirDuctThickness.OptionsView.ShowGroupPanel = False
        '
        'gdcAirDuctSizeRange
        '
        Me.gdcAirDuctSizeRange.Caption = "风管直径D或长边尺寸b(mm)"
        Me.gdcAirDuctSizeRange.FieldName = "SizeRange"
        Me.gdcAirDuctSizeRange.Name = "gdcAirDuctSizeRange"
        Me.gdcAirDuctSizeRange.Visible = True
        Me.gdcAirDuctSizeRange.VisibleIndex = 0
        '
        'gdcAirDuctCrossSection
        '
        Me.gdcAirDuctCrossSection.Caption = "截面类型"
        Me.gdcAirDuctCrossSection.FieldName = "CrossSection"
        Me.gdcAirDuctCrossSection.Name = "gdcAirDuctCrossSection"
        Me.gdcAirDuctCrossSection.Visible = True
        Me.gdcAirDuctCrossSection.VisibleIndex = 1
        '
        'gdcAirDuctThickness
        '
        Me.gdcAirDuctThickness.Caption = "风管壁厚(mm)"
        Me.gdcAirDuctThickness.FieldName = "Thickness"
        Me.gdcAirDuctThickness.Name = "gdcAirDuctThickness"
        Me.gdcAirDuctThickness.Visible = True
        Me.gdcAirDuctThickness.VisibleIndex = 2
        '
        'beAirDuctSize2
        '
        Me.beAirDuctSize2.Appearance.Options.UseTextOptions = True
        Me.beAirDuctSize2.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.beAirDuctSize2.AutoHeight = False
        Me.beAirDuctSize2.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.beAirDuctSize2.Name = "beAirDuctSize2"
        Me.beAirDuctSize2.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'beAirDuctThickness
        '
        Me.beAirDuctThickness.AutoHeight = False
        Me.beAirDuctThickness.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.beAirDuctThickness.Name = "beAirDuctThickness"
        Me.beAirDuctThickness.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'pnlOperate
        '
        Me.pnlOperate.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlOperate.Controls.Add(Me.btnDeleteParam)
        Me.pnlOperate.Controls.Add(Me.btnAddParam)
        Me.pnlOperate.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlOperate.Location = New System.Drawing.Point(0, 415)
        Me.pnlOperate.Name = "pnlOperate"
        Me.pnlOperate.Size = New System.Drawing.Size(708, 32)
        Me.pnlOperate.TabIndex = 3
        '
        'btnDeleteParam
        '
        Me.btnDeleteParam.Location = New System.Drawing.Point(86, 5)
        Me.btnDeleteParam.Name = "btnDeleteParam"
        Me.btnDeleteParam.Size = New System.Drawing.Size(75, 23)
        Me.btnDeleteParam.TabIndex = 1
        Me.btnDeleteParam.Text = "删除"
        '
        'btnAddParam
        '
        Me.btnAddParam.Location = New System.Drawing.Point(5, 5)
        Me.btnAddParam.Name = "btnAddParam"
        Me.btnAddParam.Size = New System.Drawing.Size(75, 23)
        Me.btnAddParam.TabIndex = 0
        Me.btnAddParam.Text = "增加"
        '
        'tacHvacParam
        '
        Me.tacHvacParam.Controls.Add(Me.tapAirDuctThickness)
        Me.tacHvacParam.Controls.Add(Me.tapAirConditionPipeDiameter)
        Me.tacHvacParam.Controls.Add(Me.tapPipeCaliber)
        Me.tacHvacParam.Controls.Add(Me.tapPipeConnect)
        Me.tacHvacParam.Controls.Add(Me.tapPipeInsulateThickness)
        Me.tacHvacParam.Controls.Add(Me.TabPage1)
        Me.tacHvacParam.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tacHvacParam.Location = New System.Drawing.Point(0, 0)
        Me.tacHvacParam.Name = "tacHvacParam"
        Me.tacHvacParam.SelectedIndex = 0
        Me.tacHvacParam.Size = New System.Drawing.Size(708, 415)
        Me.tacHvacParam.TabIndex = 4
        '
        'tapAirDuctThickness
        '
        Me.tapAirDuctThickness.Controls.Add(Me.splAirDuctThickness)
        Me.tapAirDuctThickness.Location = New System.Drawing.Point(4, 22)
        Me.tapAirDuctThickness.Name = "tapAirDuctThickness"
        Me.tapAirDuctThickness.Size = New System.Drawing.Size(700, 389)
        Me.tapAirDuctThickness.TabIndex = 0
        Me.tapAirDuctThickness.Text = "风管厚度"
        Me.tapAirDuctThickness.UseVisualStyleBackColor = True
        '
        'splAirDuctThickness
        '
        Me.splAirDuctThickness.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splAirDuctThickness.Location = New System.Drawing.Point(0, 0)
        Me.splAirDuctThickness.Name = "splAirDuctThickness"
        '
        'splAirDuctThickness.Panel1
        '
        Me.splAirDuctThickness.Panel1.Controls.Add(Me.tvwAirDuctThickness)
        Me.splAirDuctThickness.Panel1.Controls.Add(Me.tsrAirDuctThickness)
        '
        'splAirDuctThickness.Panel2
        '
        Me.splAirDuctThickness.Panel2.Controls.Add(Me.gcAirDuctThickness)
        Me.splAirDuctThickness.Panel2.Controls.Add(Me.pnlAirDuctInsulateThickness)
        Me.splAirDuctThickness.Size = New System.Drawing.Size(700, 389)
        Me.splAirDuctThickness.SplitterDistance = 172
        Me.splAirDuctThickness.SplitterWidth = 1
        Me.splAirDuctThickness.TabIndex = 3
        '
        'tvwAirDuctThickness
        '
        Me.tvwAirDuctThickness.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwAirDuctThickness.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawText
        Me.tvwAirDuctThickness.HideSelection = False
        Me.tvwAirDuctThickness.Location = New System.Drawing.Point(0, 25)
        Me.tvwAirDuctThickness.Name = "tvwAirDuctThickness"
        Me.tvwAirDuctThickness.Size = New System.Drawing.Size(172, 364)
        Me.tvwAirDuctThickness.TabIndex = 0
        '
        'tsrAirDuctThickness
        '
        Me.tsrAirDuctThickness.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsrAirDuctThickness.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsrBtnAirDuctThicknessAdd, Me.tsrBtnAirDuctThicknessDelete, Me.tsrBtnAirDuctThicknessCopy, Me.tsrBtnAirDuctThicknessRename})
        Me.tsrAirDuctThickness.Location = New System.Drawing.Point(0, 0)
        Me.tsrAirDuctThickness.Name = "tsrAirDuctThickness"
        Me.tsrAirDuctThickness.Size = New System.Drawing.Size(172, 25)
        Me.tsrAirDuctThickness.TabIndex = 1
        Me.tsrAirDuctThickness.Text = "ToolStrip1"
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
        'pnlAirDuctInsulateThickness
        '
        Me.pnlAirDuctInsulateThickness.Controls.Add(Me.lblAirDuctThicknessTip)
        Me.pnlAirDuctInsulateThickness.Controls.Add(Me.LabelControl1)
        Me.pnlAirDuctInsulateThickness.Controls.Add(Me.txtAirDuctInsulateThickness)
        Me.pnlAirDuctInsulateThickness.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlAirDuctInsulateThickness.Location = New System.Drawing.Point(0, 300)
        Me.pnlAirDuctInsulateThickness.Name = "pnlAirDuctInsulateThickness"
        Me.pnlAirDuctInsulateThickness.Size = New System.Drawing.Size(527, 89)
        Me.pnlAirDuctInsulateThickness.TabIndex = 2
        '
        'lblAirDuctThicknessTip
        '
        Me.lblAirDuctThicknessTip.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAirDuctThicknessTip.Location = New System.Drawing.Point(2, 3)
        Me.lblAirDuctThicknessTip.Name = "lblAirDuctThicknessTip"
        Me.lblAirDuctThicknessTip.Size = New System.Drawing.Size(517, 62)
        Me.lblAirDuctThicknessTip.TabIndex = 4
        Me.lblAirDuctThicknessTip.Text = "提示：" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "1、风管厚度取值来源于《通风与空调工程施工质量验收规范》2002版、2016版第4章所规定" &
    "的风管厚度取值。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2、截面类型为""通用""时代表当前风管厚度同时适用圆形风管和矩形风管。"
        Me.lblAirDuctThicknessTip.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(5, 70)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(84, 14)
        Me.LabelControl1.TabIndex = 3
        Me.LabelControl1.Text = "风管保温厚度："
        '
        'txtAirDuctInsulateThickness
        '
        Me.txtAirDuctInsulateThickness.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAirDuctInsulateThickness.EditValue = CType(20, Short)
        Me.txtAirDuctInsulateThickness.Location = New System.Drawing.Point(91, 68)
        Me.txtAirDuctInsulateThickness.Name = "txtAirDuctInsulateThickness"
        Me.txtAirDuctInsulateThickness.Properties.AllowNullInput = DevExpress.Utils.DefaultBoolean.False
        Me.txtAirDuctInsulateThickness.Properties.Mask.EditMask = "[1-9]\d{0,2}"
        Me.txtAirDuctInsulateThickness.Size = New System.Drawing.Size(431, 20)
        Me.txtAirDuctInsulateThickness.TabIndex = 1
        '
        'tapAirConditionPipeDiameter
        '
        Me.tapAirConditionPipeDiameter.Controls.Add(Me.gcAirConditionPipeDiameter)
        Me.tapAirConditionPipeDiameter.Location = New System.Drawing.Point(4, 22)
        Me.tapAirConditionPipeDiameter.Name = "tapAirConditionPipeDiameter"
        Me.tapAirConditionPipeDiameter.Size = New System.Drawing.Size(700, 389)
        Me.tapAirConditionPipeDiameter.TabIndex = 2
        Me.tapAirConditionPipeDiameter.Text = "冷媒管径"
        Me.tapAirConditionPipeDiameter.UseVisualStyleBackColor = True
        '
        'gcAirConditionPipeDiameter
        '
        Me.gcAirConditionPipeDiameter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcAirConditionPipeDiameter.Location = New System.Drawing.Point(0, 0)
        Me.gcAirConditionPipeDiameter.MainView = Me.gvwAirConditionPipeDiameter
        Me.gcAirConditionPipeDiameter.Name = "gcAirConditionPipeDiameter"
        Me.gcAirConditionPipeDiameter.Size = New System.Drawing.Size(700, 389)
        Me.gcAirConditionPipeDiameter.TabIndex = 0
        Me.gcAirConditionPipeDiameter.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvwAirConditionPipeDiameter})
        '
        'gvwAirConditionPipeDiameter
        '
        Me.gvwAirConditionPipeDiameter.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gdcGasDiameter, Me.gdcFluidDiameter})
        Me.gvwAirConditionPipeDiameter.GridControl = Me.gcAirConditionPipeDiameter
        Me.gvwAirConditionPipeDiameter.Name = "gvwAirConditionPipeDiameter"
        Me.gvwAirConditionPipeDiameter.OptionsCustomization.AllowColumnMoving = False
        Me.gvwAirConditionPipeDiameter.OptionsCustomization.AllowGroup = False
        Me.gvwAirConditionPipeDiameter.OptionsCustomization.AllowSort = False
        Me.gvwAirConditionPipeDiameter.OptionsView.ShowGroupPanel = False
        '
        'gdcGasDiameter
        '
        Me.gdcGasDiameter.AppearanceCell.Options.UseTextOptions = True
        Me.gdcGasDiameter.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.gdcGasDiameter.Caption = "气管管径(mm)"
        Me.gdcGasDiameter.FieldName = "GasDiameter"
        Me.gdcGasDiameter.Name = "gdcGasDiameter"
        Me.gdcGasDiameter.Visible = True
        Me.gdcGasDiameter.VisibleIndex = 0
        '
        'gdcFluidDiameter
        '
        Me.gdcFluidDiameter.AppearanceCell.Options.UseTextOptions = True
        Me.gdcFluidDiameter.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.gdcFluidDiameter.Caption = "液管管径(mm)"
        Me.gdcFluidDiameter.FieldName = "FluidDiameter"
        Me.gdcFluidDiameter.Name = "gdcFluidDiameter"
        Me.gdcFluidDiameter.Visible = True
        Me.gdcFluidDiameter.VisibleIndex = 1
        '
        'tapPipeCaliber
        '
        Me.tapPipeCaliber.Controls.Add(Me.DiameterCondition)
        Me.tapPipeCaliber.Location = New System.Drawing.Point(4, 22)
        Me.tapPipeCaliber.Name = "tapPipeCaliber"
        Me.tapPipeCaliber.Size = New System.Drawing.Size(700, 389)
        Me.tapPipeCaliber.TabIndex = 4
        Me.tapPipeCaliber.Text = "管道管径"
        Me.tapPipeCaliber.UseVisualStyleBackColor = True
        '
        'DiameterCondition
        '
        Me.DiameterCondition.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DiameterCondition.Location = New System.Drawing.Point(0, 0)
        Me.DiameterCondition.Name = "DiameterCondition"
        Me.DiameterCondition.PipeCaliber = Nothing
        Me.DiameterCondition.Size = New System.Drawing.Size(700, 389)
        Me.DiameterCondition.TabIndex = 0
        '
        'tapPipeConnect
        '
        Me.tapPipeConnect.Controls.Add(Me.hvacConduitConnect)
        Me.tapPipeConnect.Location = New System.Drawing.Point(4, 22)
        Me.tapPipeConnect.Name = "tapPipeConnect"
        Me.tapPipeConnect.Size = New System.Drawing.Size(700, 389)
        Me.tapPipeConnect.TabIndex = 6
        Me.tapPipeConnect.Text = "管道连接"
        Me.tapPipeConnect.UseVisualStyleBackColor = True
        '
        'hvacConduitConnect
        '
        Me.hvacConduitConnect.ConduitConnect = Nothing
        Me.hvacConduitConnect.Dock = System.Windows.Forms.DockStyle.Fill
        Me.hvacConduitConnect.Location = New System.Drawing.Point(0, 0)
        Me.hvacConduitConnect.Name = "hvacConduitConnect"
        Me.hvacConduitConnect.Size = New System.Drawing.Size(700, 389)
        Me.hvacConduitConnect.SpecialType = RaldaZa.AzBase3D.AzSpecialityCategory.通风空调
        Me.hvacConduitConnect.TabIndex = 0
        '
        'tapPipeInsulateThickness
        '
        Me.tapPipeInsulateThickness.Controls.Add(Me.havcConduitInsulateThickness)
        Me.tapPipeInsulateThickness.Location = New System.Drawing.Point(4, 22)
        Me.tapPipeInsulateThickness.Name = "tapPipeInsulateThickness"
        Me.tapPipeInsulateThickness.Size = New System.Drawing.Size(700, 389)
        Me.tapPipeInsulateThickness.TabIndex = 3
        Me.tapPipeInsulateThickness.Text = "管道保温厚度"
        Me.tapPipeInsulateThickness.UseVisualStyleBackColor = True
        '
        'havcConduitInsulateThickness
        '
        Me.havcConduitInsulateThickness.Dock = System.Windows.Forms.DockStyle.Fill
        Me.havcConduitInsulateThickness.Location = New System.Drawing.Point(0, 0)
        Me.havcConduitInsulateThickness.Name = "havcConduitInsulateThickness"
        Me.havcConduitInsulateThickness.PipeInsulateThickness = Nothing
        Me.havcConduitInsulateThickness.Size = New System.Drawing.Size(700, 389)
        Me.havcConduitInsulateThickness.SpecialType = RaldaZa.AzBase3D.AzSpecialityCategory.通风空调
        Me.havcConduitInsulateThickness.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.ComboBoxEdit1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(700, 389)
        Me.TabPage1.TabIndex = 7
        Me.TabPage1.Text = "风口计算方式"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(19, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "风口计算方式："
        '
        'ComboBoxEdit1
        '
        Me.ComboBoxEdit1.Location = New System.Drawing.Point(114, 25)
        Me.ComboBoxEdit1.Name = "ComboBoxEdit1"
        Me.ComboBoxEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBoxEdit1.Properties.Items.AddRange(New Object() {"按风口实例构件计算", "按风口标记族计算"})
        Me.ComboBoxEdit1.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.ComboBoxEdit1.Size = New System.Drawing.Size(150, 20)
        Me.ComboBoxEdit1.TabIndex = 0
        '
        'HvacParameterEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tacHvacParam)
        Me.Controls.Add(Me.pnlOperate)
        Me.Name = "HvacParameterEdit"
        Me.Size = New System.Drawing.Size(708, 447)
        CType(Me.gcAirDuctThickness, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvwAirDuctThickness, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.beAirDuctSize2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.beAirDuctThickness, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlOperate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlOperate.ResumeLayout(False)
        Me.tacHvacParam.ResumeLayout(False)
        Me.tapAirDuctThickness.ResumeLayout(False)
        Me.splAirDuctThickness.Panel1.ResumeLayout(False)
        Me.splAirDuctThickness.Panel1.PerformLayout()
        Me.splAirDuctThickness.Panel2.ResumeLayout(False)
        CType(Me.splAirDuctThickness, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splAirDuctThickness.ResumeLayout(False)
        Me.tsrAirDuctThickness.ResumeLayout(False)
        Me.tsrAirDuctThickness.PerformLayout()
        CType(Me.pnlAirDuctInsulateThickness, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlAirDuctInsulateThickness.ResumeLayout(False)
        Me.pnlAirDuctInsulateThickness.PerformLayout()
        CType(Me.txtAirDuctInsulateThickness.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tapAirConditionPipeDiameter.ResumeLayout(False)
        CType(Me.gcAirConditionPipeDiameter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvwAirConditionPipeDiameter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tapPipeCaliber.ResumeLayout(False)
        Me.tapPipeConnect.ResumeLayout(False)
        Me.tapPipeInsulateThickness.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.ComboBoxEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlOperate As DevExpress.XtraEditors.PanelControl
    Friend WithEvents tacHvacParam As System.Windows.Forms.TabControl
    Friend WithEvents tapAirDuctThickness As System.Windows.Forms.TabPage
    Friend WithEvents tapAirConditionPipeDiameter As System.Windows.Forms.TabPage
    Friend WithEvents gcAirDuctThickness As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvwAirDuctThickness As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents tvwAirDuctThickness As RaldaZa.NetExtension.ControlEx.TreeViewEx
    Friend WithEvents btnDeleteParam As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnAddParam As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents gcAirConditionPipeDiameter As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvwAirConditionPipeDiameter As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gdcGasDiameter As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcFluidDiameter As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents tapPipeInsulateThickness As System.Windows.Forms.TabPage
    Friend WithEvents pnlAirDuctInsulateThickness As DevExpress.XtraEditors.PanelControl
    Friend WithEvents txtAirDuctInsulateThickness As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents beAirDuctSize2 As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
    Friend WithEvents beAirDuctThickness As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
    Friend WithEvents gdcAirDuctSizeRange As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcAirDuctCrossSection As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcAirDuctThickness As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents splAirDuctThickness As SplitContainer
    Friend WithEvents tsrAirDuctThickness As ToolStrip
    Friend WithEvents tsrBtnAirDuctThicknessAdd As ToolStripButton
    Friend WithEvents tsrBtnAirDuctThicknessDelete As ToolStripButton
    Friend WithEvents tsrBtnAirDuctThicknessRename As ToolStripButton
    Friend WithEvents lblAirDuctThicknessTip As System.Windows.Forms.Label
    Friend WithEvents tapPipeCaliber As TabPage
    Friend WithEvents tapPipeConnect As TabPage
    Friend WithEvents tsrBtnAirDuctThicknessCopy As ToolStripButton
    Friend WithEvents DiameterCondition As DiameterCondition
    Friend WithEvents havcConduitInsulateThickness As ConduitInsulateThicknessEdit
    Friend WithEvents hvacConduitConnect As ConduitConnectTypeEdit
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents Label1 As Label
    Public WithEvents ComboBoxEdit1 As DevExpress.XtraEditors.ComboBoxEdit
End Class
End Namespace
