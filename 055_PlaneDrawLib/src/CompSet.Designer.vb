<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CompSet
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
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.RenamePro = New System.Windows.Forms.Button()
        Me.CaseSelect = New System.Windows.Forms.ListBox()
        Me.DeletePro = New System.Windows.Forms.Button()
        Me.AddPro = New System.Windows.Forms.Button()
        Me.CopyPro = New System.Windows.Forms.Button()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.ViewFilter = New System.Windows.Forms.ComboBox()
        Me.Export_Pro = New System.Windows.Forms.Button()
        Me.Import_Pro = New System.Windows.Forms.Button()
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.PicHost = New DevExpress.XtraGrid.GridControl()
        Me.GvwCompentPic = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn11 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn15 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemColorPickEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemColorPickEdit()
        Me.GridColumn14 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemComboBox2 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.GridColumn12 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemColorPickEdit3 = New DevExpress.XtraEditors.Repository.RepositoryItemColorPickEdit()
        Me.GridColumn13 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemComboBox3 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.GridColumn17 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.Batch_Com = New System.Windows.Forms.Button()
        Me.Replace_Com = New System.Windows.Forms.Button()
        Me.SavePro = New System.Windows.Forms.Button()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.ApplyToView = New System.Windows.Forms.Button()
        Me.Expand = New System.Windows.Forms.Button()
        Me.Recover = New System.Windows.Forms.Button()
        Me.Collapse = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer4.Panel1.SuspendLayout()
        Me.SplitContainer4.Panel2.SuspendLayout()
        Me.SplitContainer4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.PicHost, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GvwCompentPic, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemColorPickEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemColorPickEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Export_Pro)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Import_Pro)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer4)
        Me.SplitContainer1.Size = New System.Drawing.Size(1117, 542)
        Me.SplitContainer1.SplitterDistance = 155
        Me.SplitContainer1.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.GroupBox4)
        Me.GroupBox1.Controls.Add(Me.GroupControl1)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(144, 498)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.RenamePro)
        Me.GroupBox4.Controls.Add(Me.CaseSelect)
        Me.GroupBox4.Controls.Add(Me.DeletePro)
        Me.GroupBox4.Controls.Add(Me.AddPro)
        Me.GroupBox4.Controls.Add(Me.CopyPro)
        Me.GroupBox4.Location = New System.Drawing.Point(7, 78)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(132, 414)
        Me.GroupBox4.TabIndex = 1
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "方案选择"
        '
        'RenamePro
        '
        Me.RenamePro.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RenamePro.BackgroundImage = My.Resources.Resources.重命名1
        Me.RenamePro.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.RenamePro.Location = New System.Drawing.Point(106, 388)
        Me.RenamePro.Name = "RenamePro"
        Me.RenamePro.Size = New System.Drawing.Size(20, 20)
        Me.RenamePro.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.RenamePro, "重命名")
        Me.RenamePro.UseVisualStyleBackColor = True
        '
        'CaseSelect
        '
        Me.CaseSelect.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CaseSelect.FormattingEnabled = True
        Me.CaseSelect.ItemHeight = 12
        Me.CaseSelect.Location = New System.Drawing.Point(5, 20)
        Me.CaseSelect.Name = "CaseSelect"
        Me.CaseSelect.Size = New System.Drawing.Size(123, 364)
        Me.CaseSelect.TabIndex = 0
        '
        'DeletePro
        '
        Me.DeletePro.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeletePro.BackgroundImage = My.Resources.Resources.删_除
        Me.DeletePro.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.DeletePro.Location = New System.Drawing.Point(73, 389)
        Me.DeletePro.Name = "DeletePro"
        Me.DeletePro.Size = New System.Drawing.Size(20, 20)
        Me.DeletePro.TabIndex = 2
        Me.DeletePro.Tag = "删除"
        Me.ToolTip1.SetToolTip(Me.DeletePro, "删除")
        Me.DeletePro.UseVisualStyleBackColor = True
        '
        'AddPro
        '
        Me.AddPro.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddPro.BackgroundImage = My.Resources.Resources.添加
        Me.AddPro.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.AddPro.Location = New System.Drawing.Point(3, 389)
        Me.AddPro.Name = "AddPro"
        Me.AddPro.Size = New System.Drawing.Size(20, 20)
        Me.AddPro.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.AddPro, "新建方案")
        Me.AddPro.UseVisualStyleBackColor = True
        '
        'CopyPro
        '
        Me.CopyPro.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CopyPro.BackgroundImage = My.Resources.Resources.复制
        Me.CopyPro.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CopyPro.Location = New System.Drawing.Point(38, 389)
        Me.CopyPro.Name = "CopyPro"
        Me.CopyPro.Size = New System.Drawing.Size(20, 20)
        Me.CopyPro.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.CopyPro, "复制")
        Me.CopyPro.UseVisualStyleBackColor = True
        '
        'GroupControl1
        '
        Me.GroupControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupControl1.Controls.Add(Me.ViewFilter)
        Me.GroupControl1.GroupStyle = DevExpress.Utils.GroupStyle.Light
        Me.GroupControl1.Location = New System.Drawing.Point(6, 13)
        Me.GroupControl1.MaximumSize = New System.Drawing.Size(139, 56)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(133, 56)
        Me.GroupControl1.TabIndex = 0
        Me.GroupControl1.Text = "视图类型过滤器"
        '
        'ViewFilter
        '
        Me.ViewFilter.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ViewFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ViewFilter.FormattingEnabled = True
        Me.ViewFilter.Items.AddRange(New Object() {"全部", "平面图", "立面图", "剖面图", "三维图"})
        Me.ViewFilter.Location = New System.Drawing.Point(5, 24)
        Me.ViewFilter.Name = "ViewFilter"
        Me.ViewFilter.Size = New System.Drawing.Size(122, 22)
        Me.ViewFilter.TabIndex = 0
        Me.ViewFilter.TabStop = False
        '
        'Export_Pro
        '
        Me.Export_Pro.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Export_Pro.Location = New System.Drawing.Point(81, 507)
        Me.Export_Pro.Name = "Export_Pro"
        Me.Export_Pro.Size = New System.Drawing.Size(65, 23)
        Me.Export_Pro.TabIndex = 1
        Me.Export_Pro.Text = "导出"
        Me.Export_Pro.UseVisualStyleBackColor = True
        '
        'Import_Pro
        '
        Me.Import_Pro.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Import_Pro.Location = New System.Drawing.Point(4, 507)
        Me.Import_Pro.Name = "Import_Pro"
        Me.Import_Pro.Size = New System.Drawing.Size(65, 23)
        Me.Import_Pro.TabIndex = 0
        Me.Import_Pro.Text = "导入"
        Me.Import_Pro.UseVisualStyleBackColor = True
        '
        'SplitContainer4
        '
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer4.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer4.IsSplitterFixed = True
        Me.SplitContainer4.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer4.Name = "SplitContainer4"
        Me.SplitContainer4.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer4.Panel1
        '
        Me.SplitContainer4.Panel1.Controls.Add(Me.GroupBox3)
        '
        'SplitContainer4.Panel2
        '
        Me.SplitContainer4.Panel2.Controls.Add(Me.Batch_Com)
        Me.SplitContainer4.Panel2.Controls.Add(Me.Replace_Com)
        Me.SplitContainer4.Panel2.Controls.Add(Me.SavePro)
        Me.SplitContainer4.Panel2.Controls.Add(Me.Button12)
        Me.SplitContainer4.Panel2.Controls.Add(Me.ApplyToView)
        Me.SplitContainer4.Panel2.Controls.Add(Me.Expand)
        Me.SplitContainer4.Panel2.Controls.Add(Me.Recover)
        Me.SplitContainer4.Panel2.Controls.Add(Me.Collapse)
        Me.SplitContainer4.Size = New System.Drawing.Size(958, 542)
        Me.SplitContainer4.SplitterDistance = 494
        Me.SplitContainer4.TabIndex = 0
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.PicHost)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox3.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(958, 494)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "构件图形"
        '
        'PicHost
        '
        Me.PicHost.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PicHost.Location = New System.Drawing.Point(3, 17)
        Me.PicHost.MainView = Me.GvwCompentPic
        Me.PicHost.Name = "PicHost"
        Me.PicHost.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemColorPickEdit1, Me.RepositoryItemComboBox2, Me.RepositoryItemColorPickEdit3, Me.RepositoryItemComboBox3})
        Me.PicHost.Size = New System.Drawing.Size(952, 474)
        Me.PicHost.TabIndex = 1
        Me.PicHost.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GvwCompentPic})
        '
        'GvwCompentPic
        '
        Me.GvwCompentPic.Appearance.HeaderPanel.Options.UseTextOptions = True
        Me.GvwCompentPic.Appearance.HeaderPanel.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GvwCompentPic.Appearance.ViewCaption.Options.UseTextOptions = True
        Me.GvwCompentPic.Appearance.ViewCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GvwCompentPic.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn11, Me.GridColumn15, Me.GridColumn14, Me.GridColumn12, Me.GridColumn13, Me.GridColumn17})
        Me.GvwCompentPic.GridControl = Me.PicHost
        Me.GvwCompentPic.GroupCount = 1
        Me.GvwCompentPic.Name = "GvwCompentPic"
        Me.GvwCompentPic.OptionsBehavior.AutoExpandAllGroups = True
        Me.GvwCompentPic.OptionsSelection.MultiSelect = True
        Me.GvwCompentPic.OptionsView.ShowGroupPanel = False
        Me.GvwCompentPic.OptionsView.ShowIndicator = False
        Me.GvwCompentPic.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.GridColumn17, DevExpress.Data.ColumnSortOrder.Descending)})
        '
        'GridColumn11
        '
        Me.GridColumn11.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn11.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn11.Caption = "类型名称"
        Me.GridColumn11.FieldName = "StyleName"
        Me.GridColumn11.Name = "GridColumn11"
        Me.GridColumn11.OptionsColumn.AllowEdit = False
        Me.GridColumn11.OptionsColumn.AllowMove = False
        Me.GridColumn11.Visible = True
        Me.GridColumn11.VisibleIndex = 0
        '
        'GridColumn15
        '
        Me.GridColumn15.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn15.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn15.Caption = "填充颜色"
        Me.GridColumn15.ColumnEdit = Me.RepositoryItemColorPickEdit1
        Me.GridColumn15.FieldName = "FillColor"
        Me.GridColumn15.Name = "GridColumn15"
        Me.GridColumn15.OptionsColumn.AllowMove = False
        Me.GridColumn15.Visible = True
        Me.GridColumn15.VisibleIndex = 1
        '
        'RepositoryItemColorPickEdit1
        '
        Me.RepositoryItemColorPickEdit1.AllowNullInput = DevExpress.Utils.DefaultBoolean.[True]
        Me.RepositoryItemColorPickEdit1.AutoHeight = False
        Me.RepositoryItemColorPickEdit1.AutomaticColor = System.Drawing.Color.Black
        Me.RepositoryItemColorPickEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemColorPickEdit1.Name = "RepositoryItemColorPickEdit1"
        '
        'GridColumn14
        '
        Me.GridColumn14.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn14.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn14.Caption = "填充图案"
        Me.GridColumn14.ColumnEdit = Me.RepositoryItemComboBox2
        Me.GridColumn14.FieldName = "FillPic"
        Me.GridColumn14.Name = "GridColumn14"
        Me.GridColumn14.OptionsColumn.AllowMove = False
        Me.GridColumn14.Visible = True
        Me.GridColumn14.VisibleIndex = 2
        '
        'RepositoryItemComboBox2
        '
        Me.RepositoryItemComboBox2.AutoHeight = False
        Me.RepositoryItemComboBox2.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox2.Name = "RepositoryItemComboBox2"
        Me.RepositoryItemComboBox2.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'GridColumn12
        '
        Me.GridColumn12.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn12.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn12.Caption = "线颜色"
        Me.GridColumn12.ColumnEdit = Me.RepositoryItemColorPickEdit3
        Me.GridColumn12.FieldName = "LineColor"
        Me.GridColumn12.Name = "GridColumn12"
        Me.GridColumn12.OptionsColumn.AllowMove = False
        Me.GridColumn12.Visible = True
        Me.GridColumn12.VisibleIndex = 3
        '
        'RepositoryItemColorPickEdit3
        '
        Me.RepositoryItemColorPickEdit3.AllowNullInput = DevExpress.Utils.DefaultBoolean.[True]
        Me.RepositoryItemColorPickEdit3.AutoHeight = False
        Me.RepositoryItemColorPickEdit3.AutomaticColor = System.Drawing.Color.Black
        Me.RepositoryItemColorPickEdit3.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemColorPickEdit3.Name = "RepositoryItemColorPickEdit3"
        '
        'GridColumn13
        '
        Me.GridColumn13.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn13.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn13.Caption = "线型"
        Me.GridColumn13.ColumnEdit = Me.RepositoryItemComboBox3
        Me.GridColumn13.FieldName = "LineStyle"
        Me.GridColumn13.Name = "GridColumn13"
        Me.GridColumn13.OptionsColumn.AllowMove = False
        Me.GridColumn13.Visible = True
        Me.GridColumn13.VisibleIndex = 4
        '
        'RepositoryItemComboBox3
        '
        Me.RepositoryItemComboBox3.AutoHeight = False
        Me.RepositoryItemComboBox3.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox3.Name = "RepositoryItemComboBox3"
        Me.RepositoryItemComboBox3.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'GridColumn17
        '
        Me.GridColumn17.Caption = "图纸类型"
        Me.GridColumn17.FieldName = "StylePic"
        Me.GridColumn17.Name = "GridColumn17"
        Me.GridColumn17.OptionsColumn.AllowMove = False
        Me.GridColumn17.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridColumn17.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom
        Me.GridColumn17.Visible = True
        Me.GridColumn17.VisibleIndex = 5
        '
        'Batch_Com
        '
        Me.Batch_Com.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Batch_Com.Location = New System.Drawing.Point(651, 9)
        Me.Batch_Com.Name = "Batch_Com"
        Me.Batch_Com.Size = New System.Drawing.Size(65, 23)
        Me.Batch_Com.TabIndex = 9
        Me.Batch_Com.Text = "批量修改"
        Me.Batch_Com.UseVisualStyleBackColor = True
        '
        'Replace_Com
        '
        Me.Replace_Com.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Replace_Com.Location = New System.Drawing.Point(887, 9)
        Me.Replace_Com.Name = "Replace_Com"
        Me.Replace_Com.Size = New System.Drawing.Size(65, 23)
        Me.Replace_Com.TabIndex = 8
        Me.Replace_Com.Tag = ""
        Me.Replace_Com.Text = "取消"
        Me.Replace_Com.UseVisualStyleBackColor = True
        '
        'SavePro
        '
        Me.SavePro.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SavePro.Location = New System.Drawing.Point(815, 9)
        Me.SavePro.Name = "SavePro"
        Me.SavePro.Size = New System.Drawing.Size(65, 23)
        Me.SavePro.TabIndex = 6
        Me.SavePro.Tag = "保存方案"
        Me.SavePro.Text = "确定"
        Me.SavePro.UseVisualStyleBackColor = True
        '
        'Button12
        '
        Me.Button12.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Button12.Location = New System.Drawing.Point(630, 146)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(65, 23)
        Me.Button12.TabIndex = 7
        Me.Button12.Text = "取消"
        Me.Button12.UseVisualStyleBackColor = True
        '
        'ApplyToView
        '
        Me.ApplyToView.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ApplyToView.Location = New System.Drawing.Point(722, 9)
        Me.ApplyToView.Name = "ApplyToView"
        Me.ApplyToView.Size = New System.Drawing.Size(87, 23)
        Me.ApplyToView.TabIndex = 5
        Me.ApplyToView.Text = "应用到视图"
        Me.ApplyToView.UseVisualStyleBackColor = True
        '
        'Expand
        '
        Me.Expand.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Expand.Location = New System.Drawing.Point(17, 10)
        Me.Expand.Name = "Expand"
        Me.Expand.Size = New System.Drawing.Size(65, 23)
        Me.Expand.TabIndex = 2
        Me.Expand.Text = "展开"
        Me.Expand.UseVisualStyleBackColor = True
        '
        'Recover
        '
        Me.Recover.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Recover.Location = New System.Drawing.Point(159, 10)
        Me.Recover.Name = "Recover"
        Me.Recover.Size = New System.Drawing.Size(65, 23)
        Me.Recover.TabIndex = 4
        Me.Recover.Text = "恢复默认"
        Me.Recover.UseVisualStyleBackColor = True
        '
        'Collapse
        '
        Me.Collapse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Collapse.Location = New System.Drawing.Point(88, 10)
        Me.Collapse.Name = "Collapse"
        Me.Collapse.Size = New System.Drawing.Size(65, 23)
        Me.Collapse.TabIndex = 3
        Me.Collapse.Text = "收缩"
        Me.Collapse.UseVisualStyleBackColor = True
        '
        'CompSet
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1117, 542)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(1133, 581)
        Me.Name = "CompSet"
        Me.ShowIcon = False
        Me.Text = "图层管理"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        Me.SplitContainer4.Panel1.ResumeLayout(False)
        Me.SplitContainer4.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer4.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.PicHost, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GvwCompentPic, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemColorPickEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemColorPickEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents ViewFilter As ComboBox
    Friend WithEvents CaseSelect As ListBox
    Friend WithEvents SplitContainer4 As SplitContainer
    Friend WithEvents CopyPro As Button
    Friend WithEvents AddPro As Button
    Friend WithEvents DeletePro As Button
    Friend WithEvents RenamePro As Button
    Friend WithEvents Export_Pro As Button
    Friend WithEvents Import_Pro As Button
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents Button12 As Button
    Friend WithEvents SavePro As Button
    Friend WithEvents ApplyToView As Button
    Friend WithEvents Recover As Button
    Friend WithEvents Collapse As Button
    Friend WithEvents Expand As Button
    Friend WithEvents PicHost As DevExpress.XtraGrid.GridControl
    Friend WithEvents GvwCompentPic As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn11 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn15 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemColorPickEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemColorPickEdit
    Friend WithEvents GridColumn14 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemComboBox2 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents GridColumn12 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemColorPickEdit3 As DevExpress.XtraEditors.Repository.RepositoryItemColorPickEdit
    Friend WithEvents GridColumn13 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemComboBox3 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents GridColumn17 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Replace_Com As Button
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents Batch_Com As Button
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox4 As GroupBox
End Class
