Partial Class FormulaForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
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
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormulaForm))
        Me.BottomToolStripPanel = New System.Windows.Forms.ToolStripPanel()
        Me.TopToolStripPanel = New System.Windows.Forms.ToolStripPanel()
        Me.RightToolStripPanel = New System.Windows.Forms.ToolStripPanel()
        Me.LeftToolStripPanel = New System.Windows.Forms.ToolStripPanel()
        Me.ContentPanel = New System.Windows.Forms.ToolStripContentPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.cboxCS = New System.Windows.Forms.ComboBox()
        Me.cboxDw = New System.Windows.Forms.ComboBox()
        Me.btnAddChild = New System.Windows.Forms.Button()
        Me.btnAddParent = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.ForDown = New System.Windows.Forms.Button()
        Me.ForUp = New System.Windows.Forms.Button()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.ButQdDeFrom = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.grdQdDe = New System.Windows.Forms.DataGridView()
        Me.TextWrong = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.BtnRightZ = New System.Windows.Forms.Button()
        Me.BtnLeftZ = New System.Windows.Forms.Button()
        Me.BtnReduction = New System.Windows.Forms.Button()
        Me.BtnAdd = New System.Windows.Forms.Button()
        Me.BtnBracketsRight = New System.Windows.Forms.Button()
        Me.BtnBracketsLeft = New System.Windows.Forms.Button()
        Me.BtnDivide = New System.Windows.Forms.Button()
        Me.BtnMultiply = New System.Windows.Forms.Button()
        Me.BtnSqrt = New System.Windows.Forms.Button()
        Me.BtnCot = New System.Windows.Forms.Button()
        Me.BtnTan = New System.Windows.Forms.Button()
        Me.BtnCos = New System.Windows.Forms.Button()
        Me.BtnSin = New System.Windows.Forms.Button()
        Me.BtnDellte = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboZDY = New System.Windows.Forms.ComboBox()
        Me.SplitQdDe = New System.Windows.Forms.SplitContainer()
        Me.grdQD = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabDE = New System.Windows.Forms.TabControl()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.grdde = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.Listpubsysxmtz = New System.Windows.Forms.ListBox()
        Me.BtnToEidt = New System.Windows.Forms.Button()
        Me.TabCtr = New System.Windows.Forms.TabControl()
        Me.tabfbfxgc = New System.Windows.Forms.TabPage()
        Me.tabcsxmgc = New System.Windows.Forms.TabPage()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.down = New System.Windows.Forms.Button()
        Me.up = New System.Windows.Forms.Button()
        Me.GrdGjName = New System.Windows.Forms.DataGridView()
        Me.dy_id = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.s = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dy_orderid = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BtnEntersg = New System.Windows.Forms.Button()
        Me.BtnCopy = New System.Windows.Forms.Button()
        Me.del = New System.Windows.Forms.Button()
        Me.add = New System.Windows.Forms.Button()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TableId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.parent_id = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.qd_no = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.qd_name = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colProp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colIsCs = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.qd_dw = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.result = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.formula = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colIsInsert = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel8.SuspendLayout()
        CType(Me.grdQdDe, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel4.SuspendLayout()
        CType(Me.SplitQdDe, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitQdDe.Panel1.SuspendLayout()
        Me.SplitQdDe.Panel2.SuspendLayout()
        Me.SplitQdDe.SuspendLayout()
        CType(Me.grdQD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabDE.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        CType(Me.grdde, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        Me.TabCtr.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.GrdGjName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BottomToolStripPanel
        '
        Me.BottomToolStripPanel.Location = New System.Drawing.Point(0, 0)
        Me.BottomToolStripPanel.Name = "BottomToolStripPanel"
        Me.BottomToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.BottomToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.BottomToolStripPanel.Size = New System.Drawing.Size(0, 0)
        '
        'TopToolStripPanel
        '
        Me.TopToolStripPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopToolStripPanel.Name = "TopToolStripPanel"
        Me.TopToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.TopToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.TopToolStripPanel.Size = New System.Drawing.Size(0, 0)
        '
        'RightToolStripPanel
        '
        Me.RightToolStripPanel.Location = New System.Drawing.Point(0, 0)
        Me.RightToolStripPanel.Name = "RightToolStripPanel"
        Me.RightToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.RightToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.RightToolStripPanel.Size = New System.Drawing.Size(0, 0)
        '
        'LeftToolStripPanel
        '
        Me.LeftToolStripPanel.Location = New System.Drawing.Point(0, 0)
        Me.LeftToolStripPanel.Name = "LeftToolStripPanel"
        Me.LeftToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.LeftToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.LeftToolStripPanel.Size = New System.Drawing.Size(0, 0)
        '
        'ContentPanel
        '
        Me.ContentPanel.AutoScroll = True
        Me.ContentPanel.Size = New System.Drawing.Size(1003, 637)
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.SplitContainer1)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1160, 613)
        Me.Panel1.TabIndex = 0
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(188, 2)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel3)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.ComboZDY)
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitQdDe)
        Me.SplitContainer1.Panel2.Controls.Add(Me.BtnToEidt)
        Me.SplitContainer1.Panel2.Controls.Add(Me.TabCtr)
        Me.SplitContainer1.Size = New System.Drawing.Size(972, 608)
        Me.SplitContainer1.SplitterDistance = 605
        Me.SplitContainer1.TabIndex = 33
        '
        'Panel3
        '
        Me.Panel3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.Add(Me.cboxCS)
        Me.Panel3.Controls.Add(Me.cboxDw)
        Me.Panel3.Controls.Add(Me.btnAddChild)
        Me.Panel3.Controls.Add(Me.btnAddParent)
        Me.Panel3.Controls.Add(Me.Button1)
        Me.Panel3.Controls.Add(Me.ForDown)
        Me.Panel3.Controls.Add(Me.ForUp)
        Me.Panel3.Controls.Add(Me.Panel8)
        Me.Panel3.Controls.Add(Me.Label2)
        Me.Panel3.Controls.Add(Me.grdQdDe)
        Me.Panel3.Controls.Add(Me.TextWrong)
        Me.Panel3.Controls.Add(Me.Label1)
        Me.Panel3.Controls.Add(Me.Panel4)
        Me.Panel3.Controls.Add(Me.BtnDellte)
        Me.Panel3.Controls.Add(Me.Label3)
        Me.Panel3.Location = New System.Drawing.Point(0, 1)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(602, 612)
        Me.Panel3.TabIndex = 1
        '
        'cboxCS
        '
        Me.cboxCS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxCS.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cboxCS.FormattingEnabled = True
        Me.cboxCS.Items.AddRange(New Object() {"是", "否"})
        Me.cboxCS.Location = New System.Drawing.Point(177, 349)
        Me.cboxCS.Name = "cboxCS"
        Me.cboxCS.Size = New System.Drawing.Size(121, 24)
        Me.cboxCS.TabIndex = 45
        Me.cboxCS.Visible = False
        '
        'cboxDw
        '
        Me.cboxDw.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxDw.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cboxDw.FormattingEnabled = True
        Me.cboxDw.Items.AddRange(New Object() {"无", "人", "米", "支"})
        Me.cboxDw.Location = New System.Drawing.Point(178, 304)
        Me.cboxDw.Name = "cboxDw"
        Me.cboxDw.Size = New System.Drawing.Size(121, 24)
        Me.cboxDw.TabIndex = 44
        Me.cboxDw.Visible = False
        '
        'btnAddChild
        '
        Me.btnAddChild.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAddChild.Location = New System.Drawing.Point(85, 572)
        Me.btnAddChild.Name = "btnAddChild"
        Me.btnAddChild.Size = New System.Drawing.Size(75, 23)
        Me.btnAddChild.TabIndex = 43
        Me.btnAddChild.Text = "添加明细"
        Me.btnAddChild.UseVisualStyleBackColor = True
        '
        'btnAddParent
        '
        Me.btnAddParent.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAddParent.Location = New System.Drawing.Point(4, 572)
        Me.btnAddParent.Name = "btnAddParent"
        Me.btnAddParent.Size = New System.Drawing.Size(75, 23)
        Me.btnAddParent.TabIndex = 42
        Me.btnAddParent.Text = "添加父节点"
        Me.btnAddParent.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(178, 526)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(53, 23)
        Me.Button1.TabIndex = 41
        Me.Button1.Text = "插入"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'ForDown
        '
        Me.ForDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ForDown.Location = New System.Drawing.Point(119, 526)
        Me.ForDown.Name = "ForDown"
        Me.ForDown.Size = New System.Drawing.Size(53, 23)
        Me.ForDown.TabIndex = 40
        Me.ForDown.Text = "下移"
        Me.ForDown.UseVisualStyleBackColor = True
        '
        'ForUp
        '
        Me.ForUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ForUp.Location = New System.Drawing.Point(61, 526)
        Me.ForUp.Name = "ForUp"
        Me.ForUp.Size = New System.Drawing.Size(52, 23)
        Me.ForUp.TabIndex = 39
        Me.ForUp.Text = "上移"
        Me.ForUp.UseVisualStyleBackColor = True
        '
        'Panel8
        '
        Me.Panel8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel8.BackColor = System.Drawing.Color.SkyBlue
        Me.Panel8.Controls.Add(Me.ButQdDeFrom)
        Me.Panel8.Location = New System.Drawing.Point(590, 0)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(10, 610)
        Me.Panel8.TabIndex = 37
        '
        'ButQdDeFrom
        '
        Me.ButQdDeFrom.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ButQdDeFrom.BackColor = System.Drawing.Color.Yellow
        Me.ButQdDeFrom.Cursor = System.Windows.Forms.Cursors.PanEast
        Me.ButQdDeFrom.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButQdDeFrom.Font = New System.Drawing.Font("宋体", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ButQdDeFrom.Location = New System.Drawing.Point(0, 243)
        Me.ButQdDeFrom.Name = "ButQdDeFrom"
        Me.ButQdDeFrom.Size = New System.Drawing.Size(5, 100)
        Me.ButQdDeFrom.TabIndex = 19
        Me.ButQdDeFrom.Text = ">" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "<"
        Me.ButQdDeFrom.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.DeepPink
        Me.Label2.Location = New System.Drawing.Point(344, 7)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(185, 12)
        Me.Label2.TabIndex = 31
        Me.Label2.Text = "*注：所有输入均为半角英文输入"
        '
        'grdQdDe
        '
        Me.grdQdDe.AllowUserToAddRows = False
        Me.grdQdDe.AllowUserToResizeRows = False
        Me.grdQdDe.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdQdDe.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCellsExceptHeaders
        Me.grdQdDe.BackgroundColor = System.Drawing.SystemColors.HighlightText
        Me.grdQdDe.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdQdDe.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.[Raised]
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.Silver
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdQdDe.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.grdQdDe.ColumnHeadersHeight = 20
        Me.grdQdDe.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.grdQdDe.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.TableId, Me.parent_id, Me.DataGridViewTextBoxColumn1, Me.qd_no, Me.qd_name, Me.colProp, Me.colIsCs, Me.qd_dw, Me.result, Me.formula, Me.colIsInsert})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.GradientActiveCaption
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdQdDe.DefaultCellStyle = DataGridViewCellStyle2
        Me.grdQdDe.Location = New System.Drawing.Point(3, 55)
        Me.grdQdDe.MultiSelect = False
        Me.grdQdDe.Name = "grdQdDe"
        Me.grdQdDe.RowHeadersVisible = False
        Me.grdQdDe.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.GradientActiveCaption
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdQdDe.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.grdQdDe.RowTemplate.Height = 23
        Me.grdQdDe.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.grdQdDe.Size = New System.Drawing.Size(584, 461)
        Me.grdQdDe.TabIndex = 24
        '
        'TextWrong
        '
        Me.TextWrong.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextWrong.BackColor = System.Drawing.SystemColors.HighlightText
        Me.TextWrong.Location = New System.Drawing.Point(290, 26)
        Me.TextWrong.Name = "TextWrong"
        Me.TextWrong.Size = New System.Drawing.Size(286, 21)
        Me.TextWrong.TabIndex = 29
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(231, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 28
        Me.Label1.Text = "验算消息"
        '
        'Panel4
        '
        Me.Panel4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel4.Controls.Add(Me.Button15)
        Me.Panel4.Controls.Add(Me.BtnRightZ)
        Me.Panel4.Controls.Add(Me.BtnLeftZ)
        Me.Panel4.Controls.Add(Me.BtnReduction)
        Me.Panel4.Controls.Add(Me.BtnAdd)
        Me.Panel4.Controls.Add(Me.BtnBracketsRight)
        Me.Panel4.Controls.Add(Me.BtnBracketsLeft)
        Me.Panel4.Controls.Add(Me.BtnDivide)
        Me.Panel4.Controls.Add(Me.BtnMultiply)
        Me.Panel4.Controls.Add(Me.BtnSqrt)
        Me.Panel4.Controls.Add(Me.BtnCot)
        Me.Panel4.Controls.Add(Me.BtnTan)
        Me.Panel4.Controls.Add(Me.BtnCos)
        Me.Panel4.Controls.Add(Me.BtnSin)
        Me.Panel4.Location = New System.Drawing.Point(290, 522)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(297, 85)
        Me.Panel4.TabIndex = 27
        '
        'Button15
        '
        Me.Button15.Location = New System.Drawing.Point(168, 59)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(118, 25)
        Me.Button15.TabIndex = 13
        Me.Button15.Text = "数据类型转换"
        Me.Button15.UseVisualStyleBackColor = True
        '
        'BtnRightZ
        '
        Me.BtnRightZ.Location = New System.Drawing.Point(224, 34)
        Me.BtnRightZ.Name = "BtnRightZ"
        Me.BtnRightZ.Size = New System.Drawing.Size(50, 25)
        Me.BtnRightZ.TabIndex = 12
        Me.BtnRightZ.Text = "】"
        Me.BtnRightZ.UseVisualStyleBackColor = True
        '
        'BtnLeftZ
        '
        Me.BtnLeftZ.Location = New System.Drawing.Point(224, 1)
        Me.BtnLeftZ.Name = "BtnLeftZ"
        Me.BtnLeftZ.Size = New System.Drawing.Size(50, 25)
        Me.BtnLeftZ.TabIndex = 11
        Me.BtnLeftZ.Text = "【"
        Me.BtnLeftZ.UseVisualStyleBackColor = True
        '
        'BtnReduction
        '
        Me.BtnReduction.Location = New System.Drawing.Point(56, 32)
        Me.BtnReduction.Name = "BtnReduction"
        Me.BtnReduction.Size = New System.Drawing.Size(50, 25)
        Me.BtnReduction.TabIndex = 10
        Me.BtnReduction.Text = "-"
        Me.BtnReduction.UseVisualStyleBackColor = True
        '
        'BtnAdd
        '
        Me.BtnAdd.Location = New System.Drawing.Point(0, 34)
        Me.BtnAdd.Name = "BtnAdd"
        Me.BtnAdd.Size = New System.Drawing.Size(50, 25)
        Me.BtnAdd.TabIndex = 9
        Me.BtnAdd.Text = "+"
        Me.BtnAdd.UseVisualStyleBackColor = True
        '
        'BtnBracketsRight
        '
        Me.BtnBracketsRight.Location = New System.Drawing.Point(112, 57)
        Me.BtnBracketsRight.Name = "BtnBracketsRight"
        Me.BtnBracketsRight.Size = New System.Drawing.Size(50, 25)
        Me.BtnBracketsRight.TabIndex = 8
        Me.BtnBracketsRight.Text = "）"
        Me.BtnBracketsRight.UseVisualStyleBackColor = True
        '
        'BtnBracketsLeft
        '
        Me.BtnBracketsLeft.Location = New System.Drawing.Point(56, 57)
        Me.BtnBracketsLeft.Name = "BtnBracketsLeft"
        Me.BtnBracketsLeft.Size = New System.Drawing.Size(50, 25)
        Me.BtnBracketsLeft.TabIndex = 7
        Me.BtnBracketsLeft.Text = "（"
        Me.BtnBracketsLeft.UseVisualStyleBackColor = True
        '
        'BtnDivide
        '
        Me.BtnDivide.Location = New System.Drawing.Point(168, 32)
        Me.BtnDivide.Name = "BtnDivide"
        Me.BtnDivide.Size = New System.Drawing.Size(50, 25)
        Me.BtnDivide.TabIndex = 6
        Me.BtnDivide.Text = "/"
        Me.BtnDivide.UseVisualStyleBackColor = True
        '
        'BtnMultiply
        '
        Me.BtnMultiply.Location = New System.Drawing.Point(112, 32)
        Me.BtnMultiply.Name = "BtnMultiply"
        Me.BtnMultiply.Size = New System.Drawing.Size(50, 25)
        Me.BtnMultiply.TabIndex = 5
        Me.BtnMultiply.Text = "*"
        Me.BtnMultiply.UseVisualStyleBackColor = True
        '
        'BtnSqrt
        '
        Me.BtnSqrt.Location = New System.Drawing.Point(0, 57)
        Me.BtnSqrt.Name = "BtnSqrt"
        Me.BtnSqrt.Size = New System.Drawing.Size(50, 25)
        Me.BtnSqrt.TabIndex = 4
        Me.BtnSqrt.Text = "√"
        Me.BtnSqrt.UseVisualStyleBackColor = True
        '
        'BtnCot
        '
        Me.BtnCot.Location = New System.Drawing.Point(168, 1)
        Me.BtnCot.Name = "BtnCot"
        Me.BtnCot.Size = New System.Drawing.Size(50, 25)
        Me.BtnCot.TabIndex = 3
        Me.BtnCot.Text = "COT"
        Me.BtnCot.UseVisualStyleBackColor = True
        '
        'BtnTan
        '
        Me.BtnTan.Location = New System.Drawing.Point(112, 3)
        Me.BtnTan.Name = "BtnTan"
        Me.BtnTan.Size = New System.Drawing.Size(50, 25)
        Me.BtnTan.TabIndex = 2
        Me.BtnTan.Text = "TAN"
        Me.BtnTan.UseVisualStyleBackColor = True
        '
        'BtnCos
        '
        Me.BtnCos.Location = New System.Drawing.Point(56, 3)
        Me.BtnCos.Name = "BtnCos"
        Me.BtnCos.Size = New System.Drawing.Size(50, 25)
        Me.BtnCos.TabIndex = 1
        Me.BtnCos.Text = "COS"
        Me.BtnCos.UseVisualStyleBackColor = True
        '
        'BtnSin
        '
        Me.BtnSin.Location = New System.Drawing.Point(0, 3)
        Me.BtnSin.Name = "BtnSin"
        Me.BtnSin.Size = New System.Drawing.Size(50, 25)
        Me.BtnSin.TabIndex = 0
        Me.BtnSin.Text = "SIN"
        Me.BtnSin.UseVisualStyleBackColor = True
        '
        'BtnDellte
        '
        Me.BtnDellte.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDellte.Location = New System.Drawing.Point(3, 526)
        Me.BtnDellte.Name = "BtnDellte"
        Me.BtnDellte.Size = New System.Drawing.Size(52, 23)
        Me.BtnDellte.TabIndex = 26
        Me.BtnDellte.Text = "删除"
        Me.BtnDellte.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(16, 29)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(113, 12)
        Me.Label3.TabIndex = 23
        Me.Label3.Text = "单价构成（定额）："
        '
        'ComboZDY
        '
        Me.ComboZDY.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboZDY.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboZDY.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboZDY.FormattingEnabled = True
        Me.ComboZDY.Location = New System.Drawing.Point(5, 35)
        Me.ComboZDY.Name = "ComboZDY"
        Me.ComboZDY.Size = New System.Drawing.Size(355, 20)
        Me.ComboZDY.TabIndex = 1
        '
        'SplitQdDe
        '
        Me.SplitQdDe.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitQdDe.Location = New System.Drawing.Point(3, 58)
        Me.SplitQdDe.Name = "SplitQdDe"
        Me.SplitQdDe.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitQdDe.Panel1
        '
        Me.SplitQdDe.Panel1.Controls.Add(Me.grdQD)
        '
        'SplitQdDe.Panel2
        '
        Me.SplitQdDe.Panel2.Controls.Add(Me.TabDE)
        Me.SplitQdDe.Size = New System.Drawing.Size(361, 547)
        Me.SplitQdDe.SplitterDistance = 315
        Me.SplitQdDe.TabIndex = 2
        '
        'grdQD
        '
        Me.grdQD.AllowUserToAddRows = False
        Me.grdQD.AllowUserToResizeRows = False
        Me.grdQD.BackgroundColor = System.Drawing.SystemColors.HighlightText
        Me.grdQD.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.Color.Silver
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdQD.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.grdQD.ColumnHeadersHeight = 20
        Me.grdQD.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.grdQD.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4})
        Me.grdQD.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdQD.Location = New System.Drawing.Point(0, 0)
        Me.grdQD.Name = "grdQD"
        Me.grdQD.ReadOnly = True
        Me.grdQD.RowHeadersVisible = False
        Me.grdQD.RowTemplate.Height = 23
        Me.grdQD.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grdQD.Size = New System.Drawing.Size(361, 315)
        Me.grdQD.TabIndex = 2
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "标号"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn2.Width = 80
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "构件名称"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn3.Width = 222
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "单位"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn4.Width = 44
        '
        'TabDE
        '
        Me.TabDE.Controls.Add(Me.TabPage3)
        Me.TabDE.Controls.Add(Me.TabPage4)
        Me.TabDE.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabDE.Location = New System.Drawing.Point(0, 0)
        Me.TabDE.Name = "TabDE"
        Me.TabDE.SelectedIndex = 0
        Me.TabDE.Size = New System.Drawing.Size(361, 228)
        Me.TabDE.TabIndex = 41
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.grdde)
        Me.TabPage3.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(353, 202)
        Me.TabPage3.TabIndex = 0
        Me.TabPage3.Text = "通用"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'grdde
        '
        Me.grdde.AllowUserToAddRows = False
        Me.grdde.AllowUserToDeleteRows = False
        Me.grdde.AllowUserToResizeRows = False
        Me.grdde.BackgroundColor = System.Drawing.SystemColors.HighlightText
        Me.grdde.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.Color.Silver
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdde.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.grdde.ColumnHeadersHeight = 20
        Me.grdde.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.grdde.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn11, Me.DataGridViewTextBoxColumn12, Me.Column16})
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdde.DefaultCellStyle = DataGridViewCellStyle6
        Me.grdde.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdde.Location = New System.Drawing.Point(3, 3)
        Me.grdde.MultiSelect = False
        Me.grdde.Name = "grdde"
        Me.grdde.ReadOnly = True
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdde.RowHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.grdde.RowHeadersVisible = False
        DataGridViewCellStyle8.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.grdde.RowsDefaultCellStyle = DataGridViewCellStyle8
        Me.grdde.RowTemplate.Height = 23
        Me.grdde.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grdde.Size = New System.Drawing.Size(347, 196)
        Me.grdde.TabIndex = 27
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.HeaderText = "标号"
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = True
        Me.DataGridViewTextBoxColumn11.Width = 80
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.HeaderText = "构件名称"
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.ReadOnly = True
        Me.DataGridViewTextBoxColumn12.Width = 222
        '
        'Column16
        '
        Me.Column16.HeaderText = "单位"
        Me.Column16.Name = "Column16"
        Me.Column16.ReadOnly = True
        Me.Column16.Width = 44
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.Listpubsysxmtz)
        Me.TabPage4.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(353, 202)
        Me.TabPage4.TabIndex = 1
        Me.TabPage4.Text = "系统项目体征"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'Listpubsysxmtz
        '
        Me.Listpubsysxmtz.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Listpubsysxmtz.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Listpubsysxmtz.FormattingEnabled = True
        Me.Listpubsysxmtz.HorizontalScrollbar = True
        Me.Listpubsysxmtz.ItemHeight = 12
        Me.Listpubsysxmtz.Location = New System.Drawing.Point(3, 3)
        Me.Listpubsysxmtz.Name = "Listpubsysxmtz"
        Me.Listpubsysxmtz.Size = New System.Drawing.Size(347, 196)
        Me.Listpubsysxmtz.TabIndex = 0
        '
        'BtnToEidt
        '
        Me.BtnToEidt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnToEidt.ForeColor = System.Drawing.SystemColors.MenuHighlight
        Me.BtnToEidt.Location = New System.Drawing.Point(258, 9)
        Me.BtnToEidt.Name = "BtnToEidt"
        Me.BtnToEidt.Size = New System.Drawing.Size(102, 23)
        Me.BtnToEidt.TabIndex = 1
        Me.BtnToEidt.Text = "跳转到构件列表"
        Me.BtnToEidt.UseVisualStyleBackColor = True
        '
        'TabCtr
        '
        Me.TabCtr.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabCtr.Controls.Add(Me.tabfbfxgc)
        Me.TabCtr.Controls.Add(Me.tabcsxmgc)
        Me.TabCtr.Location = New System.Drawing.Point(3, 14)
        Me.TabCtr.Name = "TabCtr"
        Me.TabCtr.SelectedIndex = 0
        Me.TabCtr.Size = New System.Drawing.Size(237, 21)
        Me.TabCtr.TabIndex = 33
        '
        'tabfbfxgc
        '
        Me.tabfbfxgc.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.tabfbfxgc.Location = New System.Drawing.Point(4, 22)
        Me.tabfbfxgc.Name = "tabfbfxgc"
        Me.tabfbfxgc.Padding = New System.Windows.Forms.Padding(3)
        Me.tabfbfxgc.Size = New System.Drawing.Size(229, 0)
        Me.tabfbfxgc.TabIndex = 0
        Me.tabfbfxgc.Text = "通用"
        Me.tabfbfxgc.UseVisualStyleBackColor = True
        '
        'tabcsxmgc
        '
        Me.tabcsxmgc.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.tabcsxmgc.Location = New System.Drawing.Point(4, 22)
        Me.tabcsxmgc.Name = "tabcsxmgc"
        Me.tabcsxmgc.Padding = New System.Windows.Forms.Padding(3)
        Me.tabcsxmgc.Size = New System.Drawing.Size(229, 0)
        Me.tabcsxmgc.TabIndex = 1
        Me.tabcsxmgc.Text = "系统项目体征"
        Me.tabcsxmgc.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.GroupBox1)
        Me.Panel2.Location = New System.Drawing.Point(0, 3)
        Me.Panel2.MinimumSize = New System.Drawing.Size(167, 4)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(184, 610)
        Me.Panel2.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.down)
        Me.GroupBox1.Controls.Add(Me.up)
        Me.GroupBox1.Controls.Add(Me.GrdGjName)
        Me.GroupBox1.Controls.Add(Me.BtnEntersg)
        Me.GroupBox1.Controls.Add(Me.BtnCopy)
        Me.GroupBox1.Controls.Add(Me.del)
        Me.GroupBox1.Controls.Add(Me.add)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(180, 606)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "构件列表"
        '
        'down
        '
        Me.down.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.down.Location = New System.Drawing.Point(86, 577)
        Me.down.Name = "down"
        Me.down.Size = New System.Drawing.Size(70, 23)
        Me.down.TabIndex = 36
        Me.down.Text = "下移"
        Me.down.UseVisualStyleBackColor = True
        '
        'up
        '
        Me.up.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.up.Location = New System.Drawing.Point(10, 577)
        Me.up.Name = "up"
        Me.up.Size = New System.Drawing.Size(70, 23)
        Me.up.TabIndex = 35
        Me.up.Text = "上移"
        Me.up.UseVisualStyleBackColor = True
        '
        'GrdGjName
        '
        Me.GrdGjName.AllowUserToAddRows = False
        Me.GrdGjName.AllowUserToResizeRows = False
        Me.GrdGjName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GrdGjName.BackgroundColor = System.Drawing.Color.White
        Me.GrdGjName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.GrdGjName.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GrdGjName.ColumnHeadersVisible = False
        Me.GrdGjName.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dy_id, Me.s, Me.dy_orderid})
        Me.GrdGjName.Location = New System.Drawing.Point(3, 17)
        Me.GrdGjName.Name = "GrdGjName"
        Me.GrdGjName.RowHeadersVisible = False
        Me.GrdGjName.RowTemplate.Height = 23
        Me.GrdGjName.Size = New System.Drawing.Size(174, 499)
        Me.GrdGjName.TabIndex = 34
        '
        'dy_id
        '
        Me.dy_id.HeaderText = "dy_id"
        Me.dy_id.Name = "dy_id"
        Me.dy_id.Visible = False
        '
        's
        '
        Me.s.HeaderText = "构件名称"
        Me.s.Name = "s"
        Me.s.Width = 171
        '
        'dy_orderid
        '
        Me.dy_orderid.HeaderText = "dy_orderid"
        Me.dy_orderid.Name = "dy_orderid"
        Me.dy_orderid.ReadOnly = True
        Me.dy_orderid.Visible = False
        '
        'BtnEntersg
        '
        Me.BtnEntersg.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnEntersg.Location = New System.Drawing.Point(86, 548)
        Me.BtnEntersg.Name = "BtnEntersg"
        Me.BtnEntersg.Size = New System.Drawing.Size(70, 23)
        Me.BtnEntersg.TabIndex = 33
        Me.BtnEntersg.Text = "复制至"
        Me.BtnEntersg.UseVisualStyleBackColor = True
        '
        'BtnCopy
        '
        Me.BtnCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnCopy.Location = New System.Drawing.Point(10, 548)
        Me.BtnCopy.Name = "BtnCopy"
        Me.BtnCopy.Size = New System.Drawing.Size(70, 23)
        Me.BtnCopy.TabIndex = 33
        Me.BtnCopy.Text = "复制"
        Me.BtnCopy.UseVisualStyleBackColor = True
        '
        'del
        '
        Me.del.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.del.Location = New System.Drawing.Point(86, 522)
        Me.del.Name = "del"
        Me.del.Size = New System.Drawing.Size(70, 23)
        Me.del.TabIndex = 33
        Me.del.Text = "删除"
        Me.del.UseVisualStyleBackColor = True
        '
        'add
        '
        Me.add.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.add.Location = New System.Drawing.Point(10, 522)
        Me.add.Name = "add"
        Me.add.Size = New System.Drawing.Size(70, 23)
        Me.add.TabIndex = 32
        Me.add.Text = "新增"
        Me.add.UseVisualStyleBackColor = True
        '
        'TabPage1
        '
        Me.TabPage1.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TabPage1.Location = New System.Drawing.Point(4, 21)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(171, 0)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "通用"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TabPage2.Location = New System.Drawing.Point(4, 21)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(171, 0)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "系统项目体征"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TableId
        '
        Me.TableId.HeaderText = "编号"
        Me.TableId.Name = "TableId"
        Me.TableId.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.TableId.Visible = False
        Me.TableId.Width = 35
        '
        'parent_id
        '
        Me.parent_id.HeaderText = "ParentId"
        Me.parent_id.Name = "parent_id"
        Me.parent_id.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.parent_id.Visible = False
        Me.parent_id.Width = 83
        '
        'DataGridViewTextBoxColumn1
        '
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DataGridViewTextBoxColumn1.DefaultCellStyle = DataGridViewCellStyle9
        Me.DataGridViewTextBoxColumn1.HeaderText = "标号"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn1.Width = 40
        '
        'qd_no
        '
        Me.qd_no.HeaderText = "清单定额"
        Me.qd_no.Name = "qd_no"
        Me.qd_no.ReadOnly = True
        Me.qd_no.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.qd_no.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'qd_name
        '
        Me.qd_name.HeaderText = "项目名称"
        Me.qd_name.Name = "qd_name"
        Me.qd_name.ReadOnly = True
        Me.qd_name.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.qd_name.Width = 150
        '
        'colProp
        '
        Me.colProp.HeaderText = "属性"
        Me.colProp.Name = "colProp"
        Me.colProp.ReadOnly = True
        Me.colProp.Width = 50
        '
        'colIsCs
        '
        Me.colIsCs.HeaderText = "系统计算"
        Me.colIsCs.Name = "colIsCs"
        Me.colIsCs.ReadOnly = True
        Me.colIsCs.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colIsCs.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colIsCs.Width = 60
        '
        'qd_dw
        '
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.qd_dw.DefaultCellStyle = DataGridViewCellStyle10
        Me.qd_dw.HeaderText = "单位"
        Me.qd_dw.Name = "qd_dw"
        Me.qd_dw.ReadOnly = True
        Me.qd_dw.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.qd_dw.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.qd_dw.Width = 50
        '
        'result
        '
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.result.DefaultCellStyle = DataGridViewCellStyle11
        Me.result.HeaderText = "计算结果"
        Me.result.Name = "result"
        Me.result.ReadOnly = True
        Me.result.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.result.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.result.Width = 50
        '
        'formula
        '
        Me.formula.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle13.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.formula.DefaultCellStyle = DataGridViewCellStyle13
        Me.formula.HeaderText = "计算式"
        Me.formula.Name = "formula"
        Me.formula.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.formula.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colIsInsert
        '
        Me.colIsInsert.HeaderText = "是否插入"
        Me.colIsInsert.Name = "colIsInsert"
        Me.colIsInsert.Visible = False
        '
        'FormulaForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1159, 614)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormulaForm"
        Me.ShowIcon = False
        Me.Text = "单价构成"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        CType(Me.grdQdDe, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel4.ResumeLayout(False)
        Me.SplitQdDe.Panel1.ResumeLayout(False)
        Me.SplitQdDe.Panel2.ResumeLayout(False)
        CType(Me.SplitQdDe, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitQdDe.ResumeLayout(False)
        CType(Me.grdQD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabDE.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        CType(Me.grdde, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        Me.TabCtr.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.GrdGjName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
