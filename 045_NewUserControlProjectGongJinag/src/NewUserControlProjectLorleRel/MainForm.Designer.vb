Namespace NewUserControlProjectLorleRel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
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
        Dim GridLevelNode1 As DevExpress.XtraGrid.GridLevelNode = New DevExpress.XtraGrid.GridLevelNode()
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("明挖土石方")
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("基坑回填")
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("土石方", New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode2})
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("导墙")
        Dim TreeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("地下连续墙")
        Dim TreeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("内衬墙")
        Dim TreeNode7 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("地下连续墙", New System.Windows.Forms.TreeNode() {TreeNode4, TreeNode5, TreeNode6})
        Dim TreeNode8 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("围护桩")
        Dim TreeNode9 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("旋喷桩")
        Dim TreeNode10 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("钻孔灌注咬合桩")
        Dim TreeNode11 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("钻孔桩")
        Dim TreeNode12 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("钻孔灌注桩", New System.Windows.Forms.TreeNode() {TreeNode8, TreeNode9, TreeNode10, TreeNode11})
        Dim TreeNode13 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("挡土墙")
        Dim TreeNode14 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("冠梁")
        Dim TreeNode15 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("抗浮压梁")
        Dim TreeNode16 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("挡墙及冠梁", New System.Windows.Forms.TreeNode() {TreeNode13, TreeNode14, TreeNode15})
        Dim TreeNode17 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("钢筋混凝土板撑")
        Dim TreeNode18 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("连系梁")
        Dim TreeNode19 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("环框梁")
        Dim TreeNode20 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("支撑钢筋混凝土腰梁")
        Dim TreeNode21 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("钢筋混凝土支撑")
        Dim TreeNode22 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("混凝土支撑", New System.Windows.Forms.TreeNode() {TreeNode17, TreeNode18, TreeNode19, TreeNode20, TreeNode21})
        Dim TreeNode23 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("临时立柱桩")
        Dim TreeNode24 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("钢连系梁")
        Dim TreeNode25 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("格构柱钢结构")
        Dim TreeNode26 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("临时立柱")
        Dim TreeNode27 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("临时立柱桩(围护桩)", New System.Windows.Forms.TreeNode() {TreeNode23, TreeNode24, TreeNode25, TreeNode26})
        Dim TreeNode28 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("钢管斜倒撑")
        Dim TreeNode29 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("钢管斜抛撑")
        Dim TreeNode30 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("钢管直撑")
        Dim TreeNode31 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("钢围檩")
        Dim TreeNode32 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("钢支撑", New System.Windows.Forms.TreeNode() {TreeNode28, TreeNode29, TreeNode30, TreeNode31})
        Dim TreeNode33 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("垫层及保护层混凝土")
        Dim TreeNode34 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("垫层及保护层", New System.Windows.Forms.TreeNode() {TreeNode33})
        Dim TreeNode35 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("砂浆锚管")
        Dim TreeNode36 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("预应力锚索")
        Dim TreeNode37 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("钢腰梁")
        Dim TreeNode38 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("喷锚支护", New System.Windows.Forms.TreeNode() {TreeNode35, TreeNode36, TreeNode37})
        Dim TreeNode39 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("围护结构", New System.Windows.Forms.TreeNode() {TreeNode3, TreeNode7, TreeNode12, TreeNode16, TreeNode22, TreeNode27, TreeNode32, TreeNode34, TreeNode38})
        Dim TreeNode40 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("侧墙")
        Dim TreeNode41 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("风井墙")
        Dim TreeNode42 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("中隔墙")
        Dim TreeNode43 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("隔墙")
        Dim TreeNode44 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("砌筑墙")
        Dim TreeNode45 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("墙", New System.Windows.Forms.TreeNode() {TreeNode40, TreeNode41, TreeNode42, TreeNode43, TreeNode44})
        Dim TreeNode46 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("顶纵梁")
        Dim TreeNode47 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("底纵梁")
        Dim TreeNode48 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("圈梁")
        Dim TreeNode49 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("暗梁")
        Dim TreeNode50 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("加强圈梁")
        Dim TreeNode51 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("框架梁")
        Dim TreeNode52 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("盾构梁")
        Dim TreeNode53 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("后浇环梁")
        Dim TreeNode54 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("中纵梁")
        Dim TreeNode55 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("顶暗梁")
        Dim TreeNode56 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("锁口梁")
        Dim TreeNode57 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("梁", New System.Windows.Forms.TreeNode() {TreeNode46, TreeNode47, TreeNode48, TreeNode49, TreeNode50, TreeNode51, TreeNode52, TreeNode53, TreeNode54, TreeNode55, TreeNode56})
        Dim TreeNode58 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("中板")
        Dim TreeNode59 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("夹层板")
        Dim TreeNode60 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("底板")
        Dim TreeNode61 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("风井板")
        Dim TreeNode62 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("站台板")
        Dim TreeNode63 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("顶板")
        Dim TreeNode64 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("板", New System.Windows.Forms.TreeNode() {TreeNode58, TreeNode59, TreeNode60, TreeNode61, TreeNode62, TreeNode63})
        Dim TreeNode65 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("混凝土柱")
        Dim TreeNode66 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("构造柱")
        Dim TreeNode67 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("暗柱")
        Dim TreeNode68 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("扶壁柱")
        Dim TreeNode69 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("框柱")
        Dim TreeNode70 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("楼梯柱")
        Dim TreeNode71 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("柱", New System.Windows.Forms.TreeNode() {TreeNode65, TreeNode66, TreeNode67, TreeNode68, TreeNode69, TreeNode70})
        Dim TreeNode72 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("楼梯")
        Dim TreeNode73 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("底板轨底回填混凝土")
        Dim TreeNode74 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("顶板加腋")
        Dim TreeNode75 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("中板加腋")
        Dim TreeNode76 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("底板加腋")
        Dim TreeNode77 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("非标准构件", New System.Windows.Forms.TreeNode() {TreeNode72, TreeNode73, TreeNode74, TreeNode75, TreeNode76})
        Dim TreeNode78 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("集水井")
        Dim TreeNode79 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("电缆槽")
        Dim TreeNode80 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("截水沟")
        Dim TreeNode81 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("降水井")
        Dim TreeNode82 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("排水沟")
        Dim TreeNode83 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("标准化构件", New System.Windows.Forms.TreeNode() {TreeNode78, TreeNode79, TreeNode80, TreeNode81, TreeNode82})
        Dim TreeNode84 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("抗拔桩")
        Dim TreeNode85 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("抗拔桩", New System.Windows.Forms.TreeNode() {TreeNode84})
        Dim TreeNode86 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("拱形明洞")
        Dim TreeNode87 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("拱形明洞", New System.Windows.Forms.TreeNode() {TreeNode86})
        Dim TreeNode88 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("主体结构", New System.Windows.Forms.TreeNode() {TreeNode45, TreeNode57, TreeNode64, TreeNode71, TreeNode77, TreeNode83, TreeNode85, TreeNode87})
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.GC1 = New DevExpress.XtraGrid.GridControl()
        Me.AllView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.LX = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ElemID = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ElemName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ElemType = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemComboBox1 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.ElemTypeName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.MS = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.YFL = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CZ = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemComboBox2 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.DocName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button_ClearAll = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtKeyword = New System.Windows.Forms.TextBox()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Button13 = New System.Windows.Forms.Button()
        CType(Me.GC1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AllView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GC1
        '
        Me.GC1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GC1.EmbeddedNavigator.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        GridLevelNode1.RelationName = "Level1"
        Me.GC1.LevelTree.Nodes.AddRange(New DevExpress.XtraGrid.GridLevelNode() {GridLevelNode1})
        Me.GC1.Location = New System.Drawing.Point(0, 0)
        Me.GC1.LookAndFeel.UseDefaultLookAndFeel = False
        Me.GC1.MainView = Me.AllView
        Me.GC1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GC1.Name = "GC1"
        Me.GC1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemComboBox1, Me.RepositoryItemComboBox2})
        Me.GC1.Size = New System.Drawing.Size(738, 432)
        Me.GC1.TabIndex = 11
        Me.GC1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.AllView})
        '
        'AllView
        '
        Me.AllView.Appearance.HeaderPanel.Options.UseTextOptions = True
        Me.AllView.Appearance.HeaderPanel.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.AllView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.LX, Me.ElemID, Me.ElemName, Me.ElemType, Me.ElemTypeName, Me.MS, Me.YFL, Me.CZ, Me.DocName})
        Me.AllView.GridControl = Me.GC1
        Me.AllView.GroupCount = 1
        Me.AllView.GroupSummary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.None, "梁", Nothing, ""), New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.None, "柱", Nothing, "")})
        Me.AllView.LevelIndent = 0
        Me.AllView.Name = "AllView"
        Me.AllView.OptionsBehavior.AutoExpandAllGroups = True
        Me.AllView.OptionsCustomization.AllowColumnMoving = False
        Me.AllView.OptionsCustomization.AllowFilter = False
        Me.AllView.OptionsMenu.EnableColumnMenu = False
        Me.AllView.OptionsSelection.MultiSelect = True
        Me.AllView.OptionsView.ShowGroupPanel = False
        Me.AllView.OptionsView.ShowIndicator = False
        Me.AllView.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.LX, DevExpress.Data.ColumnSortOrder.Ascending)})
        '
        'LX
        '
        Me.LX.AppearanceHeader.BackColor = System.Drawing.Color.Gainsboro
        Me.LX.AppearanceHeader.BackColor2 = System.Drawing.Color.Gainsboro
        Me.LX.AppearanceHeader.Options.UseBackColor = True
        Me.LX.Caption = "构件类型"
        Me.LX.FieldName = "LX"
        Me.LX.Name = "LX"
        Me.LX.OptionsColumn.AllowEdit = False
        Me.LX.OptionsColumn.ReadOnly = True
        Me.LX.UnboundType = DevExpress.Data.UnboundColumnType.[Object]
        Me.LX.Visible = True
        Me.LX.VisibleIndex = 6
        '
        'ElemID
        '
        Me.ElemID.Caption = "ID"
        Me.ElemID.FieldName = "ElemID"
        Me.ElemID.Name = "ElemID"
        Me.ElemID.OptionsColumn.AllowEdit = False
        Me.ElemID.OptionsColumn.AllowMove = False
        Me.ElemID.OptionsColumn.ReadOnly = True
        Me.ElemID.OptionsEditForm.Visible = DevExpress.Utils.DefaultBoolean.[False]
        Me.ElemID.UnboundType = DevExpress.Data.UnboundColumnType.[Object]
        '
        'ElemName
        '
        Me.ElemName.Caption = "名称(双击可定位)"
        Me.ElemName.FieldName = "ElemName"
        Me.ElemName.Name = "ElemName"
        Me.ElemName.OptionsColumn.AllowEdit = False
        Me.ElemName.OptionsColumn.AllowMove = False
        Me.ElemName.OptionsColumn.ReadOnly = True
        Me.ElemName.UnboundType = DevExpress.Data.UnboundColumnType.[Object]
        Me.ElemName.Visible = True
        Me.ElemName.VisibleIndex = 1
        '
        'ElemType
        '
        Me.ElemType.Caption = "算量类型"
        Me.ElemType.ColumnEdit = Me.RepositoryItemComboBox1
        Me.ElemType.FieldName = "ElemType"
        Me.ElemType.Name = "ElemType"
        Me.ElemType.OptionsColumn.AllowMove = False
        Me.ElemType.UnboundType = DevExpress.Data.UnboundColumnType.[Object]
        Me.ElemType.Visible = True
        Me.ElemType.VisibleIndex = 2
        '
        'RepositoryItemComboBox1
        '
        Me.RepositoryItemComboBox1.AutoHeight = False
        Me.RepositoryItemComboBox1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox1.Name = "RepositoryItemComboBox1"
        Me.RepositoryItemComboBox1.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        '
        'ElemTypeName
        '
        Me.ElemTypeName.Caption = "族类型-族名称"
        Me.ElemTypeName.FieldName = "ElemTypeName"
        Me.ElemTypeName.Name = "ElemTypeName"
        Me.ElemTypeName.OptionsColumn.AllowEdit = False
        Me.ElemTypeName.OptionsColumn.AllowMove = False
        Me.ElemTypeName.OptionsColumn.ReadOnly = True
        Me.ElemTypeName.UnboundType = DevExpress.Data.UnboundColumnType.[Object]
        Me.ElemTypeName.Visible = True
        Me.ElemTypeName.VisibleIndex = 3
        '
        'MS
        '
        Me.MS.Caption = "描述"
        Me.MS.FieldName = "MS"
        Me.MS.Name = "MS"
        Me.MS.OptionsColumn.AllowEdit = False
        Me.MS.OptionsColumn.AllowMove = False
        Me.MS.OptionsColumn.ReadOnly = True
        Me.MS.UnboundType = DevExpress.Data.UnboundColumnType.[Object]
        Me.MS.Visible = True
        Me.MS.VisibleIndex = 4
        '
        'YFL
        '
        Me.YFL.Caption = "已分类类型"
        Me.YFL.FieldName = "YFL"
        Me.YFL.Name = "YFL"
        Me.YFL.OptionsColumn.AllowEdit = False
        Me.YFL.OptionsColumn.AllowMove = False
        Me.YFL.OptionsColumn.ReadOnly = True
        Me.YFL.UnboundType = DevExpress.Data.UnboundColumnType.[Object]
        Me.YFL.Visible = True
        Me.YFL.VisibleIndex = 5
        '
        'CZ
        '
        Me.CZ.Caption = "墙体材质"
        Me.CZ.ColumnEdit = Me.RepositoryItemComboBox2
        Me.CZ.FieldName = "CZ"
        Me.CZ.Name = "CZ"
        Me.CZ.OptionsColumn.AllowMove = False
        Me.CZ.UnboundType = DevExpress.Data.UnboundColumnType.[Object]
        Me.CZ.Visible = True
        Me.CZ.VisibleIndex = 6
        '
        'RepositoryItemComboBox2
        '
        Me.RepositoryItemComboBox2.AutoHeight = False
        Me.RepositoryItemComboBox2.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox2.Name = "RepositoryItemComboBox2"
        Me.RepositoryItemComboBox2.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        '
        'DocName
        '
        Me.DocName.Caption = "项目名称"
        Me.DocName.FieldName = "DocName"
        Me.DocName.Name = "DocName"
        Me.DocName.OptionsColumn.AllowEdit = False
        Me.DocName.OptionsColumn.AllowMove = False
        Me.DocName.OptionsColumn.ReadOnly = True
        Me.DocName.UnboundType = DevExpress.Data.UnboundColumnType.[Object]
        Me.DocName.Visible = True
        Me.DocName.VisibleIndex = 0
        '
        'Button3
        '
        Me.Button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button3.Location = New System.Drawing.Point(680, 497)
        Me.Button3.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(74, 23)
        Me.Button3.TabIndex = 4
        Me.Button3.Text = "确定"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button4.Location = New System.Drawing.Point(761, 497)
        Me.Button4.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(74, 23)
        Me.Button4.TabIndex = 5
        Me.Button4.Text = "取消"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(225, 3)
        Me.RadioButton1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(83, 16)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.Text = "已分类构件"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(314, 3)
        Me.RadioButton2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(83, 16)
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.Text = "未分类构件"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(496, 0)
        Me.Button1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(74, 23)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "类型修改"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.Location = New System.Drawing.Point(658, 0)
        Me.Button2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(74, 23)
        Me.Button2.TabIndex = 3
        Me.Button2.Text = "分类规则"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button_ClearAll
        '
        Me.Button_ClearAll.Location = New System.Drawing.Point(278, 493)
        Me.Button_ClearAll.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button_ClearAll.Name = "Button_ClearAll"
        Me.Button_ClearAll.Size = New System.Drawing.Size(74, 23)
        Me.Button_ClearAll.TabIndex = 4
        Me.Button_ClearAll.Text = "清楚数据"
        Me.Button_ClearAll.UseVisualStyleBackColor = True
        Me.Button_ClearAll.Visible = False
        '
        'Button7
        '
        Me.Button7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button7.Location = New System.Drawing.Point(578, 0)
        Me.Button7.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(74, 23)
        Me.Button7.TabIndex = 5
        Me.Button7.Text = "分类检查"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.SplitContainer1)
        Me.GroupBox2.Location = New System.Drawing.Point(174, 7)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox2.Size = New System.Drawing.Size(742, 481)
        Me.GroupBox2.TabIndex = 8
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "分类情况"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(2, 17)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button14)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button10)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button11)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button9)
        Me.SplitContainer1.Panel1.Controls.Add(Me.RadioButton1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button7)
        Me.SplitContainer1.Panel1.Controls.Add(Me.RadioButton2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.GC1)
        Me.SplitContainer1.Size = New System.Drawing.Size(738, 461)
        Me.SplitContainer1.SplitterDistance = 25
        Me.SplitContainer1.TabIndex = 6
        '
        'Button14
        '
        Me.Button14.Location = New System.Drawing.Point(117, 0)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(53, 23)
        Me.Button14.TabIndex = 13
        Me.Button14.Text = "技巧"
        Me.Button14.UseVisualStyleBackColor = True
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(2, 0)
        Me.Button10.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(53, 23)
        Me.Button10.TabIndex = 11
        Me.Button10.Text = "展开"
        Me.Button10.UseVisualStyleBackColor = True
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(59, 0)
        Me.Button11.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(53, 23)
        Me.Button11.TabIndex = 12
        Me.Button11.Text = "收缩"
        Me.Button11.UseVisualStyleBackColor = True
        '
        'Button9
        '
        Me.Button9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button9.Location = New System.Drawing.Point(416, 0)
        Me.Button9.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(74, 23)
        Me.Button9.TabIndex = 10
        Me.Button9.Text = "墙体材质"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button8.Location = New System.Drawing.Point(842, 497)
        Me.Button8.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(74, 23)
        Me.Button8.TabIndex = 9
        Me.Button8.Text = "应用"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.TreeView1)
        Me.GroupBox1.Controls.Add(Me.Button5)
        Me.GroupBox1.Controls.Add(Me.Button6)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 5)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(158, 509)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "构件列表"
        '
        'TreeView1
        '
        Me.TreeView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TreeView1.BackColor = System.Drawing.SystemColors.HighlightText
        Me.TreeView1.Location = New System.Drawing.Point(2, 17)
        Me.TreeView1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TreeView1.Name = "TreeView1"
        TreeNode1.Name = "节点11"
        TreeNode1.Text = "明挖土石方"
        TreeNode2.Name = "节点12"
        TreeNode2.Text = "基坑回填"
        TreeNode3.Name = "节点2"
        TreeNode3.Text = "土石方"
        TreeNode4.Name = "节点13"
        TreeNode4.Text = "导墙"
        TreeNode5.Name = "节点14"
        TreeNode5.Text = "地下连续墙"
        TreeNode6.Name = "节点15"
        TreeNode6.Text = "内衬墙"
        TreeNode7.Name = "节点3"
        TreeNode7.Text = "地下连续墙"
        TreeNode8.Name = "节点16"
        TreeNode8.Text = "围护桩"
        TreeNode9.Name = "节点17"
        TreeNode9.Text = "旋喷桩"
        TreeNode10.Name = "节点18"
        TreeNode10.Text = "钻孔灌注咬合桩"
        TreeNode11.Name = "节点19"
        TreeNode11.Text = "钻孔桩"
        TreeNode12.Name = "节点4"
        TreeNode12.Text = "钻孔灌注桩"
        TreeNode13.Name = "节点20"
        TreeNode13.Text = "挡土墙"
        TreeNode14.Name = "节点21"
        TreeNode14.Text = "冠梁"
        TreeNode15.Name = "节点22"
        TreeNode15.Text = "抗浮压梁"
        TreeNode16.Name = "节点5"
        TreeNode16.Text = "挡墙及冠梁"
        TreeNode17.Name = "节点23"
        TreeNode17.Text = "钢筋混凝土板撑"
        TreeNode18.Name = "节点24"
        TreeNode18.Text = "连系梁"
        TreeNode19.Name = "节点25"
        TreeNode19.Text = "环框梁"
        TreeNode20.Name = "节点26"
        TreeNode20.Text = "支撑钢筋混凝土腰梁"
        TreeNode21.Name = "节点27"
        TreeNode21.Text = "钢筋混凝土支撑"
        TreeNode22.Name = "节点6"
        TreeNode22.Text = "混凝土支撑"
        TreeNode23.Name = "节点28"
        TreeNode23.Text = "临时立柱桩"
        TreeNode24.Name = "节点29"
        TreeNode24.Text = "钢连系梁"
        TreeNode25.Name = "节点30"
        TreeNode25.Text = "格构柱钢结构"
        TreeNode26.Name = "节点31"
        TreeNode26.Text = "临时立柱"
        TreeNode27.Name = "节点7"
        TreeNode27.Text = "临时立柱桩(围护桩)"
        TreeNode28.Name = "节点32"
        TreeNode28.Text = "钢管斜倒撑"
        TreeNode29.Name = "节点33"
        TreeNode29.Text = "钢管斜抛撑"
        TreeNode30.Name = "节点34"
        TreeNode30.Text = "钢管直撑"
        TreeNode31.Name = "节点35"
        TreeNode31.Text = "钢围檩"
        TreeNode32.Name = "节点8"
        TreeNode32.Text = "钢支撑"
        TreeNode33.Name = "节点36"
        TreeNode33.Text = "垫层及保护层混凝土"
        TreeNode34.Name = "节点9"
        TreeNode34.Text = "垫层及保护层"
        TreeNode35.Name = "节点37"
        TreeNode35.Text = "砂浆锚管"
        TreeNode36.Name = "节点38"
        TreeNode36.Text = "预应力锚索"
        TreeNode37.Name = "节点39"
        TreeNode37.Text = "钢腰梁"
        TreeNode38.Name = "节点10"
        TreeNode38.Text = "喷锚支护"
        TreeNode39.Name = "节点0"
        TreeNode39.Text = "围护结构"
        TreeNode40.Name = "节点48"
        TreeNode40.Text = "侧墙"
        TreeNode41.Name = "节点49"
        TreeNode41.Text = "风井墙"
        TreeNode42.Name = "节点50"
        TreeNode42.Text = "中隔墙"
        TreeNode43.Name = "节点51"
        TreeNode43.Text = "隔墙"
        TreeNode44.Name = "节点52"
        TreeNode44.Text = "砌筑墙"
        TreeNode45.Name = "节点40"
        TreeNode45.Text = "墙"
        TreeNode46.Name = "节点53"
        TreeNode46.Text = "顶纵梁"
        TreeNode47.Name = "节点54"
        TreeNode47.Text = "底纵梁"
        TreeNode48.Name = "节点55"
        TreeNode48.Text = "圈梁"
        TreeNode49.Name = "节点56"
        TreeNode49.Text = "暗梁"
        TreeNode50.Name = "节点57"
        TreeNode50.Text = "加强圈梁"
        TreeNode51.Name = "节点58"
        TreeNode51.Text = "框架梁"
        TreeNode52.Name = "节点59"
        TreeNode52.Text = "盾构梁"
        TreeNode53.Name = "节点60"
        TreeNode53.Text = "后浇环梁"
        TreeNode54.Name = "节点61"
        TreeNode54.Text = "中纵梁"
        TreeNode55.Name = "节点62"
        TreeNode55.Text = "顶暗梁"
        TreeNode56.Name = "节点63"
        TreeNode56.Text = "锁口梁"
        TreeNode57.Name = "节点41"
        TreeNode57.Text = "梁"
        TreeNode58.Name = "节点64"
        TreeNode58.Text = "中板"
        TreeNode59.Name = "节点65"
        TreeNode59.Text = "夹层板"
        TreeNode60.Name = "节点66"
        TreeNode60.Text = "底板"
        TreeNode61.Name = "节点67"
        TreeNode61.Text = "风井板"
        TreeNode62.Name = "节点68"
        TreeNode62.Text = "站台板"
        TreeNode63.Name = "节点69"
        TreeNode63.Text = "顶板"
        TreeNode64.Name = "节点42"
        TreeNode64.Text = "板"
        TreeNode65.Name = "节点70"
        TreeNode65.Text = "混凝土柱"
        TreeNode66.Name = "节点71"
        TreeNode66.Text = "构造柱"
        TreeNode67.Name = "节点72"
        TreeNode67.Text = "暗柱"
        TreeNode68.Name = "节点73"
        TreeNode68.Text = "扶壁柱"
        TreeNode69.Name = "节点74"
        TreeNode69.Text = "框柱"
        TreeNode70.Name = "节点75"
        TreeNode70.Text = "楼梯柱"
        TreeNode71.Name = "节点43"
        TreeNode71.Text = "柱"
        TreeNode72.Name = "节点76"
        TreeNode72.Text = "楼梯"
        TreeNode73.Name = "节点77"
        TreeNode73.Text = "底板轨底回填混凝土"
        TreeNode74.Name = "节点78"
        TreeNode74.Text = "顶板加腋"
        TreeNode75.Name = "节点79"
        TreeNode75.Text = "中板加腋"
        TreeNode76.Name = "节点80"
        TreeNode76.Text = "底板加腋"
        TreeNode77.Name = "节点44"
        TreeNode77.Text = "非标准构件"
        TreeNode78.Name = "节点81"
        TreeNode78.Text = "集水井"
        TreeNode79.Name = "节点82"
        TreeNode79.Text = "电缆槽"
        TreeNode80.Name = "节点83"
        TreeNode80.Text = "截水沟"
        TreeNode81.Name = "节点84"
        TreeNode81.Text = "降水井"
        TreeNode82.Name = "节点85"
        TreeNode82.Text = "排水沟"
        TreeNode83.Name = "节点45"
        TreeNode83.Text = "标准化构件"
        TreeNode84.Name = "节点86"
        TreeNode84.Text = "抗拔桩"
        TreeNode85.Name = "节点46"
        TreeNode85.Text = "抗拔桩"
        TreeNode86.Name = "节点87"
        TreeNode86.Text = "拱形明洞"
        TreeNode87.Name = "节点47"
        TreeNode87.Text = "拱形明洞"
        TreeNode88.Name = "节点1"
        TreeNode88.Text = "主体结构"
        Me.TreeView1.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode39, TreeNode88})
        Me.TreeView1.Size = New System.Drawing.Size(150, 463)
        Me.TreeView1.TabIndex = 0
        '
        'Button5
        '
        Me.Button5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button5.Location = New System.Drawing.Point(10, 481)
        Me.Button5.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(50, 23)
        Me.Button5.TabIndex = 6
        Me.Button5.Text = "展开"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button6.Location = New System.Drawing.Point(97, 481)
        Me.Button6.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(50, 23)
        Me.Button6.TabIndex = 7
        Me.Button6.Text = "收缩"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(176, 498)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(191, 12)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "提示：按住Ctrl或shift键支持多选"
        '
        'txtKeyword
        '
        Me.txtKeyword.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtKeyword.Location = New System.Drawing.Point(424, 495)
        Me.txtKeyword.Name = "txtKeyword"
        Me.txtKeyword.Size = New System.Drawing.Size(129, 21)
        Me.txtKeyword.TabIndex = 12
        '
        'Button12
        '
        Me.Button12.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button12.Location = New System.Drawing.Point(559, 495)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(46, 21)
        Me.Button12.TabIndex = 13
        Me.Button12.Text = "搜索"
        Me.Button12.UseVisualStyleBackColor = True
        '
        'Button13
        '
        Me.Button13.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button13.Location = New System.Drawing.Point(611, 495)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(46, 21)
        Me.Button13.TabIndex = 14
        Me.Button13.Text = "还原"
        Me.Button13.UseVisualStyleBackColor = True
        '
        'MainForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(921, 528)
        Me.Controls.Add(Me.Button13)
        Me.Controls.Add(Me.Button12)
        Me.Controls.Add(Me.txtKeyword)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Button_ClearAll)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Name = "MainForm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "构件分类"
        CType(Me.GC1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AllView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Public WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button_ClearAll As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents GC1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents AllView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents ElemID As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ElemName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ElemType As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ElemTypeName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents YFL As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CZ As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents MS As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemComboBox1 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents RepositoryItemComboBox2 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents LX As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtKeyword As System.Windows.Forms.TextBox
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents DocName As DevExpress.XtraGrid.Columns.GridColumn
End Class
End Namespace
