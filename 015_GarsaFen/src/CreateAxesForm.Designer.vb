Partial Class CreateAxesForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CreateAxesForm))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.LineAutoOrder = New System.Windows.Forms.CheckBox()
        Me.BtnClear = New System.Windows.Forms.Button()
        Me.BtnInsert = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CheckBoxRight = New System.Windows.Forms.CheckBox()
        Me.CheckboxLeft = New System.Windows.Forms.CheckBox()
        Me.CheckBoxUp = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDown = New System.Windows.Forms.CheckBox()
        Me.txtEddy = New System.Windows.Forms.TextBox()
        Me.txtAngle = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pnlShow = New System.Windows.Forms.Panel()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.BtnOk = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.RadioFX = New System.Windows.Forms.RadioButton()
        Me.RadioZX = New System.Windows.Forms.RadioButton()
        Me.BtnSameParam = New System.Windows.Forms.Button()
        Me.TabCtr = New System.Windows.Forms.TabControl()
        Me.PopMune = New System.Windows.Forms.ContextMenuStrip()
        Me.添加ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.删除ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.插入ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabPageDown = New System.Windows.Forms.TabPage()
        Me.ComboDefValue = New System.Windows.Forms.ComboBox()
        Me.grdDown = New System.Windows.Forms.DataGridView()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabPageLeft = New System.Windows.Forms.TabPage()
        Me.grdLeft = New System.Windows.Forms.DataGridView()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabPageUp = New System.Windows.Forms.TabPage()
        Me.grdUp = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabPageRight = New System.Windows.Forms.TabPage()
        Me.grdRight = New System.Windows.Forms.DataGridView()
        Me.Column16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.ArcAutoOrder = New System.Windows.Forms.CheckBox()
        Me.ArcBtnCancel = New System.Windows.Forms.Button()
        Me.BtnOk2 = New System.Windows.Forms.Button()
        Me.CheckBoxAngle = New System.Windows.Forms.CheckBox()
        Me.BtnSaveArc = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.ArcRadioFx = New System.Windows.Forms.RadioButton()
        Me.ArcRadioZx = New System.Windows.Forms.RadioButton()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.txtAngleArc = New System.Windows.Forms.TextBox()
        Me.RadioY = New System.Windows.Forms.RadioButton()
        Me.RadioX = New System.Windows.Forms.RadioButton()
        Me.RadioAngle = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.RadioEnd = New System.Windows.Forms.RadioButton()
        Me.RadioStar = New System.Windows.Forms.RadioButton()
        Me.CheckBoxLength = New System.Windows.Forms.CheckBox()
        Me.BtnClearArc = New System.Windows.Forms.Button()
        Me.BtnInsertArc = New System.Windows.Forms.Button()
        Me.txtRadius = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TabCtrArc = New System.Windows.Forms.TabControl()
        Me.TabPageAngle = New System.Windows.Forms.TabPage()
        Me.ComboDefValue1 = New System.Windows.Forms.ComboBox()
        Me.grdAngle = New System.Windows.Forms.DataGridView()
        Me.Column21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column22 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column23 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column24 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column25 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabPageLength = New System.Windows.Forms.TabPage()
        Me.grdLength = New System.Windows.Forms.DataGridView()
        Me.Column26 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column27 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column28 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column29 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column30 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pnlShowArc = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RadioAcr = New System.Windows.Forms.RadioButton()
        Me.RadioLine = New System.Windows.Forms.RadioButton()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.LaberrorMsg = New System.Windows.Forms.Label()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.TabCtr.SuspendLayout()
        Me.PopMune.SuspendLayout()
        Me.TabPageDown.SuspendLayout()
        CType(Me.grdDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageLeft.SuspendLayout()
        CType(Me.grdLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageUp.SuspendLayout()
        CType(Me.grdUp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageRight.SuspendLayout()
        CType(Me.grdRight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.TabCtrArc.SuspendLayout()
        Me.TabPageAngle.SuspendLayout()
        CType(Me.grdAngle, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageLength.SuspendLayout()
        CType(Me.grdLength, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(5, 23)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(718, 501)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.LineAutoOrder)
        Me.TabPage1.Controls.Add(Me.BtnClear)
        Me.TabPage1.Controls.Add(Me.BtnInsert)
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.txtEddy)
        Me.TabPage1.Controls.Add(Me.txtAngle)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.pnlShow)
        Me.TabPage1.Controls.Add(Me.BtnCancel)
        Me.TabPage1.Controls.Add(Me.BtnOk)
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Controls.Add(Me.BtnSameParam)
        Me.TabPage1.Controls.Add(Me.TabCtr)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(710, 475)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'LineAutoOrder
        '
        Me.LineAutoOrder.AutoSize = True
        Me.LineAutoOrder.Checked = True
        Me.LineAutoOrder.CheckState = System.Windows.Forms.CheckState.Checked
        Me.LineAutoOrder.Location = New System.Drawing.Point(609, 1)
        Me.LineAutoOrder.Name = "LineAutoOrder"
        Me.LineAutoOrder.Size = New System.Drawing.Size(96, 16)
        Me.LineAutoOrder.TabIndex = 14
        Me.LineAutoOrder.Text = "自动排序轴号"
        Me.LineAutoOrder.UseVisualStyleBackColor = True
        '
        'BtnClear
        '
        Me.BtnClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnClear.Location = New System.Drawing.Point(419, 302)
        Me.BtnClear.Name = "BtnClear"
        Me.BtnClear.Size = New System.Drawing.Size(75, 23)
        Me.BtnClear.TabIndex = 19
        Me.BtnClear.Text = "清除"
        Me.BtnClear.UseVisualStyleBackColor = True
        '
        'BtnInsert
        '
        Me.BtnInsert.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnInsert.Location = New System.Drawing.Point(299, 302)
        Me.BtnInsert.Name = "BtnInsert"
        Me.BtnInsert.Size = New System.Drawing.Size(75, 23)
        Me.BtnInsert.TabIndex = 18
        Me.BtnInsert.Text = "改变插入点"
        Me.BtnInsert.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.CheckBoxRight)
        Me.GroupBox2.Controls.Add(Me.CheckboxLeft)
        Me.GroupBox2.Controls.Add(Me.CheckBoxUp)
        Me.GroupBox2.Controls.Add(Me.CheckBoxDown)
        Me.GroupBox2.Location = New System.Drawing.Point(19, 342)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(231, 100)
        Me.GroupBox2.TabIndex = 21
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "轴号标注"
        '
        'CheckBoxRight
        '
        Me.CheckBoxRight.AutoSize = True
        Me.CheckBoxRight.Checked = True
        Me.CheckBoxRight.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxRight.Location = New System.Drawing.Point(116, 58)
        Me.CheckBoxRight.Name = "CheckBoxRight"
        Me.CheckBoxRight.Size = New System.Drawing.Size(84, 16)
        Me.CheckBoxRight.TabIndex = 0
        Me.CheckBoxRight.Text = "标注右开间"
        Me.CheckBoxRight.UseVisualStyleBackColor = True
        '
        'CheckboxLeft
        '
        Me.CheckboxLeft.AutoSize = True
        Me.CheckboxLeft.Checked = True
        Me.CheckboxLeft.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckboxLeft.Location = New System.Drawing.Point(6, 58)
        Me.CheckboxLeft.Name = "CheckboxLeft"
        Me.CheckboxLeft.Size = New System.Drawing.Size(84, 16)
        Me.CheckboxLeft.TabIndex = 0
        Me.CheckboxLeft.Text = "标注左开间"
        Me.CheckboxLeft.UseVisualStyleBackColor = True
        '
        'CheckBoxUp
        '
        Me.CheckBoxUp.AutoSize = True
        Me.CheckBoxUp.Checked = True
        Me.CheckBoxUp.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxUp.Location = New System.Drawing.Point(116, 29)
        Me.CheckBoxUp.Name = "CheckBoxUp"
        Me.CheckBoxUp.Size = New System.Drawing.Size(84, 16)
        Me.CheckBoxUp.TabIndex = 0
        Me.CheckBoxUp.Text = "标注上开间"
        Me.CheckBoxUp.UseVisualStyleBackColor = True
        '
        'CheckBoxDown
        '
        Me.CheckBoxDown.AutoSize = True
        Me.CheckBoxDown.Checked = True
        Me.CheckBoxDown.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxDown.Location = New System.Drawing.Point(6, 29)
        Me.CheckBoxDown.Name = "CheckBoxDown"
        Me.CheckBoxDown.Size = New System.Drawing.Size(84, 16)
        Me.CheckBoxDown.TabIndex = 0
        Me.CheckBoxDown.Text = "标注下开间"
        Me.CheckBoxDown.UseVisualStyleBackColor = True
        '
        'txtEddy
        '
        Me.txtEddy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtEddy.Location = New System.Drawing.Point(188, 302)
        Me.txtEddy.Name = "txtEddy"
        Me.txtEddy.Size = New System.Drawing.Size(56, 21)
        Me.txtEddy.TabIndex = 16
        Me.txtEddy.Text = "0"
        '
        'txtAngle
        '
        Me.txtAngle.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtAngle.Location = New System.Drawing.Point(67, 302)
        Me.txtAngle.Name = "txtAngle"
        Me.txtAngle.Size = New System.Drawing.Size(56, 21)
        Me.txtAngle.TabIndex = 17
        Me.txtAngle.Text = "90"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.Location = New System.Drawing.Point(129, 307)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 12)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "旋转角度"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 307)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "纵横夹角"
        '
        'pnlShow
        '
        Me.pnlShow.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlShow.BackColor = System.Drawing.SystemColors.ControlText
        Me.pnlShow.Location = New System.Drawing.Point(0, 0)
        Me.pnlShow.Name = "pnlShow"
        Me.pnlShow.Size = New System.Drawing.Size(412, 300)
        Me.pnlShow.TabIndex = 12
        '
        'BtnCancel
        '
        Me.BtnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCancel.Location = New System.Drawing.Point(512, 390)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(180, 23)
        Me.BtnCancel.TabIndex = 25
        Me.BtnCancel.Text = "取消"
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'BtnOk
        '
        Me.BtnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnOk.Location = New System.Drawing.Point(512, 360)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(180, 23)
        Me.BtnOk.TabIndex = 27
        Me.BtnOk.Text = "布置"
        Me.BtnOk.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.RadioFX)
        Me.GroupBox3.Controls.Add(Me.RadioZX)
        Me.GroupBox3.Location = New System.Drawing.Point(301, 342)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(165, 100)
        Me.GroupBox3.TabIndex = 20
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "轴号排序"
        '
        'RadioFX
        '
        Me.RadioFX.AutoSize = True
        Me.RadioFX.Location = New System.Drawing.Point(30, 58)
        Me.RadioFX.Name = "RadioFX"
        Me.RadioFX.Size = New System.Drawing.Size(95, 16)
        Me.RadioFX.TabIndex = 0
        Me.RadioFX.Text = "轴号反向排序"
        Me.RadioFX.UseVisualStyleBackColor = True
        '
        'RadioZX
        '
        Me.RadioZX.AutoSize = True
        Me.RadioZX.Checked = True
        Me.RadioZX.Location = New System.Drawing.Point(30, 29)
        Me.RadioZX.Name = "RadioZX"
        Me.RadioZX.Size = New System.Drawing.Size(95, 16)
        Me.RadioZX.TabIndex = 0
        Me.RadioZX.TabStop = True
        Me.RadioZX.Text = "轴号正向排序"
        Me.RadioZX.UseVisualStyleBackColor = True
        '
        'BtnSameParam
        '
        Me.BtnSameParam.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSameParam.Location = New System.Drawing.Point(512, 302)
        Me.BtnSameParam.Name = "BtnSameParam"
        Me.BtnSameParam.Size = New System.Drawing.Size(180, 23)
        Me.BtnSameParam.TabIndex = 23
        Me.BtnSameParam.Text = "调用同向轴线参数"
        Me.BtnSameParam.UseVisualStyleBackColor = True
        '
        'TabCtr
        '
        Me.TabCtr.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabCtr.ContextMenuStrip = Me.PopMune
        Me.TabCtr.Controls.Add(Me.TabPageDown)
        Me.TabCtr.Controls.Add(Me.TabPageLeft)
        Me.TabCtr.Controls.Add(Me.TabPageUp)
        Me.TabCtr.Controls.Add(Me.TabPageRight)
        Me.TabCtr.Location = New System.Drawing.Point(412, 0)
        Me.TabCtr.Name = "TabCtr"
        Me.TabCtr.SelectedIndex = 0
        Me.TabCtr.Size = New System.Drawing.Size(299, 300)
        Me.TabCtr.TabIndex = 13
        '
        'PopMune
        '
        Me.PopMune.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.添加ToolStripMenuItem, Me.删除ToolStripMenuItem, Me.插入ToolStripMenuItem})
        Me.PopMune.Name = "PopMune"
        Me.PopMune.Size = New System.Drawing.Size(101, 70)
        '
        '添加ToolStripMenuItem
        '
        Me.添加ToolStripMenuItem.Name = "添加ToolStripMenuItem"
        Me.添加ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.添加ToolStripMenuItem.Text = "添加"
        '
        '删除ToolStripMenuItem
        '
        Me.删除ToolStripMenuItem.Name = "删除ToolStripMenuItem"
        Me.删除ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.删除ToolStripMenuItem.Text = "删除"
        '
        '插入ToolStripMenuItem
        '
        Me.插入ToolStripMenuItem.Name = "插入ToolStripMenuItem"
        Me.插入ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.插入ToolStripMenuItem.Text = "插入"
        '
        'TabPageDown
        '
        Me.TabPageDown.Controls.Add(Me.ComboDefValue)
        Me.TabPageDown.Controls.Add(Me.grdDown)
        Me.TabPageDown.Location = New System.Drawing.Point(4, 22)
        Me.TabPageDown.Name = "TabPageDown"
        Me.TabPageDown.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageDown.Size = New System.Drawing.Size(291, 274)
        Me.TabPageDown.TabIndex = 0
        Me.TabPageDown.Tag = "1"
        Me.TabPageDown.Text = "下开间"
        Me.TabPageDown.UseVisualStyleBackColor = True
        '
        'ComboDefValue
        '
        Me.ComboDefValue.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ComboDefValue.FormattingEnabled = True
        Me.ComboDefValue.Items.AddRange(New Object() {"1800", "2100", "2400", "2700", "3000", "3300", "3600", "3900", "4800", "5100", "5400", "5700", "6000", "6900"})
        Me.ComboDefValue.Location = New System.Drawing.Point(45, 111)
        Me.ComboDefValue.Name = "ComboDefValue"
        Me.ComboDefValue.Size = New System.Drawing.Size(121, 20)
        Me.ComboDefValue.TabIndex = 5
        Me.ComboDefValue.Visible = False
        '
        'grdDown
        '
        Me.grdDown.AllowUserToResizeRows = False
        Me.grdDown.BackgroundColor = System.Drawing.SystemColors.HighlightText
        Me.grdDown.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdDown.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdDown.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.grdDown.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.grdDown.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column6, Me.Column7, Me.Column8, Me.Column9, Me.Column10})
        Me.grdDown.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdDown.Location = New System.Drawing.Point(3, 3)
        Me.grdDown.Name = "grdDown"
        Me.grdDown.RowHeadersVisible = False
        Me.grdDown.RowHeadersWidth = 20
        Me.grdDown.RowTemplate.Height = 23
        Me.grdDown.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.grdDown.Size = New System.Drawing.Size(285, 268)
        Me.grdDown.TabIndex = 4
        '
        'Column6
        '
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black
        Me.Column6.DefaultCellStyle = DataGridViewCellStyle2
        Me.Column6.Frozen = True
        Me.Column6.HeaderText = "序号"
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        Me.Column6.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column6.Width = 40
        '
        'Column7
        '
        Me.Column7.HeaderText = "轴间距"
        Me.Column7.Name = "Column7"
        Me.Column7.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column7.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column7.Width = 50
        '
        'Column8
        '
        Me.Column8.HeaderText = "跨数"
        Me.Column8.Name = "Column8"
        Me.Column8.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column8.Width = 50
        '
        'Column9
        '
        Me.Column9.HeaderText = "起始轴号"
        Me.Column9.Name = "Column9"
        Me.Column9.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column9.Width = 70
        '
        'Column10
        '
        Me.Column10.HeaderText = "终止轴号"
        Me.Column10.Name = "Column10"
        Me.Column10.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column10.Width = 70
        '
        'TabPageLeft
        '
        Me.TabPageLeft.Controls.Add(Me.grdLeft)
        Me.TabPageLeft.Location = New System.Drawing.Point(4, 22)
        Me.TabPageLeft.Name = "TabPageLeft"
        Me.TabPageLeft.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageLeft.Size = New System.Drawing.Size(291, 274)
        Me.TabPageLeft.TabIndex = 1
        Me.TabPageLeft.Tag = "1"
        Me.TabPageLeft.Text = "左进深"
        Me.TabPageLeft.UseVisualStyleBackColor = True
        '
        'grdLeft
        '
        Me.grdLeft.AllowUserToResizeRows = False
        Me.grdLeft.BackgroundColor = System.Drawing.SystemColors.HighlightText
        Me.grdLeft.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdLeft.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdLeft.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.grdLeft.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.grdLeft.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column11, Me.Column12, Me.Column13, Me.Column14, Me.Column15})
        Me.grdLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdLeft.Location = New System.Drawing.Point(3, 3)
        Me.grdLeft.Name = "grdLeft"
        Me.grdLeft.RowHeadersVisible = False
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.grdLeft.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.grdLeft.RowTemplate.Height = 23
        Me.grdLeft.Size = New System.Drawing.Size(285, 268)
        Me.grdLeft.TabIndex = 0
        '
        'Column11
        '
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.Color.Black
        Me.Column11.DefaultCellStyle = DataGridViewCellStyle5
        Me.Column11.HeaderText = "序号"
        Me.Column11.Name = "Column11"
        Me.Column11.ReadOnly = True
        Me.Column11.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column11.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column11.Width = 40
        '
        'Column12
        '
        Me.Column12.HeaderText = "轴间距"
        Me.Column12.Name = "Column12"
        Me.Column12.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column12.Width = 50
        '
        'Column13
        '
        Me.Column13.HeaderText = "跨数"
        Me.Column13.Name = "Column13"
        Me.Column13.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column13.Width = 50
        '
        'Column14
        '
        Me.Column14.HeaderText = "起始轴号"
        Me.Column14.Name = "Column14"
        Me.Column14.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column14.Width = 70
        '
        'Column15
        '
        Me.Column15.HeaderText = "终止轴号"
        Me.Column15.Name = "Column15"
        Me.Column15.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column15.Width = 70
        '
        'TabPageUp
        '
        Me.TabPageUp.Controls.Add(Me.grdUp)
        Me.TabPageUp.Location = New System.Drawing.Point(4, 22)
        Me.TabPageUp.Name = "TabPageUp"
        Me.TabPageUp.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageUp.Size = New System.Drawing.Size(291, 274)
        Me.TabPageUp.TabIndex = 2
        Me.TabPageUp.Tag = "1"
        Me.TabPageUp.Text = "上开间"
        Me.TabPageUp.UseVisualStyleBackColor = True
        '
        'grdUp
        '
        Me.grdUp.AllowUserToResizeRows = False
        Me.grdUp.BackgroundColor = System.Drawing.SystemColors.HighlightText
        Me.grdUp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdUp.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdUp.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.grdUp.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.grdUp.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5})
        Me.grdUp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdUp.Location = New System.Drawing.Point(3, 3)
        Me.grdUp.Name = "grdUp"
        Me.grdUp.RowHeadersVisible = False
        Me.grdUp.RowTemplate.Height = 23
        Me.grdUp.Size = New System.Drawing.Size(285, 268)
        Me.grdUp.TabIndex = 1
        '
        'DataGridViewTextBoxColumn1
        '
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGridViewTextBoxColumn1.DefaultCellStyle = DataGridViewCellStyle7
        Me.DataGridViewTextBoxColumn1.HeaderText = "序号"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn1.Width = 40
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "轴间距"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn2.Width = 50
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "跨数"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn3.Width = 50
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "起始轴号"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn4.Width = 70
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "终止轴号"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn5.Width = 70
        '
        'TabPageRight
        '
        Me.TabPageRight.Controls.Add(Me.grdRight)
        Me.TabPageRight.Location = New System.Drawing.Point(4, 22)
        Me.TabPageRight.Name = "TabPageRight"
        Me.TabPageRight.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageRight.Size = New System.Drawing.Size(291, 274)
        Me.TabPageRight.TabIndex = 3
        Me.TabPageRight.Tag = "1"
        Me.TabPageRight.Text = "右进深"
        Me.TabPageRight.UseVisualStyleBackColor = True
        '
        'grdRight
        '
        Me.grdRight.AllowUserToResizeRows = False
        Me.grdRight.BackgroundColor = System.Drawing.SystemColors.HighlightText
        Me.grdRight.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdRight.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle8.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdRight.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle8
        Me.grdRight.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.grdRight.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column16, Me.Column17, Me.Column18, Me.Column19, Me.Column20})
        Me.grdRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdRight.Location = New System.Drawing.Point(3, 3)
        Me.grdRight.Name = "grdRight"
        Me.grdRight.RowHeadersVisible = False
        Me.grdRight.RowTemplate.Height = 23
        Me.grdRight.Size = New System.Drawing.Size(285, 268)
        Me.grdRight.TabIndex = 0
        '
        'Column16
        '
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.Color.Black
        Me.Column16.DefaultCellStyle = DataGridViewCellStyle9
        Me.Column16.HeaderText = "序号"
        Me.Column16.Name = "Column16"
        Me.Column16.ReadOnly = True
        Me.Column16.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column16.Width = 40
        '
        'Column17
        '
        Me.Column17.HeaderText = "轴间距"
        Me.Column17.Name = "Column17"
        Me.Column17.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column17.Width = 50
        '
        'Column18
        '
        Me.Column18.HeaderText = "跨数"
        Me.Column18.Name = "Column18"
        Me.Column18.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column18.Width = 50
        '
        'Column19
        '
        Me.Column19.HeaderText = "起始轴号"
        Me.Column19.Name = "Column19"
        Me.Column19.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column19.Width = 70
        '
        'Column20
        '
        Me.Column20.HeaderText = "终止轴号"
        Me.Column20.Name = "Column20"
        Me.Column20.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column20.Width = 70
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.ArcAutoOrder)
        Me.TabPage2.Controls.Add(Me.ArcBtnCancel)
        Me.TabPage2.Controls.Add(Me.BtnOk2)
        Me.TabPage2.Controls.Add(Me.CheckBoxAngle)
        Me.TabPage2.Controls.Add(Me.BtnSaveArc)
        Me.TabPage2.Controls.Add(Me.Button5)
        Me.TabPage2.Controls.Add(Me.GroupBox6)
        Me.TabPage2.Controls.Add(Me.GroupBox5)
        Me.TabPage2.Controls.Add(Me.GroupBox4)
        Me.TabPage2.Controls.Add(Me.BtnClearArc)
        Me.TabPage2.Controls.Add(Me.BtnInsertArc)
        Me.TabPage2.Controls.Add(Me.txtRadius)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.TabCtrArc)
        Me.TabPage2.Controls.Add(Me.pnlShowArc)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(710, 475)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'ArcAutoOrder
        '
        Me.ArcAutoOrder.AutoSize = True
        Me.ArcAutoOrder.Checked = True
        Me.ArcAutoOrder.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ArcAutoOrder.Location = New System.Drawing.Point(615, 3)
        Me.ArcAutoOrder.Name = "ArcAutoOrder"
        Me.ArcAutoOrder.Size = New System.Drawing.Size(96, 16)
        Me.ArcAutoOrder.TabIndex = 8
        Me.ArcAutoOrder.Text = "自动排序轴号"
        Me.ArcAutoOrder.UseVisualStyleBackColor = True
        '
        'ArcBtnCancel
        '
        Me.ArcBtnCancel.Location = New System.Drawing.Point(548, 424)
        Me.ArcBtnCancel.Name = "ArcBtnCancel"
        Me.ArcBtnCancel.Size = New System.Drawing.Size(141, 23)
        Me.ArcBtnCancel.TabIndex = 7
        Me.ArcBtnCancel.Text = "取消"
        Me.ArcBtnCancel.UseVisualStyleBackColor = True
        '
        'BtnOk2
        '
        Me.BtnOk2.Location = New System.Drawing.Point(548, 391)
        Me.BtnOk2.Name = "BtnOk2"
        Me.BtnOk2.Size = New System.Drawing.Size(141, 23)
        Me.BtnOk2.TabIndex = 7
        Me.BtnOk2.Text = "确定"
        Me.BtnOk2.UseVisualStyleBackColor = True
        '
        'CheckBoxAngle
        '
        Me.CheckBoxAngle.AutoSize = True
        Me.CheckBoxAngle.Checked = True
        Me.CheckBoxAngle.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxAngle.Location = New System.Drawing.Point(32, 431)
        Me.CheckBoxAngle.Name = "CheckBoxAngle"
        Me.CheckBoxAngle.Size = New System.Drawing.Size(84, 16)
        Me.CheckBoxAngle.TabIndex = 0
        Me.CheckBoxAngle.Text = "标注圆心角"
        Me.CheckBoxAngle.UseVisualStyleBackColor = True
        Me.CheckBoxAngle.Visible = False
        '
        'BtnSaveArc
        '
        Me.BtnSaveArc.Location = New System.Drawing.Point(548, 364)
        Me.BtnSaveArc.Name = "BtnSaveArc"
        Me.BtnSaveArc.Size = New System.Drawing.Size(141, 23)
        Me.BtnSaveArc.TabIndex = 6
        Me.BtnSaveArc.Text = "保存成为文件"
        Me.BtnSaveArc.UseVisualStyleBackColor = True
        Me.BtnSaveArc.Visible = False
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(548, 302)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(141, 23)
        Me.Button5.TabIndex = 6
        Me.Button5.Text = "调用已有轴网"
        Me.Button5.UseVisualStyleBackColor = True
        Me.Button5.Visible = False
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.ArcRadioFx)
        Me.GroupBox6.Controls.Add(Me.ArcRadioZx)
        Me.GroupBox6.Location = New System.Drawing.Point(400, 335)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(109, 77)
        Me.GroupBox6.TabIndex = 5
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "轴号排序"
        '
        'ArcRadioFx
        '
        Me.ArcRadioFx.AutoSize = True
        Me.ArcRadioFx.Location = New System.Drawing.Point(8, 40)
        Me.ArcRadioFx.Name = "ArcRadioFx"
        Me.ArcRadioFx.Size = New System.Drawing.Size(95, 16)
        Me.ArcRadioFx.TabIndex = 1
        Me.ArcRadioFx.Text = "轴网反向排序"
        Me.ArcRadioFx.UseVisualStyleBackColor = True
        '
        'ArcRadioZx
        '
        Me.ArcRadioZx.AutoSize = True
        Me.ArcRadioZx.Checked = True
        Me.ArcRadioZx.Location = New System.Drawing.Point(6, 18)
        Me.ArcRadioZx.Name = "ArcRadioZx"
        Me.ArcRadioZx.Size = New System.Drawing.Size(95, 16)
        Me.ArcRadioZx.TabIndex = 1
        Me.ArcRadioZx.TabStop = True
        Me.ArcRadioZx.Text = "轴网正向排序"
        Me.ArcRadioZx.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.txtAngleArc)
        Me.GroupBox5.Controls.Add(Me.RadioY)
        Me.GroupBox5.Controls.Add(Me.RadioX)
        Me.GroupBox5.Controls.Add(Me.RadioAngle)
        Me.GroupBox5.Location = New System.Drawing.Point(191, 335)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(167, 89)
        Me.GroupBox5.TabIndex = 5
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "轴网对齐"
        '
        'txtAngleArc
        '
        Me.txtAngleArc.Location = New System.Drawing.Point(107, 15)
        Me.txtAngleArc.Name = "txtAngleArc"
        Me.txtAngleArc.Size = New System.Drawing.Size(53, 21)
        Me.txtAngleArc.TabIndex = 2
        Me.txtAngleArc.Text = "0"
        '
        'RadioY
        '
        Me.RadioY.AutoSize = True
        Me.RadioY.Location = New System.Drawing.Point(6, 64)
        Me.RadioY.Name = "RadioY"
        Me.RadioY.Size = New System.Drawing.Size(125, 16)
        Me.RadioY.TabIndex = 1
        Me.RadioY.Text = "终止轴线与Y轴对齐"
        Me.RadioY.UseVisualStyleBackColor = True
        '
        'RadioX
        '
        Me.RadioX.AutoSize = True
        Me.RadioX.Location = New System.Drawing.Point(6, 42)
        Me.RadioX.Name = "RadioX"
        Me.RadioX.Size = New System.Drawing.Size(125, 16)
        Me.RadioX.TabIndex = 1
        Me.RadioX.Text = "终止轴线与X轴对齐"
        Me.RadioX.UseVisualStyleBackColor = True
        '
        'RadioAngle
        '
        Me.RadioAngle.AutoSize = True
        Me.RadioAngle.Checked = True
        Me.RadioAngle.Location = New System.Drawing.Point(6, 20)
        Me.RadioAngle.Name = "RadioAngle"
        Me.RadioAngle.Size = New System.Drawing.Size(95, 16)
        Me.RadioAngle.TabIndex = 1
        Me.RadioAngle.TabStop = True
        Me.RadioAngle.Text = "轴网旋转角度"
        Me.RadioAngle.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.RadioEnd)
        Me.GroupBox4.Controls.Add(Me.RadioStar)
        Me.GroupBox4.Controls.Add(Me.CheckBoxLength)
        Me.GroupBox4.Location = New System.Drawing.Point(20, 333)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(131, 91)
        Me.GroupBox4.TabIndex = 5
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "轴号标注"
        '
        'RadioEnd
        '
        Me.RadioEnd.AutoSize = True
        Me.RadioEnd.Location = New System.Drawing.Point(22, 68)
        Me.RadioEnd.Name = "RadioEnd"
        Me.RadioEnd.Size = New System.Drawing.Size(95, 16)
        Me.RadioEnd.TabIndex = 1
        Me.RadioEnd.Text = "标注在终止边"
        Me.RadioEnd.UseVisualStyleBackColor = True
        '
        'RadioStar
        '
        Me.RadioStar.AutoSize = True
        Me.RadioStar.Checked = True
        Me.RadioStar.Location = New System.Drawing.Point(22, 46)
        Me.RadioStar.Name = "RadioStar"
        Me.RadioStar.Size = New System.Drawing.Size(95, 16)
        Me.RadioStar.TabIndex = 1
        Me.RadioStar.TabStop = True
        Me.RadioStar.Text = "标注在起始边"
        Me.RadioStar.UseVisualStyleBackColor = True
        '
        'CheckBoxLength
        '
        Me.CheckBoxLength.AutoSize = True
        Me.CheckBoxLength.Checked = True
        Me.CheckBoxLength.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxLength.Location = New System.Drawing.Point(12, 24)
        Me.CheckBoxLength.Name = "CheckBoxLength"
        Me.CheckBoxLength.Size = New System.Drawing.Size(72, 16)
        Me.CheckBoxLength.TabIndex = 0
        Me.CheckBoxLength.Text = "标注进深"
        Me.CheckBoxLength.UseVisualStyleBackColor = True
        '
        'BtnClearArc
        '
        Me.BtnClearArc.Location = New System.Drawing.Point(419, 302)
        Me.BtnClearArc.Name = "BtnClearArc"
        Me.BtnClearArc.Size = New System.Drawing.Size(75, 23)
        Me.BtnClearArc.TabIndex = 4
        Me.BtnClearArc.Text = "清除"
        Me.BtnClearArc.UseVisualStyleBackColor = True
        '
        'BtnInsertArc
        '
        Me.BtnInsertArc.Location = New System.Drawing.Point(299, 302)
        Me.BtnInsertArc.Name = "BtnInsertArc"
        Me.BtnInsertArc.Size = New System.Drawing.Size(75, 23)
        Me.BtnInsertArc.TabIndex = 4
        Me.BtnInsertArc.Text = "改变插入点"
        Me.BtnInsertArc.UseVisualStyleBackColor = True
        '
        'txtRadius
        '
        Me.txtRadius.Location = New System.Drawing.Point(67, 302)
        Me.txtRadius.Name = "txtRadius"
        Me.txtRadius.Size = New System.Drawing.Size(74, 21)
        Me.txtRadius.TabIndex = 3
        Me.txtRadius.Text = "5000"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 307)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 12)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "起始半径"
        '
        'TabCtrArc
        '
        Me.TabCtrArc.ContextMenuStrip = Me.PopMune
        Me.TabCtrArc.Controls.Add(Me.TabPageAngle)
        Me.TabCtrArc.Controls.Add(Me.TabPageLength)
        Me.TabCtrArc.Location = New System.Drawing.Point(412, 0)
        Me.TabCtrArc.Name = "TabCtrArc"
        Me.TabCtrArc.SelectedIndex = 0
        Me.TabCtrArc.Size = New System.Drawing.Size(298, 300)
        Me.TabCtrArc.TabIndex = 1
        '
        'TabPageAngle
        '
        Me.TabPageAngle.Controls.Add(Me.ComboDefValue1)
        Me.TabPageAngle.Controls.Add(Me.grdAngle)
        Me.TabPageAngle.Location = New System.Drawing.Point(4, 22)
        Me.TabPageAngle.Name = "TabPageAngle"
        Me.TabPageAngle.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageAngle.Size = New System.Drawing.Size(290, 274)
        Me.TabPageAngle.TabIndex = 0
        Me.TabPageAngle.Tag = "1"
        Me.TabPageAngle.Text = "圆心角"
        Me.TabPageAngle.UseVisualStyleBackColor = True
        '
        'ComboDefValue1
        '
        Me.ComboDefValue1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ComboDefValue1.FormattingEnabled = True
        Me.ComboDefValue1.Items.AddRange(New Object() {"30", "40", "45", "55", "60"})
        Me.ComboDefValue1.Location = New System.Drawing.Point(90, 177)
        Me.ComboDefValue1.Name = "ComboDefValue1"
        Me.ComboDefValue1.Size = New System.Drawing.Size(121, 20)
        Me.ComboDefValue1.TabIndex = 6
        Me.ComboDefValue1.Visible = False
        '
        'grdAngle
        '
        Me.grdAngle.AllowUserToResizeRows = False
        Me.grdAngle.BackgroundColor = System.Drawing.SystemColors.HighlightText
        Me.grdAngle.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdAngle.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        Me.grdAngle.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.grdAngle.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column21, Me.Column22, Me.Column23, Me.Column24, Me.Column25})
        Me.grdAngle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdAngle.Location = New System.Drawing.Point(3, 3)
        Me.grdAngle.Name = "grdAngle"
        Me.grdAngle.RowHeadersVisible = False
        Me.grdAngle.RowTemplate.Height = 23
        Me.grdAngle.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.grdAngle.Size = New System.Drawing.Size(284, 268)
        Me.grdAngle.TabIndex = 0
        '
        'Column21
        '
        DataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.Color.Black
        Me.Column21.DefaultCellStyle = DataGridViewCellStyle10
        Me.Column21.HeaderText = "序号"
        Me.Column21.Name = "Column21"
        Me.Column21.ReadOnly = True
        Me.Column21.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column21.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column21.Width = 40
        '
        'Column22
        '
        Me.Column22.HeaderText = "圆心角"
        Me.Column22.Name = "Column22"
        Me.Column22.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column22.Width = 50
        '
        'Column23
        '
        Me.Column23.HeaderText = "数目"
        Me.Column23.Name = "Column23"
        Me.Column23.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column23.Width = 50
        '
        'Column24
        '
        Me.Column24.HeaderText = "起始轴号"
        Me.Column24.Name = "Column24"
        Me.Column24.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column24.Width = 70
        '
        'Column25
        '
        Me.Column25.HeaderText = "终止轴号"
        Me.Column25.Name = "Column25"
        Me.Column25.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column25.Width = 70
        '
        'TabPageLength
        '
        Me.TabPageLength.Controls.Add(Me.grdLength)
        Me.TabPageLength.Location = New System.Drawing.Point(4, 22)
        Me.TabPageLength.Name = "TabPageLength"
        Me.TabPageLength.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageLength.Size = New System.Drawing.Size(290, 274)
        Me.TabPageLength.TabIndex = 1
        Me.TabPageLength.Tag = "1"
        Me.TabPageLength.Text = "进深"
        Me.TabPageLength.UseVisualStyleBackColor = True
        '
        'grdLength
        '
        Me.grdLength.AllowUserToResizeRows = False
        Me.grdLength.BackgroundColor = System.Drawing.SystemColors.HighlightText
        Me.grdLength.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdLength.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        Me.grdLength.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.grdLength.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column26, Me.Column27, Me.Column28, Me.Column29, Me.Column30})
        Me.grdLength.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdLength.Location = New System.Drawing.Point(3, 3)
        Me.grdLength.Name = "grdLength"
        Me.grdLength.RowHeadersVisible = False
        Me.grdLength.RowTemplate.Height = 23
        Me.grdLength.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.grdLength.Size = New System.Drawing.Size(284, 268)
        Me.grdLength.TabIndex = 0
        '
        'Column26
        '
        DataGridViewCellStyle11.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.Color.Black
        Me.Column26.DefaultCellStyle = DataGridViewCellStyle11
        Me.Column26.HeaderText = "序号"
        Me.Column26.Name = "Column26"
        Me.Column26.ReadOnly = True
        Me.Column26.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column26.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column26.Width = 40
        '
        'Column27
        '
        Me.Column27.HeaderText = "进深"
        Me.Column27.Name = "Column27"
        Me.Column27.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column27.Width = 50
        '
        'Column28
        '
        Me.Column28.HeaderText = "跨数"
        Me.Column28.Name = "Column28"
        Me.Column28.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column28.Width = 50
        '
        'Column29
        '
        Me.Column29.HeaderText = "起始轴号"
        Me.Column29.Name = "Column29"
        Me.Column29.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column29.Width = 70
        '
        'Column30
        '
        Me.Column30.HeaderText = "终止轴号"
        Me.Column30.Name = "Column30"
        Me.Column30.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column30.Width = 70
        '
        'pnlShowArc
        '
        Me.pnlShowArc.BackColor = System.Drawing.SystemColors.ControlText
        Me.pnlShowArc.Location = New System.Drawing.Point(0, 0)
        Me.pnlShowArc.Name = "pnlShowArc"
        Me.pnlShowArc.Size = New System.Drawing.Size(412, 300)
        Me.pnlShowArc.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioAcr)
        Me.GroupBox1.Controls.Add(Me.RadioLine)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(189, 39)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        '
        'RadioAcr
        '
        Me.RadioAcr.AutoSize = True
        Me.RadioAcr.Location = New System.Drawing.Point(115, 14)
        Me.RadioAcr.Name = "RadioAcr"
        Me.RadioAcr.Size = New System.Drawing.Size(71, 16)
        Me.RadioAcr.TabIndex = 0
        Me.RadioAcr.Text = "弧线轴网"
        Me.RadioAcr.UseVisualStyleBackColor = True
        '
        'RadioLine
        '
        Me.RadioLine.AutoSize = True
        Me.RadioLine.Checked = True
        Me.RadioLine.Location = New System.Drawing.Point(20, 14)
        Me.RadioLine.Name = "RadioLine"
        Me.RadioLine.Size = New System.Drawing.Size(71, 16)
        Me.RadioLine.TabIndex = 0
        Me.RadioLine.TabStop = True
        Me.RadioLine.Text = "直线轴网"
        Me.RadioLine.UseVisualStyleBackColor = True
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.FileName = "OpenFileDialog1"
        Me.OpenFileDialog.Filter = "轴网文件(*.axis)|*.axis"
        Me.OpenFileDialog.InitialDirectory = "C:/"
        Me.OpenFileDialog.Title = "导入轴网"
        '
        'LaberrorMsg
        '
        Me.LaberrorMsg.AutoSize = True
        Me.LaberrorMsg.ForeColor = System.Drawing.Color.Red
        Me.LaberrorMsg.Location = New System.Drawing.Point(517, 43)
        Me.LaberrorMsg.Name = "LaberrorMsg"
        Me.LaberrorMsg.Size = New System.Drawing.Size(0, 12)
        Me.LaberrorMsg.TabIndex = 12
        '
        'CreateAxesForm
        '
        Me.AcceptButton = Me.BtnOk
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(723, 528)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.LaberrorMsg)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CreateAxesForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "轴网"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.TabCtr.ResumeLayout(False)
        Me.PopMune.ResumeLayout(False)
        Me.TabPageDown.ResumeLayout(False)
        CType(Me.grdDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageLeft.ResumeLayout(False)
        CType(Me.grdLeft, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageUp.ResumeLayout(False)
        CType(Me.grdUp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageRight.ResumeLayout(False)
        CType(Me.grdRight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.TabCtrArc.ResumeLayout(False)
        Me.TabPageAngle.ResumeLayout(False)
        CType(Me.grdAngle, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageLength.ResumeLayout(False)
        CType(Me.grdLength, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
