' The designer half of HjdDrawForm (后浇带), which the tree lacks: written from what the code-behind uses. The five
' tabs are told apart by their captions (TabControl_Selected, HjdEx); the type list (ComboBox) and its preview
' (PictureBox1) serve every tab; one panel per section type (PanelType1-8, shown by HjdEx.ccbChanged) holds that
' type's sizes, captioned by the names HjdEx checks them under (总截宽, 截高1, 截宽1, 梯形高, 坡度 ...; the second
' box of each is the member's own height, h); TextBox_1-5 show the type chosen for each member class; the buttons
' choose the type of the current tab (Button4) or of all tabs (Button3) and place the strips (Button1: beams, slabs
' and walls; Button2: rafts and foundation beams). The boxes that take "h/n" carry the Tag "h" (textChanghand).
Partial Public Class HjdDrawForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.TabControl = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboBox = New System.Windows.Forms.ComboBox()
        Me.PanelType1 = New System.Windows.Forms.Panel()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBox_T1_1 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PanelType2 = New System.Windows.Forms.Panel()
        Me.TextBox_T2_5 = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TextBox_T2_4 = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextBox_T2_3 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox_T2_1 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBox_T2_6 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.PanelType4 = New System.Windows.Forms.Panel()
        Me.TextBox_T4_7 = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TextBox_T4_6 = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TextBox_T4_5 = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TextBox_T4_4 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TextBox_T4_3 = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TextBox15 = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TextBox_T4_1 = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.TextBox_T4_8 = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.PanelType6 = New System.Windows.Forms.Panel()
        Me.TextBox_T6_9 = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.TextBox_T6_8 = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.TextBox_T6_7 = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.TextBox_T6_6 = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.TextBox_T6_5 = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.TextBox_T6_4 = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.TextBox_T6_3 = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.TextBox23 = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.TextBox_T6_1 = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.PanelType3 = New System.Windows.Forms.Panel()
        Me.TextBox_T3_4 = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.TextBox_T3_3 = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.TextBox32 = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.TextBox_T3_1 = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.PanelType5 = New System.Windows.Forms.Panel()
        Me.TextBox_T5_5 = New System.Windows.Forms.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.TextBox_T5_4 = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.TextBox_T5_3 = New System.Windows.Forms.TextBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.TextBox37 = New System.Windows.Forms.TextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.TextBox_T5_1 = New System.Windows.Forms.TextBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.TextBox_5 = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.TextBox_4 = New System.Windows.Forms.TextBox()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.TextBox_3 = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.TextBox_2 = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.TextBox_1 = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.PanelType7 = New System.Windows.Forms.Panel()
        Me.TextBox_T7_7 = New System.Windows.Forms.TextBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.TextBox_T7_6 = New System.Windows.Forms.TextBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.TextBox_T7_5 = New System.Windows.Forms.TextBox()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.TextBox_T7_4 = New System.Windows.Forms.TextBox()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.TextBox_T7_3 = New System.Windows.Forms.TextBox()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.TextBox10 = New System.Windows.Forms.TextBox()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.TextBox_T7_1 = New System.Windows.Forms.TextBox()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.PanelType8 = New System.Windows.Forms.Panel()
        Me.TextBox_T8_7 = New System.Windows.Forms.TextBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.TextBox_T8_6 = New System.Windows.Forms.TextBox()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.TextBox_T8_5 = New System.Windows.Forms.TextBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.TextBox_T8_4 = New System.Windows.Forms.TextBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.TextBox_T8_3 = New System.Windows.Forms.TextBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.TextBox8 = New System.Windows.Forms.TextBox()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.TextBox_T8_1 = New System.Windows.Forms.TextBox()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.TabControl.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.PanelType1.SuspendLayout()
        Me.PanelType2.SuspendLayout()
        Me.PanelType3.SuspendLayout()
        Me.PanelType4.SuspendLayout()
        Me.PanelType5.SuspendLayout()
        Me.PanelType6.SuspendLayout()
        Me.PanelType7.SuspendLayout()
        Me.PanelType8.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl
        '
        Me.TabControl.Controls.Add(Me.TabPage1)
        Me.TabControl.Controls.Add(Me.TabPage2)
        Me.TabControl.Controls.Add(Me.TabPage3)
        Me.TabControl.Controls.Add(Me.TabPage4)
        Me.TabControl.Controls.Add(Me.TabPage5)
        Me.TabControl.Location = New System.Drawing.Point(8, 8)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        Me.TabControl.Size = New System.Drawing.Size(504, 26)
        Me.TabControl.TabIndex = 0
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Text = "梁后浇带"
        Me.TabPage1.UseVisualStyleBackColor = True
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Text = "顶板后浇带"
        Me.TabPage2.UseVisualStyleBackColor = True
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Text = "墙后浇带"
        Me.TabPage3.UseVisualStyleBackColor = True
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Text = "筏板后浇带"
        Me.TabPage4.UseVisualStyleBackColor = True
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Text = "基础梁后浇带"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'GroupBox2: the section type and its picture
        '
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.ComboBox)
        Me.GroupBox2.Controls.Add(Me.PictureBox1)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 40)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(504, 220)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "截面类型"
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "后浇带类型："
        Me.ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox.Location = New System.Drawing.Point(96, 20)
        Me.ComboBox.Name = "ComboBox"
        Me.ComboBox.Size = New System.Drawing.Size(180, 20)
        Me.ComboBox.TabIndex = 0
        Me.PictureBox1.Location = New System.Drawing.Point(12, 48)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(480, 162)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabStop = False
        '
        'GroupBox1: the sizes of the chosen type, one panel per type
        '
        Me.GroupBox1.Controls.Add(Me.PanelType1)
        Me.GroupBox1.Controls.Add(Me.PanelType2)
        Me.GroupBox1.Controls.Add(Me.PanelType3)
        Me.GroupBox1.Controls.Add(Me.PanelType4)
        Me.GroupBox1.Controls.Add(Me.PanelType5)
        Me.GroupBox1.Controls.Add(Me.PanelType6)
        Me.GroupBox1.Controls.Add(Me.PanelType7)
        Me.GroupBox1.Controls.Add(Me.PanelType8)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 266)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(504, 150)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "截面参数"
        '
        'PanelType1
        '
        Me.PanelType1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelType1.Name = "PanelType1"
        Me.PanelType1.Visible = False
        Me.PanelType1.Controls.Add(Me.Label2)
        Me.PanelType1.Controls.Add(Me.TextBox_T1_1)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "总截宽(mm)"
        Me.TextBox_T1_1.Location = New System.Drawing.Point(94, 8)
        Me.TextBox_T1_1.Name = "TextBox_T1_1"
        Me.TextBox_T1_1.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T1_1.TabIndex = 1
        Me.PanelType1.Controls.Add(Me.Label3)
        Me.PanelType1.Controls.Add(Me.TextBox2)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(172, 12)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "总截高(mm)"
        Me.TextBox2.Location = New System.Drawing.Point(258, 8)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(64, 21)
        Me.TextBox2.TabIndex = 2
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.Text = "h"
        '
        'PanelType2
        '
        Me.PanelType2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelType2.Name = "PanelType2"
        Me.PanelType2.Visible = False
        Me.PanelType2.Controls.Add(Me.Label5)
        Me.PanelType2.Controls.Add(Me.TextBox_T2_1)
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 12)
        Me.Label5.Name = "Label5"
        Me.Label5.Text = "总截宽(mm)"
        Me.TextBox_T2_1.Location = New System.Drawing.Point(94, 8)
        Me.TextBox_T2_1.Name = "TextBox_T2_1"
        Me.TextBox_T2_1.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T2_1.TabIndex = 1
        Me.PanelType2.Controls.Add(Me.Label4)
        Me.PanelType2.Controls.Add(Me.TextBox3)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(172, 12)
        Me.Label4.Name = "Label4"
        Me.Label4.Text = "总截高(mm)"
        Me.TextBox3.Location = New System.Drawing.Point(258, 8)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(64, 21)
        Me.TextBox3.TabIndex = 2
        Me.TextBox3.ReadOnly = True
        Me.TextBox3.Text = "h"
        Me.PanelType2.Controls.Add(Me.Label6)
        Me.PanelType2.Controls.Add(Me.TextBox_T2_3)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(336, 12)
        Me.Label6.Name = "Label6"
        Me.Label6.Text = "截宽1(mm)"
        Me.TextBox_T2_3.Location = New System.Drawing.Point(422, 8)
        Me.TextBox_T2_3.Name = "TextBox_T2_3"
        Me.TextBox_T2_3.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T2_3.TabIndex = 3
        Me.PanelType2.Controls.Add(Me.Label7)
        Me.PanelType2.Controls.Add(Me.TextBox_T2_4)
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(8, 42)
        Me.Label7.Name = "Label7"
        Me.Label7.Text = "截宽2(mm)"
        Me.TextBox_T2_4.Location = New System.Drawing.Point(94, 38)
        Me.TextBox_T2_4.Name = "TextBox_T2_4"
        Me.TextBox_T2_4.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T2_4.TabIndex = 4
        Me.PanelType2.Controls.Add(Me.Label8)
        Me.PanelType2.Controls.Add(Me.TextBox_T2_5)
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(172, 42)
        Me.Label8.Name = "Label8"
        Me.Label8.Text = "梯形高(mm)"
        Me.TextBox_T2_5.Location = New System.Drawing.Point(258, 38)
        Me.TextBox_T2_5.Name = "TextBox_T2_5"
        Me.TextBox_T2_5.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T2_5.TabIndex = 5
        Me.PanelType2.Controls.Add(Me.Label9)
        Me.PanelType2.Controls.Add(Me.TextBox_T2_6)
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(336, 42)
        Me.Label9.Name = "Label9"
        Me.Label9.Text = "坡度(°)"
        Me.TextBox_T2_6.Location = New System.Drawing.Point(422, 38)
        Me.TextBox_T2_6.Name = "TextBox_T2_6"
        Me.TextBox_T2_6.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T2_6.TabIndex = 6
        '
        'PanelType3
        '
        Me.PanelType3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelType3.Name = "PanelType3"
        Me.PanelType3.Visible = False
        Me.PanelType3.Controls.Add(Me.Label34)
        Me.PanelType3.Controls.Add(Me.TextBox_T3_1)
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(8, 12)
        Me.Label34.Name = "Label34"
        Me.Label34.Text = "总截宽(mm)"
        Me.TextBox_T3_1.Location = New System.Drawing.Point(94, 8)
        Me.TextBox_T3_1.Name = "TextBox_T3_1"
        Me.TextBox_T3_1.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T3_1.TabIndex = 1
        Me.PanelType3.Controls.Add(Me.Label33)
        Me.PanelType3.Controls.Add(Me.TextBox32)
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(172, 12)
        Me.Label33.Name = "Label33"
        Me.Label33.Text = "总截高(mm)"
        Me.TextBox32.Location = New System.Drawing.Point(258, 8)
        Me.TextBox32.Name = "TextBox32"
        Me.TextBox32.Size = New System.Drawing.Size(64, 21)
        Me.TextBox32.TabIndex = 2
        Me.TextBox32.ReadOnly = True
        Me.TextBox32.Text = "h"
        Me.PanelType3.Controls.Add(Me.Label32)
        Me.PanelType3.Controls.Add(Me.TextBox_T3_3)
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(336, 12)
        Me.Label32.Name = "Label32"
        Me.Label32.Text = "截高1(mm)"
        Me.TextBox_T3_3.Location = New System.Drawing.Point(422, 8)
        Me.TextBox_T3_3.Name = "TextBox_T3_3"
        Me.TextBox_T3_3.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T3_3.TabIndex = 3
        Me.TextBox_T3_3.Tag = "h"
        Me.PanelType3.Controls.Add(Me.Label31)
        Me.PanelType3.Controls.Add(Me.TextBox_T3_4)
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(8, 42)
        Me.Label31.Name = "Label31"
        Me.Label31.Text = "截宽1(mm)"
        Me.TextBox_T3_4.Location = New System.Drawing.Point(94, 38)
        Me.TextBox_T3_4.Name = "TextBox_T3_4"
        Me.TextBox_T3_4.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T3_4.TabIndex = 4
        '
        'PanelType4
        '
        Me.PanelType4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelType4.Name = "PanelType4"
        Me.PanelType4.Visible = False
        Me.PanelType4.Controls.Add(Me.Label17)
        Me.PanelType4.Controls.Add(Me.TextBox_T4_1)
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(8, 12)
        Me.Label17.Name = "Label17"
        Me.Label17.Text = "总截宽(mm)"
        Me.TextBox_T4_1.Location = New System.Drawing.Point(94, 8)
        Me.TextBox_T4_1.Name = "TextBox_T4_1"
        Me.TextBox_T4_1.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T4_1.TabIndex = 1
        Me.PanelType4.Controls.Add(Me.Label16)
        Me.PanelType4.Controls.Add(Me.TextBox15)
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(172, 12)
        Me.Label16.Name = "Label16"
        Me.Label16.Text = "总截高(mm)"
        Me.TextBox15.Location = New System.Drawing.Point(258, 8)
        Me.TextBox15.Name = "TextBox15"
        Me.TextBox15.Size = New System.Drawing.Size(64, 21)
        Me.TextBox15.TabIndex = 2
        Me.TextBox15.ReadOnly = True
        Me.TextBox15.Text = "h"
        Me.PanelType4.Controls.Add(Me.Label15)
        Me.PanelType4.Controls.Add(Me.TextBox_T4_3)
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(336, 12)
        Me.Label15.Name = "Label15"
        Me.Label15.Text = "截高1(mm)"
        Me.TextBox_T4_3.Location = New System.Drawing.Point(422, 8)
        Me.TextBox_T4_3.Name = "TextBox_T4_3"
        Me.TextBox_T4_3.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T4_3.TabIndex = 3
        Me.TextBox_T4_3.Tag = "h"
        Me.PanelType4.Controls.Add(Me.Label14)
        Me.PanelType4.Controls.Add(Me.TextBox_T4_4)
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(8, 42)
        Me.Label14.Name = "Label14"
        Me.Label14.Text = "截宽1(mm)"
        Me.TextBox_T4_4.Location = New System.Drawing.Point(94, 38)
        Me.TextBox_T4_4.Name = "TextBox_T4_4"
        Me.TextBox_T4_4.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T4_4.TabIndex = 4
        Me.PanelType4.Controls.Add(Me.Label13)
        Me.PanelType4.Controls.Add(Me.TextBox_T4_5)
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(172, 42)
        Me.Label13.Name = "Label13"
        Me.Label13.Text = "截宽2(mm)"
        Me.TextBox_T4_5.Location = New System.Drawing.Point(258, 38)
        Me.TextBox_T4_5.Name = "TextBox_T4_5"
        Me.TextBox_T4_5.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T4_5.TabIndex = 5
        Me.PanelType4.Controls.Add(Me.Label12)
        Me.PanelType4.Controls.Add(Me.TextBox_T4_6)
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(336, 42)
        Me.Label12.Name = "Label12"
        Me.Label12.Text = "截宽3(mm)"
        Me.TextBox_T4_6.Location = New System.Drawing.Point(422, 38)
        Me.TextBox_T4_6.Name = "TextBox_T4_6"
        Me.TextBox_T4_6.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T4_6.TabIndex = 6
        Me.PanelType4.Controls.Add(Me.Label11)
        Me.PanelType4.Controls.Add(Me.TextBox_T4_7)
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(8, 72)
        Me.Label11.Name = "Label11"
        Me.Label11.Text = "梯形高(mm)"
        Me.TextBox_T4_7.Location = New System.Drawing.Point(94, 68)
        Me.TextBox_T4_7.Name = "TextBox_T4_7"
        Me.TextBox_T4_7.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T4_7.TabIndex = 7
        Me.PanelType4.Controls.Add(Me.Label10)
        Me.PanelType4.Controls.Add(Me.TextBox_T4_8)
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(172, 72)
        Me.Label10.Name = "Label10"
        Me.Label10.Text = "坡度(°)"
        Me.TextBox_T4_8.Location = New System.Drawing.Point(258, 68)
        Me.TextBox_T4_8.Name = "TextBox_T4_8"
        Me.TextBox_T4_8.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T4_8.TabIndex = 8
        '
        'PanelType5
        '
        Me.PanelType5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelType5.Name = "PanelType5"
        Me.PanelType5.Visible = False
        Me.PanelType5.Controls.Add(Me.Label39)
        Me.PanelType5.Controls.Add(Me.TextBox_T5_1)
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(8, 12)
        Me.Label39.Name = "Label39"
        Me.Label39.Text = "总截宽(mm)"
        Me.TextBox_T5_1.Location = New System.Drawing.Point(94, 8)
        Me.TextBox_T5_1.Name = "TextBox_T5_1"
        Me.TextBox_T5_1.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T5_1.TabIndex = 1
        Me.PanelType5.Controls.Add(Me.Label38)
        Me.PanelType5.Controls.Add(Me.TextBox37)
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(172, 12)
        Me.Label38.Name = "Label38"
        Me.Label38.Text = "总截高(mm)"
        Me.TextBox37.Location = New System.Drawing.Point(258, 8)
        Me.TextBox37.Name = "TextBox37"
        Me.TextBox37.Size = New System.Drawing.Size(64, 21)
        Me.TextBox37.TabIndex = 2
        Me.TextBox37.ReadOnly = True
        Me.TextBox37.Text = "h"
        Me.PanelType5.Controls.Add(Me.Label37)
        Me.PanelType5.Controls.Add(Me.TextBox_T5_3)
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(336, 12)
        Me.Label37.Name = "Label37"
        Me.Label37.Text = "截高1(mm)"
        Me.TextBox_T5_3.Location = New System.Drawing.Point(422, 8)
        Me.TextBox_T5_3.Name = "TextBox_T5_3"
        Me.TextBox_T5_3.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T5_3.TabIndex = 3
        Me.TextBox_T5_3.Tag = "h"
        Me.PanelType5.Controls.Add(Me.Label36)
        Me.PanelType5.Controls.Add(Me.TextBox_T5_4)
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(8, 42)
        Me.Label36.Name = "Label36"
        Me.Label36.Text = "截高2(mm)"
        Me.TextBox_T5_4.Location = New System.Drawing.Point(94, 38)
        Me.TextBox_T5_4.Name = "TextBox_T5_4"
        Me.TextBox_T5_4.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T5_4.TabIndex = 4
        Me.TextBox_T5_4.Tag = "h"
        Me.PanelType5.Controls.Add(Me.Label35)
        Me.PanelType5.Controls.Add(Me.TextBox_T5_5)
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(172, 42)
        Me.Label35.Name = "Label35"
        Me.Label35.Text = "截宽1(mm)"
        Me.TextBox_T5_5.Location = New System.Drawing.Point(258, 38)
        Me.TextBox_T5_5.Name = "TextBox_T5_5"
        Me.TextBox_T5_5.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T5_5.TabIndex = 5
        '
        'PanelType6
        '
        Me.PanelType6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelType6.Name = "PanelType6"
        Me.PanelType6.Visible = False
        Me.PanelType6.Controls.Add(Me.Label25)
        Me.PanelType6.Controls.Add(Me.TextBox_T6_1)
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(8, 12)
        Me.Label25.Name = "Label25"
        Me.Label25.Text = "总截宽(mm)"
        Me.TextBox_T6_1.Location = New System.Drawing.Point(94, 8)
        Me.TextBox_T6_1.Name = "TextBox_T6_1"
        Me.TextBox_T6_1.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T6_1.TabIndex = 1
        Me.PanelType6.Controls.Add(Me.Label24)
        Me.PanelType6.Controls.Add(Me.TextBox23)
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(172, 12)
        Me.Label24.Name = "Label24"
        Me.Label24.Text = "总截高(mm)"
        Me.TextBox23.Location = New System.Drawing.Point(258, 8)
        Me.TextBox23.Name = "TextBox23"
        Me.TextBox23.Size = New System.Drawing.Size(64, 21)
        Me.TextBox23.TabIndex = 2
        Me.TextBox23.ReadOnly = True
        Me.TextBox23.Text = "h"
        Me.PanelType6.Controls.Add(Me.Label23)
        Me.PanelType6.Controls.Add(Me.TextBox_T6_3)
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(336, 12)
        Me.Label23.Name = "Label23"
        Me.Label23.Text = "截高1(mm)"
        Me.TextBox_T6_3.Location = New System.Drawing.Point(422, 8)
        Me.TextBox_T6_3.Name = "TextBox_T6_3"
        Me.TextBox_T6_3.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T6_3.TabIndex = 3
        Me.TextBox_T6_3.Tag = "h"
        Me.PanelType6.Controls.Add(Me.Label22)
        Me.PanelType6.Controls.Add(Me.TextBox_T6_4)
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(8, 42)
        Me.Label22.Name = "Label22"
        Me.Label22.Text = "截高2(mm)"
        Me.TextBox_T6_4.Location = New System.Drawing.Point(94, 38)
        Me.TextBox_T6_4.Name = "TextBox_T6_4"
        Me.TextBox_T6_4.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T6_4.TabIndex = 4
        Me.TextBox_T6_4.Tag = "h"
        Me.PanelType6.Controls.Add(Me.Label21)
        Me.PanelType6.Controls.Add(Me.TextBox_T6_5)
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(172, 42)
        Me.Label21.Name = "Label21"
        Me.Label21.Text = "截宽1(mm)"
        Me.TextBox_T6_5.Location = New System.Drawing.Point(258, 38)
        Me.TextBox_T6_5.Name = "TextBox_T6_5"
        Me.TextBox_T6_5.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T6_5.TabIndex = 5
        Me.PanelType6.Controls.Add(Me.Label20)
        Me.PanelType6.Controls.Add(Me.TextBox_T6_6)
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(336, 42)
        Me.Label20.Name = "Label20"
        Me.Label20.Text = "截宽2(mm)"
        Me.TextBox_T6_6.Location = New System.Drawing.Point(422, 38)
        Me.TextBox_T6_6.Name = "TextBox_T6_6"
        Me.TextBox_T6_6.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T6_6.TabIndex = 6
        Me.PanelType6.Controls.Add(Me.Label19)
        Me.PanelType6.Controls.Add(Me.TextBox_T6_7)
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(8, 72)
        Me.Label19.Name = "Label19"
        Me.Label19.Text = "截宽3(mm)"
        Me.TextBox_T6_7.Location = New System.Drawing.Point(94, 68)
        Me.TextBox_T6_7.Name = "TextBox_T6_7"
        Me.TextBox_T6_7.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T6_7.TabIndex = 7
        Me.PanelType6.Controls.Add(Me.Label18)
        Me.PanelType6.Controls.Add(Me.TextBox_T6_8)
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(172, 72)
        Me.Label18.Name = "Label18"
        Me.Label18.Text = "梯形高(mm)"
        Me.TextBox_T6_8.Location = New System.Drawing.Point(258, 68)
        Me.TextBox_T6_8.Name = "TextBox_T6_8"
        Me.TextBox_T6_8.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T6_8.TabIndex = 8
        Me.PanelType6.Controls.Add(Me.Label26)
        Me.PanelType6.Controls.Add(Me.TextBox_T6_9)
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(336, 72)
        Me.Label26.Name = "Label26"
        Me.Label26.Text = "坡度(°)"
        Me.TextBox_T6_9.Location = New System.Drawing.Point(422, 68)
        Me.TextBox_T6_9.Name = "TextBox_T6_9"
        Me.TextBox_T6_9.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T6_9.TabIndex = 9
        '
        'PanelType7
        '
        Me.PanelType7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelType7.Name = "PanelType7"
        Me.PanelType7.Visible = False
        Me.PanelType7.Controls.Add(Me.Label49)
        Me.PanelType7.Controls.Add(Me.TextBox_T7_1)
        Me.Label49.AutoSize = True
        Me.Label49.Location = New System.Drawing.Point(8, 12)
        Me.Label49.Name = "Label49"
        Me.Label49.Text = "总截宽(mm)"
        Me.TextBox_T7_1.Location = New System.Drawing.Point(94, 8)
        Me.TextBox_T7_1.Name = "TextBox_T7_1"
        Me.TextBox_T7_1.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T7_1.TabIndex = 1
        Me.PanelType7.Controls.Add(Me.Label48)
        Me.PanelType7.Controls.Add(Me.TextBox10)
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(172, 12)
        Me.Label48.Name = "Label48"
        Me.Label48.Text = "总截高(mm)"
        Me.TextBox10.Location = New System.Drawing.Point(258, 8)
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.Size = New System.Drawing.Size(64, 21)
        Me.TextBox10.TabIndex = 2
        Me.TextBox10.ReadOnly = True
        Me.TextBox10.Text = "h"
        Me.PanelType7.Controls.Add(Me.Label47)
        Me.PanelType7.Controls.Add(Me.TextBox_T7_3)
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(336, 12)
        Me.Label47.Name = "Label47"
        Me.Label47.Text = "截高1(mm)"
        Me.TextBox_T7_3.Location = New System.Drawing.Point(422, 8)
        Me.TextBox_T7_3.Name = "TextBox_T7_3"
        Me.TextBox_T7_3.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T7_3.TabIndex = 3
        Me.TextBox_T7_3.Tag = "h"
        Me.PanelType7.Controls.Add(Me.Label46)
        Me.PanelType7.Controls.Add(Me.TextBox_T7_4)
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(8, 42)
        Me.Label46.Name = "Label46"
        Me.Label46.Text = "截宽1(mm)"
        Me.TextBox_T7_4.Location = New System.Drawing.Point(94, 38)
        Me.TextBox_T7_4.Name = "TextBox_T7_4"
        Me.TextBox_T7_4.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T7_4.TabIndex = 4
        Me.PanelType7.Controls.Add(Me.Label45)
        Me.PanelType7.Controls.Add(Me.TextBox_T7_5)
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(172, 42)
        Me.Label45.Name = "Label45"
        Me.Label45.Text = "截宽2(mm)"
        Me.TextBox_T7_5.Location = New System.Drawing.Point(258, 38)
        Me.TextBox_T7_5.Name = "TextBox_T7_5"
        Me.TextBox_T7_5.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T7_5.TabIndex = 5
        Me.PanelType7.Controls.Add(Me.Label42)
        Me.PanelType7.Controls.Add(Me.TextBox_T7_6)
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(336, 42)
        Me.Label42.Name = "Label42"
        Me.Label42.Text = "梯形高(mm)"
        Me.TextBox_T7_6.Location = New System.Drawing.Point(422, 38)
        Me.TextBox_T7_6.Name = "TextBox_T7_6"
        Me.TextBox_T7_6.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T7_6.TabIndex = 6
        Me.PanelType7.Controls.Add(Me.Label41)
        Me.PanelType7.Controls.Add(Me.TextBox_T7_7)
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(8, 72)
        Me.Label41.Name = "Label41"
        Me.Label41.Text = "坡度(°)"
        Me.TextBox_T7_7.Location = New System.Drawing.Point(94, 68)
        Me.TextBox_T7_7.Name = "TextBox_T7_7"
        Me.TextBox_T7_7.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T7_7.TabIndex = 7
        '
        'PanelType8
        '
        Me.PanelType8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelType8.Name = "PanelType8"
        Me.PanelType8.Visible = False
        Me.PanelType8.Controls.Add(Me.Label54)
        Me.PanelType8.Controls.Add(Me.TextBox_T8_1)
        Me.Label54.AutoSize = True
        Me.Label54.Location = New System.Drawing.Point(8, 12)
        Me.Label54.Name = "Label54"
        Me.Label54.Text = "总截宽(mm)"
        Me.TextBox_T8_1.Location = New System.Drawing.Point(94, 8)
        Me.TextBox_T8_1.Name = "TextBox_T8_1"
        Me.TextBox_T8_1.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T8_1.TabIndex = 1
        Me.PanelType8.Controls.Add(Me.Label53)
        Me.PanelType8.Controls.Add(Me.TextBox8)
        Me.Label53.AutoSize = True
        Me.Label53.Location = New System.Drawing.Point(172, 12)
        Me.Label53.Name = "Label53"
        Me.Label53.Text = "总截高(mm)"
        Me.TextBox8.Location = New System.Drawing.Point(258, 8)
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New System.Drawing.Size(64, 21)
        Me.TextBox8.TabIndex = 2
        Me.TextBox8.ReadOnly = True
        Me.TextBox8.Text = "h"
        Me.PanelType8.Controls.Add(Me.Label52)
        Me.PanelType8.Controls.Add(Me.TextBox_T8_3)
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(336, 12)
        Me.Label52.Name = "Label52"
        Me.Label52.Text = "截高1(mm)"
        Me.TextBox_T8_3.Location = New System.Drawing.Point(422, 8)
        Me.TextBox_T8_3.Name = "TextBox_T8_3"
        Me.TextBox_T8_3.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T8_3.TabIndex = 3
        Me.TextBox_T8_3.Tag = "h"
        Me.PanelType8.Controls.Add(Me.Label51)
        Me.PanelType8.Controls.Add(Me.TextBox_T8_4)
        Me.Label51.AutoSize = True
        Me.Label51.Location = New System.Drawing.Point(8, 42)
        Me.Label51.Name = "Label51"
        Me.Label51.Text = "截宽1(mm)"
        Me.TextBox_T8_4.Location = New System.Drawing.Point(94, 38)
        Me.TextBox_T8_4.Name = "TextBox_T8_4"
        Me.TextBox_T8_4.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T8_4.TabIndex = 4
        Me.PanelType8.Controls.Add(Me.Label50)
        Me.PanelType8.Controls.Add(Me.TextBox_T8_5)
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(172, 42)
        Me.Label50.Name = "Label50"
        Me.Label50.Text = "截宽2(mm)"
        Me.TextBox_T8_5.Location = New System.Drawing.Point(258, 38)
        Me.TextBox_T8_5.Name = "TextBox_T8_5"
        Me.TextBox_T8_5.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T8_5.TabIndex = 5
        Me.PanelType8.Controls.Add(Me.Label44)
        Me.PanelType8.Controls.Add(Me.TextBox_T8_6)
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(336, 42)
        Me.Label44.Name = "Label44"
        Me.Label44.Text = "梯形高(mm)"
        Me.TextBox_T8_6.Location = New System.Drawing.Point(422, 38)
        Me.TextBox_T8_6.Name = "TextBox_T8_6"
        Me.TextBox_T8_6.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T8_6.TabIndex = 6
        Me.PanelType8.Controls.Add(Me.Label43)
        Me.PanelType8.Controls.Add(Me.TextBox_T8_7)
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(8, 72)
        Me.Label43.Name = "Label43"
        Me.Label43.Text = "坡度(°)"
        Me.TextBox_T8_7.Location = New System.Drawing.Point(94, 68)
        Me.TextBox_T8_7.Name = "TextBox_T8_7"
        Me.TextBox_T8_7.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_T8_7.TabIndex = 7
        '
        'GroupBox3: the type chosen for each member class, and the buttons
        '
        Me.GroupBox3.Controls.Add(Me.Label27)
        Me.GroupBox3.Controls.Add(Me.TextBox_1)
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(8, 24)
        Me.Label27.Name = "Label27"
        Me.Label27.Text = "梁后浇带："
        Me.TextBox_1.Location = New System.Drawing.Point(88, 20)
        Me.TextBox_1.Name = "TextBox_1"
        Me.TextBox_1.ReadOnly = True
        Me.TextBox_1.Size = New System.Drawing.Size(76, 21)
        Me.GroupBox3.Controls.Add(Me.Label28)
        Me.GroupBox3.Controls.Add(Me.TextBox_2)
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(172, 24)
        Me.Label28.Name = "Label28"
        Me.Label28.Text = "顶板后浇带："
        Me.TextBox_2.Location = New System.Drawing.Point(252, 20)
        Me.TextBox_2.Name = "TextBox_2"
        Me.TextBox_2.ReadOnly = True
        Me.TextBox_2.Size = New System.Drawing.Size(76, 21)
        Me.GroupBox3.Controls.Add(Me.Label29)
        Me.GroupBox3.Controls.Add(Me.TextBox_3)
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(336, 24)
        Me.Label29.Name = "Label29"
        Me.Label29.Text = "墙后浇带："
        Me.TextBox_3.Location = New System.Drawing.Point(416, 20)
        Me.TextBox_3.Name = "TextBox_3"
        Me.TextBox_3.ReadOnly = True
        Me.TextBox_3.Size = New System.Drawing.Size(76, 21)
        Me.GroupBox3.Controls.Add(Me.Label40)
        Me.GroupBox3.Controls.Add(Me.TextBox_4)
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(8, 54)
        Me.Label40.Name = "Label40"
        Me.Label40.Text = "筏板后浇带："
        Me.TextBox_4.Location = New System.Drawing.Point(88, 50)
        Me.TextBox_4.Name = "TextBox_4"
        Me.TextBox_4.ReadOnly = True
        Me.TextBox_4.Size = New System.Drawing.Size(76, 21)
        Me.GroupBox3.Controls.Add(Me.Label30)
        Me.GroupBox3.Controls.Add(Me.TextBox_5)
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(172, 54)
        Me.Label30.Name = "Label30"
        Me.Label30.Text = "基础梁后浇带："
        Me.TextBox_5.Location = New System.Drawing.Point(252, 50)
        Me.TextBox_5.Name = "TextBox_5"
        Me.TextBox_5.ReadOnly = True
        Me.TextBox_5.Size = New System.Drawing.Size(76, 21)
        Me.GroupBox3.Controls.Add(Me.Button4)
        Me.Button4.Location = New System.Drawing.Point(8, 84)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(116, 26)
        Me.Button4.TabIndex = 10
        Me.Button4.Text = "选择类型"
        Me.Button4.UseVisualStyleBackColor = True
        Me.GroupBox3.Controls.Add(Me.Button3)
        Me.Button3.Location = New System.Drawing.Point(132, 84)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(116, 26)
        Me.Button3.TabIndex = 11
        Me.Button3.Text = "全部选择"
        Me.Button3.UseVisualStyleBackColor = True
        Me.GroupBox3.Controls.Add(Me.Button1)
        Me.Button1.Location = New System.Drawing.Point(256, 84)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(116, 26)
        Me.Button1.TabIndex = 12
        Me.Button1.Text = "布置梁板墙后浇带"
        Me.Button1.UseVisualStyleBackColor = True
        Me.GroupBox3.Controls.Add(Me.Button2)
        Me.Button2.Location = New System.Drawing.Point(380, 84)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(116, 26)
        Me.Button2.TabIndex = 13
        Me.Button2.Text = "布置底板后浇带"
        Me.Button2.UseVisualStyleBackColor = True
        Me.GroupBox3.Location = New System.Drawing.Point(8, 422)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(504, 120)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "布置"
        '
        'HjdDrawForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(520, 550)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.TabControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "HjdDrawForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "后浇带"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.PanelType1.ResumeLayout(False)
        Me.PanelType2.ResumeLayout(False)
        Me.PanelType3.ResumeLayout(False)
        Me.PanelType4.ResumeLayout(False)
        Me.PanelType5.ResumeLayout(False)
        Me.PanelType6.ResumeLayout(False)
        Me.PanelType7.ResumeLayout(False)
        Me.PanelType8.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.PerformLayout()
        Me.PanelType1.PerformLayout()
        Me.PanelType2.PerformLayout()
        Me.PanelType3.PerformLayout()
        Me.PanelType4.PerformLayout()
        Me.PanelType5.PerformLayout()
        Me.PanelType6.PerformLayout()
        Me.PanelType7.PerformLayout()
        Me.PanelType8.PerformLayout()
        Me.ResumeLayout(False)
    End Sub
End Class
