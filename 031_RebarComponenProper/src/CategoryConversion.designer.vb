<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CategoryConversion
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
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.ComboBoxFloor = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer()
        Me.TreeViewClassName = New System.Windows.Forms.TreeView()
        Me.shrinkTreeBtn = New System.Windows.Forms.Button()
        Me.UnfoldTreeBtn = New System.Windows.Forms.Button()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.SplitContainer5 = New System.Windows.Forms.SplitContainer()
        Me.ClassifyRulesBtn = New System.Windows.Forms.Button()
        Me.FloorCopyBtn = New System.Windows.Forms.Button()
        Me.CategoryModifyBtn = New System.Windows.Forms.Button()
        Me.shrinkTableBtn = New System.Windows.Forms.Button()
        Me.UnfoldTableBtn = New System.Windows.Forms.Button()
        Me.TypeConverControl = New DevExpress.XtraGrid.GridControl()
        Me.AllView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.ColulnLX = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ColumnElemID = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ColumnElemName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ColumnClassName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ColumnGSLB = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemComboBox1 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.GridColumnNowGslb = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnPid = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemComboBox2 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.CancleBtn = New System.Windows.Forms.Button()
        Me.ApplyBtn = New System.Windows.Forms.Button()
        Me.OkBtn = New System.Windows.Forms.Button()
        Me.RevertBtn = New System.Windows.Forms.Button()
        Me.SearchBtn = New System.Windows.Forms.Button()
        Me.TextBoxForKeyWord = New System.Windows.Forms.TextBox()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer4.Panel1.SuspendLayout()
        Me.SplitContainer4.Panel2.SuspendLayout()
        Me.SplitContainer4.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.SplitContainer5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer5.Panel1.SuspendLayout()
        Me.SplitContainer5.Panel2.SuspendLayout()
        Me.SplitContainer5.SuspendLayout()
        CType(Me.TypeConverControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AllView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox1)
        Me.SplitContainer1.Panel1.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(835, 492)
        Me.SplitContainer1.SplitterDistance = 213
        Me.SplitContainer1.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.SplitContainer3)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(213, 487)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "楼层"
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer3.Location = New System.Drawing.Point(3, 17)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.ComboBoxFloor)
        Me.SplitContainer3.Panel1.Controls.Add(Me.Label1)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.SplitContainer4)
        Me.SplitContainer3.Size = New System.Drawing.Size(207, 467)
        Me.SplitContainer3.SplitterDistance = 35
        Me.SplitContainer3.TabIndex = 0
        '
        'ComboBoxFloor
        '
        Me.ComboBoxFloor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxFloor.FormattingEnabled = True
        Me.ComboBoxFloor.Location = New System.Drawing.Point(63, 8)
        Me.ComboBoxFloor.Name = "ComboBoxFloor"
        Me.ComboBoxFloor.Size = New System.Drawing.Size(136, 20)
        Me.ComboBoxFloor.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "选择楼层："
        '
        'SplitContainer4
        '
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer4.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer4.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer4.Name = "SplitContainer4"
        Me.SplitContainer4.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer4.Panel1
        '
        Me.SplitContainer4.Panel1.Controls.Add(Me.TreeViewClassName)
        '
        'SplitContainer4.Panel2
        '
        Me.SplitContainer4.Panel2.Controls.Add(Me.shrinkTreeBtn)
        Me.SplitContainer4.Panel2.Controls.Add(Me.UnfoldTreeBtn)
        Me.SplitContainer4.Size = New System.Drawing.Size(207, 428)
        Me.SplitContainer4.SplitterDistance = 386
        Me.SplitContainer4.TabIndex = 0
        '
        'TreeViewClassName
        '
        Me.TreeViewClassName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewClassName.Location = New System.Drawing.Point(0, 0)
        Me.TreeViewClassName.Name = "TreeViewClassName"
        Me.TreeViewClassName.Size = New System.Drawing.Size(207, 386)
        Me.TreeViewClassName.TabIndex = 0
        '
        'shrinkTreeBtn
        '
        Me.shrinkTreeBtn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.shrinkTreeBtn.Location = New System.Drawing.Point(112, 7)
        Me.shrinkTreeBtn.Name = "shrinkTreeBtn"
        Me.shrinkTreeBtn.Size = New System.Drawing.Size(84, 23)
        Me.shrinkTreeBtn.TabIndex = 1
        Me.shrinkTreeBtn.Text = "收缩"
        Me.shrinkTreeBtn.UseVisualStyleBackColor = True
        '
        'UnfoldTreeBtn
        '
        Me.UnfoldTreeBtn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UnfoldTreeBtn.Location = New System.Drawing.Point(11, 7)
        Me.UnfoldTreeBtn.Name = "UnfoldTreeBtn"
        Me.UnfoldTreeBtn.Size = New System.Drawing.Size(84, 23)
        Me.UnfoldTreeBtn.TabIndex = 1
        Me.UnfoldTreeBtn.Text = "展开"
        Me.UnfoldTreeBtn.UseVisualStyleBackColor = True
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.GroupBox2)
        Me.SplitContainer2.Panel1.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.CancleBtn)
        Me.SplitContainer2.Panel2.Controls.Add(Me.ApplyBtn)
        Me.SplitContainer2.Panel2.Controls.Add(Me.OkBtn)
        Me.SplitContainer2.Panel2.Controls.Add(Me.RevertBtn)
        Me.SplitContainer2.Panel2.Controls.Add(Me.SearchBtn)
        Me.SplitContainer2.Panel2.Controls.Add(Me.TextBoxForKeyWord)
        Me.SplitContainer2.Size = New System.Drawing.Size(618, 492)
        Me.SplitContainer2.SplitterDistance = 448
        Me.SplitContainer2.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.SplitContainer5)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(0, 5)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(618, 443)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "构件类型"
        '
        'SplitContainer5
        '
        Me.SplitContainer5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer5.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer5.Location = New System.Drawing.Point(3, 17)
        Me.SplitContainer5.Name = "SplitContainer5"
        Me.SplitContainer5.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer5.Panel1
        '
        Me.SplitContainer5.Panel1.Controls.Add(Me.ClassifyRulesBtn)
        Me.SplitContainer5.Panel1.Controls.Add(Me.FloorCopyBtn)
        Me.SplitContainer5.Panel1.Controls.Add(Me.CategoryModifyBtn)
        Me.SplitContainer5.Panel1.Controls.Add(Me.shrinkTableBtn)
        Me.SplitContainer5.Panel1.Controls.Add(Me.UnfoldTableBtn)
        '
        'SplitContainer5.Panel2
        '
        Me.SplitContainer5.Panel2.Controls.Add(Me.TypeConverControl)
        Me.SplitContainer5.Size = New System.Drawing.Size(612, 423)
        Me.SplitContainer5.SplitterDistance = 34
        Me.SplitContainer5.TabIndex = 0
        '
        'ClassifyRulesBtn
        '
        Me.ClassifyRulesBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ClassifyRulesBtn.Location = New System.Drawing.Point(528, 5)
        Me.ClassifyRulesBtn.Name = "ClassifyRulesBtn"
        Me.ClassifyRulesBtn.Size = New System.Drawing.Size(75, 23)
        Me.ClassifyRulesBtn.TabIndex = 4
        Me.ClassifyRulesBtn.Text = "分类规则"
        Me.ClassifyRulesBtn.UseVisualStyleBackColor = True
        '
        'FloorCopyBtn
        '
        Me.FloorCopyBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FloorCopyBtn.Location = New System.Drawing.Point(366, 5)
        Me.FloorCopyBtn.Name = "FloorCopyBtn"
        Me.FloorCopyBtn.Size = New System.Drawing.Size(75, 23)
        Me.FloorCopyBtn.TabIndex = 3
        Me.FloorCopyBtn.Text = "楼层复制"
        Me.FloorCopyBtn.UseVisualStyleBackColor = True
        '
        'CategoryModifyBtn
        '
        Me.CategoryModifyBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CategoryModifyBtn.Location = New System.Drawing.Point(447, 5)
        Me.CategoryModifyBtn.Name = "CategoryModifyBtn"
        Me.CategoryModifyBtn.Size = New System.Drawing.Size(75, 23)
        Me.CategoryModifyBtn.TabIndex = 2
        Me.CategoryModifyBtn.Text = "类型修改"
        Me.CategoryModifyBtn.UseVisualStyleBackColor = True
        '
        'shrinkTableBtn
        '
        Me.shrinkTableBtn.Location = New System.Drawing.Point(80, 5)
        Me.shrinkTableBtn.Name = "shrinkTableBtn"
        Me.shrinkTableBtn.Size = New System.Drawing.Size(60, 23)
        Me.shrinkTableBtn.TabIndex = 1
        Me.shrinkTableBtn.Text = "收缩"
        Me.shrinkTableBtn.UseVisualStyleBackColor = True
        '
        'UnfoldTableBtn
        '
        Me.UnfoldTableBtn.Location = New System.Drawing.Point(14, 5)
        Me.UnfoldTableBtn.Name = "UnfoldTableBtn"
        Me.UnfoldTableBtn.Size = New System.Drawing.Size(60, 23)
        Me.UnfoldTableBtn.TabIndex = 0
        Me.UnfoldTableBtn.Text = "展开"
        Me.UnfoldTableBtn.UseVisualStyleBackColor = True
        '
        'TypeConverControl
        '
        Me.TypeConverControl.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'TypeConverControl.EmbeddedNavigator
        '
        Me.TypeConverControl.EmbeddedNavigator.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        GridLevelNode1.RelationName = "Level1"
        Me.TypeConverControl.LevelTree.Nodes.AddRange(New DevExpress.XtraGrid.GridLevelNode() {GridLevelNode1})
        Me.TypeConverControl.Location = New System.Drawing.Point(0, 0)
        Me.TypeConverControl.LookAndFeel.UseDefaultLookAndFeel = False
        Me.TypeConverControl.MainView = Me.AllView
        Me.TypeConverControl.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TypeConverControl.Name = "TypeConverControl"
        Me.TypeConverControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemComboBox1, Me.RepositoryItemComboBox2})
        Me.TypeConverControl.Size = New System.Drawing.Size(612, 385)
        Me.TypeConverControl.TabIndex = 12
        Me.TypeConverControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.AllView})
        '
        'AllView
        '
        Me.AllView.Appearance.HeaderPanel.Options.UseTextOptions = True
        Me.AllView.Appearance.HeaderPanel.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.AllView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.ColulnLX, Me.ColumnElemID, Me.ColumnElemName, Me.ColumnClassName, Me.ColumnGSLB, Me.GridColumnNowGslb, Me.GridColumnPid, Me.GridColumn1})
        Me.AllView.GridControl = Me.TypeConverControl
        Me.AllView.GroupCount = 1
        Me.AllView.GroupSummary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.None, "ElemName", Nothing, ""), New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.None, "ElemID", Nothing, "")})
        Me.AllView.LevelIndent = 0
        Me.AllView.Name = "AllView"
        Me.AllView.OptionsBehavior.AutoExpandAllGroups = True
        Me.AllView.OptionsCustomization.AllowColumnMoving = False
        Me.AllView.OptionsCustomization.AllowFilter = False
        Me.AllView.OptionsMenu.EnableColumnMenu = False
        Me.AllView.OptionsSelection.MultiSelect = True
        Me.AllView.OptionsView.ShowGroupPanel = False
        Me.AllView.OptionsView.ShowIndicator = False
        Me.AllView.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.ColulnLX, DevExpress.Data.ColumnSortOrder.Ascending)})
        '
        'ColulnLX
        '
        Me.ColulnLX.AppearanceHeader.BackColor = System.Drawing.Color.Gainsboro
        Me.ColulnLX.AppearanceHeader.BackColor2 = System.Drawing.Color.Gainsboro
        Me.ColulnLX.AppearanceHeader.Options.UseBackColor = True
        Me.ColulnLX.Caption = "构件"
        Me.ColulnLX.FieldName = "lx"
        Me.ColulnLX.Name = "ColulnLX"
        Me.ColulnLX.OptionsColumn.AllowEdit = False
        Me.ColulnLX.OptionsColumn.ReadOnly = True
        Me.ColulnLX.UnboundType = DevExpress.Data.UnboundColumnType.[Object]
        Me.ColulnLX.Visible = True
        Me.ColulnLX.VisibleIndex = 6
        '
        'ColumnElemID
        '
        Me.ColumnElemID.Caption = "构件ID"
        Me.ColumnElemID.FieldName = "eleId"
        Me.ColumnElemID.Name = "ColumnElemID"
        Me.ColumnElemID.OptionsColumn.AllowEdit = False
        Me.ColumnElemID.OptionsColumn.AllowMove = False
        Me.ColumnElemID.OptionsColumn.ReadOnly = True
        Me.ColumnElemID.OptionsEditForm.Visible = DevExpress.Utils.DefaultBoolean.[False]
        Me.ColumnElemID.UnboundType = DevExpress.Data.UnboundColumnType.[Object]
        '
        'ColumnElemName
        '
        Me.ColumnElemName.Caption = "构件名称"
        Me.ColumnElemName.FieldName = "name"
        Me.ColumnElemName.Name = "ColumnElemName"
        Me.ColumnElemName.OptionsColumn.AllowEdit = False
        Me.ColumnElemName.OptionsColumn.AllowMove = False
        Me.ColumnElemName.OptionsColumn.ReadOnly = True
        Me.ColumnElemName.UnboundType = DevExpress.Data.UnboundColumnType.[Object]
        Me.ColumnElemName.Visible = True
        Me.ColumnElemName.VisibleIndex = 0
        '
        'ColumnClassName
        '
        Me.ColumnClassName.Caption = "首次类型"
        Me.ColumnClassName.FieldName = "className"
        Me.ColumnClassName.Name = "ColumnClassName"
        Me.ColumnClassName.OptionsColumn.AllowEdit = False
        Me.ColumnClassName.OptionsColumn.AllowMove = False
        Me.ColumnClassName.OptionsColumn.ReadOnly = True
        Me.ColumnClassName.UnboundType = DevExpress.Data.UnboundColumnType.[Object]
        Me.ColumnClassName.Visible = True
        Me.ColumnClassName.VisibleIndex = 1
        '
        'ColumnGSLB
        '
        Me.ColumnGSLB.Caption = "构件类型"
        Me.ColumnGSLB.ColumnEdit = Me.RepositoryItemComboBox1
        Me.ColumnGSLB.FieldName = "gjys"
        Me.ColumnGSLB.Name = "ColumnGSLB"
        Me.ColumnGSLB.OptionsColumn.AllowMove = False
        Me.ColumnGSLB.UnboundType = DevExpress.Data.UnboundColumnType.[Object]
        Me.ColumnGSLB.Visible = True
        Me.ColumnGSLB.VisibleIndex = 2
        '
        'RepositoryItemComboBox1
        '
        Me.RepositoryItemComboBox1.AutoHeight = False
        Me.RepositoryItemComboBox1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox1.Name = "RepositoryItemComboBox1"
        Me.RepositoryItemComboBox1.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        '
        'GridColumnNowGslb
        '
        Me.GridColumnNowGslb.Caption = "现构件类型"
        Me.GridColumnNowGslb.FieldName = "deGjys"
        Me.GridColumnNowGslb.Name = "GridColumnNowGslb"
        Me.GridColumnNowGslb.OptionsColumn.AllowEdit = False
        Me.GridColumnNowGslb.OptionsColumn.AllowMove = False
        Me.GridColumnNowGslb.Visible = True
        Me.GridColumnNowGslb.VisibleIndex = 3
        '
        'GridColumnPid
        '
        Me.GridColumnPid.Caption = "Pid"
        Me.GridColumnPid.FieldName = "Pid"
        Me.GridColumnPid.Name = "GridColumnPid"
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "锁定"
        Me.GridColumn1.FieldName = "JMXZ"
        Me.GridColumn1.Name = "GridColumn1"
        '
        'RepositoryItemComboBox2
        '
        Me.RepositoryItemComboBox2.AutoHeight = False
        Me.RepositoryItemComboBox2.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox2.Name = "RepositoryItemComboBox2"
        Me.RepositoryItemComboBox2.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        '
        'CancleBtn
        '
        Me.CancleBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancleBtn.Location = New System.Drawing.Point(452, 8)
        Me.CancleBtn.Name = "CancleBtn"
        Me.CancleBtn.Size = New System.Drawing.Size(75, 23)
        Me.CancleBtn.TabIndex = 4
        Me.CancleBtn.Text = "取消"
        Me.CancleBtn.UseVisualStyleBackColor = True
        '
        'ApplyBtn
        '
        Me.ApplyBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ApplyBtn.Location = New System.Drawing.Point(533, 8)
        Me.ApplyBtn.Name = "ApplyBtn"
        Me.ApplyBtn.Size = New System.Drawing.Size(75, 23)
        Me.ApplyBtn.TabIndex = 5
        Me.ApplyBtn.Text = "应用"
        Me.ApplyBtn.UseVisualStyleBackColor = True
        '
        'OkBtn
        '
        Me.OkBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkBtn.Location = New System.Drawing.Point(371, 8)
        Me.OkBtn.Name = "OkBtn"
        Me.OkBtn.Size = New System.Drawing.Size(75, 23)
        Me.OkBtn.TabIndex = 4
        Me.OkBtn.Tag = "constraint"
        Me.OkBtn.Text = "确定"
        Me.OkBtn.UseVisualStyleBackColor = True
        '
        'RevertBtn
        '
        Me.RevertBtn.Location = New System.Drawing.Point(191, 9)
        Me.RevertBtn.Name = "RevertBtn"
        Me.RevertBtn.Size = New System.Drawing.Size(58, 23)
        Me.RevertBtn.TabIndex = 3
        Me.RevertBtn.Text = "返回"
        Me.RevertBtn.UseVisualStyleBackColor = True
        '
        'SearchBtn
        '
        Me.SearchBtn.Location = New System.Drawing.Point(125, 9)
        Me.SearchBtn.Name = "SearchBtn"
        Me.SearchBtn.Size = New System.Drawing.Size(60, 23)
        Me.SearchBtn.TabIndex = 2
        Me.SearchBtn.Text = "查询"
        Me.SearchBtn.UseVisualStyleBackColor = True
        '
        'TextBoxForKeyWord
        '
        Me.TextBoxForKeyWord.ForeColor = System.Drawing.Color.Gray
        Me.TextBoxForKeyWord.Location = New System.Drawing.Point(15, 9)
        Me.TextBoxForKeyWord.Name = "TextBoxForKeyWord"
        Me.TextBoxForKeyWord.Size = New System.Drawing.Size(103, 21)
        Me.TextBoxForKeyWord.TabIndex = 1
        Me.TextBoxForKeyWord.Text = "请输入关键字"
        '
        'CategoryConversion
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(835, 492)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Name = "CategoryConversion"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "类型划分变换"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel1.PerformLayout()
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        Me.SplitContainer4.Panel1.ResumeLayout(False)
        Me.SplitContainer4.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer4.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel2.PerformLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.SplitContainer5.Panel1.ResumeLayout(False)
        Me.SplitContainer5.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer5.ResumeLayout(False)
        CType(Me.TypeConverControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AllView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents SplitContainer3 As SplitContainer
    Friend WithEvents ComboBoxFloor As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents SplitContainer4 As SplitContainer
    Friend WithEvents TreeViewClassName As TreeView
    Friend WithEvents shrinkTreeBtn As Button
    Friend WithEvents UnfoldTreeBtn As Button
    Friend WithEvents SplitContainer2 As SplitContainer
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents SplitContainer5 As SplitContainer
    Friend WithEvents ClassifyRulesBtn As Button
    Friend WithEvents FloorCopyBtn As Button
    Friend WithEvents CategoryModifyBtn As Button
    Friend WithEvents shrinkTableBtn As Button
    Friend WithEvents UnfoldTableBtn As Button
    Friend WithEvents CancleBtn As Button
    Friend WithEvents ApplyBtn As Button
    Friend WithEvents OkBtn As Button
    Friend WithEvents RevertBtn As Button
    Friend WithEvents SearchBtn As Button
    Friend WithEvents TextBoxForKeyWord As TextBox
    Friend WithEvents TypeConverControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents AllView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents ColulnLX As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ColumnElemID As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ColumnElemName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemComboBox1 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents ColumnClassName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ColumnGSLB As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemComboBox2 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents GridColumnNowGslb As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnPid As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
End Class
