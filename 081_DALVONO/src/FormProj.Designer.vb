Partial Class FormProj
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormProj))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.txtBZRQ = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtBZDW = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtZH = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtBZR = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtJZMJ = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtGCLB = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtSJDW = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtSGDW = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtJSDW = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtGCDZ = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtGCMC = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.LabelStudyInfo = New System.Windows.Forms.Label
        Me.grdfloor = New System.Windows.Forms.DataGridView
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.BtnDelFloor = New System.Windows.Forms.Button
        Me.BtnAddFloor = New System.Windows.Forms.Button
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.txtZRBG = New System.Windows.Forms.TextBox
        Me.txtSWBG = New System.Windows.Forms.TextBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.tabPaper = New System.Windows.Forms.TabControl
        Me.TabPage9 = New System.Windows.Forms.TabPage
        Me.grdPaper = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn20 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn21 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn22 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.BtnPaperAdd = New System.Windows.Forms.Button
        Me.BtnPaperDel = New System.Windows.Forms.Button
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.BtnPaperAdd1 = New System.Windows.Forms.Button
        Me.BtnPaperDel1 = New System.Windows.Forms.Button
        Me.grdpaper1 = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn25 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn28 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn29 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn30 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TabPage6 = New System.Windows.Forms.TabPage
        Me.BtnPaperAdd2 = New System.Windows.Forms.Button
        Me.BtnPaperDel2 = New System.Windows.Forms.Button
        Me.grdpaper2 = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TabPage7 = New System.Windows.Forms.TabPage
        Me.BtnPaperAdd3 = New System.Windows.Forms.Button
        Me.BtnPaperDel3 = New System.Windows.Forms.Button
        Me.grdpaper3 = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TabPage8 = New System.Windows.Forms.TabPage
        Me.tabTQD = New System.Windows.Forms.TabControl
        Me.TabPage10 = New System.Windows.Forms.TabPage
        Me.gcomboKJZTQD = New SolvoTixLib.WGridComboBox
        Me.BtnAddKJZ = New System.Windows.Forms.Button
        Me.BtnDelKJZ = New System.Windows.Forms.Button
        Me.grdKJZ = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn16 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn17 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn18 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TabPage11 = New System.Windows.Forms.TabPage
        Me.gcomboTQTQD = New SolvoTixLib.WGridComboBox
        Me.BtnAddTQ = New System.Windows.Forms.Button
        Me.BtnEquleKJZ = New System.Windows.Forms.Button
        Me.BtnDelTQ = New System.Windows.Forms.Button
        Me.grdTQ = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn31 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn34 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn35 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn36 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TabPage12 = New System.Windows.Forms.TabPage
        Me.BtnLB = New System.Windows.Forms.Button
        Me.BtnAddLB = New System.Windows.Forms.Button
        Me.BtnDelLB = New System.Windows.Forms.Button
        Me.SplitLB = New System.Windows.Forms.SplitContainer
        Me.gcomboLBTQD = New SolvoTixLib.WGridComboBox
        Me.grdlb = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn19 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn23 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.txtbjcs = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.txthntqd = New System.Windows.Forms.TextBox
        Me.txtpj = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.txtxs = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.TabPage13 = New System.Windows.Forms.TabPage
        Me.gcomboQTGJ = New SolvoTixLib.WGridComboBox
        Me.grdQTGJ = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.BtnRule = New System.Windows.Forms.Button
        Me.Btndek = New System.Windows.Forms.Button
        Me.Btnqdk = New System.Windows.Forms.Button
        Me.txtRule = New System.Windows.Forms.TextBox
        Me.txtdek = New System.Windows.Forms.TextBox
        Me.txtqdk = New System.Windows.Forms.TextBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Radiode = New System.Windows.Forms.RadioButton
        Me.Radioqd = New System.Windows.Forms.RadioButton
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.labMsg = New System.Windows.Forms.Label
        Me.ComboFloor = New System.Windows.Forms.ComboBox
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.grdfloor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.tabPaper.SuspendLayout()
        Me.TabPage9.SuspendLayout()
        CType(Me.grdPaper, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage5.SuspendLayout()
        CType(Me.grdpaper1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage6.SuspendLayout()
        CType(Me.grdpaper2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage7.SuspendLayout()
        CType(Me.grdpaper3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage8.SuspendLayout()
        Me.tabTQD.SuspendLayout()
        Me.TabPage10.SuspendLayout()
        CType(Me.grdKJZ, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage11.SuspendLayout()
        CType(Me.grdTQ, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage12.SuspendLayout()
        CType(Me.SplitLB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitLB.Panel1.SuspendLayout()
        Me.SplitLB.Panel2.SuspendLayout()
        Me.SplitLB.SuspendLayout()
        CType(Me.grdlb, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage13.SuspendLayout()
        CType(Me.grdQTGJ, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage8)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(541, 332)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.txtBZRQ)
        Me.TabPage1.Controls.Add(Me.Label11)
        Me.TabPage1.Controls.Add(Me.txtBZDW)
        Me.TabPage1.Controls.Add(Me.Label10)
        Me.TabPage1.Controls.Add(Me.txtZH)
        Me.TabPage1.Controls.Add(Me.Label9)
        Me.TabPage1.Controls.Add(Me.txtBZR)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.txtJZMJ)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.txtGCLB)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.txtSJDW)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.txtSGDW)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.txtJSDW)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.txtGCDZ)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.txtGCMC)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(533, 306)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "工程属性"
        '
        'txtBZRQ
        '
        Me.txtBZRQ.Location = New System.Drawing.Point(106, 219)
        Me.txtBZRQ.Name = "txtBZRQ"
        Me.txtBZRQ.Size = New System.Drawing.Size(360, 21)
        Me.txtBZRQ.TabIndex = 1
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(34, 222)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(53, 12)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "编制日期"
        '
        'txtBZDW
        '
        Me.txtBZDW.Location = New System.Drawing.Point(106, 192)
        Me.txtBZDW.Name = "txtBZDW"
        Me.txtBZDW.Size = New System.Drawing.Size(360, 21)
        Me.txtBZDW.TabIndex = 1
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(34, 195)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(53, 12)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "编制单位"
        '
        'txtZH
        '
        Me.txtZH.Location = New System.Drawing.Point(106, 165)
        Me.txtZH.Name = "txtZH"
        Me.txtZH.Size = New System.Drawing.Size(360, 21)
        Me.txtZH.TabIndex = 1
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(58, 174)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(29, 12)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "证号"
        '
        'txtBZR
        '
        Me.txtBZR.Location = New System.Drawing.Point(106, 251)
        Me.txtBZR.Name = "txtBZR"
        Me.txtBZR.Size = New System.Drawing.Size(360, 21)
        Me.txtBZR.TabIndex = 1
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(47, 254)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(41, 12)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "编制人"
        '
        'txtJZMJ
        '
        Me.txtJZMJ.Location = New System.Drawing.Point(106, 281)
        Me.txtJZMJ.Name = "txtJZMJ"
        Me.txtJZMJ.Size = New System.Drawing.Size(360, 21)
        Me.txtJZMJ.TabIndex = 1
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Location = New System.Drawing.Point(11, 284)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(89, 12)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "总建筑面积(m2)"
        '
        'txtGCLB
        '
        Me.txtGCLB.Location = New System.Drawing.Point(105, 141)
        Me.txtGCLB.Name = "txtGCLB"
        Me.txtGCLB.Size = New System.Drawing.Size(360, 21)
        Me.txtGCLB.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(34, 146)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(53, 12)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "工程类别"
        '
        'txtSJDW
        '
        Me.txtSJDW.Location = New System.Drawing.Point(105, 114)
        Me.txtSJDW.Name = "txtSJDW"
        Me.txtSJDW.Size = New System.Drawing.Size(360, 21)
        Me.txtSJDW.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(34, 119)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 12)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "设计单位"
        '
        'txtSGDW
        '
        Me.txtSGDW.Location = New System.Drawing.Point(105, 87)
        Me.txtSGDW.Name = "txtSGDW"
        Me.txtSGDW.Size = New System.Drawing.Size(361, 21)
        Me.txtSGDW.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(34, 92)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 12)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "施工单位"
        '
        'txtJSDW
        '
        Me.txtJSDW.Location = New System.Drawing.Point(105, 60)
        Me.txtJSDW.Name = "txtJSDW"
        Me.txtJSDW.Size = New System.Drawing.Size(360, 21)
        Me.txtJSDW.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(34, 65)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 12)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "建设单位"
        '
        'txtGCDZ
        '
        Me.txtGCDZ.Location = New System.Drawing.Point(105, 33)
        Me.txtGCDZ.Name = "txtGCDZ"
        Me.txtGCDZ.Size = New System.Drawing.Size(360, 21)
        Me.txtGCDZ.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(34, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 12)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "工程地址"
        '
        'txtGCMC
        '
        Me.txtGCMC.Location = New System.Drawing.Point(105, 6)
        Me.txtGCMC.Name = "txtGCMC"
        Me.txtGCMC.Size = New System.Drawing.Size(360, 21)
        Me.txtGCMC.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(34, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "工程名称"
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage4.Controls.Add(Me.GroupBox2)
        Me.TabPage4.Controls.Add(Me.Label23)
        Me.TabPage4.Controls.Add(Me.Label22)
        Me.TabPage4.Controls.Add(Me.Label16)
        Me.TabPage4.Controls.Add(Me.txtZRBG)
        Me.TabPage4.Controls.Add(Me.txtSWBG)
        Me.TabPage4.Controls.Add(Me.Label18)
        Me.TabPage4.Controls.Add(Me.Label14)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(533, 306)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "楼层设置"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.LabelStudyInfo)
        Me.GroupBox2.Controls.Add(Me.grdfloor)
        Me.GroupBox2.Controls.Add(Me.BtnDelFloor)
        Me.GroupBox2.Controls.Add(Me.BtnAddFloor)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(527, 256)
        Me.GroupBox2.TabIndex = 24
        Me.GroupBox2.TabStop = False
        '
        'LabelStudyInfo
        '
        Me.LabelStudyInfo.AutoSize = True
        Me.LabelStudyInfo.ForeColor = System.Drawing.Color.Red
        Me.LabelStudyInfo.Location = New System.Drawing.Point(27, 232)
        Me.LabelStudyInfo.Name = "LabelStudyInfo"
        Me.LabelStudyInfo.Size = New System.Drawing.Size(131, 12)
        Me.LabelStudyInfo.TabIndex = 23
        Me.LabelStudyInfo.Text = "学习版最多使用3个楼层"
        '
        'grdfloor
        '
        Me.grdfloor.AllowUserToAddRows = False
        Me.grdfloor.AllowUserToResizeColumns = False
        Me.grdfloor.AllowUserToResizeRows = False
        Me.grdfloor.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grdfloor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdfloor.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        Me.grdfloor.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdfloor.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column3, Me.Column1, Me.Column4, Me.Column5})
        Me.grdfloor.Dock = System.Windows.Forms.DockStyle.Top
        Me.grdfloor.Location = New System.Drawing.Point(3, 17)
        Me.grdfloor.Name = "grdfloor"
        Me.grdfloor.RowHeadersVisible = False
        Me.grdfloor.RowTemplate.Height = 23
        Me.grdfloor.Size = New System.Drawing.Size(521, 200)
        Me.grdfloor.TabIndex = 22
        '
        'Column3
        '
        Me.Column3.HeaderText = "楼层号"
        Me.Column3.Name = "Column3"
        Me.Column3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column1
        '
        Me.Column1.HeaderText = "楼层名称"
        Me.Column1.Name = "Column1"
        Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column4
        '
        Me.Column4.HeaderText = "层高(mm)"
        Me.Column4.Name = "Column4"
        Me.Column4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column4.Width = 150
        '
        'Column5
        '
        Me.Column5.HeaderText = "楼地面标高(m)"
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        Me.Column5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column5.Width = 150
        '
        'BtnDelFloor
        '
        Me.BtnDelFloor.Location = New System.Drawing.Point(386, 227)
        Me.BtnDelFloor.Name = "BtnDelFloor"
        Me.BtnDelFloor.Size = New System.Drawing.Size(103, 23)
        Me.BtnDelFloor.TabIndex = 2
        Me.BtnDelFloor.Text = "删除楼层"
        Me.BtnDelFloor.UseVisualStyleBackColor = True
        '
        'BtnAddFloor
        '
        Me.BtnAddFloor.Location = New System.Drawing.Point(263, 227)
        Me.BtnAddFloor.Name = "BtnAddFloor"
        Me.BtnAddFloor.Size = New System.Drawing.Size(91, 23)
        Me.BtnAddFloor.TabIndex = 1
        Me.BtnAddFloor.Text = "增加楼层"
        Me.BtnAddFloor.UseVisualStyleBackColor = True
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(493, 283)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(11, 12)
        Me.Label23.TabIndex = 23
        Me.Label23.Text = "m"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(225, 286)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(11, 12)
        Me.Label22.TabIndex = 23
        Me.Label22.Text = "m"
        Me.Label22.Visible = False
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.ForeColor = System.Drawing.Color.Black
        Me.Label16.Location = New System.Drawing.Point(13, 262)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(377, 12)
        Me.Label16.TabIndex = 20
        Me.Label16.Text = "提示：  楼层支持的格式为：一层为1,地下一层为-1,二到四层为2~4。"
        '
        'txtZRBG
        '
        Me.txtZRBG.Location = New System.Drawing.Point(389, 277)
        Me.txtZRBG.Name = "txtZRBG"
        Me.txtZRBG.Size = New System.Drawing.Size(96, 21)
        Me.txtZRBG.TabIndex = 15
        '
        'txtSWBG
        '
        Me.txtSWBG.Location = New System.Drawing.Point(123, 280)
        Me.txtSWBG.Name = "txtSWBG"
        Me.txtSWBG.Size = New System.Drawing.Size(96, 21)
        Me.txtSWBG.TabIndex = 18
        Me.txtSWBG.Visible = False
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.ForeColor = System.Drawing.Color.Black
        Me.Label18.Location = New System.Drawing.Point(294, 283)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(89, 12)
        Me.Label18.TabIndex = 11
        Me.Label18.Text = "自然地坪标高："
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.ForeColor = System.Drawing.Color.Black
        Me.Label14.Location = New System.Drawing.Point(13, 283)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(113, 12)
        Me.Label14.TabIndex = 10
        Me.Label14.Text = "室外设计地坪标高："
        Me.Label14.Visible = False
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.tabPaper)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(533, 306)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "图纸设置"
        '
        'tabPaper
        '
        Me.tabPaper.Controls.Add(Me.TabPage9)
        Me.tabPaper.Controls.Add(Me.TabPage5)
        Me.tabPaper.Controls.Add(Me.TabPage6)
        Me.tabPaper.Controls.Add(Me.TabPage7)
        Me.tabPaper.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabPaper.Location = New System.Drawing.Point(3, 3)
        Me.tabPaper.Name = "tabPaper"
        Me.tabPaper.SelectedIndex = 0
        Me.tabPaper.Size = New System.Drawing.Size(527, 300)
        Me.tabPaper.TabIndex = 9
        '
        'TabPage9
        '
        Me.TabPage9.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage9.Controls.Add(Me.grdPaper)
        Me.TabPage9.Controls.Add(Me.BtnPaperAdd)
        Me.TabPage9.Controls.Add(Me.BtnPaperDel)
        Me.TabPage9.Location = New System.Drawing.Point(4, 22)
        Me.TabPage9.Name = "TabPage9"
        Me.TabPage9.Size = New System.Drawing.Size(519, 274)
        Me.TabPage9.TabIndex = 4
        Me.TabPage9.Text = "轴网"
        '
        'grdPaper
        '
        Me.grdPaper.AllowUserToAddRows = False
        Me.grdPaper.AllowUserToResizeColumns = False
        Me.grdPaper.AllowUserToResizeRows = False
        Me.grdPaper.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdPaper.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grdPaper.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdPaper.CausesValidation = False
        Me.grdPaper.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        Me.grdPaper.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.grdPaper.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn14, Me.DataGridViewTextBoxColumn20, Me.DataGridViewTextBoxColumn21, Me.DataGridViewTextBoxColumn22})
        Me.grdPaper.Location = New System.Drawing.Point(3, 3)
        Me.grdPaper.Name = "grdPaper"
        Me.grdPaper.RowHeadersVisible = False
        Me.grdPaper.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.grdPaper.RowTemplate.Height = 23
        Me.grdPaper.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.grdPaper.Size = New System.Drawing.Size(513, 238)
        Me.grdPaper.TabIndex = 12
        '
        'DataGridViewTextBoxColumn14
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGridViewTextBoxColumn14.DefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridViewTextBoxColumn14.Frozen = True
        Me.DataGridViewTextBoxColumn14.HeaderText = "序号"
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.ReadOnly = True
        Me.DataGridViewTextBoxColumn14.Visible = False
        Me.DataGridViewTextBoxColumn14.Width = 70
        '
        'DataGridViewTextBoxColumn20
        '
        Me.DataGridViewTextBoxColumn20.Frozen = True
        Me.DataGridViewTextBoxColumn20.HeaderText = "起始楼层"
        Me.DataGridViewTextBoxColumn20.Name = "DataGridViewTextBoxColumn20"
        Me.DataGridViewTextBoxColumn20.ReadOnly = True
        Me.DataGridViewTextBoxColumn20.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn21
        '
        Me.DataGridViewTextBoxColumn21.Frozen = True
        Me.DataGridViewTextBoxColumn21.HeaderText = "终止楼层"
        Me.DataGridViewTextBoxColumn21.Name = "DataGridViewTextBoxColumn21"
        Me.DataGridViewTextBoxColumn21.ReadOnly = True
        Me.DataGridViewTextBoxColumn21.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn22
        '
        Me.DataGridViewTextBoxColumn22.Frozen = True
        Me.DataGridViewTextBoxColumn22.HeaderText = "备注"
        Me.DataGridViewTextBoxColumn22.Name = "DataGridViewTextBoxColumn22"
        Me.DataGridViewTextBoxColumn22.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn22.Width = 500
        '
        'BtnPaperAdd
        '
        Me.BtnPaperAdd.Location = New System.Drawing.Point(25, 250)
        Me.BtnPaperAdd.Name = "BtnPaperAdd"
        Me.BtnPaperAdd.Size = New System.Drawing.Size(103, 23)
        Me.BtnPaperAdd.TabIndex = 9
        Me.BtnPaperAdd.Text = "增加图纸"
        Me.BtnPaperAdd.UseVisualStyleBackColor = True
        '
        'BtnPaperDel
        '
        Me.BtnPaperDel.Location = New System.Drawing.Point(320, 250)
        Me.BtnPaperDel.Name = "BtnPaperDel"
        Me.BtnPaperDel.Size = New System.Drawing.Size(103, 23)
        Me.BtnPaperDel.TabIndex = 10
        Me.BtnPaperDel.Text = "删除图纸"
        Me.BtnPaperDel.UseVisualStyleBackColor = True
        '
        'TabPage5
        '
        Me.TabPage5.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage5.Controls.Add(Me.BtnPaperAdd1)
        Me.TabPage5.Controls.Add(Me.BtnPaperDel1)
        Me.TabPage5.Controls.Add(Me.grdpaper1)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(519, 274)
        Me.TabPage5.TabIndex = 0
        Me.TabPage5.Text = "柱网平面图"
        '
        'BtnPaperAdd1
        '
        Me.BtnPaperAdd1.Location = New System.Drawing.Point(25, 250)
        Me.BtnPaperAdd1.Name = "BtnPaperAdd1"
        Me.BtnPaperAdd1.Size = New System.Drawing.Size(103, 23)
        Me.BtnPaperAdd1.TabIndex = 12
        Me.BtnPaperAdd1.Text = "增加图纸"
        Me.BtnPaperAdd1.UseVisualStyleBackColor = True
        '
        'BtnPaperDel1
        '
        Me.BtnPaperDel1.Location = New System.Drawing.Point(320, 250)
        Me.BtnPaperDel1.Name = "BtnPaperDel1"
        Me.BtnPaperDel1.Size = New System.Drawing.Size(103, 23)
        Me.BtnPaperDel1.TabIndex = 13
        Me.BtnPaperDel1.Text = "删除图纸"
        Me.BtnPaperDel1.UseVisualStyleBackColor = True
        '
        'grdpaper1
        '
        Me.grdpaper1.AllowUserToAddRows = False
        Me.grdpaper1.AllowUserToResizeColumns = False
        Me.grdpaper1.AllowUserToResizeRows = False
        Me.grdpaper1.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grdpaper1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdpaper1.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        Me.grdpaper1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.grdpaper1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn25, Me.DataGridViewTextBoxColumn28, Me.DataGridViewTextBoxColumn29, Me.DataGridViewTextBoxColumn30})
        Me.grdpaper1.Dock = System.Windows.Forms.DockStyle.Top
        Me.grdpaper1.Location = New System.Drawing.Point(3, 3)
        Me.grdpaper1.Name = "grdpaper1"
        Me.grdpaper1.RowHeadersVisible = False
        Me.grdpaper1.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.grdpaper1.RowTemplate.Height = 23
        Me.grdpaper1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.grdpaper1.Size = New System.Drawing.Size(513, 240)
        Me.grdpaper1.TabIndex = 11
        '
        'DataGridViewTextBoxColumn25
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGridViewTextBoxColumn25.DefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridViewTextBoxColumn25.Frozen = True
        Me.DataGridViewTextBoxColumn25.HeaderText = "序号"
        Me.DataGridViewTextBoxColumn25.Name = "DataGridViewTextBoxColumn25"
        Me.DataGridViewTextBoxColumn25.ReadOnly = True
        Me.DataGridViewTextBoxColumn25.Visible = False
        Me.DataGridViewTextBoxColumn25.Width = 70
        '
        'DataGridViewTextBoxColumn28
        '
        Me.DataGridViewTextBoxColumn28.Frozen = True
        Me.DataGridViewTextBoxColumn28.HeaderText = "起始楼层"
        Me.DataGridViewTextBoxColumn28.Name = "DataGridViewTextBoxColumn28"
        Me.DataGridViewTextBoxColumn28.ReadOnly = True
        Me.DataGridViewTextBoxColumn28.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn29
        '
        Me.DataGridViewTextBoxColumn29.Frozen = True
        Me.DataGridViewTextBoxColumn29.HeaderText = "终止楼层"
        Me.DataGridViewTextBoxColumn29.Name = "DataGridViewTextBoxColumn29"
        Me.DataGridViewTextBoxColumn29.ReadOnly = True
        Me.DataGridViewTextBoxColumn29.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn30
        '
        Me.DataGridViewTextBoxColumn30.Frozen = True
        Me.DataGridViewTextBoxColumn30.HeaderText = "备注"
        Me.DataGridViewTextBoxColumn30.Name = "DataGridViewTextBoxColumn30"
        Me.DataGridViewTextBoxColumn30.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn30.Width = 500
        '
        'TabPage6
        '
        Me.TabPage6.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage6.Controls.Add(Me.BtnPaperAdd2)
        Me.TabPage6.Controls.Add(Me.BtnPaperDel2)
        Me.TabPage6.Controls.Add(Me.grdpaper2)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage6.Size = New System.Drawing.Size(519, 274)
        Me.TabPage6.TabIndex = 1
        Me.TabPage6.Text = "结构平面图"
        '
        'BtnPaperAdd2
        '
        Me.BtnPaperAdd2.Location = New System.Drawing.Point(25, 250)
        Me.BtnPaperAdd2.Name = "BtnPaperAdd2"
        Me.BtnPaperAdd2.Size = New System.Drawing.Size(103, 23)
        Me.BtnPaperAdd2.TabIndex = 9
        Me.BtnPaperAdd2.Text = "增加图纸"
        Me.BtnPaperAdd2.UseVisualStyleBackColor = True
        '
        'BtnPaperDel2
        '
        Me.BtnPaperDel2.Location = New System.Drawing.Point(320, 250)
        Me.BtnPaperDel2.Name = "BtnPaperDel2"
        Me.BtnPaperDel2.Size = New System.Drawing.Size(103, 23)
        Me.BtnPaperDel2.TabIndex = 10
        Me.BtnPaperDel2.Text = "删除图纸"
        Me.BtnPaperDel2.UseVisualStyleBackColor = True
        '
        'grdpaper2
        '
        Me.grdpaper2.AllowUserToAddRows = False
        Me.grdpaper2.AllowUserToResizeColumns = False
        Me.grdpaper2.AllowUserToResizeRows = False
        Me.grdpaper2.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grdpaper2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdpaper2.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        Me.grdpaper2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.grdpaper2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6})
        Me.grdpaper2.Dock = System.Windows.Forms.DockStyle.Top
        Me.grdpaper2.Location = New System.Drawing.Point(3, 3)
        Me.grdpaper2.Name = "grdpaper2"
        Me.grdpaper2.RowHeadersVisible = False
        Me.grdpaper2.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.grdpaper2.RowTemplate.Height = 23
        Me.grdpaper2.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.grdpaper2.Size = New System.Drawing.Size(513, 240)
        Me.grdpaper2.TabIndex = 8
        '
        'DataGridViewTextBoxColumn1
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGridViewTextBoxColumn1.DefaultCellStyle = DataGridViewCellStyle3
        Me.DataGridViewTextBoxColumn1.Frozen = True
        Me.DataGridViewTextBoxColumn1.HeaderText = "序号"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Visible = False
        Me.DataGridViewTextBoxColumn1.Width = 70
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.Frozen = True
        Me.DataGridViewTextBoxColumn4.HeaderText = "起始楼层"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.Frozen = True
        Me.DataGridViewTextBoxColumn5.HeaderText = "终止楼层"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.Frozen = True
        Me.DataGridViewTextBoxColumn6.HeaderText = "备注"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn6.Width = 500
        '
        'TabPage7
        '
        Me.TabPage7.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage7.Controls.Add(Me.BtnPaperAdd3)
        Me.TabPage7.Controls.Add(Me.BtnPaperDel3)
        Me.TabPage7.Controls.Add(Me.grdpaper3)
        Me.TabPage7.Location = New System.Drawing.Point(4, 22)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage7.Size = New System.Drawing.Size(519, 274)
        Me.TabPage7.TabIndex = 2
        Me.TabPage7.Text = "建筑平面图"
        '
        'BtnPaperAdd3
        '
        Me.BtnPaperAdd3.Location = New System.Drawing.Point(25, 250)
        Me.BtnPaperAdd3.Name = "BtnPaperAdd3"
        Me.BtnPaperAdd3.Size = New System.Drawing.Size(103, 23)
        Me.BtnPaperAdd3.TabIndex = 9
        Me.BtnPaperAdd3.Text = "增加图纸"
        Me.BtnPaperAdd3.UseVisualStyleBackColor = True
        '
        'BtnPaperDel3
        '
        Me.BtnPaperDel3.Location = New System.Drawing.Point(320, 250)
        Me.BtnPaperDel3.Name = "BtnPaperDel3"
        Me.BtnPaperDel3.Size = New System.Drawing.Size(103, 23)
        Me.BtnPaperDel3.TabIndex = 10
        Me.BtnPaperDel3.Text = "删除图纸"
        Me.BtnPaperDel3.UseVisualStyleBackColor = True
        '
        'grdpaper3
        '
        Me.grdpaper3.AllowUserToAddRows = False
        Me.grdpaper3.AllowUserToResizeColumns = False
        Me.grdpaper3.AllowUserToResizeRows = False
        Me.grdpaper3.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grdpaper3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdpaper3.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        Me.grdpaper3.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.grdpaper3.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn10, Me.DataGridViewTextBoxColumn11, Me.DataGridViewTextBoxColumn12})
        Me.grdpaper3.Dock = System.Windows.Forms.DockStyle.Top
        Me.grdpaper3.Location = New System.Drawing.Point(3, 3)
        Me.grdpaper3.Name = "grdpaper3"
        Me.grdpaper3.RowHeadersVisible = False
        Me.grdpaper3.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.grdpaper3.RowTemplate.Height = 23
        Me.grdpaper3.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.grdpaper3.Size = New System.Drawing.Size(513, 240)
        Me.grdpaper3.TabIndex = 8
        '
        'DataGridViewTextBoxColumn7
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGridViewTextBoxColumn7.DefaultCellStyle = DataGridViewCellStyle4
        Me.DataGridViewTextBoxColumn7.Frozen = True
        Me.DataGridViewTextBoxColumn7.HeaderText = "序号"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        Me.DataGridViewTextBoxColumn7.Visible = False
        Me.DataGridViewTextBoxColumn7.Width = 70
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.Frozen = True
        Me.DataGridViewTextBoxColumn10.HeaderText = "起始楼层"
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.ReadOnly = True
        Me.DataGridViewTextBoxColumn10.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.Frozen = True
        Me.DataGridViewTextBoxColumn11.HeaderText = "终止楼层"
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = True
        Me.DataGridViewTextBoxColumn11.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.Frozen = True
        Me.DataGridViewTextBoxColumn12.HeaderText = "备注"
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn12.Width = 500
        '
        'TabPage8
        '
        Me.TabPage8.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage8.Controls.Add(Me.tabTQD)
        Me.TabPage8.Location = New System.Drawing.Point(4, 22)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage8.Size = New System.Drawing.Size(533, 306)
        Me.TabPage8.TabIndex = 4
        Me.TabPage8.Text = "砼强度设置"
        '
        'tabTQD
        '
        Me.tabTQD.Controls.Add(Me.TabPage10)
        Me.tabTQD.Controls.Add(Me.TabPage11)
        Me.tabTQD.Controls.Add(Me.TabPage12)
        Me.tabTQD.Controls.Add(Me.TabPage13)
        Me.tabTQD.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabTQD.Location = New System.Drawing.Point(3, 3)
        Me.tabTQD.Name = "tabTQD"
        Me.tabTQD.SelectedIndex = 0
        Me.tabTQD.Size = New System.Drawing.Size(527, 300)
        Me.tabTQD.TabIndex = 10
        '
        'TabPage10
        '
        Me.TabPage10.BackColor = System.Drawing.Color.Transparent
        Me.TabPage10.Controls.Add(Me.gcomboKJZTQD)
        Me.TabPage10.Controls.Add(Me.BtnAddKJZ)
        Me.TabPage10.Controls.Add(Me.BtnDelKJZ)
        Me.TabPage10.Controls.Add(Me.grdKJZ)
        Me.TabPage10.Location = New System.Drawing.Point(4, 22)
        Me.TabPage10.Name = "TabPage10"
        Me.TabPage10.Size = New System.Drawing.Size(519, 274)
        Me.TabPage10.TabIndex = 4
        Me.TabPage10.Text = "框架柱"
        Me.TabPage10.UseVisualStyleBackColor = True
        '
        'gcomboKJZTQD
        '
        Me.gcomboKJZTQD.FormattingEnabled = True
        Me.gcomboKJZTQD.Items.AddRange(New Object() {"C15", "C20", "C25", "C30", "C35", "C40", "C45", "C50", "C55", "C60"})
        Me.gcomboKJZTQD.Location = New System.Drawing.Point(310, 70)
        Me.gcomboKJZTQD.Name = "gcomboKJZTQD"
        Me.gcomboKJZTQD.Size = New System.Drawing.Size(121, 20)
        Me.gcomboKJZTQD.TabIndex = 11
        Me.gcomboKJZTQD.Visible = False
        '
        'BtnAddKJZ
        '
        Me.BtnAddKJZ.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnAddKJZ.Location = New System.Drawing.Point(25, 248)
        Me.BtnAddKJZ.Name = "BtnAddKJZ"
        Me.BtnAddKJZ.Size = New System.Drawing.Size(100, 25)
        Me.BtnAddKJZ.TabIndex = 9
        Me.BtnAddKJZ.Text = "增加"
        Me.BtnAddKJZ.UseVisualStyleBackColor = True
        '
        'BtnDelKJZ
        '
        Me.BtnDelKJZ.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnDelKJZ.Location = New System.Drawing.Point(275, 248)
        Me.BtnDelKJZ.Name = "BtnDelKJZ"
        Me.BtnDelKJZ.Size = New System.Drawing.Size(100, 25)
        Me.BtnDelKJZ.TabIndex = 10
        Me.BtnDelKJZ.Text = "删除"
        Me.BtnDelKJZ.UseVisualStyleBackColor = True
        '
        'grdKJZ
        '
        Me.grdKJZ.AllowUserToAddRows = False
        Me.grdKJZ.AllowUserToResizeColumns = False
        Me.grdKJZ.AllowUserToResizeRows = False
        Me.grdKJZ.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grdKJZ.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grdKJZ.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdKJZ.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        Me.grdKJZ.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.grdKJZ.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn13, Me.DataGridViewTextBoxColumn16, Me.DataGridViewTextBoxColumn17, Me.DataGridViewTextBoxColumn18})
        Me.grdKJZ.Location = New System.Drawing.Point(3, 3)
        Me.grdKJZ.Name = "grdKJZ"
        Me.grdKJZ.RowHeadersVisible = False
        Me.grdKJZ.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.grdKJZ.RowTemplate.Height = 23
        Me.grdKJZ.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.grdKJZ.Size = New System.Drawing.Size(513, 238)
        Me.grdKJZ.TabIndex = 8
        '
        'DataGridViewTextBoxColumn13
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGridViewTextBoxColumn13.DefaultCellStyle = DataGridViewCellStyle5
        Me.DataGridViewTextBoxColumn13.Frozen = True
        Me.DataGridViewTextBoxColumn13.HeaderText = "序号"
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.ReadOnly = True
        Me.DataGridViewTextBoxColumn13.Visible = False
        Me.DataGridViewTextBoxColumn13.Width = 70
        '
        'DataGridViewTextBoxColumn16
        '
        Me.DataGridViewTextBoxColumn16.Frozen = True
        Me.DataGridViewTextBoxColumn16.HeaderText = "起始楼层"
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        Me.DataGridViewTextBoxColumn16.ReadOnly = True
        Me.DataGridViewTextBoxColumn16.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn17
        '
        Me.DataGridViewTextBoxColumn17.Frozen = True
        Me.DataGridViewTextBoxColumn17.HeaderText = "终止楼层"
        Me.DataGridViewTextBoxColumn17.Name = "DataGridViewTextBoxColumn17"
        Me.DataGridViewTextBoxColumn17.ReadOnly = True
        Me.DataGridViewTextBoxColumn17.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn18
        '
        Me.DataGridViewTextBoxColumn18.Frozen = True
        Me.DataGridViewTextBoxColumn18.HeaderText = "砼强度"
        Me.DataGridViewTextBoxColumn18.Name = "DataGridViewTextBoxColumn18"
        Me.DataGridViewTextBoxColumn18.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn18.Width = 300
        '
        'TabPage11
        '
        Me.TabPage11.BackColor = System.Drawing.Color.Transparent
        Me.TabPage11.Controls.Add(Me.gcomboTQTQD)
        Me.TabPage11.Controls.Add(Me.BtnAddTQ)
        Me.TabPage11.Controls.Add(Me.BtnEquleKJZ)
        Me.TabPage11.Controls.Add(Me.BtnDelTQ)
        Me.TabPage11.Controls.Add(Me.grdTQ)
        Me.TabPage11.Location = New System.Drawing.Point(4, 22)
        Me.TabPage11.Name = "TabPage11"
        Me.TabPage11.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage11.Size = New System.Drawing.Size(519, 274)
        Me.TabPage11.TabIndex = 0
        Me.TabPage11.Text = "砼墙"
        Me.TabPage11.UseVisualStyleBackColor = True
        '
        'gcomboTQTQD
        '
        Me.gcomboTQTQD.FormattingEnabled = True
        Me.gcomboTQTQD.Items.AddRange(New Object() {"C15", "C20", "C25", "C30", "C35", "C40", "C45", "C50", "C55", "C60"})
        Me.gcomboTQTQD.Location = New System.Drawing.Point(300, 100)
        Me.gcomboTQTQD.Name = "gcomboTQTQD"
        Me.gcomboTQTQD.Size = New System.Drawing.Size(121, 20)
        Me.gcomboTQTQD.TabIndex = 14
        Me.gcomboTQTQD.Visible = False
        '
        'BtnAddTQ
        '
        Me.BtnAddTQ.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnAddTQ.Location = New System.Drawing.Point(25, 248)
        Me.BtnAddTQ.Name = "BtnAddTQ"
        Me.BtnAddTQ.Size = New System.Drawing.Size(100, 25)
        Me.BtnAddTQ.TabIndex = 12
        Me.BtnAddTQ.Text = "增加"
        Me.BtnAddTQ.UseVisualStyleBackColor = True
        '
        'BtnEquleKJZ
        '
        Me.BtnEquleKJZ.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnEquleKJZ.Location = New System.Drawing.Point(400, 248)
        Me.BtnEquleKJZ.Name = "BtnEquleKJZ"
        Me.BtnEquleKJZ.Size = New System.Drawing.Size(100, 25)
        Me.BtnEquleKJZ.TabIndex = 13
        Me.BtnEquleKJZ.Text = "同框架柱"
        Me.BtnEquleKJZ.UseVisualStyleBackColor = True
        '
        'BtnDelTQ
        '
        Me.BtnDelTQ.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelTQ.Location = New System.Drawing.Point(275, 248)
        Me.BtnDelTQ.Name = "BtnDelTQ"
        Me.BtnDelTQ.Size = New System.Drawing.Size(100, 25)
        Me.BtnDelTQ.TabIndex = 13
        Me.BtnDelTQ.Text = "删除"
        Me.BtnDelTQ.UseVisualStyleBackColor = True
        '
        'grdTQ
        '
        Me.grdTQ.AllowUserToAddRows = False
        Me.grdTQ.AllowUserToResizeColumns = False
        Me.grdTQ.AllowUserToResizeRows = False
        Me.grdTQ.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grdTQ.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grdTQ.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdTQ.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        Me.grdTQ.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.grdTQ.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn31, Me.DataGridViewTextBoxColumn34, Me.DataGridViewTextBoxColumn35, Me.DataGridViewTextBoxColumn36})
        Me.grdTQ.Location = New System.Drawing.Point(3, 3)
        Me.grdTQ.Name = "grdTQ"
        Me.grdTQ.RowHeadersVisible = False
        Me.grdTQ.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.grdTQ.RowTemplate.Height = 23
        Me.grdTQ.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.grdTQ.Size = New System.Drawing.Size(515, 238)
        Me.grdTQ.TabIndex = 11
        '
        'DataGridViewTextBoxColumn31
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGridViewTextBoxColumn31.DefaultCellStyle = DataGridViewCellStyle6
        Me.DataGridViewTextBoxColumn31.Frozen = True
        Me.DataGridViewTextBoxColumn31.HeaderText = "序号"
        Me.DataGridViewTextBoxColumn31.Name = "DataGridViewTextBoxColumn31"
        Me.DataGridViewTextBoxColumn31.ReadOnly = True
        Me.DataGridViewTextBoxColumn31.Visible = False
        Me.DataGridViewTextBoxColumn31.Width = 70
        '
        'DataGridViewTextBoxColumn34
        '
        Me.DataGridViewTextBoxColumn34.Frozen = True
        Me.DataGridViewTextBoxColumn34.HeaderText = "起始楼层"
        Me.DataGridViewTextBoxColumn34.Name = "DataGridViewTextBoxColumn34"
        Me.DataGridViewTextBoxColumn34.ReadOnly = True
        Me.DataGridViewTextBoxColumn34.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn35
        '
        Me.DataGridViewTextBoxColumn35.Frozen = True
        Me.DataGridViewTextBoxColumn35.HeaderText = "终止楼层"
        Me.DataGridViewTextBoxColumn35.Name = "DataGridViewTextBoxColumn35"
        Me.DataGridViewTextBoxColumn35.ReadOnly = True
        Me.DataGridViewTextBoxColumn35.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn36
        '
        Me.DataGridViewTextBoxColumn36.Frozen = True
        Me.DataGridViewTextBoxColumn36.HeaderText = "砼强度"
        Me.DataGridViewTextBoxColumn36.Name = "DataGridViewTextBoxColumn36"
        Me.DataGridViewTextBoxColumn36.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn36.Width = 300
        '
        'TabPage12
        '
        Me.TabPage12.BackColor = System.Drawing.Color.Transparent
        Me.TabPage12.Controls.Add(Me.BtnLB)
        Me.TabPage12.Controls.Add(Me.BtnAddLB)
        Me.TabPage12.Controls.Add(Me.BtnDelLB)
        Me.TabPage12.Controls.Add(Me.SplitLB)
        Me.TabPage12.Location = New System.Drawing.Point(4, 22)
        Me.TabPage12.Name = "TabPage12"
        Me.TabPage12.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage12.Size = New System.Drawing.Size(519, 274)
        Me.TabPage12.TabIndex = 1
        Me.TabPage12.Text = "梁板"
        Me.TabPage12.UseVisualStyleBackColor = True
        '
        'BtnLB
        '
        Me.BtnLB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnLB.Location = New System.Drawing.Point(400, 248)
        Me.BtnLB.Name = "BtnLB"
        Me.BtnLB.Size = New System.Drawing.Size(111, 25)
        Me.BtnLB.TabIndex = 12
        Me.BtnLB.Text = "梁头示意图>>"
        Me.BtnLB.UseVisualStyleBackColor = True
        '
        'BtnAddLB
        '
        Me.BtnAddLB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnAddLB.Location = New System.Drawing.Point(25, 248)
        Me.BtnAddLB.Name = "BtnAddLB"
        Me.BtnAddLB.Size = New System.Drawing.Size(100, 25)
        Me.BtnAddLB.TabIndex = 9
        Me.BtnAddLB.Text = "增加"
        Me.BtnAddLB.UseVisualStyleBackColor = True
        '
        'BtnDelLB
        '
        Me.BtnDelLB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelLB.Location = New System.Drawing.Point(275, 248)
        Me.BtnDelLB.Name = "BtnDelLB"
        Me.BtnDelLB.Size = New System.Drawing.Size(100, 25)
        Me.BtnDelLB.TabIndex = 10
        Me.BtnDelLB.Text = "删除"
        Me.BtnDelLB.UseVisualStyleBackColor = True
        '
        'SplitLB
        '
        Me.SplitLB.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitLB.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitLB.Location = New System.Drawing.Point(-1, 0)
        Me.SplitLB.Name = "SplitLB"
        Me.SplitLB.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitLB.Panel1
        '
        Me.SplitLB.Panel1.Controls.Add(Me.gcomboLBTQD)
        Me.SplitLB.Panel1.Controls.Add(Me.grdlb)
        '
        'SplitLB.Panel2
        '
        Me.SplitLB.Panel2.Controls.Add(Me.GroupBox3)
        Me.SplitLB.Size = New System.Drawing.Size(517, 244)
        Me.SplitLB.SplitterDistance = 102
        Me.SplitLB.TabIndex = 26
        '
        'gcomboLBTQD
        '
        Me.gcomboLBTQD.FormattingEnabled = True
        Me.gcomboLBTQD.Items.AddRange(New Object() {"C15", "C20", "C25", "C30", "C35", "C40", "C45", "C50", "C55", "C60"})
        Me.gcomboLBTQD.Location = New System.Drawing.Point(107, 47)
        Me.gcomboLBTQD.Name = "gcomboLBTQD"
        Me.gcomboLBTQD.Size = New System.Drawing.Size(121, 20)
        Me.gcomboLBTQD.TabIndex = 11
        Me.gcomboLBTQD.Visible = False
        '
        'grdlb
        '
        Me.grdlb.AllowUserToAddRows = False
        Me.grdlb.AllowUserToResizeColumns = False
        Me.grdlb.AllowUserToResizeRows = False
        Me.grdlb.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grdlb.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdlb.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        Me.grdlb.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.grdlb.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn15, Me.DataGridViewTextBoxColumn19, Me.DataGridViewTextBoxColumn23})
        Me.grdlb.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdlb.Location = New System.Drawing.Point(0, 0)
        Me.grdlb.Name = "grdlb"
        Me.grdlb.RowHeadersVisible = False
        Me.grdlb.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.grdlb.RowTemplate.Height = 23
        Me.grdlb.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.grdlb.Size = New System.Drawing.Size(513, 98)
        Me.grdlb.TabIndex = 13
        '
        'DataGridViewTextBoxColumn2
        '
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGridViewTextBoxColumn2.DefaultCellStyle = DataGridViewCellStyle7
        Me.DataGridViewTextBoxColumn2.Frozen = True
        Me.DataGridViewTextBoxColumn2.HeaderText = "序号"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Visible = False
        Me.DataGridViewTextBoxColumn2.Width = 70
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.Frozen = True
        Me.DataGridViewTextBoxColumn15.HeaderText = "起始楼层"
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.ReadOnly = True
        Me.DataGridViewTextBoxColumn15.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn19
        '
        Me.DataGridViewTextBoxColumn19.Frozen = True
        Me.DataGridViewTextBoxColumn19.HeaderText = "终止楼层"
        Me.DataGridViewTextBoxColumn19.Name = "DataGridViewTextBoxColumn19"
        Me.DataGridViewTextBoxColumn19.ReadOnly = True
        Me.DataGridViewTextBoxColumn19.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn23
        '
        Me.DataGridViewTextBoxColumn23.Frozen = True
        Me.DataGridViewTextBoxColumn23.HeaderText = "砼强度"
        Me.DataGridViewTextBoxColumn23.Name = "DataGridViewTextBoxColumn23"
        Me.DataGridViewTextBoxColumn23.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn23.Width = 300
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.PictureBox1)
        Me.GroupBox3.Controls.Add(Me.txtbjcs)
        Me.GroupBox3.Controls.Add(Me.Label12)
        Me.GroupBox3.Controls.Add(Me.Label21)
        Me.GroupBox3.Controls.Add(Me.txthntqd)
        Me.GroupBox3.Controls.Add(Me.txtpj)
        Me.GroupBox3.Controls.Add(Me.Label13)
        Me.GroupBox3.Controls.Add(Me.txtxs)
        Me.GroupBox3.Controls.Add(Me.Label15)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox3.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(513, 134)
        Me.GroupBox3.TabIndex = 25
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "梁头示意图"
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackColor = System.Drawing.SystemColors.Control
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(5, 13)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(502, 62)
        Me.PictureBox1.TabIndex = 25
        Me.PictureBox1.TabStop = False
        '
        'txtbjcs
        '
        Me.txtbjcs.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtbjcs.Location = New System.Drawing.Point(406, 81)
        Me.txtbjcs.Name = "txtbjcs"
        Me.txtbjcs.Size = New System.Drawing.Size(100, 21)
        Me.txtbjcs.TabIndex = 24
        '
        'Label12
        '
        Me.Label12.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label12.AutoSize = True
        Me.Label12.ForeColor = System.Drawing.Color.Black
        Me.Label12.Location = New System.Drawing.Point(28, 84)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(173, 12)
        Me.Label12.TabIndex = 19
        Me.Label12.Text = "柱墙比梁砼强度超过(不含)MPa:"
        '
        'Label21
        '
        Me.Label21.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label21.AutoSize = True
        Me.Label21.ForeColor = System.Drawing.Color.Black
        Me.Label21.Location = New System.Drawing.Point(341, 84)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(59, 12)
        Me.Label21.TabIndex = 23
        Me.Label21.Text = "边界参数:"
        '
        'txthntqd
        '
        Me.txthntqd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txthntqd.Location = New System.Drawing.Point(222, 75)
        Me.txthntqd.Name = "txthntqd"
        Me.txthntqd.Size = New System.Drawing.Size(100, 21)
        Me.txthntqd.TabIndex = 20
        '
        'txtpj
        '
        Me.txtpj.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtpj.Location = New System.Drawing.Point(406, 105)
        Me.txtpj.Name = "txtpj"
        Me.txtpj.Size = New System.Drawing.Size(100, 21)
        Me.txtpj.TabIndex = 24
        '
        'Label13
        '
        Me.Label13.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label13.AutoSize = True
        Me.Label13.ForeColor = System.Drawing.Color.Black
        Me.Label13.Location = New System.Drawing.Point(28, 107)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(191, 12)
        Me.Label13.TabIndex = 21
        Me.Label13.Text = "离墙柱距离与梁高比值(1/x)输入x:"
        '
        'txtxs
        '
        Me.txtxs.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtxs.Location = New System.Drawing.Point(222, 104)
        Me.txtxs.Name = "txtxs"
        Me.txtxs.Size = New System.Drawing.Size(100, 21)
        Me.txtxs.TabIndex = 22
        '
        'Label15
        '
        Me.Label15.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label15.AutoSize = True
        Me.Label15.ForeColor = System.Drawing.Color.Black
        Me.Label15.Location = New System.Drawing.Point(329, 111)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(71, 12)
        Me.Label15.TabIndex = 23
        Me.Label15.Text = "坡角(度数):"
        '
        'TabPage13
        '
        Me.TabPage13.Controls.Add(Me.gcomboQTGJ)
        Me.TabPage13.Controls.Add(Me.grdQTGJ)
        Me.TabPage13.Location = New System.Drawing.Point(4, 22)
        Me.TabPage13.Name = "TabPage13"
        Me.TabPage13.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage13.Size = New System.Drawing.Size(519, 274)
        Me.TabPage13.TabIndex = 5
        Me.TabPage13.Text = "其他构件"
        Me.TabPage13.UseVisualStyleBackColor = True
        '
        'gcomboQTGJ
        '
        Me.gcomboQTGJ.FormattingEnabled = True
        Me.gcomboQTGJ.Items.AddRange(New Object() {"C15", "C20", "C25", "C30", "C35", "C40", "C45", "C50", "C55", "C60"})
        Me.gcomboQTGJ.Location = New System.Drawing.Point(267, 95)
        Me.gcomboQTGJ.Name = "gcomboQTGJ"
        Me.gcomboQTGJ.Size = New System.Drawing.Size(121, 20)
        Me.gcomboQTGJ.TabIndex = 13
        Me.gcomboQTGJ.Visible = False
        '
        'grdQTGJ
        '
        Me.grdQTGJ.AllowUserToAddRows = False
        Me.grdQTGJ.AllowUserToResizeColumns = False
        Me.grdQTGJ.AllowUserToResizeRows = False
        Me.grdQTGJ.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grdQTGJ.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grdQTGJ.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdQTGJ.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        Me.grdQTGJ.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.grdQTGJ.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn9, Me.DataGridViewTextBoxColumn8})
        Me.grdQTGJ.Location = New System.Drawing.Point(3, 3)
        Me.grdQTGJ.Name = "grdQTGJ"
        Me.grdQTGJ.RowHeadersVisible = False
        Me.grdQTGJ.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.grdQTGJ.RowTemplate.Height = 23
        Me.grdQTGJ.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.grdQTGJ.Size = New System.Drawing.Size(513, 265)
        Me.grdQTGJ.TabIndex = 12
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.Frozen = True
        Me.DataGridViewTextBoxColumn3.HeaderText = "构件名称"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.Frozen = True
        Me.DataGridViewTextBoxColumn9.HeaderText = "砼强度"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.Frozen = True
        Me.DataGridViewTextBoxColumn8.HeaderText = "备注"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn8.Width = 300
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage3.Controls.Add(Me.GroupBox1)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(533, 306)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "算量模式"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.BtnRule)
        Me.GroupBox1.Controls.Add(Me.Btndek)
        Me.GroupBox1.Controls.Add(Me.Btnqdk)
        Me.GroupBox1.Controls.Add(Me.txtRule)
        Me.GroupBox1.Controls.Add(Me.txtdek)
        Me.GroupBox1.Controls.Add(Me.txtqdk)
        Me.GroupBox1.Controls.Add(Me.Label20)
        Me.GroupBox1.Controls.Add(Me.Label19)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.Radiode)
        Me.GroupBox1.Controls.Add(Me.Radioqd)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(527, 300)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "设置选项"
        '
        'BtnRule
        '
        Me.BtnRule.Enabled = False
        Me.BtnRule.Location = New System.Drawing.Point(441, 223)
        Me.BtnRule.Name = "BtnRule"
        Me.BtnRule.Size = New System.Drawing.Size(63, 23)
        Me.BtnRule.TabIndex = 4
        Me.BtnRule.Text = "打开更多"
        Me.BtnRule.UseVisualStyleBackColor = True
        '
        'Btndek
        '
        Me.Btndek.Location = New System.Drawing.Point(441, 156)
        Me.Btndek.Name = "Btndek"
        Me.Btndek.Size = New System.Drawing.Size(63, 23)
        Me.Btndek.TabIndex = 4
        Me.Btndek.Text = "打开更多"
        Me.Btndek.UseVisualStyleBackColor = True
        '
        'Btnqdk
        '
        Me.Btnqdk.Enabled = False
        Me.Btnqdk.Location = New System.Drawing.Point(441, 82)
        Me.Btnqdk.Name = "Btnqdk"
        Me.Btnqdk.Size = New System.Drawing.Size(63, 23)
        Me.Btnqdk.TabIndex = 4
        Me.Btnqdk.Text = "打开更多"
        Me.Btnqdk.UseVisualStyleBackColor = True
        '
        'txtRule
        '
        Me.txtRule.Location = New System.Drawing.Point(119, 225)
        Me.txtRule.Name = "txtRule"
        Me.txtRule.Size = New System.Drawing.Size(316, 21)
        Me.txtRule.TabIndex = 2
        Me.txtRule.Text = "计算规则：福建省2017定额说明"
        '
        'txtdek
        '
        Me.txtdek.Location = New System.Drawing.Point(119, 153)
        Me.txtdek.Name = "txtdek"
        Me.txtdek.Size = New System.Drawing.Size(316, 21)
        Me.txtdek.TabIndex = 2
        Me.txtdek.Text = "福建省建筑和装饰工程预算定额（2017）"
        '
        'txtqdk
        '
        Me.txtqdk.Location = New System.Drawing.Point(119, 82)
        Me.txtqdk.Name = "txtqdk"
        Me.txtqdk.Size = New System.Drawing.Size(316, 21)
        Me.txtqdk.TabIndex = 2
        Me.txtqdk.Text = "国标清单（福建2013）"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(27, 234)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(65, 12)
        Me.Label20.TabIndex = 1
        Me.Label20.Text = "计算规则："
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(45, 162)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(53, 12)
        Me.Label19.TabIndex = 1
        Me.Label19.Text = "定额库："
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(45, 91)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(53, 12)
        Me.Label17.TabIndex = 1
        Me.Label17.Text = "清单库："
        '
        'Radiode
        '
        Me.Radiode.AutoSize = True
        Me.Radiode.Location = New System.Drawing.Point(364, 42)
        Me.Radiode.Name = "Radiode"
        Me.Radiode.Size = New System.Drawing.Size(47, 16)
        Me.Radiode.TabIndex = 0
        Me.Radiode.Text = "定额"
        Me.Radiode.UseVisualStyleBackColor = True
        '
        'Radioqd
        '
        Me.Radioqd.AutoSize = True
        Me.Radioqd.Location = New System.Drawing.Point(131, 42)
        Me.Radioqd.Name = "Radioqd"
        Me.Radioqd.Size = New System.Drawing.Size(47, 16)
        Me.Radioqd.TabIndex = 0
        Me.Radioqd.Text = "清单"
        Me.Radioqd.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(311, 338)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 4
        Me.btnSave.Text = "保存"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(405, 338)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'labMsg
        '
        Me.labMsg.AutoSize = True
        Me.labMsg.ForeColor = System.Drawing.Color.Red
        Me.labMsg.Location = New System.Drawing.Point(55, 338)
        Me.labMsg.Name = "labMsg"
        Me.labMsg.Size = New System.Drawing.Size(0, 12)
        Me.labMsg.TabIndex = 22
        '
        'ComboFloor
        '
        Me.ComboFloor.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ComboFloor.FormattingEnabled = True
        Me.ComboFloor.Location = New System.Drawing.Point(36, 340)
        Me.ComboFloor.Name = "ComboFloor"
        Me.ComboFloor.Size = New System.Drawing.Size(121, 20)
        Me.ComboFloor.TabIndex = 8
        Me.ComboFloor.Visible = False
        '
        'FormProj
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(541, 369)
        Me.Controls.Add(Me.labMsg)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.ComboFloor)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormProj"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "工程设置"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.grdfloor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.tabPaper.ResumeLayout(False)
        Me.TabPage9.ResumeLayout(False)
        CType(Me.grdPaper, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage5.ResumeLayout(False)
        CType(Me.grdpaper1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage6.ResumeLayout(False)
        CType(Me.grdpaper2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage7.ResumeLayout(False)
        CType(Me.grdpaper3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage8.ResumeLayout(False)
        Me.tabTQD.ResumeLayout(False)
        Me.TabPage10.ResumeLayout(False)
        CType(Me.grdKJZ, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage11.ResumeLayout(False)
        CType(Me.grdTQ, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage12.ResumeLayout(False)
        Me.SplitLB.Panel1.ResumeLayout(False)
        Me.SplitLB.Panel2.ResumeLayout(False)
        CType(Me.SplitLB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitLB.ResumeLayout(False)
        CType(Me.grdlb, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage13.ResumeLayout(False)
        CType(Me.grdQTGJ, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
