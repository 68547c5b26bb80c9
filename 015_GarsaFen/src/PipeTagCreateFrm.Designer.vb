<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PipeTagCreateFrm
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
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btn_PickboxTag = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cb_VerPipeSize = New System.Windows.Forms.CheckBox()
        Me.cb_VerPipeSysType = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cb_PipeLevel = New System.Windows.Forms.CheckBox()
        Me.cb_PipeSize = New System.Windows.Forms.CheckBox()
        Me.cb_PipeSysType = New System.Windows.Forms.CheckBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Btn_Duct = New System.Windows.Forms.Button()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.cb_DuctVerSize = New System.Windows.Forms.CheckBox()
        Me.cb_DuctVerSysType = New System.Windows.Forms.CheckBox()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.cb_DuctLevel = New System.Windows.Forms.CheckBox()
        Me.cb_DuctSize = New System.Windows.Forms.CheckBox()
        Me.cb_DuctSysType = New System.Windows.Forms.CheckBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.btn_CablePickboxTag = New System.Windows.Forms.Button()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.cb_CableVerSize = New System.Windows.Forms.CheckBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.cb_CableVerType = New System.Windows.Forms.CheckBox()
        Me.cb_CableVerSysType = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Tbx_CableType = New System.Windows.Forms.TextBox()
        Me.cb_CableLevel = New System.Windows.Forms.CheckBox()
        Me.cb_CableSize = New System.Windows.Forms.CheckBox()
        Me.cb_CableType = New System.Windows.Forms.CheckBox()
        Me.cb_CableSysType = New System.Windows.Forms.CheckBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.Btn_PipeAce = New System.Windows.Forms.Button()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.cb_PipeAceVerSize = New System.Windows.Forms.CheckBox()
        Me.cb_PipeAceVerSysType = New System.Windows.Forms.CheckBox()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.cb_PipeAceSize = New System.Windows.Forms.CheckBox()
        Me.cb_PipeAceSysType = New System.Windows.Forms.CheckBox()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(308, 319)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(300, 293)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "管道"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btn_PickboxTag)
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(294, 287)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'btn_PickboxTag
        '
        Me.btn_PickboxTag.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_PickboxTag.Location = New System.Drawing.Point(213, 252)
        Me.btn_PickboxTag.Name = "btn_PickboxTag"
        Me.btn_PickboxTag.Size = New System.Drawing.Size(75, 30)
        Me.btn_PickboxTag.TabIndex = 2
        Me.btn_PickboxTag.Text = "框选标注"
        Me.btn_PickboxTag.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.cb_VerPipeSize)
        Me.GroupBox3.Controls.Add(Me.cb_VerPipeSysType)
        Me.GroupBox3.Location = New System.Drawing.Point(7, 128)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(281, 118)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "立管标注"
        '
        'cb_VerPipeSize
        '
        Me.cb_VerPipeSize.AutoSize = True
        Me.cb_VerPipeSize.Checked = True
        Me.cb_VerPipeSize.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_VerPipeSize.Location = New System.Drawing.Point(125, 54)
        Me.cb_VerPipeSize.Name = "cb_VerPipeSize"
        Me.cb_VerPipeSize.Size = New System.Drawing.Size(48, 16)
        Me.cb_VerPipeSize.TabIndex = 0
        Me.cb_VerPipeSize.Text = "尺寸"
        Me.cb_VerPipeSize.UseVisualStyleBackColor = True
        '
        'cb_VerPipeSysType
        '
        Me.cb_VerPipeSysType.AutoSize = True
        Me.cb_VerPipeSysType.Checked = True
        Me.cb_VerPipeSysType.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_VerPipeSysType.Location = New System.Drawing.Point(7, 54)
        Me.cb_VerPipeSysType.Name = "cb_VerPipeSysType"
        Me.cb_VerPipeSysType.Size = New System.Drawing.Size(72, 16)
        Me.cb_VerPipeSysType.TabIndex = 0
        Me.cb_VerPipeSysType.Text = "系统类型"
        Me.cb_VerPipeSysType.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.cb_PipeLevel)
        Me.GroupBox2.Controls.Add(Me.cb_PipeSize)
        Me.GroupBox2.Controls.Add(Me.cb_PipeSysType)
        Me.GroupBox2.Location = New System.Drawing.Point(7, 21)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(281, 92)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "横管标注"
        '
        'cb_PipeLevel
        '
        Me.cb_PipeLevel.AutoSize = True
        Me.cb_PipeLevel.Checked = True
        Me.cb_PipeLevel.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_PipeLevel.Location = New System.Drawing.Point(219, 40)
        Me.cb_PipeLevel.Name = "cb_PipeLevel"
        Me.cb_PipeLevel.Size = New System.Drawing.Size(48, 16)
        Me.cb_PipeLevel.TabIndex = 0
        Me.cb_PipeLevel.Text = "偏移"
        Me.cb_PipeLevel.UseVisualStyleBackColor = True
        '
        'cb_PipeSize
        '
        Me.cb_PipeSize.AutoSize = True
        Me.cb_PipeSize.Checked = True
        Me.cb_PipeSize.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_PipeSize.Location = New System.Drawing.Point(125, 40)
        Me.cb_PipeSize.Name = "cb_PipeSize"
        Me.cb_PipeSize.Size = New System.Drawing.Size(48, 16)
        Me.cb_PipeSize.TabIndex = 0
        Me.cb_PipeSize.Text = "尺寸"
        Me.cb_PipeSize.UseVisualStyleBackColor = True
        '
        'cb_PipeSysType
        '
        Me.cb_PipeSysType.AutoSize = True
        Me.cb_PipeSysType.Checked = True
        Me.cb_PipeSysType.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_PipeSysType.Location = New System.Drawing.Point(7, 40)
        Me.cb_PipeSysType.Name = "cb_PipeSysType"
        Me.cb_PipeSysType.Size = New System.Drawing.Size(72, 16)
        Me.cb_PipeSysType.TabIndex = 0
        Me.cb_PipeSysType.Text = "系统类型"
        Me.cb_PipeSysType.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox7)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(300, 293)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "风管"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Btn_Duct)
        Me.GroupBox7.Controls.Add(Me.GroupBox8)
        Me.GroupBox7.Controls.Add(Me.GroupBox9)
        Me.GroupBox7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox7.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(294, 287)
        Me.GroupBox7.TabIndex = 1
        Me.GroupBox7.TabStop = False
        '
        'Btn_Duct
        '
        Me.Btn_Duct.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Duct.Location = New System.Drawing.Point(213, 252)
        Me.Btn_Duct.Name = "Btn_Duct"
        Me.Btn_Duct.Size = New System.Drawing.Size(75, 30)
        Me.Btn_Duct.TabIndex = 2
        Me.Btn_Duct.Text = "框选标注"
        Me.Btn_Duct.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox8.Controls.Add(Me.cb_DuctVerSize)
        Me.GroupBox8.Controls.Add(Me.cb_DuctVerSysType)
        Me.GroupBox8.Location = New System.Drawing.Point(7, 128)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(281, 118)
        Me.GroupBox8.TabIndex = 1
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "立管标注"
        '
        'cb_DuctVerSize
        '
        Me.cb_DuctVerSize.AutoSize = True
        Me.cb_DuctVerSize.Checked = True
        Me.cb_DuctVerSize.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_DuctVerSize.Location = New System.Drawing.Point(125, 54)
        Me.cb_DuctVerSize.Name = "cb_DuctVerSize"
        Me.cb_DuctVerSize.Size = New System.Drawing.Size(48, 16)
        Me.cb_DuctVerSize.TabIndex = 0
        Me.cb_DuctVerSize.Text = "尺寸"
        Me.cb_DuctVerSize.UseVisualStyleBackColor = True
        '
        'cb_DuctVerSysType
        '
        Me.cb_DuctVerSysType.AutoSize = True
        Me.cb_DuctVerSysType.Checked = True
        Me.cb_DuctVerSysType.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_DuctVerSysType.Location = New System.Drawing.Point(7, 54)
        Me.cb_DuctVerSysType.Name = "cb_DuctVerSysType"
        Me.cb_DuctVerSysType.Size = New System.Drawing.Size(72, 16)
        Me.cb_DuctVerSysType.TabIndex = 0
        Me.cb_DuctVerSysType.Text = "系统类型"
        Me.cb_DuctVerSysType.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        Me.GroupBox9.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox9.Controls.Add(Me.cb_DuctLevel)
        Me.GroupBox9.Controls.Add(Me.cb_DuctSize)
        Me.GroupBox9.Controls.Add(Me.cb_DuctSysType)
        Me.GroupBox9.Location = New System.Drawing.Point(7, 21)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(281, 92)
        Me.GroupBox9.TabIndex = 0
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "横管标注"
        '
        'cb_DuctLevel
        '
        Me.cb_DuctLevel.AutoSize = True
        Me.cb_DuctLevel.Checked = True
        Me.cb_DuctLevel.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_DuctLevel.Location = New System.Drawing.Point(219, 40)
        Me.cb_DuctLevel.Name = "cb_DuctLevel"
        Me.cb_DuctLevel.Size = New System.Drawing.Size(48, 16)
        Me.cb_DuctLevel.TabIndex = 0
        Me.cb_DuctLevel.Text = "偏移"
        Me.cb_DuctLevel.UseVisualStyleBackColor = True
        '
        'cb_DuctSize
        '
        Me.cb_DuctSize.AutoSize = True
        Me.cb_DuctSize.Checked = True
        Me.cb_DuctSize.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_DuctSize.Location = New System.Drawing.Point(125, 40)
        Me.cb_DuctSize.Name = "cb_DuctSize"
        Me.cb_DuctSize.Size = New System.Drawing.Size(48, 16)
        Me.cb_DuctSize.TabIndex = 0
        Me.cb_DuctSize.Text = "尺寸"
        Me.cb_DuctSize.UseVisualStyleBackColor = True
        '
        'cb_DuctSysType
        '
        Me.cb_DuctSysType.AutoSize = True
        Me.cb_DuctSysType.Checked = True
        Me.cb_DuctSysType.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_DuctSysType.Location = New System.Drawing.Point(7, 40)
        Me.cb_DuctSysType.Name = "cb_DuctSysType"
        Me.cb_DuctSysType.Size = New System.Drawing.Size(72, 16)
        Me.cb_DuctSysType.TabIndex = 0
        Me.cb_DuctSysType.Text = "系统类型"
        Me.cb_DuctSysType.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBox4)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(300, 293)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "桥架"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.btn_CablePickboxTag)
        Me.GroupBox4.Controls.Add(Me.GroupBox6)
        Me.GroupBox4.Controls.Add(Me.GroupBox5)
        Me.GroupBox4.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(294, 290)
        Me.GroupBox4.TabIndex = 0
        Me.GroupBox4.TabStop = False
        '
        'btn_CablePickboxTag
        '
        Me.btn_CablePickboxTag.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_CablePickboxTag.Location = New System.Drawing.Point(213, 254)
        Me.btn_CablePickboxTag.Name = "btn_CablePickboxTag"
        Me.btn_CablePickboxTag.Size = New System.Drawing.Size(75, 30)
        Me.btn_CablePickboxTag.TabIndex = 3
        Me.btn_CablePickboxTag.Text = "框选标注"
        Me.btn_CablePickboxTag.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.cb_CableVerSize)
        Me.GroupBox6.Controls.Add(Me.TextBox2)
        Me.GroupBox6.Controls.Add(Me.cb_CableVerType)
        Me.GroupBox6.Controls.Add(Me.cb_CableVerSysType)
        Me.GroupBox6.Location = New System.Drawing.Point(-3, 128)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(300, 118)
        Me.GroupBox6.TabIndex = 1
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "立管标注"
        '
        'cb_CableVerSize
        '
        Me.cb_CableVerSize.AutoSize = True
        Me.cb_CableVerSize.Checked = True
        Me.cb_CableVerSize.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_CableVerSize.Location = New System.Drawing.Point(227, 50)
        Me.cb_CableVerSize.Name = "cb_CableVerSize"
        Me.cb_CableVerSize.Size = New System.Drawing.Size(48, 16)
        Me.cb_CableVerSize.TabIndex = 6
        Me.cb_CableVerSize.Text = "尺寸"
        Me.cb_CableVerSize.UseVisualStyleBackColor = True
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(171, 47)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(41, 21)
        Me.TextBox2.TabIndex = 5
        '
        'cb_CableVerType
        '
        Me.cb_CableVerType.AutoSize = True
        Me.cb_CableVerType.Checked = True
        Me.cb_CableVerType.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_CableVerType.Location = New System.Drawing.Point(92, 50)
        Me.cb_CableVerType.Name = "cb_CableVerType"
        Me.cb_CableVerType.Size = New System.Drawing.Size(84, 16)
        Me.cb_CableVerType.TabIndex = 2
        Me.cb_CableVerType.Text = "桥架类型："
        Me.cb_CableVerType.UseVisualStyleBackColor = True
        '
        'cb_CableVerSysType
        '
        Me.cb_CableVerSysType.AutoSize = True
        Me.cb_CableVerSysType.Checked = True
        Me.cb_CableVerSysType.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_CableVerSysType.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cb_CableVerSysType.Location = New System.Drawing.Point(15, 50)
        Me.cb_CableVerSysType.Name = "cb_CableVerSysType"
        Me.cb_CableVerSysType.Size = New System.Drawing.Size(72, 16)
        Me.cb_CableVerSysType.TabIndex = 1
        Me.cb_CableVerSysType.Text = "设备类型"
        Me.cb_CableVerSysType.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox5.Controls.Add(Me.Tbx_CableType)
        Me.GroupBox5.Controls.Add(Me.cb_CableLevel)
        Me.GroupBox5.Controls.Add(Me.cb_CableSize)
        Me.GroupBox5.Controls.Add(Me.cb_CableType)
        Me.GroupBox5.Controls.Add(Me.cb_CableSysType)
        Me.GroupBox5.Location = New System.Drawing.Point(-3, 21)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(297, 92)
        Me.GroupBox5.TabIndex = 0
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "横管标注"
        '
        'Tbx_CableType
        '
        Me.Tbx_CableType.Location = New System.Drawing.Point(155, 34)
        Me.Tbx_CableType.Name = "Tbx_CableType"
        Me.Tbx_CableType.Size = New System.Drawing.Size(41, 21)
        Me.Tbx_CableType.TabIndex = 4
        '
        'cb_CableLevel
        '
        Me.cb_CableLevel.AutoSize = True
        Me.cb_CableLevel.Checked = True
        Me.cb_CableLevel.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_CableLevel.Location = New System.Drawing.Point(250, 37)
        Me.cb_CableLevel.Name = "cb_CableLevel"
        Me.cb_CableLevel.Size = New System.Drawing.Size(48, 16)
        Me.cb_CableLevel.TabIndex = 3
        Me.cb_CableLevel.Text = "偏移"
        Me.cb_CableLevel.UseVisualStyleBackColor = True
        '
        'cb_CableSize
        '
        Me.cb_CableSize.AutoSize = True
        Me.cb_CableSize.Checked = True
        Me.cb_CableSize.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_CableSize.Location = New System.Drawing.Point(203, 37)
        Me.cb_CableSize.Name = "cb_CableSize"
        Me.cb_CableSize.Size = New System.Drawing.Size(48, 16)
        Me.cb_CableSize.TabIndex = 2
        Me.cb_CableSize.Text = "尺寸"
        Me.cb_CableSize.UseVisualStyleBackColor = True
        '
        'cb_CableType
        '
        Me.cb_CableType.AutoSize = True
        Me.cb_CableType.Checked = True
        Me.cb_CableType.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_CableType.Location = New System.Drawing.Point(82, 37)
        Me.cb_CableType.Name = "cb_CableType"
        Me.cb_CableType.Size = New System.Drawing.Size(84, 16)
        Me.cb_CableType.TabIndex = 1
        Me.cb_CableType.Text = "桥架类型："
        Me.cb_CableType.UseVisualStyleBackColor = True
        '
        'cb_CableSysType
        '
        Me.cb_CableSysType.AutoSize = True
        Me.cb_CableSysType.Checked = True
        Me.cb_CableSysType.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_CableSysType.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cb_CableSysType.Location = New System.Drawing.Point(10, 37)
        Me.cb_CableSysType.Name = "cb_CableSysType"
        Me.cb_CableSysType.Size = New System.Drawing.Size(72, 16)
        Me.cb_CableSysType.TabIndex = 0
        Me.cb_CableSysType.Text = "设备类型"
        Me.cb_CableSysType.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.GroupBox10)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(300, 293)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "套管"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.Btn_PipeAce)
        Me.GroupBox10.Controls.Add(Me.GroupBox11)
        Me.GroupBox10.Controls.Add(Me.GroupBox12)
        Me.GroupBox10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox10.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(294, 287)
        Me.GroupBox10.TabIndex = 1
        Me.GroupBox10.TabStop = False
        '
        'Btn_PipeAce
        '
        Me.Btn_PipeAce.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_PipeAce.Location = New System.Drawing.Point(213, 252)
        Me.Btn_PipeAce.Name = "Btn_PipeAce"
        Me.Btn_PipeAce.Size = New System.Drawing.Size(75, 30)
        Me.Btn_PipeAce.TabIndex = 2
        Me.Btn_PipeAce.Text = "框选标注"
        Me.Btn_PipeAce.UseVisualStyleBackColor = True
        '
        'GroupBox11
        '
        Me.GroupBox11.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox11.Controls.Add(Me.cb_PipeAceVerSize)
        Me.GroupBox11.Controls.Add(Me.cb_PipeAceVerSysType)
        Me.GroupBox11.Location = New System.Drawing.Point(7, 128)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(281, 118)
        Me.GroupBox11.TabIndex = 1
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "立管标注"
        '
        'cb_PipeAceVerSize
        '
        Me.cb_PipeAceVerSize.AutoSize = True
        Me.cb_PipeAceVerSize.Checked = True
        Me.cb_PipeAceVerSize.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_PipeAceVerSize.Location = New System.Drawing.Point(125, 54)
        Me.cb_PipeAceVerSize.Name = "cb_PipeAceVerSize"
        Me.cb_PipeAceVerSize.Size = New System.Drawing.Size(72, 16)
        Me.cb_PipeAceVerSize.TabIndex = 0
        Me.cb_PipeAceVerSize.Text = "类型名称"
        Me.cb_PipeAceVerSize.UseVisualStyleBackColor = True
        '
        'cb_PipeAceVerSysType
        '
        Me.cb_PipeAceVerSysType.AutoSize = True
        Me.cb_PipeAceVerSysType.Checked = True
        Me.cb_PipeAceVerSysType.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_PipeAceVerSysType.Location = New System.Drawing.Point(7, 54)
        Me.cb_PipeAceVerSysType.Name = "cb_PipeAceVerSysType"
        Me.cb_PipeAceVerSysType.Size = New System.Drawing.Size(60, 16)
        Me.cb_PipeAceVerSysType.TabIndex = 0
        Me.cb_PipeAceVerSysType.Text = "族名称"
        Me.cb_PipeAceVerSysType.UseVisualStyleBackColor = True
        '
        'GroupBox12
        '
        Me.GroupBox12.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox12.Controls.Add(Me.cb_PipeAceSize)
        Me.GroupBox12.Controls.Add(Me.cb_PipeAceSysType)
        Me.GroupBox12.Location = New System.Drawing.Point(7, 21)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(281, 92)
        Me.GroupBox12.TabIndex = 0
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "横管标注"
        '
        'cb_PipeAceSize
        '
        Me.cb_PipeAceSize.AutoSize = True
        Me.cb_PipeAceSize.Checked = True
        Me.cb_PipeAceSize.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_PipeAceSize.Location = New System.Drawing.Point(125, 40)
        Me.cb_PipeAceSize.Name = "cb_PipeAceSize"
        Me.cb_PipeAceSize.Size = New System.Drawing.Size(72, 16)
        Me.cb_PipeAceSize.TabIndex = 0
        Me.cb_PipeAceSize.Text = "类型名称"
        Me.cb_PipeAceSize.UseVisualStyleBackColor = True
        '
        'cb_PipeAceSysType
        '
        Me.cb_PipeAceSysType.AutoSize = True
        Me.cb_PipeAceSysType.Checked = True
        Me.cb_PipeAceSysType.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_PipeAceSysType.Location = New System.Drawing.Point(7, 40)
        Me.cb_PipeAceSysType.Name = "cb_PipeAceSysType"
        Me.cb_PipeAceSysType.Size = New System.Drawing.Size(60, 16)
        Me.cb_PipeAceSysType.TabIndex = 0
        Me.cb_PipeAceSysType.Text = "族名称"
        Me.cb_PipeAceSysType.UseVisualStyleBackColor = True
        '
        'PipeTagCreateFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(308, 319)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PipeTagCreateFrm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "管道标注"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btn_PickboxTag As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cb_VerPipeSize As System.Windows.Forms.CheckBox
    Friend WithEvents cb_VerPipeSysType As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cb_PipeLevel As System.Windows.Forms.CheckBox
    Friend WithEvents cb_PipeSize As System.Windows.Forms.CheckBox
    Friend WithEvents cb_PipeSysType As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents cb_CableType As System.Windows.Forms.CheckBox
    Friend WithEvents cb_CableSysType As System.Windows.Forms.CheckBox
    Friend WithEvents cb_CableLevel As System.Windows.Forms.CheckBox
    Friend WithEvents cb_CableSize As System.Windows.Forms.CheckBox
    Friend WithEvents Tbx_CableType As System.Windows.Forms.TextBox
    Friend WithEvents cb_CableVerSize As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents cb_CableVerType As System.Windows.Forms.CheckBox
    Friend WithEvents cb_CableVerSysType As System.Windows.Forms.CheckBox
    Friend WithEvents btn_CablePickboxTag As System.Windows.Forms.Button
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents Btn_Duct As System.Windows.Forms.Button
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents cb_DuctVerSize As System.Windows.Forms.CheckBox
    Friend WithEvents cb_DuctVerSysType As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents cb_DuctLevel As System.Windows.Forms.CheckBox
    Friend WithEvents cb_DuctSize As System.Windows.Forms.CheckBox
    Friend WithEvents cb_DuctSysType As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents Btn_PipeAce As System.Windows.Forms.Button
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents cb_PipeAceVerSize As System.Windows.Forms.CheckBox
    Friend WithEvents cb_PipeAceVerSysType As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents cb_PipeAceSize As System.Windows.Forms.CheckBox
    Friend WithEvents cb_PipeAceSysType As System.Windows.Forms.CheckBox
End Class
