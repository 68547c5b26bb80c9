Partial Class AutoRoomForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim TreeNode7 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("全部")
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AutoRoomForm))
        Me.MenuDelete = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.zsTypeDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.TypeCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.TypeDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetExcelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTypeCopy = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.ComboBoxEdit1 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.PropertyGrid = New System.Windows.Forms.DataGridView()
        Me.pName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BtnCopy = New System.Windows.Forms.Button()
        Me.BtnPick = New System.Windows.Forms.Button()
        Me.ComboBoxCol = New System.Windows.Forms.ComboBox()
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.BtnDelete = New System.Windows.Forms.Button()
        Me.BtnAdd = New System.Windows.Forms.Button()
        Me.TypeGrid = New System.Windows.Forms.DataGridView()
        Me.Column0 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.高度 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Btn_CopyLevel = New System.Windows.Forms.Button()
        Me.Btn_CreateRoom = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LevelComboBox = New System.Windows.Forms.ComboBox()
        Me.TreeViewRoom = New System.Windows.Forms.TreeView()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.BtnCopyRoomSet = New System.Windows.Forms.Button()
        Me.TreeViewRoomZS = New System.Windows.Forms.TreeView()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.MenuDelete.SuspendLayout()
        Me.MenuTypeCopy.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.ComboBoxEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PropertyGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TypeGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuDelete
        '
        Me.MenuDelete.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.zsTypeDelete})
        Me.MenuDelete.Name = "MenuDelete"
        Me.MenuDelete.Size = New System.Drawing.Size(101, 26)
        '
        'zsTypeDelete
        '
        Me.zsTypeDelete.Name = "zsTypeDelete"
        Me.zsTypeDelete.Size = New System.Drawing.Size(100, 22)
        Me.zsTypeDelete.Text = "删除"
        '
        'TypeCopy
        '
        Me.TypeCopy.Name = "TypeCopy"
        Me.TypeCopy.Size = New System.Drawing.Size(129, 22)
        Me.TypeCopy.Text = "复制"
        '
        'TypeDelete
        '
        Me.TypeDelete.Name = "TypeDelete"
        Me.TypeDelete.Size = New System.Drawing.Size(129, 22)
        Me.TypeDelete.Text = "删除"
        '
        'SetExcelToolStripMenuItem
        '
        Me.SetExcelToolStripMenuItem.Name = "SetExcelToolStripMenuItem"
        Me.SetExcelToolStripMenuItem.Size = New System.Drawing.Size(129, 22)
        Me.SetExcelToolStripMenuItem.Text = "导出Excel"
        '
        'MenuTypeCopy
        '
        Me.MenuTypeCopy.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TypeCopy, Me.TypeDelete, Me.SetExcelToolStripMenuItem})
        Me.MenuTypeCopy.Name = "ContextMenuTypeCopy"
        Me.MenuTypeCopy.Size = New System.Drawing.Size(130, 70)
        '
        'Button5
        '
        Me.Button5.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button5.ForeColor = System.Drawing.SystemColors.Control
        Me.Button5.Location = New System.Drawing.Point(15, 15)
        Me.Button5.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(20, 20)
        Me.Button5.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.Button5, "新建")
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button6.ForeColor = System.Drawing.SystemColors.Control
        Me.Button6.Location = New System.Drawing.Point(45, 15)
        Me.Button6.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(20, 20)
        Me.Button6.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.Button6, "删除")
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button7.ForeColor = System.Drawing.SystemColors.Control
        Me.Button7.Location = New System.Drawing.Point(75, 15)
        Me.Button7.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(20, 20)
        Me.Button7.TabIndex = 8
        Me.ToolTip1.SetToolTip(Me.Button7, "复制")
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button8.ForeColor = System.Drawing.SystemColors.Control
        Me.Button8.Location = New System.Drawing.Point(105, 15)
        Me.Button8.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(20, 20)
        Me.Button8.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.Button8, "刷新")
        Me.Button8.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.ComboBoxEdit1)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.Button4)
        Me.GroupBox3.Controls.Add(Me.Button3)
        Me.GroupBox3.Controls.Add(Me.Button2)
        Me.GroupBox3.Controls.Add(Me.Button1)
        Me.GroupBox3.Controls.Add(Me.PropertyGrid)
        Me.GroupBox3.Controls.Add(Me.BtnCopy)
        Me.GroupBox3.Controls.Add(Me.BtnPick)
        Me.GroupBox3.Controls.Add(Me.ComboBoxCol)
        Me.GroupBox3.Controls.Add(Me.BtnOK)
        Me.GroupBox3.Controls.Add(Me.BtnDelete)
        Me.GroupBox3.Controls.Add(Me.BtnAdd)
        Me.GroupBox3.Controls.Add(Me.TypeGrid)
        Me.GroupBox3.Location = New System.Drawing.Point(318, 3)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox3.Size = New System.Drawing.Size(442, 451)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "装饰类型"
        '
        'ComboBoxEdit1
        '
        Me.ComboBoxEdit1.EditValue = "按中心线布置"
        Me.ComboBoxEdit1.Location = New System.Drawing.Point(82, 424)
        Me.ComboBoxEdit1.Name = "ComboBoxEdit1"
        Me.ComboBoxEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBoxEdit1.Properties.Items.AddRange(New Object() {"按中心线布置", "按边线布置"})
        Me.ComboBoxEdit1.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.ComboBoxEdit1.Size = New System.Drawing.Size(98, 20)
        Me.ComboBoxEdit1.TabIndex = 18
        Me.ComboBoxEdit1.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(11, 428)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "布置规则："
        Me.Label2.Visible = False
        '
        'Button4
        '
        Me.Button4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button4.Location = New System.Drawing.Point(191, 423)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(75, 23)
        Me.Button4.TabIndex = 16
        Me.Button4.Text = "技    巧"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button3.Location = New System.Drawing.Point(256, 14)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(62, 23)
        Me.Button3.TabIndex = 15
        Me.Button3.Text = "导入规则"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.Location = New System.Drawing.Point(381, 14)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(50, 23)
        Me.Button2.TabIndex = 14
        Me.Button2.Text = "导出"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(325, 14)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(50, 23)
        Me.Button1.TabIndex = 13
        Me.Button1.Text = "导入"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'PropertyGrid
        '
        Me.PropertyGrid.AllowUserToAddRows = False
        Me.PropertyGrid.AllowUserToResizeColumns = False
        Me.PropertyGrid.AllowUserToResizeRows = False
        Me.PropertyGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PropertyGrid.BackgroundColor = System.Drawing.SystemColors.ButtonHighlight
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle10.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PropertyGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle10
        Me.PropertyGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PropertyGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.pName, Me.pValue})
        Me.PropertyGrid.Location = New System.Drawing.Point(5, 269)
        Me.PropertyGrid.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.PropertyGrid.Name = "PropertyGrid"
        Me.PropertyGrid.RowHeadersVisible = False
        Me.PropertyGrid.RowTemplate.Height = 23
        Me.PropertyGrid.Size = New System.Drawing.Size(430, 149)
        Me.PropertyGrid.TabIndex = 12
        '
        'pName
        '
        Me.pName.DividerWidth = 1
        Me.pName.HeaderText = "属性"
        Me.pName.Name = "pName"
        Me.pName.ReadOnly = True
        Me.pName.Width = 110
        '
        'pValue
        '
        Me.pValue.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.pValue.DividerWidth = 1
        Me.pValue.HeaderText = "属性值"
        Me.pValue.Name = "pValue"
        Me.pValue.ReadOnly = True
        '
        'BtnCopy
        '
        Me.BtnCopy.Location = New System.Drawing.Point(74, 16)
        Me.BtnCopy.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BtnCopy.Name = "BtnCopy"
        Me.BtnCopy.Size = New System.Drawing.Size(50, 23)
        Me.BtnCopy.TabIndex = 11
        Me.BtnCopy.Text = "复制"
        Me.BtnCopy.UseVisualStyleBackColor = True
        '
        'BtnPick
        '
        Me.BtnPick.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnPick.Location = New System.Drawing.Point(363, 423)
        Me.BtnPick.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BtnPick.Name = "BtnPick"
        Me.BtnPick.Size = New System.Drawing.Size(74, 23)
        Me.BtnPick.TabIndex = 10
        Me.BtnPick.Text = "选择布置"
        Me.BtnPick.UseVisualStyleBackColor = True
        '
        'ComboBoxCol
        '
        Me.ComboBoxCol.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxCol.FormattingEnabled = True
        Me.ComboBoxCol.Location = New System.Drawing.Point(430, 265)
        Me.ComboBoxCol.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ComboBoxCol.Name = "ComboBoxCol"
        Me.ComboBoxCol.Size = New System.Drawing.Size(54, 20)
        Me.ComboBoxCol.TabIndex = 9
        Me.ComboBoxCol.Visible = False
        '
        'BtnOK
        '
        Me.BtnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnOK.Location = New System.Drawing.Point(277, 423)
        Me.BtnOK.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(74, 23)
        Me.BtnOK.TabIndex = 7
        Me.BtnOK.Text = "楼层布置"
        Me.BtnOK.UseVisualStyleBackColor = True
        '
        'BtnDelete
        '
        Me.BtnDelete.Location = New System.Drawing.Point(130, 16)
        Me.BtnDelete.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BtnDelete.Name = "BtnDelete"
        Me.BtnDelete.Size = New System.Drawing.Size(50, 23)
        Me.BtnDelete.TabIndex = 6
        Me.BtnDelete.Text = "删除"
        Me.BtnDelete.UseVisualStyleBackColor = True
        '
        'BtnAdd
        '
        Me.BtnAdd.Location = New System.Drawing.Point(5, 16)
        Me.BtnAdd.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BtnAdd.Name = "BtnAdd"
        Me.BtnAdd.Size = New System.Drawing.Size(62, 23)
        Me.BtnAdd.TabIndex = 5
        Me.BtnAdd.Text = "新建类型"
        Me.BtnAdd.UseVisualStyleBackColor = True
        '
        'TypeGrid
        '
        Me.TypeGrid.AllowUserToAddRows = False
        Me.TypeGrid.AllowUserToResizeRows = False
        Me.TypeGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TypeGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.TypeGrid.BackgroundColor = System.Drawing.SystemColors.ButtonHighlight
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle11.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle11.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        DataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.TypeGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle11
        Me.TypeGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.TypeGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column0, Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.高度})
        Me.TypeGrid.Location = New System.Drawing.Point(5, 43)
        Me.TypeGrid.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TypeGrid.MultiSelect = False
        Me.TypeGrid.Name = "TypeGrid"
        Me.TypeGrid.RowHeadersVisible = False
        Me.TypeGrid.RowTemplate.Height = 23
        Me.TypeGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.TypeGrid.Size = New System.Drawing.Size(430, 219)
        Me.TypeGrid.TabIndex = 0
        '
        'Column0
        '
        Me.Column0.DividerWidth = 1
        Me.Column0.HeaderText = "id"
        Me.Column0.MinimumWidth = 2
        Me.Column0.Name = "Column0"
        Me.Column0.ReadOnly = True
        Me.Column0.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column0.Visible = False
        '
        'Column1
        '
        Me.Column1.DividerWidth = 1
        Me.Column1.HeaderText = "类型"
        Me.Column1.Name = "Column1"
        '
        'Column2
        '
        Me.Column2.DividerWidth = 1
        Me.Column2.HeaderText = "描述"
        Me.Column2.Name = "Column2"
        '
        'Column3
        '
        Me.Column3.DividerWidth = 1
        Me.Column3.HeaderText = "依附材质"
        Me.Column3.Name = "Column3"
        Me.Column3.Visible = False
        '
        'Column4
        '
        Me.Column4.DividerWidth = 1
        Me.Column4.HeaderText = "依附基层"
        Me.Column4.Name = "Column4"
        Me.Column4.Visible = False
        '
        '高度
        '
        Me.高度.HeaderText = "高度"
        Me.高度.Name = "高度"
        Me.高度.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.Button8)
        Me.GroupBox2.Controls.Add(Me.Button7)
        Me.GroupBox2.Controls.Add(Me.Button6)
        Me.GroupBox2.Controls.Add(Me.Button5)
        Me.GroupBox2.Controls.Add(Me.Btn_CopyLevel)
        Me.GroupBox2.Controls.Add(Me.Btn_CreateRoom)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.LevelComboBox)
        Me.GroupBox2.Controls.Add(Me.TreeViewRoom)
        Me.GroupBox2.Location = New System.Drawing.Point(2, 3)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox2.Size = New System.Drawing.Size(143, 446)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "房间"
        '
        'Btn_CopyLevel
        '
        Me.Btn_CopyLevel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btn_CopyLevel.Location = New System.Drawing.Point(3, 419)
        Me.Btn_CopyLevel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Btn_CopyLevel.Name = "Btn_CopyLevel"
        Me.Btn_CopyLevel.Size = New System.Drawing.Size(68, 23)
        Me.Btn_CopyLevel.TabIndex = 2
        Me.Btn_CopyLevel.Text = "楼层复制"
        Me.Btn_CopyLevel.UseVisualStyleBackColor = True
        '
        'Btn_CreateRoom
        '
        Me.Btn_CreateRoom.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btn_CreateRoom.Location = New System.Drawing.Point(75, 419)
        Me.Btn_CreateRoom.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Btn_CreateRoom.Name = "Btn_CreateRoom"
        Me.Btn_CreateRoom.Size = New System.Drawing.Size(69, 23)
        Me.Btn_CreateRoom.TabIndex = 2
        Me.Btn_CreateRoom.Text = "创建房间"
        Me.Btn_CreateRoom.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 46)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 12)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "楼层"
        '
        'LevelComboBox
        '
        Me.LevelComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LevelComboBox.FormattingEnabled = True
        Me.LevelComboBox.Location = New System.Drawing.Point(39, 41)
        Me.LevelComboBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.LevelComboBox.Name = "LevelComboBox"
        Me.LevelComboBox.Size = New System.Drawing.Size(100, 20)
        Me.LevelComboBox.TabIndex = 1
        '
        'TreeViewRoom
        '
        Me.TreeViewRoom.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TreeViewRoom.CheckBoxes = True
        Me.TreeViewRoom.Location = New System.Drawing.Point(3, 70)
        Me.TreeViewRoom.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TreeViewRoom.Name = "TreeViewRoom"
        TreeNode7.Name = "roomNode"
        TreeNode7.Text = "全部"
        Me.TreeViewRoom.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode7})
        Me.TreeViewRoom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TreeViewRoom.Size = New System.Drawing.Size(136, 343)
        Me.TreeViewRoom.TabIndex = 0
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.Button9)
        Me.GroupBox4.Controls.Add(Me.BtnCopyRoomSet)
        Me.GroupBox4.Controls.Add(Me.TreeViewRoomZS)
        Me.GroupBox4.Location = New System.Drawing.Point(2, 3)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox4.Size = New System.Drawing.Size(150, 442)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "房间装饰"
        '
        'Button9
        '
        Me.Button9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button9.Location = New System.Drawing.Point(3, 15)
        Me.Button9.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(74, 23)
        Me.Button9.TabIndex = 2
        Me.Button9.Text = "识别装饰表"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'BtnCopyRoomSet
        '
        Me.BtnCopyRoomSet.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCopyRoomSet.Location = New System.Drawing.Point(81, 15)
        Me.BtnCopyRoomSet.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BtnCopyRoomSet.Name = "BtnCopyRoomSet"
        Me.BtnCopyRoomSet.Size = New System.Drawing.Size(65, 23)
        Me.BtnCopyRoomSet.TabIndex = 1
        Me.BtnCopyRoomSet.Text = "做法复制"
        Me.BtnCopyRoomSet.UseVisualStyleBackColor = True
        '
        'TreeViewRoomZS
        '
        Me.TreeViewRoomZS.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TreeViewRoomZS.Location = New System.Drawing.Point(2, 43)
        Me.TreeViewRoomZS.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TreeViewRoomZS.Name = "TreeViewRoomZS"
        Me.TreeViewRoomZS.Size = New System.Drawing.Size(144, 394)
        Me.TreeViewRoomZS.TabIndex = 0
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(5, 4)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.GroupBox4)
        Me.SplitContainer1.Size = New System.Drawing.Size(308, 450)
        Me.SplitContainer1.SplitterDistance = 150
        Me.SplitContainer1.TabIndex = 17
        '
        'AutoRoomForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(771, 464)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(1242, 988)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(787, 488)
        Me.Name = "AutoRoomForm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "房间装饰布置"
        Me.MenuDelete.ResumeLayout(False)
        Me.MenuTypeCopy.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.ComboBoxEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PropertyGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TypeGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MenuDelete As System.Windows.Forms.ContextMenuStrip
End Class
