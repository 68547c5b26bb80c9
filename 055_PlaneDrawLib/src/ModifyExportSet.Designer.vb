Partial Class ModifyExportSet
    Inherits System.Windows.Forms.Form

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim SplitContainer2 As System.Windows.Forms.SplitContainer
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ModifyExportSet))
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer()
        Me.RenamePro = New System.Windows.Forms.Button()
        Me.DeletePro = New System.Windows.Forms.Button()
        Me.CopyPro = New System.Windows.Forms.Button()
        Me.AddPro = New System.Windows.Forms.Button()
        Me.TreeList1 = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.ExportBtn = New DevExpress.XtraEditors.SimpleButton()
        Me.ImportBtn = New DevExpress.XtraEditors.SimpleButton()
        Me.RepositoryItemColorPickEdit4 = New DevExpress.XtraEditors.Repository.RepositoryItemColorPickEdit()
        Me.RepositoryItemComboBox1 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.Setting = New DevExpress.XtraTab.XtraTabControl()
        Me.建筑 = New DevExpress.XtraTab.XtraTabPage()
        Me.ArcControl = New DevExpress.XtraGrid.GridControl()
        Me.GridView2 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn6 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn7 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridColumn8 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemColorPickEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemColorPickEdit()
        Me.GridColumn9 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.MajorCom = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.RepositoryItemComboBox2 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.RepositoryItemCheckedComboBoxEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckedComboBoxEdit()
        Me.结构 = New DevExpress.XtraTab.XtraTabPage()
        Me.StructControl = New DevExpress.XtraGrid.GridControl()
        Me.GridView3 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn10 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn12 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn13 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemTextEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridColumn14 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn15 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn16 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.注释 = New DevExpress.XtraTab.XtraTabPage()
        Me.AnnotationCon = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.专业 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.AnCombo = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.GridColumn11 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemTextEdit3 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridColumn5 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemColorPickEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemColorPickEdit()
        Me.按关键字设置图层 = New DevExpress.XtraTab.XtraTabPage()
        Me.SplitContainer6 = New System.Windows.Forms.SplitContainer()
        Me.DeleteRow = New DevExpress.XtraEditors.SimpleButton()
        Me.AddNewRow = New DevExpress.XtraEditors.SimpleButton()
        Me.SplitContainer8 = New System.Windows.Forms.SplitContainer()
        Me.Definition = New DevExpress.XtraGrid.GridControl()
        Me.Custom = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.序号 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.规则 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RulesComb = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.关键字 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.线图层名称 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemTextEdit4 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.线颜色 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemColorPickEdit3 = New DevExpress.XtraEditors.Repository.RepositoryItemColorPickEdit()
        Me.填充图层 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.常规 = New DevExpress.XtraTab.XtraTabPage()
        Me.SplitContainer5 = New System.Windows.Forms.SplitContainer()
        Me.PrefixControl = New DevExpress.XtraGrid.GridControl()
        Me.GridView4 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn17 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn18 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn20 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemComboBox4 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.RepositoryItemColorPickEdit5 = New DevExpress.XtraEditors.Repository.RepositoryItemColorPickEdit()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SplitContainer7 = New System.Windows.Forms.SplitContainer()
        Me.RadioButtonReal = New System.Windows.Forms.RadioButton()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.RadioButton = New System.Windows.Forms.RadioButton()
        Me.ComboBoxEdit1 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Modify = New DevExpress.XtraEditors.SimpleButton()
        Me.Search = New DevExpress.XtraEditors.TextEdit()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CloseBtn = New DevExpress.XtraEditors.SimpleButton()
        Me.OkButton = New DevExpress.XtraEditors.SimpleButton()
        Me.Recover = New DevExpress.XtraEditors.SimpleButton()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        SplitContainer2 = New System.Windows.Forms.SplitContainer()
        CType(SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        SplitContainer2.Panel1.SuspendLayout()
        SplitContainer2.Panel2.SuspendLayout()
        SplitContainer2.SuspendLayout()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer4.Panel1.SuspendLayout()
        Me.SplitContainer4.Panel2.SuspendLayout()
        Me.SplitContainer4.SuspendLayout()
        CType(Me.TreeList1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemColorPickEdit4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        CType(Me.Setting, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Setting.SuspendLayout()
        Me.建筑.SuspendLayout()
        CType(Me.ArcControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemColorPickEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MajorCom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckedComboBoxEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.结构.SuspendLayout()
        CType(Me.StructControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.注释.SuspendLayout()
        CType(Me.AnnotationCon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AnCombo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemColorPickEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.按关键字设置图层.SuspendLayout()
        CType(Me.SplitContainer6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer6.Panel1.SuspendLayout()
        Me.SplitContainer6.Panel2.SuspendLayout()
        Me.SplitContainer6.SuspendLayout()
        CType(Me.SplitContainer8, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer8.Panel1.SuspendLayout()
        Me.SplitContainer8.Panel2.SuspendLayout()
        Me.SplitContainer8.SuspendLayout()
        CType(Me.Definition, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Custom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RulesComb, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemColorPickEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.常规.SuspendLayout()
        CType(Me.SplitContainer5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer5.Panel1.SuspendLayout()
        Me.SplitContainer5.Panel2.SuspendLayout()
        Me.SplitContainer5.SuspendLayout()
        CType(Me.PrefixControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemColorPickEdit5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer7.Panel1.SuspendLayout()
        Me.SplitContainer7.Panel2.SuspendLayout()
        Me.SplitContainer7.SuspendLayout()
        CType(Me.ComboBoxEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Search.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer2
        '
        SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        SplitContainer2.IsSplitterFixed = True
        SplitContainer2.Location = New System.Drawing.Point(0, 0)
        SplitContainer2.Name = "SplitContainer2"
        SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        SplitContainer2.Panel1.Controls.Add(Me.GroupControl1)
        '
        'SplitContainer2.Panel2
        '
        SplitContainer2.Panel2.Controls.Add(Me.ExportBtn)
        SplitContainer2.Panel2.Controls.Add(Me.ImportBtn)
        SplitContainer2.Size = New System.Drawing.Size(182, 652)
        SplitContainer2.SplitterDistance = 608
        SplitContainer2.TabIndex = 0
        '
        'GroupControl1
        '
        Me.GroupControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupControl1.Controls.Add(Me.SplitContainer4)
        Me.GroupControl1.GroupStyle = DevExpress.Utils.GroupStyle.Card
        Me.GroupControl1.Location = New System.Drawing.Point(7, 3)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(175, 603)
        Me.GroupControl1.TabIndex = 0
        Me.GroupControl1.Text = "选择导出设置"
        '
        'SplitContainer4
        '
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer4.IsSplitterFixed = True
        Me.SplitContainer4.Location = New System.Drawing.Point(2, 21)
        Me.SplitContainer4.Name = "SplitContainer4"
        Me.SplitContainer4.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer4.Panel1
        '
        Me.SplitContainer4.Panel1.Controls.Add(Me.RenamePro)
        Me.SplitContainer4.Panel1.Controls.Add(Me.DeletePro)
        Me.SplitContainer4.Panel1.Controls.Add(Me.CopyPro)
        Me.SplitContainer4.Panel1.Controls.Add(Me.AddPro)
        '
        'SplitContainer4.Panel2
        '
        Me.SplitContainer4.Panel2.Controls.Add(Me.TreeList1)
        Me.SplitContainer4.Size = New System.Drawing.Size(171, 580)
        Me.SplitContainer4.SplitterDistance = 30
        Me.SplitContainer4.TabIndex = 0
        '
        'RenamePro
        '
        Me.RenamePro.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.RenamePro.BackgroundImage = CType(resources.GetObject("RenamePro.BackgroundImage"), System.Drawing.Image)
        Me.RenamePro.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.RenamePro.Location = New System.Drawing.Point(99, 9)
        Me.RenamePro.Name = "RenamePro"
        Me.RenamePro.Size = New System.Drawing.Size(20, 20)
        Me.RenamePro.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.RenamePro, "重命名")
        Me.RenamePro.UseVisualStyleBackColor = True
        '
        'DeletePro
        '
        Me.DeletePro.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.DeletePro.BackgroundImage = CType(resources.GetObject("DeletePro.BackgroundImage"), System.Drawing.Image)
        Me.DeletePro.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.DeletePro.Location = New System.Drawing.Point(70, 9)
        Me.DeletePro.Name = "DeletePro"
        Me.DeletePro.Size = New System.Drawing.Size(20, 20)
        Me.DeletePro.TabIndex = 6
        Me.DeletePro.Tag = "删除"
        Me.ToolTip1.SetToolTip(Me.DeletePro, "删除")
        Me.DeletePro.UseVisualStyleBackColor = True
        '
        'CopyPro
        '
        Me.CopyPro.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.CopyPro.BackgroundImage = CType(resources.GetObject("CopyPro.BackgroundImage"), System.Drawing.Image)
        Me.CopyPro.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CopyPro.Location = New System.Drawing.Point(41, 9)
        Me.CopyPro.Name = "CopyPro"
        Me.CopyPro.Size = New System.Drawing.Size(20, 20)
        Me.CopyPro.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.CopyPro, "复制")
        Me.CopyPro.UseVisualStyleBackColor = True
        '
        'AddPro
        '
        Me.AddPro.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.AddPro.BackgroundImage = CType(resources.GetObject("AddPro.BackgroundImage"), System.Drawing.Image)
        Me.AddPro.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.AddPro.Location = New System.Drawing.Point(12, 9)
        Me.AddPro.Name = "AddPro"
        Me.AddPro.Size = New System.Drawing.Size(20, 20)
        Me.AddPro.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.AddPro, "新建")
        Me.AddPro.UseVisualStyleBackColor = True
        '
        'TreeList1
        '
        Me.TreeList1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TreeList1.Appearance.FocusedCell.BackColor = System.Drawing.Color.DodgerBlue
        Me.TreeList1.Appearance.FocusedCell.Options.UseBackColor = True
        Me.TreeList1.Appearance.FocusedRow.BackColor = System.Drawing.Color.DodgerBlue
        Me.TreeList1.Appearance.FocusedRow.Options.UseBackColor = True
        Me.TreeList1.Appearance.SelectedRow.BackColor = System.Drawing.Color.DodgerBlue
        Me.TreeList1.Appearance.SelectedRow.Options.UseBackColor = True
        Me.TreeList1.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1})
        Me.TreeList1.Location = New System.Drawing.Point(3, 3)
        Me.TreeList1.Name = "TreeList1"
        Me.TreeList1.OptionsBehavior.Editable = False
        Me.TreeList1.OptionsView.ShowColumns = False
        Me.TreeList1.OptionsView.ShowFirstLines = False
        Me.TreeList1.OptionsView.ShowHorzLines = False
        Me.TreeList1.OptionsView.ShowIndicator = False
        Me.TreeList1.OptionsView.ShowVertLines = False
        Me.TreeList1.Size = New System.Drawing.Size(165, 540)
        Me.TreeList1.TabIndex = 2
        '
        'TreeListColumn1
        '
        Me.TreeListColumn1.Caption = "TreeListColumn1"
        Me.TreeListColumn1.FieldName = "TreeListColumn1"
        Me.TreeListColumn1.Name = "TreeListColumn1"
        Me.TreeListColumn1.Visible = True
        Me.TreeListColumn1.VisibleIndex = 0
        '
        'ExportBtn
        '
        Me.ExportBtn.Location = New System.Drawing.Point(112, 7)
        Me.ExportBtn.Name = "ExportBtn"
        Me.ExportBtn.Size = New System.Drawing.Size(65, 23)
        Me.ExportBtn.TabIndex = 1
        Me.ExportBtn.Text = "导出"
        '
        'ImportBtn
        '
        Me.ImportBtn.Location = New System.Drawing.Point(12, 7)
        Me.ImportBtn.Name = "ImportBtn"
        Me.ImportBtn.Size = New System.Drawing.Size(65, 23)
        Me.ImportBtn.TabIndex = 0
        Me.ImportBtn.Text = "导入"
        '
        'RepositoryItemColorPickEdit4
        '
        Me.RepositoryItemColorPickEdit4.AutoHeight = False
        Me.RepositoryItemColorPickEdit4.AutomaticColor = System.Drawing.Color.Black
        Me.RepositoryItemColorPickEdit4.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemColorPickEdit4.Name = "RepositoryItemColorPickEdit4"
        '
        'RepositoryItemComboBox1
        '
        Me.RepositoryItemComboBox1.AutoHeight = False
        Me.RepositoryItemComboBox1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox1.Name = "RepositoryItemComboBox1"
        Me.RepositoryItemComboBox1.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(SplitContainer2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer3)
        Me.SplitContainer1.Size = New System.Drawing.Size(937, 652)
        Me.SplitContainer1.SplitterDistance = 182
        Me.SplitContainer1.TabIndex = 0
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.IsSplitterFixed = True
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.Setting)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.Modify)
        Me.SplitContainer3.Panel2.Controls.Add(Me.Search)
        Me.SplitContainer3.Panel2.Controls.Add(Me.Label1)
        Me.SplitContainer3.Panel2.Controls.Add(Me.CloseBtn)
        Me.SplitContainer3.Panel2.Controls.Add(Me.OkButton)
        Me.SplitContainer3.Panel2.Controls.Add(Me.Recover)
        Me.SplitContainer3.Size = New System.Drawing.Size(751, 652)
        Me.SplitContainer3.SplitterDistance = 607
        Me.SplitContainer3.TabIndex = 0
        '
        'Setting
        '
        Me.Setting.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Setting.Location = New System.Drawing.Point(0, 9)
        Me.Setting.Name = "Setting"
        Me.Setting.SelectedTabPage = Me.建筑
        Me.Setting.Size = New System.Drawing.Size(748, 597)
        Me.Setting.TabIndex = 1
        Me.Setting.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.建筑, Me.结构, Me.注释, Me.按关键字设置图层, Me.常规})
        '
        '建筑
        '
        Me.建筑.Controls.Add(Me.ArcControl)
        Me.建筑.Name = "建筑"
        Me.建筑.Size = New System.Drawing.Size(742, 568)
        Me.建筑.Text = "建筑"
        '
        'ArcControl
        '
        Me.ArcControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ArcControl.Location = New System.Drawing.Point(0, 0)
        Me.ArcControl.MainView = Me.GridView2
        Me.ArcControl.Name = "ArcControl"
        Me.ArcControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemComboBox2, Me.RepositoryItemColorPickEdit1, Me.RepositoryItemCheckedComboBoxEdit1, Me.MajorCom, Me.RepositoryItemTextEdit1})
        Me.ArcControl.Size = New System.Drawing.Size(742, 568)
        Me.ArcControl.TabIndex = 1
        Me.ArcControl.Tag = "建筑"
        Me.ArcControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView2})
        '
        'GridView2
        '
        Me.GridView2.ActiveFilterEnabled = False
        Me.GridView2.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn2, Me.GridColumn6, Me.GridColumn7, Me.GridColumn8, Me.GridColumn9, Me.GridColumn3})
        Me.GridView2.GridControl = Me.ArcControl
        Me.GridView2.GroupCount = 1
        Me.GridView2.IndicatorWidth = 75
        Me.GridView2.LevelIndent = 0
        Me.GridView2.Name = "GridView2"
        Me.GridView2.OptionsBehavior.AutoExpandAllGroups = True
        Me.GridView2.OptionsCustomization.AllowColumnMoving = False
        Me.GridView2.OptionsCustomization.AllowFilter = False
        Me.GridView2.OptionsMenu.EnableColumnMenu = False
        Me.GridView2.OptionsSelection.MultiSelect = True
        Me.GridView2.OptionsView.ShowGroupPanel = False
        Me.GridView2.OptionsView.ShowIndicator = False
        Me.GridView2.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.GridColumn3, DevExpress.Data.ColumnSortOrder.Ascending)})
        Me.GridView2.Tag = "建筑"
        '
        'GridColumn2
        '
        Me.GridColumn2.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn2.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn2.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumn2.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn2.Caption = "序号"
        Me.GridColumn2.FieldName = "Number"
        Me.GridColumn2.Name = "GridColumn2"
        Me.GridColumn2.OptionsColumn.AllowEdit = False
        Me.GridColumn2.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridColumn2.Visible = True
        Me.GridColumn2.VisibleIndex = 0
        Me.GridColumn2.Width = 66
        '
        'GridColumn6
        '
        Me.GridColumn6.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn6.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn6.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumn6.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn6.Caption = "构件类型"
        Me.GridColumn6.FieldName = "ComponentStyle"
        Me.GridColumn6.Name = "GridColumn6"
        Me.GridColumn6.OptionsColumn.AllowEdit = False
        Me.GridColumn6.Visible = True
        Me.GridColumn6.VisibleIndex = 1
        Me.GridColumn6.Width = 112
        '
        'GridColumn7
        '
        Me.GridColumn7.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn7.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn7.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumn7.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn7.Caption = "线图层名称"
        Me.GridColumn7.ColumnEdit = Me.RepositoryItemTextEdit1
        Me.GridColumn7.FieldName = "LineHatchName"
        Me.GridColumn7.Name = "GridColumn7"
        Me.GridColumn7.Visible = True
        Me.GridColumn7.VisibleIndex = 2
        Me.GridColumn7.Width = 112
        '
        'RepositoryItemTextEdit1
        '
        Me.RepositoryItemTextEdit1.AutoHeight = False
        Me.RepositoryItemTextEdit1.Name = "RepositoryItemTextEdit1"
        '
        'GridColumn8
        '
        Me.GridColumn8.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn8.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn8.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumn8.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn8.Caption = "图层颜色"
        Me.GridColumn8.ColumnEdit = Me.RepositoryItemColorPickEdit1
        Me.GridColumn8.FieldName = "PatchColor"
        Me.GridColumn8.Name = "GridColumn8"
        Me.GridColumn8.Visible = True
        Me.GridColumn8.VisibleIndex = 3
        Me.GridColumn8.Width = 112
        '
        'RepositoryItemColorPickEdit1
        '
        Me.RepositoryItemColorPickEdit1.AutoHeight = False
        Me.RepositoryItemColorPickEdit1.AutomaticColor = System.Drawing.Color.Black
        Me.RepositoryItemColorPickEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemColorPickEdit1.Name = "RepositoryItemColorPickEdit1"
        '
        'GridColumn9
        '
        Me.GridColumn9.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn9.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn9.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumn9.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn9.Caption = "填充图层名称"
        Me.GridColumn9.FieldName = "FillHatch"
        Me.GridColumn9.Name = "GridColumn9"
        Me.GridColumn9.Visible = True
        Me.GridColumn9.VisibleIndex = 4
        Me.GridColumn9.Width = 112
        '
        'GridColumn3
        '
        Me.GridColumn3.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn3.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn3.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumn3.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn3.Caption = "类型"
        Me.GridColumn3.ColumnEdit = Me.MajorCom
        Me.GridColumn3.FieldName = "Style"
        Me.GridColumn3.Name = "GridColumn3"
        Me.GridColumn3.OptionsColumn.AllowEdit = False
        Me.GridColumn3.OptionsColumn.ReadOnly = True
        Me.GridColumn3.OptionsFilter.AllowFilter = False
        Me.GridColumn3.Visible = True
        Me.GridColumn3.VisibleIndex = 5
        Me.GridColumn3.Width = 112
        '
        'MajorCom
        '
        Me.MajorCom.AutoHeight = False
        Me.MajorCom.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.MajorCom.Name = "MajorCom"
        Me.MajorCom.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'RepositoryItemComboBox2
        '
        Me.RepositoryItemComboBox2.AutoHeight = False
        Me.RepositoryItemComboBox2.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox2.Name = "RepositoryItemComboBox2"
        Me.RepositoryItemComboBox2.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'RepositoryItemCheckedComboBoxEdit1
        '
        Me.RepositoryItemCheckedComboBoxEdit1.AutoHeight = False
        Me.RepositoryItemCheckedComboBoxEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemCheckedComboBoxEdit1.Name = "RepositoryItemCheckedComboBoxEdit1"
        '
        '结构
        '
        Me.结构.Controls.Add(Me.StructControl)
        Me.结构.Name = "结构"
        Me.结构.Size = New System.Drawing.Size(742, 568)
        Me.结构.Text = "结构"
        '
        'StructControl
        '
        Me.StructControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StructControl.Location = New System.Drawing.Point(0, 0)
        Me.StructControl.MainView = Me.GridView3
        Me.StructControl.Name = "StructControl"
        Me.StructControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemTextEdit2})
        Me.StructControl.Size = New System.Drawing.Size(742, 568)
        Me.StructControl.TabIndex = 2
        Me.StructControl.Tag = "结构"
        Me.StructControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView3})
        '
        'GridView3
        '
        Me.GridView3.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn10, Me.GridColumn12, Me.GridColumn13, Me.GridColumn14, Me.GridColumn15, Me.GridColumn16})
        Me.GridView3.GridControl = Me.StructControl
        Me.GridView3.GroupCount = 1
        Me.GridView3.IndicatorWidth = 75
        Me.GridView3.LevelIndent = 0
        Me.GridView3.Name = "GridView3"
        Me.GridView3.OptionsCustomization.AllowFilter = False
        Me.GridView3.OptionsCustomization.AllowSort = False
        Me.GridView3.OptionsFilter.AllowFilterEditor = False
        Me.GridView3.OptionsSelection.MultiSelect = True
        Me.GridView3.OptionsView.ShowGroupPanel = False
        Me.GridView3.OptionsView.ShowIndicator = False
        Me.GridView3.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.GridColumn16, DevExpress.Data.ColumnSortOrder.Ascending), New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.GridColumn10, DevExpress.Data.ColumnSortOrder.Ascending)})
        Me.GridView3.Tag = "结构"
        '
        'GridColumn10
        '
        Me.GridColumn10.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn10.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn10.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumn10.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn10.Caption = "序号"
        Me.GridColumn10.FieldName = "Number"
        Me.GridColumn10.Name = "GridColumn10"
        Me.GridColumn10.OptionsColumn.AllowEdit = False
        Me.GridColumn10.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridColumn10.Visible = True
        Me.GridColumn10.VisibleIndex = 0
        Me.GridColumn10.Width = 66
        '
        'GridColumn12
        '
        Me.GridColumn12.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn12.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn12.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumn12.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn12.Caption = "构件类型"
        Me.GridColumn12.FieldName = "ComponentStyle"
        Me.GridColumn12.Name = "GridColumn12"
        Me.GridColumn12.OptionsColumn.AllowEdit = False
        Me.GridColumn12.Visible = True
        Me.GridColumn12.VisibleIndex = 1
        Me.GridColumn12.Width = 112
        '
        'GridColumn13
        '
        Me.GridColumn13.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn13.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn13.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumn13.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn13.Caption = "线图层名称"
        Me.GridColumn13.ColumnEdit = Me.RepositoryItemTextEdit2
        Me.GridColumn13.FieldName = "LineHatchName"
        Me.GridColumn13.Name = "GridColumn13"
        Me.GridColumn13.Visible = True
        Me.GridColumn13.VisibleIndex = 2
        Me.GridColumn13.Width = 112
        '
        'RepositoryItemTextEdit2
        '
        Me.RepositoryItemTextEdit2.AutoHeight = False
        Me.RepositoryItemTextEdit2.Name = "RepositoryItemTextEdit2"
        '
        'GridColumn14
        '
        Me.GridColumn14.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn14.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn14.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumn14.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn14.Caption = "图层颜色"
        Me.GridColumn14.ColumnEdit = Me.RepositoryItemColorPickEdit4
        Me.GridColumn14.FieldName = "PatchColor"
        Me.GridColumn14.Name = "GridColumn14"
        Me.GridColumn14.Visible = True
        Me.GridColumn14.VisibleIndex = 3
        Me.GridColumn14.Width = 112
        '
        'GridColumn15
        '
        Me.GridColumn15.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn15.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn15.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumn15.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn15.Caption = "填充图层名称"
        Me.GridColumn15.FieldName = "FillHatch"
        Me.GridColumn15.Name = "GridColumn15"
        Me.GridColumn15.Visible = True
        Me.GridColumn15.VisibleIndex = 4
        Me.GridColumn15.Width = 112
        '
        'GridColumn16
        '
        Me.GridColumn16.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn16.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn16.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumn16.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn16.Caption = "类型"
        Me.GridColumn16.ColumnEdit = Me.RepositoryItemComboBox1
        Me.GridColumn16.FieldName = "Style"
        Me.GridColumn16.Name = "GridColumn16"
        Me.GridColumn16.Visible = True
        Me.GridColumn16.VisibleIndex = 1
        Me.GridColumn16.Width = 112
        '
        '注释
        '
        Me.注释.Controls.Add(Me.AnnotationCon)
        Me.注释.Name = "注释"
        Me.注释.Size = New System.Drawing.Size(742, 568)
        Me.注释.Text = "注释"
        '
        'AnnotationCon
        '
        Me.AnnotationCon.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AnnotationCon.Location = New System.Drawing.Point(0, 0)
        Me.AnnotationCon.MainView = Me.GridView1
        Me.AnnotationCon.Name = "AnnotationCon"
        Me.AnnotationCon.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.AnCombo, Me.RepositoryItemColorPickEdit2, Me.RepositoryItemTextEdit3})
        Me.AnnotationCon.Size = New System.Drawing.Size(742, 568)
        Me.AnnotationCon.TabIndex = 1
        Me.AnnotationCon.Tag = "注释"
        Me.AnnotationCon.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn1, Me.专业, Me.GridColumn11, Me.GridColumn4, Me.GridColumn5})
        Me.GridView1.GridControl = Me.AnnotationCon
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsSelection.MultiSelect = True
        Me.GridView1.OptionsView.ShowGroupPanel = False
        Me.GridView1.OptionsView.ShowIndicator = False
        Me.GridView1.Tag = "注释"
        '
        'GridColumn1
        '
        Me.GridColumn1.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn1.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn1.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumn1.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn1.Caption = "序号"
        Me.GridColumn1.FieldName = "Number"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.OptionsColumn.AllowEdit = False
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 0
        Me.GridColumn1.Width = 66
        '
        '专业
        '
        Me.专业.AppearanceCell.Options.UseTextOptions = True
        Me.专业.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.专业.AppearanceHeader.Options.UseTextOptions = True
        Me.专业.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.专业.Caption = "专业"
        Me.专业.ColumnEdit = Me.AnCombo
        Me.专业.FieldName = "Major"
        Me.专业.Name = "专业"
        Me.专业.Visible = True
        Me.专业.VisibleIndex = 1
        '
        'AnCombo
        '
        Me.AnCombo.AutoHeight = False
        Me.AnCombo.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.AnCombo.Name = "AnCombo"
        Me.AnCombo.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'GridColumn11
        '
        Me.GridColumn11.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn11.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn11.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumn11.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn11.Caption = "注释类型"
        Me.GridColumn11.FieldName = "AnnotationStyle"
        Me.GridColumn11.Name = "GridColumn11"
        Me.GridColumn11.OptionsColumn.AllowEdit = False
        Me.GridColumn11.Visible = True
        Me.GridColumn11.VisibleIndex = 2
        '
        'GridColumn4
        '
        Me.GridColumn4.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn4.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn4.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumn4.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn4.Caption = "线图层名称"
        Me.GridColumn4.ColumnEdit = Me.RepositoryItemTextEdit3
        Me.GridColumn4.FieldName = "LineHatchName"
        Me.GridColumn4.Name = "GridColumn4"
        Me.GridColumn4.Visible = True
        Me.GridColumn4.VisibleIndex = 3
        Me.GridColumn4.Width = 112
        '
        'RepositoryItemTextEdit3
        '
        Me.RepositoryItemTextEdit3.AutoHeight = False
        Me.RepositoryItemTextEdit3.Name = "RepositoryItemTextEdit3"
        '
        'GridColumn5
        '
        Me.GridColumn5.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn5.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn5.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumn5.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn5.Caption = "图层颜色"
        Me.GridColumn5.ColumnEdit = Me.RepositoryItemColorPickEdit2
        Me.GridColumn5.FieldName = "PatchColor"
        Me.GridColumn5.Name = "GridColumn5"
        Me.GridColumn5.Visible = True
        Me.GridColumn5.VisibleIndex = 4
        Me.GridColumn5.Width = 112
        '
        'RepositoryItemColorPickEdit2
        '
        Me.RepositoryItemColorPickEdit2.AutoHeight = False
        Me.RepositoryItemColorPickEdit2.AutomaticColor = System.Drawing.Color.Black
        Me.RepositoryItemColorPickEdit2.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemColorPickEdit2.Name = "RepositoryItemColorPickEdit2"
        '
        '按关键字设置图层
        '
        Me.按关键字设置图层.Controls.Add(Me.SplitContainer6)
        Me.按关键字设置图层.Name = "按关键字设置图层"
        Me.按关键字设置图层.Size = New System.Drawing.Size(742, 568)
        Me.按关键字设置图层.Text = "按关键字设置图层"
        '
        'SplitContainer6
        '
        Me.SplitContainer6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer6.IsSplitterFixed = True
        Me.SplitContainer6.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer6.Name = "SplitContainer6"
        Me.SplitContainer6.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer6.Panel1
        '
        Me.SplitContainer6.Panel1.Controls.Add(Me.DeleteRow)
        Me.SplitContainer6.Panel1.Controls.Add(Me.AddNewRow)
        '
        'SplitContainer6.Panel2
        '
        Me.SplitContainer6.Panel2.Controls.Add(Me.SplitContainer8)
        Me.SplitContainer6.Size = New System.Drawing.Size(742, 568)
        Me.SplitContainer6.SplitterDistance = 28
        Me.SplitContainer6.TabIndex = 0
        '
        'DeleteRow
        '
        Me.DeleteRow.Location = New System.Drawing.Point(74, 3)
        Me.DeleteRow.Name = "DeleteRow"
        Me.DeleteRow.Size = New System.Drawing.Size(65, 23)
        Me.DeleteRow.TabIndex = 1
        Me.DeleteRow.Text = "删除"
        '
        'AddNewRow
        '
        Me.AddNewRow.Location = New System.Drawing.Point(3, 3)
        Me.AddNewRow.Name = "AddNewRow"
        Me.AddNewRow.Size = New System.Drawing.Size(65, 23)
        Me.AddNewRow.TabIndex = 0
        Me.AddNewRow.Text = "新增"
        '
        'SplitContainer8
        '
        Me.SplitContainer8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer8.IsSplitterFixed = True
        Me.SplitContainer8.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer8.Name = "SplitContainer8"
        Me.SplitContainer8.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer8.Panel1
        '
        Me.SplitContainer8.Panel1.Controls.Add(Me.Definition)
        '
        'SplitContainer8.Panel2
        '
        Me.SplitContainer8.Panel2.Controls.Add(Me.Label6)
        Me.SplitContainer8.Size = New System.Drawing.Size(742, 536)
        Me.SplitContainer8.SplitterDistance = 498
        Me.SplitContainer8.TabIndex = 1
        '
        'Definition
        '
        Me.Definition.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Definition.Location = New System.Drawing.Point(0, 0)
        Me.Definition.MainView = Me.Custom
        Me.Definition.Name = "Definition"
        Me.Definition.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RulesComb, Me.RepositoryItemColorPickEdit3, Me.RepositoryItemTextEdit4})
        Me.Definition.Size = New System.Drawing.Size(742, 498)
        Me.Definition.TabIndex = 0
        Me.Definition.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.Custom})
        '
        'Custom
        '
        Me.Custom.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.序号, Me.规则, Me.关键字, Me.线图层名称, Me.线颜色, Me.填充图层})
        Me.Custom.GridControl = Me.Definition
        Me.Custom.IndicatorWidth = 75
        Me.Custom.Name = "Custom"
        Me.Custom.OptionsView.ShowGroupPanel = False
        Me.Custom.OptionsView.ShowIndicator = False
        '
        '序号
        '
        Me.序号.AppearanceCell.Options.UseTextOptions = True
        Me.序号.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.序号.AppearanceHeader.Options.UseTextOptions = True
        Me.序号.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.序号.Caption = "序号"
        Me.序号.FieldName = "Number"
        Me.序号.Name = "序号"
        Me.序号.Visible = True
        Me.序号.VisibleIndex = 0
        Me.序号.Width = 66
        '
        '规则
        '
        Me.规则.AppearanceCell.Options.UseTextOptions = True
        Me.规则.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.规则.AppearanceHeader.Options.UseTextOptions = True
        Me.规则.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.规则.Caption = "规则"
        Me.规则.ColumnEdit = Me.RulesComb
        Me.规则.FieldName = "Rules"
        Me.规则.Name = "规则"
        Me.规则.Visible = True
        Me.规则.VisibleIndex = 1
        Me.规则.Width = 112
        '
        'RulesComb
        '
        Me.RulesComb.AutoHeight = False
        Me.RulesComb.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RulesComb.Name = "RulesComb"
        Me.RulesComb.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        '关键字
        '
        Me.关键字.AppearanceCell.Options.UseTextOptions = True
        Me.关键字.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.关键字.AppearanceHeader.Options.UseTextOptions = True
        Me.关键字.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.关键字.Caption = "关键字"
        Me.关键字.FieldName = "Keyword"
        Me.关键字.Name = "关键字"
        Me.关键字.Visible = True
        Me.关键字.VisibleIndex = 2
        Me.关键字.Width = 112
        '
        '线图层名称
        '
        Me.线图层名称.AppearanceCell.Options.UseTextOptions = True
        Me.线图层名称.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.线图层名称.AppearanceHeader.Options.UseTextOptions = True
        Me.线图层名称.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.线图层名称.Caption = "线图层名称"
        Me.线图层名称.ColumnEdit = Me.RepositoryItemTextEdit4
        Me.线图层名称.FieldName = "LineHatchName"
        Me.线图层名称.Name = "线图层名称"
        Me.线图层名称.Visible = True
        Me.线图层名称.VisibleIndex = 3
        Me.线图层名称.Width = 112
        '
        'RepositoryItemTextEdit4
        '
        Me.RepositoryItemTextEdit4.AutoHeight = False
        Me.RepositoryItemTextEdit4.Name = "RepositoryItemTextEdit4"
        '
        '线颜色
        '
        Me.线颜色.AppearanceCell.Options.UseTextOptions = True
        Me.线颜色.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.线颜色.AppearanceHeader.Options.UseTextOptions = True
        Me.线颜色.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.线颜色.Caption = "图层颜色"
        Me.线颜色.ColumnEdit = Me.RepositoryItemColorPickEdit3
        Me.线颜色.FieldName = "PatchColor"
        Me.线颜色.Name = "线颜色"
        Me.线颜色.Visible = True
        Me.线颜色.VisibleIndex = 4
        Me.线颜色.Width = 112
        '
        'RepositoryItemColorPickEdit3
        '
        Me.RepositoryItemColorPickEdit3.AutoHeight = False
        Me.RepositoryItemColorPickEdit3.AutomaticColor = System.Drawing.Color.Black
        Me.RepositoryItemColorPickEdit3.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemColorPickEdit3.Name = "RepositoryItemColorPickEdit3"
        '
        '填充图层
        '
        Me.填充图层.AppearanceCell.Options.UseTextOptions = True
        Me.填充图层.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.填充图层.AppearanceHeader.Options.UseTextOptions = True
        Me.填充图层.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.填充图层.Caption = "填充图层名称"
        Me.填充图层.FieldName = "FillHatch"
        Me.填充图层.Name = "填充图层"
        Me.填充图层.Visible = True
        Me.填充图层.VisibleIndex = 5
        Me.填充图层.Width = 112
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 9)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(487, 14)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "说明：按族或类型名称的关键字设置图层，比建筑，结构和注释中设置的图层优先级更高。"
        '
        '常规
        '
        Me.常规.Controls.Add(Me.SplitContainer5)
        Me.常规.Name = "常规"
        Me.常规.Size = New System.Drawing.Size(742, 568)
        Me.常规.Text = "常规"
        '
        'SplitContainer5
        '
        Me.SplitContainer5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer5.IsSplitterFixed = True
        Me.SplitContainer5.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer5.Name = "SplitContainer5"
        Me.SplitContainer5.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer5.Panel1
        '
        Me.SplitContainer5.Panel1.Controls.Add(Me.PrefixControl)
        Me.SplitContainer5.Panel1.Controls.Add(Me.Label2)
        '
        'SplitContainer5.Panel2
        '
        Me.SplitContainer5.Panel2.Controls.Add(Me.SplitContainer7)
        Me.SplitContainer5.Size = New System.Drawing.Size(742, 568)
        Me.SplitContainer5.SplitterDistance = 151
        Me.SplitContainer5.TabIndex = 0
        '
        'PrefixControl
        '
        Me.PrefixControl.Location = New System.Drawing.Point(19, 32)
        Me.PrefixControl.MainView = Me.GridView4
        Me.PrefixControl.Name = "PrefixControl"
        Me.PrefixControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemComboBox4, Me.RepositoryItemColorPickEdit5})
        Me.PrefixControl.Size = New System.Drawing.Size(351, 110)
        Me.PrefixControl.TabIndex = 2
        Me.PrefixControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView4})
        '
        'GridView4
        '
        Me.GridView4.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn17, Me.GridColumn18, Me.GridColumn20})
        Me.GridView4.GridControl = Me.PrefixControl
        Me.GridView4.Name = "GridView4"
        Me.GridView4.OptionsView.ShowGroupPanel = False
        Me.GridView4.OptionsView.ShowIndicator = False
        '
        'GridColumn17
        '
        Me.GridColumn17.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn17.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn17.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumn17.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn17.Caption = "序号"
        Me.GridColumn17.FieldName = "Number"
        Me.GridColumn17.Name = "GridColumn17"
        Me.GridColumn17.OptionsColumn.AllowEdit = False
        Me.GridColumn17.Visible = True
        Me.GridColumn17.VisibleIndex = 0
        Me.GridColumn17.Width = 59
        '
        'GridColumn18
        '
        Me.GridColumn18.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn18.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn18.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumn18.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn18.Caption = "专业"
        Me.GridColumn18.FieldName = "Major"
        Me.GridColumn18.Name = "GridColumn18"
        Me.GridColumn18.OptionsColumn.AllowEdit = False
        Me.GridColumn18.Visible = True
        Me.GridColumn18.VisibleIndex = 1
        Me.GridColumn18.Width = 139
        '
        'GridColumn20
        '
        Me.GridColumn20.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn20.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn20.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumn20.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn20.Caption = "前缀"
        Me.GridColumn20.FieldName = "Prefix"
        Me.GridColumn20.Name = "GridColumn20"
        Me.GridColumn20.Visible = True
        Me.GridColumn20.VisibleIndex = 2
        Me.GridColumn20.Width = 151
        '
        'RepositoryItemComboBox4
        '
        Me.RepositoryItemComboBox4.AutoHeight = False
        Me.RepositoryItemComboBox4.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox4.Name = "RepositoryItemComboBox4"
        Me.RepositoryItemComboBox4.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'RepositoryItemColorPickEdit5
        '
        Me.RepositoryItemColorPickEdit5.AutoHeight = False
        Me.RepositoryItemColorPickEdit5.AutomaticColor = System.Drawing.Color.Black
        Me.RepositoryItemColorPickEdit5.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemColorPickEdit5.Name = "RepositoryItemColorPickEdit5"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 11)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(67, 14)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "专业前缀："
        '
        'SplitContainer7
        '
        Me.SplitContainer7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer7.IsSplitterFixed = True
        Me.SplitContainer7.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer7.Name = "SplitContainer7"
        Me.SplitContainer7.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer7.Panel1
        '
        Me.SplitContainer7.Panel1.Controls.Add(Me.RadioButtonReal)
        Me.SplitContainer7.Panel1.Controls.Add(Me.Label9)
        Me.SplitContainer7.Panel1.Controls.Add(Me.Label10)
        Me.SplitContainer7.Panel1.Controls.Add(Me.RadioButton)
        '
        'SplitContainer7.Panel2
        '
        Me.SplitContainer7.Panel2.Controls.Add(Me.ComboBoxEdit1)
        Me.SplitContainer7.Panel2.Controls.Add(Me.Label5)
        Me.SplitContainer7.Panel2.Controls.Add(Me.Label4)
        Me.SplitContainer7.Panel2.Controls.Add(Me.Label3)
        Me.SplitContainer7.Size = New System.Drawing.Size(742, 413)
        Me.SplitContainer7.SplitterDistance = 193
        Me.SplitContainer7.TabIndex = 1
        '
        'RadioButtonReal
        '
        Me.RadioButtonReal.AutoSize = True
        Me.RadioButtonReal.Location = New System.Drawing.Point(44, 145)
        Me.RadioButtonReal.Name = "RadioButtonReal"
        Me.RadioButtonReal.Size = New System.Drawing.Size(194, 32)
        Me.RadioButtonReal.TabIndex = 3
        Me.RadioButtonReal.Text = "真彩色（RGB值）" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "使用在Revit视图中指定的RGB值"
        Me.RadioButtonReal.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label9.Location = New System.Drawing.Point(4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(735, 2)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Label9"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(13, 19)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(91, 14)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "将颜色导出为："
        '
        'RadioButton
        '
        Me.RadioButton.AutoSize = True
        Me.RadioButton.Checked = True
        Me.RadioButton.Location = New System.Drawing.Point(44, 63)
        Me.RadioButton.Name = "RadioButton"
        Me.RadioButton.Size = New System.Drawing.Size(167, 32)
        Me.RadioButton.TabIndex = 2
        Me.RadioButton.TabStop = True
        Me.RadioButton.Text = "导出设置颜色（RGB值）" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "使用选项卡中指定的RGB值"
        Me.RadioButton.UseVisualStyleBackColor = True
        '
        'ComboBoxEdit1
        '
        Me.ComboBoxEdit1.Location = New System.Drawing.Point(111, 71)
        Me.ComboBoxEdit1.Name = "ComboBoxEdit1"
        Me.ComboBoxEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBoxEdit1.Properties.DropDownRows = 4
        Me.ComboBoxEdit1.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.ComboBoxEdit1.Size = New System.Drawing.Size(164, 20)
        Me.ComboBoxEdit1.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(41, 74)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(67, 14)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "文件格式："
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(16, 13)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(91, 14)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "默认导出选项："
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(5, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(735, 2)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Label3"
        '
        'Modify
        '
        Me.Modify.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Modify.Location = New System.Drawing.Point(461, 7)
        Me.Modify.Name = "Modify"
        Me.Modify.Size = New System.Drawing.Size(65, 23)
        Me.Modify.TabIndex = 7
        Me.Modify.Text = "批量修改"
        '
        'Search
        '
        Me.Search.EditValue = ""
        Me.Search.Location = New System.Drawing.Point(46, 9)
        Me.Search.Name = "Search"
        Me.Search.Properties.NullValuePrompt = "输入类型中关键字"
        Me.Search.Properties.NullValuePromptShowForEmptyValue = True
        Me.Search.Size = New System.Drawing.Size(115, 20)
        Me.Search.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 12)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "搜索："
        '
        'CloseBtn
        '
        Me.CloseBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseBtn.Location = New System.Drawing.Point(674, 7)
        Me.CloseBtn.Name = "CloseBtn"
        Me.CloseBtn.Size = New System.Drawing.Size(65, 23)
        Me.CloseBtn.TabIndex = 4
        Me.CloseBtn.Text = "取消 "
        '
        'OkButton
        '
        Me.OkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkButton.Location = New System.Drawing.Point(603, 7)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(65, 23)
        Me.OkButton.TabIndex = 3
        Me.OkButton.Text = "确定"
        '
        'Recover
        '
        Me.Recover.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Recover.Location = New System.Drawing.Point(532, 7)
        Me.Recover.Name = "Recover"
        Me.Recover.Size = New System.Drawing.Size(65, 23)
        Me.Recover.TabIndex = 2
        Me.Recover.Text = "恢复默认"
        '
        'ModifyExportSet
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(937, 652)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.MinimumSize = New System.Drawing.Size(953, 691)
        Me.Name = "ModifyExportSet"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "修改导出设置"
        SplitContainer2.Panel1.ResumeLayout(False)
        SplitContainer2.Panel2.ResumeLayout(False)
        CType(SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        SplitContainer2.ResumeLayout(False)
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        Me.SplitContainer4.Panel1.ResumeLayout(False)
        Me.SplitContainer4.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer4.ResumeLayout(False)
        CType(Me.TreeList1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemColorPickEdit4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        Me.SplitContainer3.Panel2.PerformLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        CType(Me.Setting, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Setting.ResumeLayout(False)
        Me.建筑.ResumeLayout(False)
        CType(Me.ArcControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemColorPickEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MajorCom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckedComboBoxEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.结构.ResumeLayout(False)
        CType(Me.StructControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.注释.ResumeLayout(False)
        CType(Me.AnnotationCon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AnCombo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemColorPickEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.按关键字设置图层.ResumeLayout(False)
        Me.SplitContainer6.Panel1.ResumeLayout(False)
        Me.SplitContainer6.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer6.ResumeLayout(False)
        Me.SplitContainer8.Panel1.ResumeLayout(False)
        Me.SplitContainer8.Panel2.ResumeLayout(False)
        Me.SplitContainer8.Panel2.PerformLayout()
        CType(Me.SplitContainer8, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer8.ResumeLayout(False)
        CType(Me.Definition, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Custom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RulesComb, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemColorPickEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.常规.ResumeLayout(False)
        Me.SplitContainer5.Panel1.ResumeLayout(False)
        Me.SplitContainer5.Panel1.PerformLayout()
        Me.SplitContainer5.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer5.ResumeLayout(False)
        CType(Me.PrefixControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemColorPickEdit5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer7.Panel1.ResumeLayout(False)
        Me.SplitContainer7.Panel1.PerformLayout()
        Me.SplitContainer7.Panel2.ResumeLayout(False)
        Me.SplitContainer7.Panel2.PerformLayout()
        CType(Me.SplitContainer7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer7.ResumeLayout(False)
        CType(Me.ComboBoxEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Search.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
