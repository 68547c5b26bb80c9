<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CableTrayChangeForm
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
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmbAligning = New System.Windows.Forms.ComboBox()
        Me.cbRed = New System.Windows.Forms.CheckBox()
        Me.txtDefaultWidth = New System.Windows.Forms.TextBox()
        Me.txtMaxLen = New System.Windows.Forms.TextBox()
        Me.txtMaxHeight = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.rbDouble = New System.Windows.Forms.RadioButton()
        Me.rbSingle = New System.Windows.Forms.RadioButton()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.BtnDelZfAll = New System.Windows.Forms.Button()
        Me.BtnDelZF = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.ListZF = New System.Windows.Forms.ListBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.BtnDelZLAll = New System.Windows.Forms.Button()
        Me.BtnGetZL = New System.Windows.Forms.Button()
        Me.BtnDelZL = New System.Windows.Forms.Button()
        Me.ListZL = New System.Windows.Forms.ListBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.BtnGetZF = New System.Windows.Forms.Button()
        Me.SplitZong = New System.Windows.Forms.SplitContainer()
        Me.BtnSelect = New System.Windows.Forms.Button()
        Me.cbShow = New System.Windows.Forms.CheckBox()
        Me.BtnChange = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.SplitZong, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitZong.Panel1.SuspendLayout()
        Me.SplitZong.Panel2.SuspendLayout()
        Me.SplitZong.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label9
        '
        Me.Label9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label9.Location = New System.Drawing.Point(2, 17)
        Me.Label9.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(414, 87)
        Me.Label9.TabIndex = 2
        Me.Label9.Text = "1.桥架图层提取：任意选择一个桥架，同图层的桥架将会隐藏，提取至桥架图层全部隐藏，单击右键，点" &
    "击取消或按""ESC""键退出操作。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2.桥架标注提取操" &
    "作同桥架图层提取。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "3.未读取到桥架标注时，宽度取未标注桥架宽度设" &
    "置的宽度值，高度取未标注桥架高度值。"
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TabPage1.Size = New System.Drawing.Size(430, 99)
        Me.TabPage1.TabIndex = 3
        Me.TabPage1.Text = "说明"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Location = New System.Drawing.Point(5, -7)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(418, 107)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'cmbAligning
        '
        Me.cmbAligning.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAligning.FormattingEnabled = True
        Me.cmbAligning.Location = New System.Drawing.Point(323, 8)
        Me.cmbAligning.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cmbAligning.Name = "cmbAligning"
        Me.cmbAligning.Size = New System.Drawing.Size(92, 20)
        Me.cmbAligning.TabIndex = 34
        '
        'cbRed
        '
        Me.cbRed.AutoSize = True
        Me.cbRed.Location = New System.Drawing.Point(243, 38)
        Me.cbRed.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cbRed.Name = "cbRed"
        Me.cbRed.Size = New System.Drawing.Size(144, 16)
        Me.cbRed.TabIndex = 33
        Me.cbRed.Text = "管线断开处用云线圈出"
        Me.cbRed.UseVisualStyleBackColor = True
        '
        'txtDefaultWidth
        '
        Me.txtDefaultWidth.Location = New System.Drawing.Point(133, 63)
        Me.txtDefaultWidth.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.txtDefaultWidth.Name = "txtDefaultWidth"
        Me.txtDefaultWidth.Size = New System.Drawing.Size(286, 21)
        Me.txtDefaultWidth.TabIndex = 3
        Me.txtDefaultWidth.Text = "100,200,300,400,500,600,700,800,900,1000"
        '
        'txtMaxLen
        '
        Me.txtMaxLen.Location = New System.Drawing.Point(133, 36)
        Me.txtMaxLen.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.txtMaxLen.Name = "txtMaxLen"
        Me.txtMaxLen.Size = New System.Drawing.Size(71, 21)
        Me.txtMaxLen.TabIndex = 1
        Me.txtMaxLen.Text = "1000"
        '
        'txtMaxHeight
        '
        Me.txtMaxHeight.Location = New System.Drawing.Point(133, 9)
        Me.txtMaxHeight.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.txtMaxHeight.Name = "txtMaxHeight"
        Me.txtMaxHeight.Size = New System.Drawing.Size(71, 21)
        Me.txtMaxHeight.TabIndex = 2
        Me.txtMaxHeight.Text = "200"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(241, 13)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 12)
        Me.Label3.TabIndex = 31
        Me.Label3.Text = "对齐方式："
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(4, 40)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(113, 12)
        Me.Label4.TabIndex = 27
        Me.Label4.Text = "连通最大距离(mm)："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(4, 67)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(125, 12)
        Me.Label2.TabIndex = 28
        Me.Label2.Text = "未标注桥架宽度(mm)："
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(4, 13)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(125, 12)
        Me.Label6.TabIndex = 28
        Me.Label6.Text = "未标注桥架高度(mm)："
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label5)
        Me.GroupBox4.Controls.Add(Me.rbDouble)
        Me.GroupBox4.Controls.Add(Me.rbSingle)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 127)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(289, 36)
        Me.GroupBox4.TabIndex = 37
        Me.GroupBox4.TabStop = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(5, 15)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(107, 12)
        Me.Label5.TabIndex = 35
        Me.Label5.Text = "CAD绘制桥架方式："
        '
        'rbDouble
        '
        Me.rbDouble.AutoSize = True
        Me.rbDouble.Location = New System.Drawing.Point(209, 13)
        Me.rbDouble.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.rbDouble.Name = "rbDouble"
        Me.rbDouble.Size = New System.Drawing.Size(71, 16)
        Me.rbDouble.TabIndex = 36
        Me.rbDouble.TabStop = True
        Me.rbDouble.Text = "双线绘制"
        Me.rbDouble.UseVisualStyleBackColor = True
        '
        'rbSingle
        '
        Me.rbSingle.AutoSize = True
        Me.rbSingle.Location = New System.Drawing.Point(122, 13)
        Me.rbSingle.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.rbSingle.Name = "rbSingle"
        Me.rbSingle.Size = New System.Drawing.Size(71, 16)
        Me.rbSingle.TabIndex = 36
        Me.rbSingle.TabStop = True
        Me.rbSingle.Text = "单线绘制"
        Me.rbSingle.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Panel2)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TabPage3.Size = New System.Drawing.Size(430, 99)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "规则"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.cmbAligning)
        Me.Panel2.Controls.Add(Me.Label6)
        Me.Panel2.Controls.Add(Me.cbRed)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.txtDefaultWidth)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.txtMaxLen)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.txtMaxHeight)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(2, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(426, 93)
        Me.Panel2.TabIndex = 6
        '
        'BtnDelZfAll
        '
        Me.BtnDelZfAll.Location = New System.Drawing.Point(138, 84)
        Me.BtnDelZfAll.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BtnDelZfAll.Name = "BtnDelZfAll"
        Me.BtnDelZfAll.Size = New System.Drawing.Size(50, 25)
        Me.BtnDelZfAll.TabIndex = 5
        Me.BtnDelZfAll.Text = "清空"
        Me.BtnDelZfAll.UseVisualStyleBackColor = True
        '
        'BtnDelZF
        '
        Me.BtnDelZF.Location = New System.Drawing.Point(138, 52)
        Me.BtnDelZF.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BtnDelZF.Name = "BtnDelZF"
        Me.BtnDelZF.Size = New System.Drawing.Size(50, 25)
        Me.BtnDelZF.TabIndex = 3
        Me.BtnDelZF.Text = "删除"
        Me.BtnDelZF.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(438, 125)
        Me.TabControl1.TabIndex = 28
        '
        'ListZF
        '
        Me.ListZF.FormattingEnabled = True
        Me.ListZF.HorizontalScrollbar = True
        Me.ListZF.ItemHeight = 12
        Me.ListZF.Location = New System.Drawing.Point(7, 19)
        Me.ListZF.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ListZF.Name = "ListZF"
        Me.ListZF.Size = New System.Drawing.Size(120, 88)
        Me.ListZF.TabIndex = 1
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.BtnDelZLAll)
        Me.GroupBox5.Controls.Add(Me.BtnGetZL)
        Me.GroupBox5.Controls.Add(Me.BtnDelZL)
        Me.GroupBox5.Controls.Add(Me.ListZL)
        Me.GroupBox5.Location = New System.Drawing.Point(227, 11)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox5.Size = New System.Drawing.Size(200, 117)
        Me.GroupBox5.TabIndex = 29
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "桥架图层"
        '
        'BtnDelZLAll
        '
        Me.BtnDelZLAll.Location = New System.Drawing.Point(139, 81)
        Me.BtnDelZLAll.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BtnDelZLAll.Name = "BtnDelZLAll"
        Me.BtnDelZLAll.Size = New System.Drawing.Size(50, 25)
        Me.BtnDelZLAll.TabIndex = 32
        Me.BtnDelZLAll.Text = "清空"
        Me.BtnDelZLAll.UseVisualStyleBackColor = True
        '
        'BtnGetZL
        '
        Me.BtnGetZL.Location = New System.Drawing.Point(139, 18)
        Me.BtnGetZL.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BtnGetZL.Name = "BtnGetZL"
        Me.BtnGetZL.Size = New System.Drawing.Size(50, 25)
        Me.BtnGetZL.TabIndex = 30
        Me.BtnGetZL.Text = "提取"
        Me.BtnGetZL.UseVisualStyleBackColor = True
        '
        'BtnDelZL
        '
        Me.BtnDelZL.Location = New System.Drawing.Point(138, 49)
        Me.BtnDelZL.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BtnDelZL.Name = "BtnDelZL"
        Me.BtnDelZL.Size = New System.Drawing.Size(50, 25)
        Me.BtnDelZL.TabIndex = 31
        Me.BtnDelZL.Text = "删除"
        Me.BtnDelZL.UseVisualStyleBackColor = True
        '
        'ListZL
        '
        Me.ListZL.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ListZL.FormattingEnabled = True
        Me.ListZL.HorizontalScrollbar = True
        Me.ListZL.ItemHeight = 12
        Me.ListZL.Location = New System.Drawing.Point(9, 19)
        Me.ListZL.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ListZL.Name = "ListZL"
        Me.ListZL.Size = New System.Drawing.Size(120, 88)
        Me.ListZL.TabIndex = 29
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.BtnDelZfAll)
        Me.GroupBox3.Controls.Add(Me.BtnDelZF)
        Me.GroupBox3.Controls.Add(Me.ListZF)
        Me.GroupBox3.Controls.Add(Me.BtnGetZF)
        Me.GroupBox3.Location = New System.Drawing.Point(10, 11)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox3.Size = New System.Drawing.Size(200, 117)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "桥架标注图层"
        '
        'BtnGetZF
        '
        Me.BtnGetZF.Location = New System.Drawing.Point(138, 20)
        Me.BtnGetZF.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BtnGetZF.Name = "BtnGetZF"
        Me.BtnGetZF.Size = New System.Drawing.Size(50, 25)
        Me.BtnGetZF.TabIndex = 2
        Me.BtnGetZF.Text = "提取"
        Me.BtnGetZF.UseVisualStyleBackColor = True
        '
        'SplitZong
        '
        Me.SplitZong.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitZong.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitZong.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitZong.IsSplitterFixed = True
        Me.SplitZong.Location = New System.Drawing.Point(0, 0)
        Me.SplitZong.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SplitZong.Name = "SplitZong"
        Me.SplitZong.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitZong.Panel1
        '
        Me.SplitZong.Panel1.Controls.Add(Me.BtnSelect)
        Me.SplitZong.Panel1.Controls.Add(Me.GroupBox4)
        Me.SplitZong.Panel1.Controls.Add(Me.cbShow)
        Me.SplitZong.Panel1.Controls.Add(Me.BtnChange)
        Me.SplitZong.Panel1.Controls.Add(Me.Label1)
        Me.SplitZong.Panel1.Controls.Add(Me.GroupBox5)
        Me.SplitZong.Panel1.Controls.Add(Me.Button2)
        Me.SplitZong.Panel1.Controls.Add(Me.GroupBox3)
        '
        'SplitZong.Panel2
        '
        Me.SplitZong.Panel2.Controls.Add(Me.TabControl1)
        Me.SplitZong.Size = New System.Drawing.Size(442, 337)
        Me.SplitZong.SplitterDistance = 204
        Me.SplitZong.TabIndex = 11
        '
        'BtnSelect
        '
        Me.BtnSelect.Location = New System.Drawing.Point(282, 167)
        Me.BtnSelect.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BtnSelect.Name = "BtnSelect"
        Me.BtnSelect.Size = New System.Drawing.Size(69, 25)
        Me.BtnSelect.TabIndex = 6
        Me.BtnSelect.Text = "框选转化"
        Me.BtnSelect.UseVisualStyleBackColor = True
        '
        'cbShow
        '
        Me.cbShow.AutoSize = True
        Me.cbShow.Checked = True
        Me.cbShow.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbShow.Location = New System.Drawing.Point(121, 172)
        Me.cbShow.Name = "cbShow"
        Me.cbShow.Size = New System.Drawing.Size(120, 16)
        Me.cbShow.TabIndex = 37
        Me.cbShow.Text = "只显示已提取图层"
        Me.cbShow.UseVisualStyleBackColor = True
        Me.cbShow.Visible = False
        '
        'BtnChange
        '
        Me.BtnChange.Location = New System.Drawing.Point(355, 167)
        Me.BtnChange.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BtnChange.Name = "BtnChange"
        Me.BtnChange.Size = New System.Drawing.Size(69, 25)
        Me.BtnChange.TabIndex = 4
        Me.BtnChange.Text = "一键转化"
        Me.BtnChange.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label1.Font = New System.Drawing.Font("宋体", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.Location = New System.Drawing.Point(64, 174)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(10, 8)
        Me.Label1.TabIndex = 34
        Me.Label1.Text = "▼"
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Button2.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Button2.Location = New System.Drawing.Point(11, 167)
        Me.Button2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(70, 25)
        Me.Button2.TabIndex = 35
        Me.Button2.Text = "规则设置"
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button2.UseVisualStyleBackColor = False
        '
        'CableTrayChangeForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(442, 337)
        Me.Controls.Add(Me.SplitZong)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CableTrayChangeForm"
        Me.ShowIcon = False
        Me.Text = "桥架转化"
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.SplitZong.Panel1.ResumeLayout(False)
        Me.SplitZong.Panel1.PerformLayout()
        Me.SplitZong.Panel2.ResumeLayout(False)
        CType(Me.SplitZong, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitZong.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label9 As Label
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents cmbAligning As ComboBox
    Friend WithEvents cbRed As CheckBox
    Friend WithEvents txtDefaultWidth As TextBox
    Friend WithEvents txtMaxLen As TextBox
    Friend WithEvents txtMaxHeight As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents BtnDelZfAll As Button
    Friend WithEvents BtnDelZF As Button
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents ListZF As ListBox
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents BtnDelZLAll As Button
    Friend WithEvents BtnGetZL As Button
    Friend WithEvents BtnDelZL As Button
    Friend WithEvents ListZL As ListBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents BtnGetZF As Button
    Friend WithEvents SplitZong As SplitContainer
    Friend WithEvents Label1 As Label
    Friend WithEvents Button2 As Button
    Friend WithEvents BtnSelect As Button
    Friend WithEvents BtnChange As Button
    Friend WithEvents rbDouble As RadioButton
    Friend WithEvents rbSingle As RadioButton
    Friend WithEvents Label5 As Label
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents Panel2 As Panel
    Friend WithEvents cbShow As CheckBox
End Class
