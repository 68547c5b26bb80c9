<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PipeChangeFrm
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '窗体重写 Dispose，以清理组件列表。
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cbRed = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtSubsection = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtMaxLen = New System.Windows.Forms.TextBox()
        Me.txtDiameter = New System.Windows.Forms.TextBox()
        Me.txtInterval = New System.Windows.Forms.TextBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.BtnDelZF = New System.Windows.Forms.Button()
        Me.BtnDelZfAll = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.ListZF = New System.Windows.Forms.ListBox()
        Me.BtnGetZF = New System.Windows.Forms.Button()
        Me.SplitZong = New System.Windows.Forms.SplitContainer()
        Me.BtnSelect = New System.Windows.Forms.Button()
        Me.cbShow = New System.Windows.Forms.CheckBox()
        Me.BtnChange = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.BtnDelZLAll = New System.Windows.Forms.Button()
        Me.BtnGetZL = New System.Windows.Forms.Button()
        Me.BtnDelZL = New System.Windows.Forms.Button()
        Me.ListZL = New System.Windows.Forms.ListBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.SplitZong, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitZong.Panel1.SuspendLayout()
        Me.SplitZong.Panel2.SuspendLayout()
        Me.SplitZong.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label9
        '
        Me.Label9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label9.Location = New System.Drawing.Point(3, 17)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(406, 59)
        Me.Label9.TabIndex = 30
        Me.Label9.Text = "1.水平管线提取：任意选择一个水平管线，同图层的管线将会隐藏，提取至管线图层全部隐藏，单击右键，点击" & _
    "取消或按""ESC""键退出操作。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2.水平管标注提取操作同水平" & _
    "管线提取。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(430, 116)
        Me.TabPage1.TabIndex = 3
        Me.TabPage1.Text = "说明"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(412, 79)
        Me.GroupBox1.TabIndex = 30
        Me.GroupBox1.TabStop = False
        '
        'cbRed
        '
        Me.cbRed.AutoSize = True
        Me.cbRed.Location = New System.Drawing.Point(236, 69)
        Me.cbRed.Name = "cbRed"
        Me.cbRed.Size = New System.Drawing.Size(144, 16)
        Me.cbRed.TabIndex = 5
        Me.cbRed.Text = "管线断开处用云线圈出"
        Me.cbRed.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(234, 27)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(113, 12)
        Me.Label4.TabIndex = 27
        Me.Label4.Text = "连通最大距离(mm)："
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 27)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(137, 12)
        Me.Label6.TabIndex = 28
        Me.Label6.Text = "未标注水平管管径(mm)："
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(141, 31)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(89, 12)
        Me.Label3.TabIndex = 31
        Me.Label3.Text = "管件间距(mm)："
        Me.Label3.Visible = False
        '
        'txtSubsection
        '
        Me.txtSubsection.Location = New System.Drawing.Point(149, 67)
        Me.txtSubsection.MaxLength = 100
        Me.txtSubsection.Name = "txtSubsection"
        Me.txtSubsection.Size = New System.Drawing.Size(62, 21)
        Me.txtSubsection.TabIndex = 3
        Me.txtSubsection.Text = "4000"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(3, 70)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(149, 12)
        Me.Label10.TabIndex = 31
        Me.Label10.Text = "弧形管最大分段长度(mm)："
        '
        'txtMaxLen
        '
        Me.txtMaxLen.Location = New System.Drawing.Point(353, 24)
        Me.txtMaxLen.MaxLength = 100
        Me.txtMaxLen.Name = "txtMaxLen"
        Me.txtMaxLen.Size = New System.Drawing.Size(62, 21)
        Me.txtMaxLen.TabIndex = 1
        Me.txtMaxLen.Text = "1000"
        '
        'txtDiameter
        '
        Me.txtDiameter.Location = New System.Drawing.Point(149, 24)
        Me.txtDiameter.MaxLength = 100
        Me.txtDiameter.Name = "txtDiameter"
        Me.txtDiameter.Size = New System.Drawing.Size(62, 21)
        Me.txtDiameter.TabIndex = 2
        Me.txtDiameter.Text = "100"
        '
        'txtInterval
        '
        Me.txtInterval.Location = New System.Drawing.Point(229, 25)
        Me.txtInterval.MaxLength = 100
        Me.txtInterval.Name = "txtInterval"
        Me.txtInterval.Size = New System.Drawing.Size(105, 21)
        Me.txtInterval.TabIndex = 4
        Me.txtInterval.Text = "100"
        Me.txtInterval.Visible = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.cbRed)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.Label6)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.txtSubsection)
        Me.Panel2.Controls.Add(Me.Label10)
        Me.Panel2.Controls.Add(Me.txtMaxLen)
        Me.Panel2.Controls.Add(Me.txtDiameter)
        Me.Panel2.Controls.Add(Me.txtInterval)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(424, 110)
        Me.Panel2.TabIndex = 32
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Panel2)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(430, 116)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "规则"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(438, 142)
        Me.TabControl1.TabIndex = 28
        '
        'BtnDelZF
        '
        Me.BtnDelZF.Location = New System.Drawing.Point(137, 51)
        Me.BtnDelZF.Name = "BtnDelZF"
        Me.BtnDelZF.Size = New System.Drawing.Size(50, 25)
        Me.BtnDelZF.TabIndex = 27
        Me.BtnDelZF.Text = "删除"
        Me.BtnDelZF.UseVisualStyleBackColor = True
        '
        'BtnDelZfAll
        '
        Me.BtnDelZfAll.Location = New System.Drawing.Point(137, 82)
        Me.BtnDelZfAll.Name = "BtnDelZfAll"
        Me.BtnDelZfAll.Size = New System.Drawing.Size(50, 25)
        Me.BtnDelZfAll.TabIndex = 27
        Me.BtnDelZfAll.Text = "清空"
        Me.BtnDelZfAll.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.BtnDelZF)
        Me.GroupBox3.Controls.Add(Me.BtnDelZfAll)
        Me.GroupBox3.Controls.Add(Me.ListZF)
        Me.GroupBox3.Controls.Add(Me.BtnGetZF)
        Me.GroupBox3.Location = New System.Drawing.Point(10, 11)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(200, 117)
        Me.GroupBox3.TabIndex = 28
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "水平管标注图层"
        '
        'ListZF
        '
        Me.ListZF.FormattingEnabled = True
        Me.ListZF.HorizontalScrollbar = True
        Me.ListZF.ItemHeight = 12
        Me.ListZF.Location = New System.Drawing.Point(6, 19)
        Me.ListZF.Name = "ListZF"
        Me.ListZF.Size = New System.Drawing.Size(120, 88)
        Me.ListZF.TabIndex = 29
        '
        'BtnGetZF
        '
        Me.BtnGetZF.Location = New System.Drawing.Point(137, 19)
        Me.BtnGetZF.Name = "BtnGetZF"
        Me.BtnGetZF.Size = New System.Drawing.Size(50, 25)
        Me.BtnGetZF.TabIndex = 27
        Me.BtnGetZF.Text = "提取"
        Me.BtnGetZF.UseVisualStyleBackColor = True
        '
        'SplitZong
        '
        Me.SplitZong.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitZong.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitZong.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitZong.Location = New System.Drawing.Point(0, 0)
        Me.SplitZong.Name = "SplitZong"
        Me.SplitZong.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitZong.Panel1
        '
        Me.SplitZong.Panel1.Controls.Add(Me.BtnSelect)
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
        Me.SplitZong.Size = New System.Drawing.Size(442, 325)
        Me.SplitZong.SplitterDistance = 175
        Me.SplitZong.TabIndex = 9
        '
        'BtnSelect
        '
        Me.BtnSelect.Location = New System.Drawing.Point(272, 139)
        Me.BtnSelect.Name = "BtnSelect"
        Me.BtnSelect.Size = New System.Drawing.Size(69, 25)
        Me.BtnSelect.TabIndex = 35
        Me.BtnSelect.Text = "框选转化"
        Me.BtnSelect.UseVisualStyleBackColor = True
        '
        'cbShow
        '
        Me.cbShow.AutoSize = True
        Me.cbShow.Checked = True
        Me.cbShow.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbShow.Location = New System.Drawing.Point(117, 144)
        Me.cbShow.Name = "cbShow"
        Me.cbShow.Size = New System.Drawing.Size(120, 16)
        Me.cbShow.TabIndex = 36
        Me.cbShow.Text = "只显示已提取图层"
        Me.cbShow.UseVisualStyleBackColor = True
        Me.cbShow.Visible = False
        '
        'BtnChange
        '
        Me.BtnChange.Location = New System.Drawing.Point(358, 139)
        Me.BtnChange.Name = "BtnChange"
        Me.BtnChange.Size = New System.Drawing.Size(69, 25)
        Me.BtnChange.TabIndex = 35
        Me.BtnChange.Text = "一键转化"
        Me.BtnChange.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label1.Font = New System.Drawing.Font("宋体", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.Location = New System.Drawing.Point(63, 147)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(10, 8)
        Me.Label1.TabIndex = 34
        Me.Label1.Text = "▼"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.BtnDelZLAll)
        Me.GroupBox5.Controls.Add(Me.BtnGetZL)
        Me.GroupBox5.Controls.Add(Me.BtnDelZL)
        Me.GroupBox5.Controls.Add(Me.ListZL)
        Me.GroupBox5.Location = New System.Drawing.Point(227, 11)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(200, 117)
        Me.GroupBox5.TabIndex = 28
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "水平管线图层"
        '
        'BtnDelZLAll
        '
        Me.BtnDelZLAll.Location = New System.Drawing.Point(136, 82)
        Me.BtnDelZLAll.Name = "BtnDelZLAll"
        Me.BtnDelZLAll.Size = New System.Drawing.Size(50, 25)
        Me.BtnDelZLAll.TabIndex = 32
        Me.BtnDelZLAll.Text = "清空"
        Me.BtnDelZLAll.UseVisualStyleBackColor = True
        '
        'BtnGetZL
        '
        Me.BtnGetZL.Location = New System.Drawing.Point(136, 20)
        Me.BtnGetZL.Name = "BtnGetZL"
        Me.BtnGetZL.Size = New System.Drawing.Size(50, 25)
        Me.BtnGetZL.TabIndex = 30
        Me.BtnGetZL.Text = "提取"
        Me.BtnGetZL.UseVisualStyleBackColor = True
        '
        'BtnDelZL
        '
        Me.BtnDelZL.Location = New System.Drawing.Point(135, 51)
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
        Me.ListZL.Location = New System.Drawing.Point(6, 19)
        Me.ListZL.Name = "ListZL"
        Me.ListZL.Size = New System.Drawing.Size(120, 88)
        Me.ListZL.TabIndex = 29
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Button2.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Button2.Location = New System.Drawing.Point(10, 139)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(70, 25)
        Me.Button2.TabIndex = 35
        Me.Button2.Text = "规则设置"
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button2.UseVisualStyleBackColor = False
        '
        'PipeChangeFrm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(442, 325)
        Me.Controls.Add(Me.SplitZong)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PipeChangeFrm"
        Me.Text = "管道转化"
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.SplitZong.Panel1.ResumeLayout(False)
        Me.SplitZong.Panel1.PerformLayout()
        Me.SplitZong.Panel2.ResumeLayout(False)
        CType(Me.SplitZong, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitZong.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    '''<summary>
    '''Label9 控件。
    '''</summary>
    Friend WithEvents Label9 As System.Windows.Forms.Label

    '''<summary>
    '''TabPage1 控件。
    '''</summary>
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage

    '''<summary>
    '''GroupBox1 控件。
    '''</summary>
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox

    '''<summary>
    '''cbRed 控件。
    '''</summary>
    Friend WithEvents cbRed As System.Windows.Forms.CheckBox

    '''<summary>
    '''Label4 控件。
    '''</summary>
    Friend WithEvents Label4 As System.Windows.Forms.Label

    '''<summary>
    '''Label6 控件。
    '''</summary>
    Friend WithEvents Label6 As System.Windows.Forms.Label

    '''<summary>
    '''Label3 控件。
    '''</summary>
    Friend WithEvents Label3 As System.Windows.Forms.Label

    '''<summary>
    '''txtSubsection 控件。
    '''</summary>
    Friend WithEvents txtSubsection As System.Windows.Forms.TextBox

    '''<summary>
    '''Label10 控件。
    '''</summary>
    Friend WithEvents Label10 As System.Windows.Forms.Label

    '''<summary>
    '''txtMaxLen 控件。
    '''</summary>
    Friend WithEvents txtMaxLen As System.Windows.Forms.TextBox

    '''<summary>
    '''txtDiameter 控件。
    '''</summary>
    Friend WithEvents txtDiameter As System.Windows.Forms.TextBox

    '''<summary>
    '''txtInterval 控件。
    '''</summary>
    Friend WithEvents txtInterval As System.Windows.Forms.TextBox

    '''<summary>
    '''Panel2 控件。
    '''</summary>
    Friend WithEvents Panel2 As System.Windows.Forms.Panel

    '''<summary>
    '''TabPage3 控件。
    '''</summary>
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage

    '''<summary>
    '''TabControl1 控件。
    '''</summary>
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl

    '''<summary>
    '''BtnDelZF 控件。
    '''</summary>
    Friend WithEvents BtnDelZF As System.Windows.Forms.Button

    '''<summary>
    '''BtnDelZfAll 控件。
    '''</summary>
    Friend WithEvents BtnDelZfAll As System.Windows.Forms.Button

    '''<summary>
    '''GroupBox3 控件。
    '''</summary>
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox

    '''<summary>
    '''ListZF 控件。
    '''</summary>
    Friend WithEvents ListZF As System.Windows.Forms.ListBox

    '''<summary>
    '''BtnGetZF 控件。
    '''</summary>
    Friend WithEvents BtnGetZF As System.Windows.Forms.Button

    '''<summary>
    '''SplitZong 控件。
    '''</summary>
    Friend WithEvents SplitZong As System.Windows.Forms.SplitContainer

    '''<summary>
    '''cbShow 控件。
    '''</summary>
    Friend WithEvents cbShow As System.Windows.Forms.CheckBox

    '''<summary>
    '''Label1 控件。
    '''</summary>
    Friend WithEvents Label1 As System.Windows.Forms.Label

    '''<summary>
    '''GroupBox5 控件。
    '''</summary>
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox

    '''<summary>
    '''BtnDelZLAll 控件。
    '''</summary>
    Friend WithEvents BtnDelZLAll As System.Windows.Forms.Button

    '''<summary>
    '''BtnGetZL 控件。
    '''</summary>
    Friend WithEvents BtnGetZL As System.Windows.Forms.Button

    '''<summary>
    '''BtnDelZL 控件。
    '''</summary>
    Friend WithEvents BtnDelZL As System.Windows.Forms.Button

    '''<summary>
    '''ListZL 控件。
    '''</summary>
    Friend WithEvents ListZL As System.Windows.Forms.ListBox

    '''<summary>
    '''Button2 控件。
    '''</summary>
    Friend WithEvents Button2 As System.Windows.Forms.Button

    '''<summary>
    '''BtnSelect 控件。
    '''</summary>
    Friend WithEvents BtnSelect As System.Windows.Forms.Button

    '''<summary>
    '''BtnChange 控件。
    '''</summary>
    Friend WithEvents BtnChange As System.Windows.Forms.Button
End Class
