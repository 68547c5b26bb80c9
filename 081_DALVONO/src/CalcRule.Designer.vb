<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CalcRule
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
        Me.TreeViewsCalCount = New System.Windows.Forms.TreeView()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.BtnDelete = New System.Windows.Forms.Button()
        Me.BtnSaveAs = New System.Windows.Forms.Button()
        Me.BtnSave = New System.Windows.Forms.Button()
        Me.cmbRule = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.BtnDelCount = New System.Windows.Forms.Button()
        Me.BtnAddCount = New System.Windows.Forms.Button()
        Me.LabProName = New System.Windows.Forms.Label()
        Me.BtnDefauleAll = New System.Windows.Forms.Button()
        Me.BtnAppProj = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BtnProper = New System.Windows.Forms.Button()
        Me.BtnDefault = New System.Windows.Forms.Button()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer5 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.checkBoxAddFloor = New System.Windows.Forms.CheckBox()
        Me.txtcalRule = New System.Windows.Forms.TextBox()
        Me.SplitContainer6 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtcondition = New System.Windows.Forms.TextBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.txtcondition2 = New System.Windows.Forms.TextBox()
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer()
        Me.TreeViewCountItem = New System.Windows.Forms.TreeView()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Btnpfg = New System.Windows.Forms.Button()
        Me.Btnxydy = New System.Windows.Forms.Button()
        Me.BtnPf = New System.Windows.Forms.Button()
        Me.Btndydy = New System.Windows.Forms.Button()
        Me.BtnRightZ = New System.Windows.Forms.Button()
        Me.BtnLeftZ = New System.Windows.Forms.Button()
        Me.BtnReduction = New System.Windows.Forms.Button()
        Me.BtnAdd = New System.Windows.Forms.Button()
        Me.BtnBracketsRight = New System.Windows.Forms.Button()
        Me.BtnBracketsLeft = New System.Windows.Forms.Button()
        Me.BtnDivide = New System.Windows.Forms.Button()
        Me.BtnMultiply = New System.Windows.Forms.Button()
        Me.Btnxyh = New System.Windows.Forms.Button()
        Me.Btndyh = New System.Windows.Forms.Button()
        Me.txtCurcountItem = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.SplitContainer5.Panel1.SuspendLayout()
        Me.SplitContainer5.Panel2.SuspendLayout()
        Me.SplitContainer5.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SplitContainer6.Panel1.SuspendLayout()
        Me.SplitContainer6.Panel2.SuspendLayout()
        Me.SplitContainer6.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SplitContainer4.Panel1.SuspendLayout()
        Me.SplitContainer4.Panel2.SuspendLayout()
        Me.SplitContainer4.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'TreeViewsCalCount
        '
        Me.TreeViewsCalCount.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TreeViewsCalCount.ForeColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.TreeViewsCalCount.HideSelection = False
        Me.TreeViewsCalCount.Location = New System.Drawing.Point(3, 17)
        Me.TreeViewsCalCount.Name = "TreeViewsCalCount"
        Me.TreeViewsCalCount.Size = New System.Drawing.Size(591, 406)
        Me.TreeViewsCalCount.TabIndex = 47
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.BtnDelete)
        Me.SplitContainer1.Panel1.Controls.Add(Me.BtnSaveAs)
        Me.SplitContainer1.Panel1.Controls.Add(Me.BtnSave)
        Me.SplitContainer1.Panel1.Controls.Add(Me.cmbRule)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.BtnAppProj)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label3)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(1141, 532)
        Me.SplitContainer1.SplitterDistance = 607
        Me.SplitContainer1.TabIndex = 49
        '
        'BtnDelete
        '
        Me.BtnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnDelete.Location = New System.Drawing.Point(466, 495)
        Me.BtnDelete.Name = "BtnDelete"
        Me.BtnDelete.Size = New System.Drawing.Size(109, 23)
        Me.BtnDelete.TabIndex = 55
        Me.BtnDelete.Text = "删除计算规则"
        Me.BtnDelete.UseVisualStyleBackColor = True
        '
        'BtnSaveAs
        '
        Me.BtnSaveAs.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSaveAs.Location = New System.Drawing.Point(301, 495)
        Me.BtnSaveAs.Name = "BtnSaveAs"
        Me.BtnSaveAs.Size = New System.Drawing.Size(75, 23)
        Me.BtnSaveAs.TabIndex = 55
        Me.BtnSaveAs.Text = "另存为"
        Me.BtnSaveAs.UseVisualStyleBackColor = True
        '
        'BtnSave
        '
        Me.BtnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSave.Location = New System.Drawing.Point(220, 495)
        Me.BtnSave.Name = "BtnSave"
        Me.BtnSave.Size = New System.Drawing.Size(75, 23)
        Me.BtnSave.TabIndex = 55
        Me.BtnSave.Text = "保存"
        Me.BtnSave.UseVisualStyleBackColor = True
        '
        'cmbRule
        '
        Me.cmbRule.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbRule.FormattingEnabled = True
        Me.cmbRule.Location = New System.Drawing.Point(96, 4)
        Me.cmbRule.Name = "cmbRule"
        Me.cmbRule.Size = New System.Drawing.Size(507, 20)
        Me.cmbRule.TabIndex = 54
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.TreeViewsCalCount)
        Me.GroupBox1.Controls.Add(Me.BtnDelCount)
        Me.GroupBox1.Controls.Add(Me.BtnAddCount)
        Me.GroupBox1.Controls.Add(Me.LabProName)
        Me.GroupBox1.Controls.Add(Me.BtnDefauleAll)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 26)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(600, 458)
        Me.GroupBox1.TabIndex = 53
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "计算项目"
        '
        'BtnDelCount
        '
        Me.BtnDelCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnDelCount.Location = New System.Drawing.Point(491, 429)
        Me.BtnDelCount.Name = "BtnDelCount"
        Me.BtnDelCount.Size = New System.Drawing.Size(106, 23)
        Me.BtnDelCount.TabIndex = 50
        Me.BtnDelCount.Text = "删除计算项目"
        Me.BtnDelCount.UseVisualStyleBackColor = True
        '
        'BtnAddCount
        '
        Me.BtnAddCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnAddCount.Location = New System.Drawing.Point(367, 429)
        Me.BtnAddCount.Name = "BtnAddCount"
        Me.BtnAddCount.Size = New System.Drawing.Size(106, 23)
        Me.BtnAddCount.TabIndex = 49
        Me.BtnAddCount.Text = "添加计算项目"
        Me.BtnAddCount.UseVisualStyleBackColor = True
        '
        'LabProName
        '
        Me.LabProName.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabProName.AutoSize = True
        Me.LabProName.ForeColor = System.Drawing.Color.Red
        Me.LabProName.Location = New System.Drawing.Point(7, 434)
        Me.LabProName.Name = "LabProName"
        Me.LabProName.Size = New System.Drawing.Size(131, 12)
        Me.LabProName.TabIndex = 48
        Me.LabProName.Text = "当前工程使用计算规则:"
        '
        'BtnDefauleAll
        '
        Me.BtnDefauleAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnDefauleAll.Location = New System.Drawing.Point(213, 429)
        Me.BtnDefauleAll.Name = "BtnDefauleAll"
        Me.BtnDefauleAll.Size = New System.Drawing.Size(148, 23)
        Me.BtnDefauleAll.TabIndex = 52
        Me.BtnDefauleAll.Text = "所以计算规则默认"
        Me.BtnDefauleAll.UseVisualStyleBackColor = True
        Me.BtnDefauleAll.Visible = False
        '
        'BtnAppProj
        '
        Me.BtnAppProj.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnAppProj.Location = New System.Drawing.Point(385, 495)
        Me.BtnAppProj.Name = "BtnAppProj"
        Me.BtnAppProj.Size = New System.Drawing.Size(75, 23)
        Me.BtnAppProj.TabIndex = 51
        Me.BtnAppProj.Text = "应用到工程"
        Me.BtnAppProj.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.Label3.Location = New System.Drawing.Point(7, 7)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(83, 12)
        Me.Label3.TabIndex = 48
        Me.Label3.Text = "计算规则选择:"
        '
        'SplitContainer2
        '
        Me.SplitContainer2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.Label1)
        Me.SplitContainer2.Panel1Collapsed = True
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.BtnProper)
        Me.SplitContainer2.Panel2.Controls.Add(Me.BtnDefault)
        Me.SplitContainer2.Panel2.Controls.Add(Me.SplitContainer3)
        Me.SplitContainer2.Panel2.Controls.Add(Me.txtCurcountItem)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Label2)
        Me.SplitContainer2.Size = New System.Drawing.Size(530, 532)
        Me.SplitContainer2.SplitterDistance = 198
        Me.SplitContainer2.TabIndex = 49
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.Label1.Location = New System.Drawing.Point(3, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 12)
        Me.Label1.TabIndex = 48
        Me.Label1.Text = "计算项目分量："
        '
        'BtnProper
        '
        Me.BtnProper.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnProper.Location = New System.Drawing.Point(339, 1)
        Me.BtnProper.Name = "BtnProper"
        Me.BtnProper.Size = New System.Drawing.Size(104, 23)
        Me.BtnProper.TabIndex = 51
        Me.BtnProper.Text = "计算项目属性"
        Me.BtnProper.UseVisualStyleBackColor = True
        Me.BtnProper.Visible = False
        '
        'BtnDefault
        '
        Me.BtnDefault.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnDefault.Location = New System.Drawing.Point(448, 1)
        Me.BtnDefault.Name = "BtnDefault"
        Me.BtnDefault.Size = New System.Drawing.Size(75, 23)
        Me.BtnDefault.TabIndex = 51
        Me.BtnDefault.Text = "恢复默认"
        Me.BtnDefault.UseVisualStyleBackColor = True
        Me.BtnDefault.Visible = False
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 24)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.SplitContainer5)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.SplitContainer4)
        Me.SplitContainer3.Size = New System.Drawing.Size(526, 504)
        Me.SplitContainer3.SplitterDistance = 240
        Me.SplitContainer3.TabIndex = 50
        '
        'SplitContainer5
        '
        Me.SplitContainer5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer5.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer5.Name = "SplitContainer5"
        Me.SplitContainer5.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer5.Panel1
        '
        Me.SplitContainer5.Panel1.Controls.Add(Me.GroupBox3)
        '
        'SplitContainer5.Panel2
        '
        Me.SplitContainer5.Panel2.Controls.Add(Me.SplitContainer6)
        Me.SplitContainer5.Size = New System.Drawing.Size(526, 240)
        Me.SplitContainer5.SplitterDistance = 107
        Me.SplitContainer5.TabIndex = 23
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.checkBoxAddFloor)
        Me.GroupBox3.Controls.Add(Me.txtcalRule)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox3.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(522, 103)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "计算规则"
        '
        'checkBoxAddFloor
        '
        Me.checkBoxAddFloor.AutoSize = True
        Me.checkBoxAddFloor.Location = New System.Drawing.Point(366, 84)
        Me.checkBoxAddFloor.Name = "checkBoxAddFloor"
        Me.checkBoxAddFloor.Size = New System.Drawing.Size(84, 16)
        Me.checkBoxAddFloor.TabIndex = 0
        Me.checkBoxAddFloor.Text = "是否增加层"
        Me.checkBoxAddFloor.UseVisualStyleBackColor = True
        '
        'txtcalRule
        '
        Me.txtcalRule.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtcalRule.HideSelection = False
        Me.txtcalRule.Location = New System.Drawing.Point(3, 17)
        Me.txtcalRule.Multiline = True
        Me.txtcalRule.Name = "txtcalRule"
        Me.txtcalRule.Size = New System.Drawing.Size(516, 63)
        Me.txtcalRule.TabIndex = 0
        '
        'SplitContainer6
        '
        Me.SplitContainer6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer6.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer6.Name = "SplitContainer6"
        '
        'SplitContainer6.Panel1
        '
        Me.SplitContainer6.Panel1.Controls.Add(Me.GroupBox2)
        '
        'SplitContainer6.Panel2
        '
        Me.SplitContainer6.Panel2.Controls.Add(Me.GroupBox4)
        Me.SplitContainer6.Size = New System.Drawing.Size(522, 125)
        Me.SplitContainer6.SplitterDistance = 257
        Me.SplitContainer6.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtcondition)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(257, 125)
        Me.GroupBox2.TabIndex = 26
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "计算条件"
        '
        'txtcondition
        '
        Me.txtcondition.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtcondition.HideSelection = False
        Me.txtcondition.Location = New System.Drawing.Point(3, 17)
        Me.txtcondition.Multiline = True
        Me.txtcondition.Name = "txtcondition"
        Me.txtcondition.Size = New System.Drawing.Size(251, 105)
        Me.txtcondition.TabIndex = 0
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.txtcondition2)
        Me.GroupBox4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox4.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(261, 125)
        Me.GroupBox4.TabIndex = 0
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "扣减计算项目"
        '
        'txtcondition2
        '
        Me.txtcondition2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtcondition2.HideSelection = False
        Me.txtcondition2.Location = New System.Drawing.Point(3, 17)
        Me.txtcondition2.Multiline = True
        Me.txtcondition2.Name = "txtcondition2"
        Me.txtcondition2.Size = New System.Drawing.Size(255, 105)
        Me.txtcondition2.TabIndex = 1
        '
        'SplitContainer4
        '
        Me.SplitContainer4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer4.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer4.Name = "SplitContainer4"
        '
        'SplitContainer4.Panel1
        '
        Me.SplitContainer4.Panel1.Controls.Add(Me.TreeViewCountItem)
        '
        'SplitContainer4.Panel2
        '
        Me.SplitContainer4.Panel2.Controls.Add(Me.Panel4)
        Me.SplitContainer4.Size = New System.Drawing.Size(526, 260)
        Me.SplitContainer4.SplitterDistance = 367
        Me.SplitContainer4.TabIndex = 48
        '
        'TreeViewCountItem
        '
        Me.TreeViewCountItem.BackColor = System.Drawing.SystemColors.Window
        Me.TreeViewCountItem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewCountItem.ForeColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.TreeViewCountItem.HideSelection = False
        Me.TreeViewCountItem.Location = New System.Drawing.Point(0, 0)
        Me.TreeViewCountItem.Name = "TreeViewCountItem"
        Me.TreeViewCountItem.Size = New System.Drawing.Size(363, 256)
        Me.TreeViewCountItem.TabIndex = 47
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.Btnpfg)
        Me.Panel4.Controls.Add(Me.Btnxydy)
        Me.Panel4.Controls.Add(Me.BtnPf)
        Me.Panel4.Controls.Add(Me.Btndydy)
        Me.Panel4.Controls.Add(Me.BtnRightZ)
        Me.Panel4.Controls.Add(Me.BtnLeftZ)
        Me.Panel4.Controls.Add(Me.BtnReduction)
        Me.Panel4.Controls.Add(Me.BtnAdd)
        Me.Panel4.Controls.Add(Me.BtnBracketsRight)
        Me.Panel4.Controls.Add(Me.BtnBracketsLeft)
        Me.Panel4.Controls.Add(Me.BtnDivide)
        Me.Panel4.Controls.Add(Me.BtnMultiply)
        Me.Panel4.Controls.Add(Me.Btnxyh)
        Me.Panel4.Controls.Add(Me.Btndyh)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(151, 256)
        Me.Panel4.TabIndex = 28
        '
        'Btnpfg
        '
        Me.Btnpfg.Location = New System.Drawing.Point(59, 189)
        Me.Btnpfg.Name = "Btnpfg"
        Me.Btnpfg.Size = New System.Drawing.Size(50, 25)
        Me.Btnpfg.TabIndex = 14
        Me.Btnpfg.Text = "平方根"
        Me.Btnpfg.UseVisualStyleBackColor = True
        '
        'Btnxydy
        '
        Me.Btnxydy.Location = New System.Drawing.Point(59, 158)
        Me.Btnxydy.Name = "Btnxydy"
        Me.Btnxydy.Size = New System.Drawing.Size(50, 25)
        Me.Btnxydy.TabIndex = 14
        Me.Btnxydy.Text = "<="
        Me.Btnxydy.UseVisualStyleBackColor = True
        '
        'BtnPf
        '
        Me.BtnPf.Location = New System.Drawing.Point(3, 189)
        Me.BtnPf.Name = "BtnPf"
        Me.BtnPf.Size = New System.Drawing.Size(50, 25)
        Me.BtnPf.TabIndex = 13
        Me.BtnPf.Text = "平方"
        Me.BtnPf.UseVisualStyleBackColor = True
        '
        'Btndydy
        '
        Me.Btndydy.Location = New System.Drawing.Point(3, 158)
        Me.Btndydy.Name = "Btndydy"
        Me.Btndydy.Size = New System.Drawing.Size(50, 25)
        Me.Btndydy.TabIndex = 13
        Me.Btndydy.Text = ">="
        Me.Btndydy.UseVisualStyleBackColor = True
        '
        'BtnRightZ
        '
        Me.BtnRightZ.Location = New System.Drawing.Point(59, 96)
        Me.BtnRightZ.Name = "BtnRightZ"
        Me.BtnRightZ.Size = New System.Drawing.Size(50, 25)
        Me.BtnRightZ.TabIndex = 12
        Me.BtnRightZ.Text = "]"
        Me.BtnRightZ.UseVisualStyleBackColor = True
        '
        'BtnLeftZ
        '
        Me.BtnLeftZ.Location = New System.Drawing.Point(3, 96)
        Me.BtnLeftZ.Name = "BtnLeftZ"
        Me.BtnLeftZ.Size = New System.Drawing.Size(50, 25)
        Me.BtnLeftZ.TabIndex = 11
        Me.BtnLeftZ.Text = "["
        Me.BtnLeftZ.UseVisualStyleBackColor = True
        '
        'BtnReduction
        '
        Me.BtnReduction.Location = New System.Drawing.Point(56, 3)
        Me.BtnReduction.Name = "BtnReduction"
        Me.BtnReduction.Size = New System.Drawing.Size(50, 25)
        Me.BtnReduction.TabIndex = 10
        Me.BtnReduction.Text = "-"
        Me.BtnReduction.UseVisualStyleBackColor = True
        '
        'BtnAdd
        '
        Me.BtnAdd.Location = New System.Drawing.Point(3, 3)
        Me.BtnAdd.Name = "BtnAdd"
        Me.BtnAdd.Size = New System.Drawing.Size(50, 25)
        Me.BtnAdd.TabIndex = 9
        Me.BtnAdd.Text = "+"
        Me.BtnAdd.UseVisualStyleBackColor = True
        '
        'BtnBracketsRight
        '
        Me.BtnBracketsRight.Location = New System.Drawing.Point(59, 65)
        Me.BtnBracketsRight.Name = "BtnBracketsRight"
        Me.BtnBracketsRight.Size = New System.Drawing.Size(50, 25)
        Me.BtnBracketsRight.TabIndex = 8
        Me.BtnBracketsRight.Text = ")"
        Me.BtnBracketsRight.UseVisualStyleBackColor = True
        '
        'BtnBracketsLeft
        '
        Me.BtnBracketsLeft.Location = New System.Drawing.Point(3, 65)
        Me.BtnBracketsLeft.Name = "BtnBracketsLeft"
        Me.BtnBracketsLeft.Size = New System.Drawing.Size(50, 25)
        Me.BtnBracketsLeft.TabIndex = 7
        Me.BtnBracketsLeft.Text = "("
        Me.BtnBracketsLeft.UseVisualStyleBackColor = True
        '
        'BtnDivide
        '
        Me.BtnDivide.Location = New System.Drawing.Point(59, 34)
        Me.BtnDivide.Name = "BtnDivide"
        Me.BtnDivide.Size = New System.Drawing.Size(50, 25)
        Me.BtnDivide.TabIndex = 6
        Me.BtnDivide.Text = "/"
        Me.BtnDivide.UseVisualStyleBackColor = True
        '
        'BtnMultiply
        '
        Me.BtnMultiply.Location = New System.Drawing.Point(3, 34)
        Me.BtnMultiply.Name = "BtnMultiply"
        Me.BtnMultiply.Size = New System.Drawing.Size(50, 25)
        Me.BtnMultiply.TabIndex = 5
        Me.BtnMultiply.Text = "×"
        Me.BtnMultiply.UseVisualStyleBackColor = True
        '
        'Btnxyh
        '
        Me.Btnxyh.Location = New System.Drawing.Point(59, 127)
        Me.Btnxyh.Name = "Btnxyh"
        Me.Btnxyh.Size = New System.Drawing.Size(50, 25)
        Me.Btnxyh.TabIndex = 4
        Me.Btnxyh.Text = "<"
        Me.Btnxyh.UseVisualStyleBackColor = True
        '
        'Btndyh
        '
        Me.Btndyh.Location = New System.Drawing.Point(3, 127)
        Me.Btndyh.Name = "Btndyh"
        Me.Btndyh.Size = New System.Drawing.Size(50, 25)
        Me.Btndyh.TabIndex = 4
        Me.Btndyh.Text = ">"
        Me.Btndyh.UseVisualStyleBackColor = True
        '
        'txtCurcountItem
        '
        Me.txtCurcountItem.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCurcountItem.Location = New System.Drawing.Point(87, 2)
        Me.txtCurcountItem.Name = "txtCurcountItem"
        Me.txtCurcountItem.Size = New System.Drawing.Size(246, 21)
        Me.txtCurcountItem.TabIndex = 49
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.Label2.Location = New System.Drawing.Point(3, 7)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(83, 12)
        Me.Label2.TabIndex = 48
        Me.Label2.Text = "当前计算项目:"
        '
        'CalcRule
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1141, 532)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "CalcRule"
        Me.Text = "计算规则编辑"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.PerformLayout()
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel2.PerformLayout()
        Me.SplitContainer2.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        Me.SplitContainer3.ResumeLayout(False)
        Me.SplitContainer5.Panel1.ResumeLayout(False)
        Me.SplitContainer5.Panel2.ResumeLayout(False)
        Me.SplitContainer5.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.SplitContainer6.Panel1.ResumeLayout(False)
        Me.SplitContainer6.Panel2.ResumeLayout(False)
        Me.SplitContainer6.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.SplitContainer4.Panel1.ResumeLayout(False)
        Me.SplitContainer4.Panel2.ResumeLayout(False)
        Me.SplitContainer4.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TreeViewsCalCount As System.Windows.Forms.TreeView
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents TreeViewCountItem As System.Windows.Forms.TreeView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtCurcountItem As System.Windows.Forms.TextBox
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents txtcalRule As System.Windows.Forms.TextBox
    Friend WithEvents SplitContainer4 As System.Windows.Forms.SplitContainer
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents BtnRightZ As System.Windows.Forms.Button
    Friend WithEvents BtnLeftZ As System.Windows.Forms.Button
    Friend WithEvents BtnReduction As System.Windows.Forms.Button
    Friend WithEvents BtnAdd As System.Windows.Forms.Button
    Friend WithEvents BtnBracketsRight As System.Windows.Forms.Button
    Friend WithEvents BtnBracketsLeft As System.Windows.Forms.Button
    Friend WithEvents BtnDivide As System.Windows.Forms.Button
    Friend WithEvents BtnMultiply As System.Windows.Forms.Button
    Friend WithEvents Btnxyh As System.Windows.Forms.Button
    Friend WithEvents Btndyh As System.Windows.Forms.Button
    Friend WithEvents Btnxydy As System.Windows.Forms.Button
    Friend WithEvents Btndydy As System.Windows.Forms.Button
    Friend WithEvents BtnDelCount As System.Windows.Forms.Button
    Friend WithEvents BtnAddCount As System.Windows.Forms.Button
    Friend WithEvents Btnpfg As System.Windows.Forms.Button
    Friend WithEvents BtnPf As System.Windows.Forms.Button
    Friend WithEvents BtnAppProj As System.Windows.Forms.Button
    Friend WithEvents SplitContainer5 As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtcondition As System.Windows.Forms.TextBox
    Friend WithEvents BtnDefauleAll As System.Windows.Forms.Button
    Friend WithEvents BtnDefault As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents BtnDelete As System.Windows.Forms.Button
    Friend WithEvents BtnSaveAs As System.Windows.Forms.Button
    Friend WithEvents BtnSave As System.Windows.Forms.Button
    Friend WithEvents cmbRule As System.Windows.Forms.ComboBox
    Friend WithEvents LabProName As System.Windows.Forms.Label
    Friend WithEvents SplitContainer6 As System.Windows.Forms.SplitContainer
    Friend WithEvents checkBoxAddFloor As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents txtcondition2 As System.Windows.Forms.TextBox
    Friend WithEvents BtnProper As System.Windows.Forms.Button
End Class
