Partial Class ListEidt
    Inherits System.Windows.Forms.Form

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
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
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ListEidt))
        Me.BtnClose = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.BtnReset = New System.Windows.Forms.Button()
        Me.BtnPaste = New System.Windows.Forms.Button()
        Me.BtnCut = New System.Windows.Forms.Button()
        Me.ButCopy = New System.Windows.Forms.Button()
        Me.Butquent = New System.Windows.Forms.Button()
        Me.BtnMoveDownqd = New System.Windows.Forms.Button()
        Me.BtnDelqd = New System.Windows.Forms.Button()
        Me.BtnInsertkbqd = New System.Windows.Forms.Button()
        Me.BtnMoveUpqd = New System.Windows.Forms.Button()
        Me.grdQD = New System.Windows.Forms.DataGridView()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DE_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DE_NO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DE_NA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DE_DW = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabCtrde = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.BtnResetde = New System.Windows.Forms.Button()
        Me.Btnpasede = New System.Windows.Forms.Button()
        Me.Btncutde = New System.Windows.Forms.Button()
        Me.Btncopybde = New System.Windows.Forms.Button()
        Me.ButQuit = New System.Windows.Forms.Button()
        Me.grdDE = New System.Windows.Forms.DataGridView()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BtnMoveDownde = New System.Windows.Forms.Button()
        Me.BtnInserkbde = New System.Windows.Forms.Button()
        Me.BtnMoveUpde = New System.Windows.Forms.Button()
        Me.BtnDelde = New System.Windows.Forms.Button()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.WGridTzrn = New SolvoTixLib.WGridComboBox()
        Me.CheckTz = New System.Windows.Forms.CheckBox()
        Me.ButMoveDownEdit = New System.Windows.Forms.Button()
        Me.ButAddEdit = New System.Windows.Forms.Button()
        Me.ButMoveUPEdit = New System.Windows.Forms.Button()
        Me.ButDelEdit = New System.Windows.Forms.Button()
        Me.grdxmtz = New System.Windows.Forms.DataGridView()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabCtr = New System.Windows.Forms.TabControl()
        Me.Tabfbfxqd = New System.Windows.Forms.TabPage()
        Me.Tabcsxmqd = New System.Windows.Forms.TabPage()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TreeViewQD = New System.Windows.Forms.TreeView()
        Me.ListBoxSelDEK = New System.Windows.Forms.ListBox()
        Me.ComboSelKey = New System.Windows.Forms.ComboBox()
        Me.CBSelect = New System.Windows.Forms.CheckBox()
        Me.LdekName2 = New System.Windows.Forms.Label()
        Me.LdekName1 = New System.Windows.Forms.Label()
        Me.TreeViewDE = New System.Windows.Forms.TreeView()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.BtncsLoad = New System.Windows.Forms.Button()
        Me.BtnfbLoad = New System.Windows.Forms.Button()
        Me.BtnMoveDown = New System.Windows.Forms.Button()
        Me.grdZDY = New System.Windows.Forms.DataGridView()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BtnMoveUp = New System.Windows.Forms.Button()
        Me.BtnDel = New System.Windows.Forms.Button()
        Me.BtnAdd = New System.Windows.Forms.Button()
        Me.BtnSign = New System.Windows.Forms.Button()
        Me.BtnLoadQDMB = New System.Windows.Forms.Button()
        Me.BtnOutQDMB = New System.Windows.Forms.Button()
        Me.BtnDelQdDe = New System.Windows.Forms.Button()
        Me.Btnqdde = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.grdQD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabCtrde.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.grdDE, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.grdxmtz, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabCtr.SuspendLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.grdZDY, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BtnClose
        '
        Me.BtnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnClose.Location = New System.Drawing.Point(1199, 4)
        Me.BtnClose.Margin = New System.Windows.Forms.Padding(4)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(133, 29)
        Me.BtnClose.TabIndex = 3
        Me.BtnClose.Text = "关闭"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.SplitContainer1)
        Me.Panel1.Controls.Add(Me.Splitter1)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Location = New System.Drawing.Point(-3, 40)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1396, 756)
        Me.Panel1.TabIndex = 4
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(232, 0)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(4)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.TabCtr)
        Me.SplitContainer1.Panel1MinSize = 541
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer3)
        Me.SplitContainer1.Size = New System.Drawing.Size(1164, 756)
        Me.SplitContainer1.SplitterDistance = 751
        Me.SplitContainer1.SplitterWidth = 5
        Me.SplitContainer1.TabIndex = 2
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer2.Location = New System.Drawing.Point(-1, 31)
        Me.SplitContainer2.Margin = New System.Windows.Forms.Padding(4)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.BtnReset)
        Me.SplitContainer2.Panel1.Controls.Add(Me.BtnPaste)
        Me.SplitContainer2.Panel1.Controls.Add(Me.BtnCut)
        Me.SplitContainer2.Panel1.Controls.Add(Me.ButCopy)
        Me.SplitContainer2.Panel1.Controls.Add(Me.Butquent)
        Me.SplitContainer2.Panel1.Controls.Add(Me.BtnMoveDownqd)
        Me.SplitContainer2.Panel1.Controls.Add(Me.BtnDelqd)
        Me.SplitContainer2.Panel1.Controls.Add(Me.BtnInsertkbqd)
        Me.SplitContainer2.Panel1.Controls.Add(Me.BtnMoveUpqd)
        Me.SplitContainer2.Panel1.Controls.Add(Me.grdQD)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.TabCtrde)
        Me.SplitContainer2.Size = New System.Drawing.Size(754, 726)
        Me.SplitContainer2.SplitterDistance = 433
        Me.SplitContainer2.SplitterWidth = 5
        Me.SplitContainer2.TabIndex = 3
        '
        'BtnReset
        '
        Me.BtnReset.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnReset.Location = New System.Drawing.Point(592, 397)
        Me.BtnReset.Margin = New System.Windows.Forms.Padding(4)
        Me.BtnReset.Name = "BtnReset"
        Me.BtnReset.Size = New System.Drawing.Size(79, 29)
        Me.BtnReset.TabIndex = 35
        Me.BtnReset.Text = "编码重排"
        Me.BtnReset.UseVisualStyleBackColor = True
        '
        'BtnPaste
        '
        Me.BtnPaste.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnPaste.Location = New System.Drawing.Point(516, 397)
        Me.BtnPaste.Margin = New System.Windows.Forms.Padding(4)
        Me.BtnPaste.Name = "BtnPaste"
        Me.BtnPaste.Size = New System.Drawing.Size(69, 29)
        Me.BtnPaste.TabIndex = 34
        Me.BtnPaste.Text = "粘贴"
        Me.BtnPaste.UseVisualStyleBackColor = True
        '
        'BtnCut
        '
        Me.BtnCut.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnCut.Location = New System.Drawing.Point(440, 397)
        Me.BtnCut.Margin = New System.Windows.Forms.Padding(4)
        Me.BtnCut.Name = "BtnCut"
        Me.BtnCut.Size = New System.Drawing.Size(69, 29)
        Me.BtnCut.TabIndex = 33
        Me.BtnCut.Text = "剪切"
        Me.BtnCut.UseVisualStyleBackColor = True
        '
        'ButCopy
        '
        Me.ButCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButCopy.Location = New System.Drawing.Point(79, 397)
        Me.ButCopy.Margin = New System.Windows.Forms.Padding(4)
        Me.ButCopy.Name = "ButCopy"
        Me.ButCopy.Size = New System.Drawing.Size(61, 29)
        Me.ButCopy.TabIndex = 32
        Me.ButCopy.Text = "复制"
        Me.ButCopy.UseVisualStyleBackColor = True
        '
        'Butquent
        '
        Me.Butquent.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Butquent.Location = New System.Drawing.Point(364, 397)
        Me.Butquent.Margin = New System.Windows.Forms.Padding(4)
        Me.Butquent.Name = "Butquent"
        Me.Butquent.Size = New System.Drawing.Size(69, 29)
        Me.Butquent.TabIndex = 31
        Me.Butquent.Text = "排序"
        Me.Butquent.UseVisualStyleBackColor = True
        '
        'BtnMoveDownqd
        '
        Me.BtnMoveDownqd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnMoveDownqd.Location = New System.Drawing.Point(293, 397)
        Me.BtnMoveDownqd.Margin = New System.Windows.Forms.Padding(4)
        Me.BtnMoveDownqd.Name = "BtnMoveDownqd"
        Me.BtnMoveDownqd.Size = New System.Drawing.Size(61, 29)
        Me.BtnMoveDownqd.TabIndex = 25
        Me.BtnMoveDownqd.Text = "下移"
        Me.BtnMoveDownqd.UseVisualStyleBackColor = True
        '
        'BtnDelqd
        '
        Me.BtnDelqd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelqd.Location = New System.Drawing.Point(155, 397)
        Me.BtnDelqd.Margin = New System.Windows.Forms.Padding(4)
        Me.BtnDelqd.Name = "BtnDelqd"
        Me.BtnDelqd.Size = New System.Drawing.Size(61, 29)
        Me.BtnDelqd.TabIndex = 26
        Me.BtnDelqd.Text = "删除"
        Me.BtnDelqd.UseVisualStyleBackColor = True
        '
        'BtnInsertkbqd
        '
        Me.BtnInsertkbqd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnInsertkbqd.Location = New System.Drawing.Point(9, 397)
        Me.BtnInsertkbqd.Margin = New System.Windows.Forms.Padding(4)
        Me.BtnInsertkbqd.Name = "BtnInsertkbqd"
        Me.BtnInsertkbqd.Size = New System.Drawing.Size(61, 29)
        Me.BtnInsertkbqd.TabIndex = 24
        Me.BtnInsertkbqd.Text = "插入"
        Me.BtnInsertkbqd.UseVisualStyleBackColor = True
        '
        'BtnMoveUpqd
        '
        Me.BtnMoveUpqd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnMoveUpqd.Location = New System.Drawing.Point(224, 397)
        Me.BtnMoveUpqd.Margin = New System.Windows.Forms.Padding(4)
        Me.BtnMoveUpqd.Name = "BtnMoveUpqd"
        Me.BtnMoveUpqd.Size = New System.Drawing.Size(61, 29)
        Me.BtnMoveUpqd.TabIndex = 23
        Me.BtnMoveUpqd.Text = "上移"
        Me.BtnMoveUpqd.UseVisualStyleBackColor = True
        '
        'grdQD
        '
        Me.grdQD.AllowUserToAddRows = False
        Me.grdQD.AllowUserToDeleteRows = False
        Me.grdQD.AllowUserToResizeRows = False
        Me.grdQD.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdQD.BackgroundColor = System.Drawing.SystemColors.HighlightText
        Me.grdQD.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdQD.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.Silver
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdQD.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.grdQD.ColumnHeadersHeight = 20
        Me.grdQD.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.grdQD.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column8, Me.DE_ID, Me.DE_NO, Me.DE_NA, Me.DE_DW})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdQD.DefaultCellStyle = DataGridViewCellStyle2
        Me.grdQD.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.grdQD.Location = New System.Drawing.Point(4, 0)
        Me.grdQD.Margin = New System.Windows.Forms.Padding(4)
        Me.grdQD.MultiSelect = False
        Me.grdQD.Name = "grdQD"
        Me.grdQD.RowHeadersVisible = False
        Me.grdQD.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        Me.grdQD.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.grdQD.RowTemplate.Height = 23
        Me.grdQD.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.grdQD.Size = New System.Drawing.Size(734, 389)
        Me.grdQD.TabIndex = 21
        '
        'Column8
        '
        Me.Column8.HeaderText = "排序"
        Me.Column8.Name = "Column8"
        Me.Column8.Visible = False
        '
        'DE_ID
        '
        Me.DE_ID.HeaderText = "序号"
        Me.DE_ID.Name = "DE_ID"
        Me.DE_ID.ReadOnly = True
        Me.DE_ID.Width = 40
        '
        'DE_NO
        '
        Me.DE_NO.HeaderText = "清单编码"
        Me.DE_NO.Name = "DE_NO"
        '
        'DE_NA
        '
        Me.DE_NA.HeaderText = "清单名称"
        Me.DE_NA.Name = "DE_NA"
        Me.DE_NA.Width = 330
        '
        'DE_DW
        '
        Me.DE_DW.HeaderText = "单位"
        Me.DE_DW.Name = "DE_DW"
        Me.DE_DW.Width = 40
        '
        'TabCtrde
        '
        Me.TabCtrde.Controls.Add(Me.TabPage1)
        Me.TabCtrde.Controls.Add(Me.TabPage2)
        Me.TabCtrde.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabCtrde.Location = New System.Drawing.Point(0, 0)
        Me.TabCtrde.Margin = New System.Windows.Forms.Padding(4)
        Me.TabCtrde.Name = "TabCtrde"
        Me.TabCtrde.SelectedIndex = 0
        Me.TabCtrde.Size = New System.Drawing.Size(750, 284)
        Me.TabCtrde.TabIndex = 17
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.BtnResetde)
        Me.TabPage1.Controls.Add(Me.Btnpasede)
        Me.TabPage1.Controls.Add(Me.Btncutde)
        Me.TabPage1.Controls.Add(Me.Btncopybde)
        Me.TabPage1.Controls.Add(Me.ButQuit)
        Me.TabPage1.Controls.Add(Me.grdDE)
        Me.TabPage1.Controls.Add(Me.BtnMoveDownde)
        Me.TabPage1.Controls.Add(Me.BtnInserkbde)
        Me.TabPage1.Controls.Add(Me.BtnMoveUpde)
        Me.TabPage1.Controls.Add(Me.BtnDelde)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(4)
        Me.TabPage1.Size = New System.Drawing.Size(742, 258)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "定额窗口"
        '
        'BtnResetde
        '
        Me.BtnResetde.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnResetde.Location = New System.Drawing.Point(585, 214)
        Me.BtnResetde.Margin = New System.Windows.Forms.Padding(4)
        Me.BtnResetde.Name = "BtnResetde"
        Me.BtnResetde.Size = New System.Drawing.Size(79, 29)
        Me.BtnResetde.TabIndex = 36
        Me.BtnResetde.Text = "编码重排"
        Me.BtnResetde.UseVisualStyleBackColor = True
        '
        'Btnpasede
        '
        Me.Btnpasede.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btnpasede.Location = New System.Drawing.Point(511, 214)
        Me.Btnpasede.Margin = New System.Windows.Forms.Padding(4)
        Me.Btnpasede.Name = "Btnpasede"
        Me.Btnpasede.Size = New System.Drawing.Size(69, 29)
        Me.Btnpasede.TabIndex = 36
        Me.Btnpasede.Text = "粘贴"
        Me.Btnpasede.UseVisualStyleBackColor = True
        '
        'Btncutde
        '
        Me.Btncutde.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btncutde.Location = New System.Drawing.Point(435, 214)
        Me.Btncutde.Margin = New System.Windows.Forms.Padding(4)
        Me.Btncutde.Name = "Btncutde"
        Me.Btncutde.Size = New System.Drawing.Size(69, 29)
        Me.Btncutde.TabIndex = 36
        Me.Btncutde.Text = "剪切"
        Me.Btncutde.UseVisualStyleBackColor = True
        '
        'Btncopybde
        '
        Me.Btncopybde.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btncopybde.Location = New System.Drawing.Point(75, 214)
        Me.Btncopybde.Margin = New System.Windows.Forms.Padding(4)
        Me.Btncopybde.Name = "Btncopybde"
        Me.Btncopybde.Size = New System.Drawing.Size(61, 29)
        Me.Btncopybde.TabIndex = 36
        Me.Btncopybde.Text = "复制"
        Me.Btncopybde.UseVisualStyleBackColor = True
        '
        'ButQuit
        '
        Me.ButQuit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButQuit.Location = New System.Drawing.Point(359, 214)
        Me.ButQuit.Margin = New System.Windows.Forms.Padding(4)
        Me.ButQuit.Name = "ButQuit"
        Me.ButQuit.Size = New System.Drawing.Size(61, 29)
        Me.ButQuit.TabIndex = 32
        Me.ButQuit.Text = "排序"
        Me.ButQuit.UseVisualStyleBackColor = True
        '
        'grdDE
        '
        Me.grdDE.AllowUserToAddRows = False
        Me.grdDE.AllowUserToDeleteRows = False
        Me.grdDE.AllowUserToResizeRows = False
        Me.grdDE.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdDE.BackgroundColor = System.Drawing.SystemColors.HighlightText
        Me.grdDE.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdDE.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        Me.grdDE.ColumnHeadersHeight = 20
        Me.grdDE.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.grdDE.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column9, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn8})
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdDE.DefaultCellStyle = DataGridViewCellStyle4
        Me.grdDE.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.grdDE.Location = New System.Drawing.Point(4, 4)
        Me.grdDE.Margin = New System.Windows.Forms.Padding(4)
        Me.grdDE.MultiSelect = False
        Me.grdDE.Name = "grdDE"
        Me.grdDE.RowHeadersVisible = False
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        Me.grdDE.RowsDefaultCellStyle = DataGridViewCellStyle5
        Me.grdDE.RowTemplate.Height = 23
        Me.grdDE.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.grdDE.Size = New System.Drawing.Size(733, 209)
        Me.grdDE.TabIndex = 3
        '
        'Column9
        '
        Me.Column9.HeaderText = "排序"
        Me.Column9.Name = "Column9"
        Me.Column9.Visible = False
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "序号"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.Width = 40
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "定额编号"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "定额名称"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.Width = 330
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "单位"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.Width = 40
        '
        'BtnMoveDownde
        '
        Me.BtnMoveDownde.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnMoveDownde.Location = New System.Drawing.Point(289, 214)
        Me.BtnMoveDownde.Margin = New System.Windows.Forms.Padding(4)
        Me.BtnMoveDownde.Name = "BtnMoveDownde"
        Me.BtnMoveDownde.Size = New System.Drawing.Size(61, 29)
        Me.BtnMoveDownde.TabIndex = 12
        Me.BtnMoveDownde.Text = "下移"
        Me.BtnMoveDownde.UseVisualStyleBackColor = True
        '
        'BtnInserkbde
        '
        Me.BtnInserkbde.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnInserkbde.Location = New System.Drawing.Point(8, 214)
        Me.BtnInserkbde.Margin = New System.Windows.Forms.Padding(4)
        Me.BtnInserkbde.Name = "BtnInserkbde"
        Me.BtnInserkbde.Size = New System.Drawing.Size(61, 29)
        Me.BtnInserkbde.TabIndex = 11
        Me.BtnInserkbde.Text = "插入"
        Me.BtnInserkbde.UseVisualStyleBackColor = True
        '
        'BtnMoveUpde
        '
        Me.BtnMoveUpde.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnMoveUpde.Location = New System.Drawing.Point(219, 214)
        Me.BtnMoveUpde.Margin = New System.Windows.Forms.Padding(4)
        Me.BtnMoveUpde.Name = "BtnMoveUpde"
        Me.BtnMoveUpde.Size = New System.Drawing.Size(61, 29)
        Me.BtnMoveUpde.TabIndex = 10
        Me.BtnMoveUpde.Text = "上移"
        Me.BtnMoveUpde.UseVisualStyleBackColor = True
        '
        'BtnDelde
        '
        Me.BtnDelde.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelde.Location = New System.Drawing.Point(145, 214)
        Me.BtnDelde.Margin = New System.Windows.Forms.Padding(4)
        Me.BtnDelde.Name = "BtnDelde"
        Me.BtnDelde.Size = New System.Drawing.Size(61, 29)
        Me.BtnDelde.TabIndex = 13
        Me.BtnDelde.Text = "删除"
        Me.BtnDelde.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.WGridTzrn)
        Me.TabPage2.Controls.Add(Me.CheckTz)
        Me.TabPage2.Controls.Add(Me.ButMoveDownEdit)
        Me.TabPage2.Controls.Add(Me.ButAddEdit)
        Me.TabPage2.Controls.Add(Me.ButMoveUPEdit)
        Me.TabPage2.Controls.Add(Me.ButDelEdit)
        Me.TabPage2.Controls.Add(Me.grdxmtz)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(4)
        Me.TabPage2.Size = New System.Drawing.Size(742, 257)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "特征编辑窗口"
        '
        'WGridTzrn
        '
        Me.WGridTzrn.FormattingEnabled = True
        Me.WGridTzrn.Location = New System.Drawing.Point(236, 69)
        Me.WGridTzrn.Margin = New System.Windows.Forms.Padding(4)
        Me.WGridTzrn.Name = "WGridTzrn"
        Me.WGridTzrn.Size = New System.Drawing.Size(151, 20)
        Me.WGridTzrn.TabIndex = 19
        Me.WGridTzrn.Visible = False
        '
        'CheckTz
        '
        Me.CheckTz.AutoSize = True
        Me.CheckTz.Checked = True
        Me.CheckTz.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckTz.Location = New System.Drawing.Point(461, 290)
        Me.CheckTz.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckTz.Name = "CheckTz"
        Me.CheckTz.Size = New System.Drawing.Size(96, 16)
        Me.CheckTz.TabIndex = 18
        Me.CheckTz.Text = "显示特征名称"
        Me.CheckTz.UseVisualStyleBackColor = True
        '
        'ButMoveDownEdit
        '
        Me.ButMoveDownEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButMoveDownEdit.Location = New System.Drawing.Point(236, 212)
        Me.ButMoveDownEdit.Margin = New System.Windows.Forms.Padding(4)
        Me.ButMoveDownEdit.Name = "ButMoveDownEdit"
        Me.ButMoveDownEdit.Size = New System.Drawing.Size(69, 29)
        Me.ButMoveDownEdit.TabIndex = 16
        Me.ButMoveDownEdit.Text = "下移"
        Me.ButMoveDownEdit.UseVisualStyleBackColor = True
        '
        'ButAddEdit
        '
        Me.ButAddEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButAddEdit.Location = New System.Drawing.Point(4, 212)
        Me.ButAddEdit.Margin = New System.Windows.Forms.Padding(4)
        Me.ButAddEdit.Name = "ButAddEdit"
        Me.ButAddEdit.Size = New System.Drawing.Size(69, 29)
        Me.ButAddEdit.TabIndex = 15
        Me.ButAddEdit.Text = "插入"
        Me.ButAddEdit.UseVisualStyleBackColor = True
        '
        'ButMoveUPEdit
        '
        Me.ButMoveUPEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButMoveUPEdit.Location = New System.Drawing.Point(159, 212)
        Me.ButMoveUPEdit.Margin = New System.Windows.Forms.Padding(4)
        Me.ButMoveUPEdit.Name = "ButMoveUPEdit"
        Me.ButMoveUPEdit.Size = New System.Drawing.Size(69, 29)
        Me.ButMoveUPEdit.TabIndex = 14
        Me.ButMoveUPEdit.Text = "上移"
        Me.ButMoveUPEdit.UseVisualStyleBackColor = True
        '
        'ButDelEdit
        '
        Me.ButDelEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButDelEdit.Location = New System.Drawing.Point(81, 212)
        Me.ButDelEdit.Margin = New System.Windows.Forms.Padding(4)
        Me.ButDelEdit.Name = "ButDelEdit"
        Me.ButDelEdit.Size = New System.Drawing.Size(69, 29)
        Me.ButDelEdit.TabIndex = 17
        Me.ButDelEdit.Text = "删除"
        Me.ButDelEdit.UseVisualStyleBackColor = True
        '
        'grdxmtz
        '
        Me.grdxmtz.AllowUserToAddRows = False
        Me.grdxmtz.AllowUserToDeleteRows = False
        Me.grdxmtz.AllowUserToResizeRows = False
        Me.grdxmtz.BackgroundColor = System.Drawing.SystemColors.Window
        Me.grdxmtz.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdxmtz.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        Me.grdxmtz.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.GradientActiveCaption
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdxmtz.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.grdxmtz.ColumnHeadersHeight = 22
        Me.grdxmtz.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column3, Me.Column7, Me.Column6, Me.Column4, Me.Column5})
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle7.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.ActiveCaption
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdxmtz.DefaultCellStyle = DataGridViewCellStyle7
        Me.grdxmtz.Dock = System.Windows.Forms.DockStyle.Top
        Me.grdxmtz.Location = New System.Drawing.Point(4, 4)
        Me.grdxmtz.Margin = New System.Windows.Forms.Padding(4)
        Me.grdxmtz.MultiSelect = False
        Me.grdxmtz.Name = "grdxmtz"
        Me.grdxmtz.RowHeadersVisible = False
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.grdxmtz.RowsDefaultCellStyle = DataGridViewCellStyle8
        Me.grdxmtz.RowTemplate.Height = 23
        Me.grdxmtz.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.grdxmtz.Size = New System.Drawing.Size(734, 276)
        Me.grdxmtz.TabIndex = 0
        Me.grdxmtz.TabStop = False
        '
        'Column3
        '
        Me.Column3.HeaderText = "所属清单编码"
        Me.Column3.Name = "Column3"
        Me.Column3.Visible = False
        '
        'Column7
        '
        Me.Column7.HeaderText = "排序号"
        Me.Column7.Name = "Column7"
        Me.Column7.Visible = False
        '
        'Column6
        '
        Me.Column6.HeaderText = "序号"
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        Me.Column6.Width = 40
        '
        'Column4
        '
        Me.Column4.HeaderText = "特征名称"
        Me.Column4.Name = "Column4"
        Me.Column4.Width = 180
        '
        'Column5
        '
        Me.Column5.HeaderText = "特征内容"
        Me.Column5.Name = "Column5"
        Me.Column5.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column5.Width = 300
        '
        'TabCtr
        '
        Me.TabCtr.Controls.Add(Me.Tabfbfxqd)
        Me.TabCtr.Controls.Add(Me.Tabcsxmqd)
        Me.TabCtr.Location = New System.Drawing.Point(-1, 1)
        Me.TabCtr.Margin = New System.Windows.Forms.Padding(4)
        Me.TabCtr.Name = "TabCtr"
        Me.TabCtr.SelectedIndex = 0
        Me.TabCtr.Size = New System.Drawing.Size(215, 29)
        Me.TabCtr.TabIndex = 2
        '
        'Tabfbfxqd
        '
        Me.Tabfbfxqd.Location = New System.Drawing.Point(4, 22)
        Me.Tabfbfxqd.Margin = New System.Windows.Forms.Padding(4)
        Me.Tabfbfxqd.Name = "Tabfbfxqd"
        Me.Tabfbfxqd.Padding = New System.Windows.Forms.Padding(4)
        Me.Tabfbfxqd.Size = New System.Drawing.Size(207, 3)
        Me.Tabfbfxqd.TabIndex = 0
        Me.Tabfbfxqd.Text = "分部分项清单"
        Me.Tabfbfxqd.UseVisualStyleBackColor = True
        '
        'Tabcsxmqd
        '
        Me.Tabcsxmqd.Location = New System.Drawing.Point(4, 22)
        Me.Tabcsxmqd.Margin = New System.Windows.Forms.Padding(4)
        Me.Tabcsxmqd.Name = "Tabcsxmqd"
        Me.Tabcsxmqd.Padding = New System.Windows.Forms.Padding(4)
        Me.Tabcsxmqd.Size = New System.Drawing.Size(207, 3)
        Me.Tabcsxmqd.TabIndex = 1
        Me.Tabcsxmqd.Text = "措施项目清单"
        Me.Tabcsxmqd.UseVisualStyleBackColor = True
        '
        'SplitContainer3
        '
        Me.SplitContainer3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Margin = New System.Windows.Forms.Padding(4)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.Label2)
        Me.SplitContainer3.Panel1.Controls.Add(Me.Label1)
        Me.SplitContainer3.Panel1.Controls.Add(Me.TreeViewQD)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.ListBoxSelDEK)
        Me.SplitContainer3.Panel2.Controls.Add(Me.ComboSelKey)
        Me.SplitContainer3.Panel2.Controls.Add(Me.CBSelect)
        Me.SplitContainer3.Panel2.Controls.Add(Me.LdekName2)
        Me.SplitContainer3.Panel2.Controls.Add(Me.LdekName1)
        Me.SplitContainer3.Panel2.Controls.Add(Me.TreeViewDE)
        Me.SplitContainer3.Size = New System.Drawing.Size(408, 756)
        Me.SplitContainer3.SplitterDistance = 397
        Me.SplitContainer3.SplitterWidth = 5
        Me.SplitContainer3.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.DodgerBlue
        Me.Label2.Location = New System.Drawing.Point(60, 6)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 12)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "双击调用"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Location = New System.Drawing.Point(20, 8)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 12)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "清单"
        '
        'TreeViewQD
        '
        Me.TreeViewQD.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TreeViewQD.BackColor = System.Drawing.SystemColors.HighlightText
        Me.TreeViewQD.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.TreeViewQD.Location = New System.Drawing.Point(4, 25)
        Me.TreeViewQD.Margin = New System.Windows.Forms.Padding(4)
        Me.TreeViewQD.Name = "TreeViewQD"
        Me.TreeViewQD.Size = New System.Drawing.Size(396, 362)
        Me.TreeViewQD.TabIndex = 10
        '
        'ListBoxSelDEK
        '
        Me.ListBoxSelDEK.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ListBoxSelDEK.FormattingEnabled = True
        Me.ListBoxSelDEK.HorizontalScrollbar = True
        Me.ListBoxSelDEK.ItemHeight = 12
        Me.ListBoxSelDEK.Location = New System.Drawing.Point(149, 74)
        Me.ListBoxSelDEK.Margin = New System.Windows.Forms.Padding(4)
        Me.ListBoxSelDEK.Name = "ListBoxSelDEK"
        Me.ListBoxSelDEK.Size = New System.Drawing.Size(149, 100)
        Me.ListBoxSelDEK.TabIndex = 18
        Me.ListBoxSelDEK.Visible = False
        '
        'ComboSelKey
        '
        Me.ComboSelKey.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboSelKey.FormattingEnabled = True
        Me.ComboSelKey.Location = New System.Drawing.Point(115, 41)
        Me.ComboSelKey.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboSelKey.Name = "ComboSelKey"
        Me.ComboSelKey.Size = New System.Drawing.Size(151, 20)
        Me.ComboSelKey.TabIndex = 17
        Me.ComboSelKey.Visible = False
        '
        'CBSelect
        '
        Me.CBSelect.AutoSize = True
        Me.CBSelect.Location = New System.Drawing.Point(216, 2)
        Me.CBSelect.Margin = New System.Windows.Forms.Padding(4)
        Me.CBSelect.Name = "CBSelect"
        Me.CBSelect.Size = New System.Drawing.Size(84, 16)
        Me.CBSelect.TabIndex = 16
        Me.CBSelect.Text = "按拼音查找" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.CBSelect.UseVisualStyleBackColor = True
        '
        'LdekName2
        '
        Me.LdekName2.AutoSize = True
        Me.LdekName2.ForeColor = System.Drawing.Color.DodgerBlue
        Me.LdekName2.Location = New System.Drawing.Point(61, 8)
        Me.LdekName2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LdekName2.Name = "LdekName2"
        Me.LdekName2.Size = New System.Drawing.Size(53, 12)
        Me.LdekName2.TabIndex = 15
        Me.LdekName2.Text = "双击调用"
        '
        'LdekName1
        '
        Me.LdekName1.AutoSize = True
        Me.LdekName1.Location = New System.Drawing.Point(19, 8)
        Me.LdekName1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LdekName1.Name = "LdekName1"
        Me.LdekName1.Size = New System.Drawing.Size(29, 12)
        Me.LdekName1.TabIndex = 11
        Me.LdekName1.Text = "定额"
        '
        'TreeViewDE
        '
        Me.TreeViewDE.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TreeViewDE.BackColor = System.Drawing.SystemColors.HighlightText
        Me.TreeViewDE.Location = New System.Drawing.Point(4, 30)
        Me.TreeViewDE.Margin = New System.Windows.Forms.Padding(4)
        Me.TreeViewDE.Name = "TreeViewDE"
        Me.TreeViewDE.Size = New System.Drawing.Size(399, 311)
        Me.TreeViewDE.TabIndex = 10
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.Silver
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Splitter1.Location = New System.Drawing.Point(229, 0)
        Me.Splitter1.Margin = New System.Windows.Forms.Padding(4)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 756)
        Me.Splitter1.TabIndex = 1
        Me.Splitter1.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.GroupBox1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel2.MinimumSize = New System.Drawing.Size(208, 4)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(229, 756)
        Me.Panel2.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.BtncsLoad)
        Me.GroupBox1.Controls.Add(Me.BtnfbLoad)
        Me.GroupBox1.Controls.Add(Me.BtnMoveDown)
        Me.GroupBox1.Controls.Add(Me.grdZDY)
        Me.GroupBox1.Controls.Add(Me.BtnMoveUp)
        Me.GroupBox1.Controls.Add(Me.BtnDel)
        Me.GroupBox1.Controls.Add(Me.BtnAdd)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(225, 752)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "分部名称："
        '
        'BtncsLoad
        '
        Me.BtncsLoad.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtncsLoad.Location = New System.Drawing.Point(15, 707)
        Me.BtncsLoad.Margin = New System.Windows.Forms.Padding(4)
        Me.BtncsLoad.Name = "BtncsLoad"
        Me.BtncsLoad.Size = New System.Drawing.Size(195, 29)
        Me.BtncsLoad.TabIndex = 19
        Me.BtncsLoad.Text = "措施导入Excel"
        Me.BtncsLoad.UseVisualStyleBackColor = True
        '
        'BtnfbLoad
        '
        Me.BtnfbLoad.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnfbLoad.Location = New System.Drawing.Point(15, 671)
        Me.BtnfbLoad.Margin = New System.Windows.Forms.Padding(4)
        Me.BtnfbLoad.Name = "BtnfbLoad"
        Me.BtnfbLoad.Size = New System.Drawing.Size(195, 29)
        Me.BtnfbLoad.TabIndex = 20
        Me.BtnfbLoad.Text = "分部导入Excel"
        Me.BtnfbLoad.UseVisualStyleBackColor = True
        '
        'BtnMoveDown
        '
        Me.BtnMoveDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnMoveDown.Location = New System.Drawing.Point(116, 635)
        Me.BtnMoveDown.Margin = New System.Windows.Forms.Padding(4)
        Me.BtnMoveDown.Name = "BtnMoveDown"
        Me.BtnMoveDown.Size = New System.Drawing.Size(93, 29)
        Me.BtnMoveDown.TabIndex = 16
        Me.BtnMoveDown.Text = "下移"
        Me.BtnMoveDown.UseVisualStyleBackColor = True
        '
        'grdZDY
        '
        Me.grdZDY.AllowUserToAddRows = False
        Me.grdZDY.AllowUserToResizeRows = False
        Me.grdZDY.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdZDY.BackgroundColor = System.Drawing.SystemColors.HighlightText
        Me.grdZDY.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdZDY.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle9.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.ControlDarkDark
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdZDY.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.grdZDY.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdZDY.ColumnHeadersVisible = False
        Me.grdZDY.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column2, Me.Column10, Me.Column1})
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle10.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdZDY.DefaultCellStyle = DataGridViewCellStyle10
        Me.grdZDY.Location = New System.Drawing.Point(11, 25)
        Me.grdZDY.Margin = New System.Windows.Forms.Padding(4)
        Me.grdZDY.Name = "grdZDY"
        Me.grdZDY.RowHeadersVisible = False
        DataGridViewCellStyle11.BackColor = System.Drawing.SystemColors.Window
        Me.grdZDY.RowsDefaultCellStyle = DataGridViewCellStyle11
        Me.grdZDY.RowTemplate.Height = 23
        Me.grdZDY.Size = New System.Drawing.Size(208, 551)
        Me.grdZDY.TabIndex = 18
        '
        'Column2
        '
        Me.Column2.HeaderText = "id"
        Me.Column2.Name = "Column2"
        Me.Column2.Visible = False
        '
        'Column10
        '
        Me.Column10.HeaderText = "排序"
        Me.Column10.Name = "Column10"
        Me.Column10.Visible = False
        '
        'Column1
        '
        DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle12.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.Column1.DefaultCellStyle = DataGridViewCellStyle12
        Me.Column1.HeaderText = "name"
        Me.Column1.Name = "Column1"
        Me.Column1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column1.Width = 150
        '
        'BtnMoveUp
        '
        Me.BtnMoveUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnMoveUp.Location = New System.Drawing.Point(116, 599)
        Me.BtnMoveUp.Margin = New System.Windows.Forms.Padding(4)
        Me.BtnMoveUp.Name = "BtnMoveUp"
        Me.BtnMoveUp.Size = New System.Drawing.Size(93, 29)
        Me.BtnMoveUp.TabIndex = 16
        Me.BtnMoveUp.Text = "上移"
        Me.BtnMoveUp.UseVisualStyleBackColor = True
        '
        'BtnDel
        '
        Me.BtnDel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDel.Location = New System.Drawing.Point(15, 635)
        Me.BtnDel.Margin = New System.Windows.Forms.Padding(4)
        Me.BtnDel.Name = "BtnDel"
        Me.BtnDel.Size = New System.Drawing.Size(93, 29)
        Me.BtnDel.TabIndex = 17
        Me.BtnDel.Text = "删除"
        Me.BtnDel.UseVisualStyleBackColor = True
        '
        'BtnAdd
        '
        Me.BtnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnAdd.Location = New System.Drawing.Point(15, 599)
        Me.BtnAdd.Margin = New System.Windows.Forms.Padding(4)
        Me.BtnAdd.Name = "BtnAdd"
        Me.BtnAdd.Size = New System.Drawing.Size(93, 29)
        Me.BtnAdd.TabIndex = 17
        Me.BtnAdd.Text = "增加"
        Me.BtnAdd.UseVisualStyleBackColor = True
        '
        'BtnSign
        '
        Me.BtnSign.Location = New System.Drawing.Point(543, 5)
        Me.BtnSign.Margin = New System.Windows.Forms.Padding(4)
        Me.BtnSign.Name = "BtnSign"
        Me.BtnSign.Size = New System.Drawing.Size(95, 29)
        Me.BtnSign.TabIndex = 19
        Me.BtnSign.Text = "特殊符号"
        Me.BtnSign.UseVisualStyleBackColor = True
        '
        'BtnLoadQDMB
        '
        Me.BtnLoadQDMB.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.BtnLoadQDMB.Location = New System.Drawing.Point(15, 4)
        Me.BtnLoadQDMB.Margin = New System.Windows.Forms.Padding(4)
        Me.BtnLoadQDMB.Name = "BtnLoadQDMB"
        Me.BtnLoadQDMB.Size = New System.Drawing.Size(152, 29)
        Me.BtnLoadQDMB.TabIndex = 5
        Me.BtnLoadQDMB.Text = "导入其他工程清单定额库"
        Me.BtnLoadQDMB.UseVisualStyleBackColor = True
        '
        'BtnOutQDMB
        '
        Me.BtnOutQDMB.Location = New System.Drawing.Point(175, 5)
        Me.BtnOutQDMB.Margin = New System.Windows.Forms.Padding(4)
        Me.BtnOutQDMB.Name = "BtnOutQDMB"
        Me.BtnOutQDMB.Size = New System.Drawing.Size(154, 29)
        Me.BtnOutQDMB.TabIndex = 5
        Me.BtnOutQDMB.Text = "清空本工程清单定额库"
        Me.BtnOutQDMB.UseVisualStyleBackColor = True
        '
        'BtnDelQdDe
        '
        Me.BtnDelQdDe.Location = New System.Drawing.Point(347, 5)
        Me.BtnDelQdDe.Margin = New System.Windows.Forms.Padding(4)
        Me.BtnDelQdDe.Name = "BtnDelQdDe"
        Me.BtnDelQdDe.Size = New System.Drawing.Size(188, 29)
        Me.BtnDelQdDe.TabIndex = 20
        Me.BtnDelQdDe.Text = "清除本工程不用清单和定额"
        Me.BtnDelQdDe.UseVisualStyleBackColor = True
        '
        'Btnqdde
        '
        Me.Btnqdde.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btnqdde.Location = New System.Drawing.Point(1053, 2)
        Me.Btnqdde.Margin = New System.Windows.Forms.Padding(4)
        Me.Btnqdde.Name = "Btnqdde"
        Me.Btnqdde.Size = New System.Drawing.Size(139, 29)
        Me.Btnqdde.TabIndex = 21
        Me.Btnqdde.Text = "系统清单定额导入"
        Me.Btnqdde.UseVisualStyleBackColor = True
        '
        'ListEidt
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1392, 796)
        Me.Controls.Add(Me.Btnqdde)
        Me.Controls.Add(Me.BtnDelQdDe)
        Me.Controls.Add(Me.BtnSign)
        Me.Controls.Add(Me.BtnClose)
        Me.Controls.Add(Me.BtnOutQDMB)
        Me.Controls.Add(Me.BtnLoadQDMB)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "ListEidt"
        Me.Text = "工程所需清单定额编辑"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.grdQD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabCtrde.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        CType(Me.grdDE, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.grdxmtz, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabCtr.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel1.PerformLayout()
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        Me.SplitContainer3.Panel2.PerformLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.grdZDY, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
