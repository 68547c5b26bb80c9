<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JCLForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(JCLForm))
        Me.tMaxSize = New System.Windows.Forms.TextBox()
        Me.BtnSelect = New System.Windows.Forms.Button()
        Me.BtnSure = New System.Windows.Forms.Button()
        Me.BtnDelZfAll = New System.Windows.Forms.Button()
        Me.BtnDelZF = New System.Windows.Forms.Button()
        Me.ListZF = New System.Windows.Forms.ListBox()
        Me.BtnGetZF = New System.Windows.Forms.Button()
        Me.BtnDelZlAll = New System.Windows.Forms.Button()
        Me.BtnDelLine = New System.Windows.Forms.Button()
        Me.ListZL = New System.Windows.Forms.ListBox()
        Me.BtnGetZL = New System.Windows.Forms.Button()
        Me.checkIsNoSize = New System.Windows.Forms.CheckBox()
        Me.SplitZong = New System.Windows.Forms.SplitContainer()
        Me.btnTable = New System.Windows.Forms.Button()
        Me.cbShow = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cbLevel = New System.Windows.Forms.ComboBox()
        Me.tbName = New System.Windows.Forms.TextBox()
        Me.tbMaxWidth = New System.Windows.Forms.TextBox()
        Me.tbMinWidth = New System.Windows.Forms.TextBox()
        Me.tNameBefore = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        CType(Me.SplitZong, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitZong.Panel1.SuspendLayout()
        Me.SplitZong.Panel2.SuspendLayout()
        Me.SplitZong.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tMaxSize
        '
        Me.tMaxSize.Location = New System.Drawing.Point(147, 14)
        Me.tMaxSize.Name = "tMaxSize"
        Me.tMaxSize.Size = New System.Drawing.Size(60, 21)
        Me.tMaxSize.TabIndex = 0
        Me.tMaxSize.Text = "1000"
        '
        'BtnSelect
        '
        Me.BtnSelect.Location = New System.Drawing.Point(266, 126)
        Me.BtnSelect.Name = "BtnSelect"
        Me.BtnSelect.Size = New System.Drawing.Size(75, 25)
        Me.BtnSelect.TabIndex = 4
        Me.BtnSelect.Text = "框选转化"
        Me.BtnSelect.UseVisualStyleBackColor = True
        '
        'BtnSure
        '
        Me.BtnSure.Location = New System.Drawing.Point(347, 126)
        Me.BtnSure.Name = "BtnSure"
        Me.BtnSure.Size = New System.Drawing.Size(75, 25)
        Me.BtnSure.TabIndex = 1
        Me.BtnSure.Text = "一键转化"
        Me.BtnSure.UseVisualStyleBackColor = True
        '
        'BtnDelZfAll
        '
        Me.BtnDelZfAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelZfAll.Location = New System.Drawing.Point(132, 82)
        Me.BtnDelZfAll.Name = "BtnDelZfAll"
        Me.BtnDelZfAll.Size = New System.Drawing.Size(60, 25)
        Me.BtnDelZfAll.TabIndex = 5
        Me.BtnDelZfAll.Text = "清空"
        Me.BtnDelZfAll.UseVisualStyleBackColor = True
        '
        'BtnDelZF
        '
        Me.BtnDelZF.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelZF.Location = New System.Drawing.Point(132, 51)
        Me.BtnDelZF.Name = "BtnDelZF"
        Me.BtnDelZF.Size = New System.Drawing.Size(60, 25)
        Me.BtnDelZF.TabIndex = 3
        Me.BtnDelZF.Text = "删除"
        Me.BtnDelZF.UseVisualStyleBackColor = True
        '
        'ListZF
        '
        Me.ListZF.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListZF.FormattingEnabled = True
        Me.ListZF.HorizontalScrollbar = True
        Me.ListZF.ItemHeight = 12
        Me.ListZF.Location = New System.Drawing.Point(6, 20)
        Me.ListZF.Name = "ListZF"
        Me.ListZF.Size = New System.Drawing.Size(120, 88)
        Me.ListZF.TabIndex = 1
        '
        'BtnGetZF
        '
        Me.BtnGetZF.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnGetZF.Location = New System.Drawing.Point(132, 20)
        Me.BtnGetZF.Name = "BtnGetZF"
        Me.BtnGetZF.Size = New System.Drawing.Size(60, 25)
        Me.BtnGetZF.TabIndex = 2
        Me.BtnGetZF.Text = "提取"
        Me.BtnGetZF.UseVisualStyleBackColor = True
        '
        'BtnDelZlAll
        '
        Me.BtnDelZlAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelZlAll.Location = New System.Drawing.Point(132, 82)
        Me.BtnDelZlAll.Name = "BtnDelZlAll"
        Me.BtnDelZlAll.Size = New System.Drawing.Size(60, 25)
        Me.BtnDelZlAll.TabIndex = 6
        Me.BtnDelZlAll.Text = "清空"
        Me.BtnDelZlAll.UseVisualStyleBackColor = True
        '
        'BtnDelLine
        '
        Me.BtnDelLine.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelLine.Location = New System.Drawing.Point(132, 51)
        Me.BtnDelLine.Name = "BtnDelLine"
        Me.BtnDelLine.Size = New System.Drawing.Size(60, 25)
        Me.BtnDelLine.TabIndex = 4
        Me.BtnDelLine.Text = "删除"
        Me.BtnDelLine.UseVisualStyleBackColor = True
        '
        'ListZL
        '
        Me.ListZL.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListZL.FormattingEnabled = True
        Me.ListZL.HorizontalScrollbar = True
        Me.ListZL.ItemHeight = 12
        Me.ListZL.Location = New System.Drawing.Point(6, 20)
        Me.ListZL.Name = "ListZL"
        Me.ListZL.Size = New System.Drawing.Size(120, 88)
        Me.ListZL.TabIndex = 1
        '
        'BtnGetZL
        '
        Me.BtnGetZL.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnGetZL.Location = New System.Drawing.Point(132, 20)
        Me.BtnGetZL.Name = "BtnGetZL"
        Me.BtnGetZL.Size = New System.Drawing.Size(60, 25)
        Me.BtnGetZL.TabIndex = 3
        Me.BtnGetZL.Text = "提取"
        Me.BtnGetZL.UseVisualStyleBackColor = True
        '
        'checkIsNoSize
        '
        Me.checkIsNoSize.AutoSize = True
        Me.checkIsNoSize.Checked = True
        Me.checkIsNoSize.CheckState = System.Windows.Forms.CheckState.Checked
        Me.checkIsNoSize.Location = New System.Drawing.Point(6, 79)
        Me.checkIsNoSize.Name = "checkIsNoSize"
        Me.checkIsNoSize.Size = New System.Drawing.Size(204, 16)
        Me.checkIsNoSize.TabIndex = 17
        Me.checkIsNoSize.Text = "生成无名称无尺寸的梁且命名为："
        Me.checkIsNoSize.UseVisualStyleBackColor = True
        '
        'SplitZong
        '
        Me.SplitZong.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitZong.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitZong.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitZong.IsSplitterFixed = True
        Me.SplitZong.Location = New System.Drawing.Point(0, 0)
        Me.SplitZong.Name = "SplitZong"
        Me.SplitZong.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitZong.Panel1
        '
        Me.SplitZong.Panel1.Controls.Add(Me.btnTable)
        Me.SplitZong.Panel1.Controls.Add(Me.cbShow)
        Me.SplitZong.Panel1.Controls.Add(Me.BtnSure)
        Me.SplitZong.Panel1.Controls.Add(Me.Label1)
        Me.SplitZong.Panel1.Controls.Add(Me.BtnSelect)
        Me.SplitZong.Panel1.Controls.Add(Me.Button1)
        Me.SplitZong.Panel1.Controls.Add(Me.GroupBox5)
        Me.SplitZong.Panel1.Controls.Add(Me.GroupBox4)
        '
        'SplitZong.Panel2
        '
        Me.SplitZong.Panel2.Controls.Add(Me.TabControl1)
        Me.SplitZong.Size = New System.Drawing.Size(431, 322)
        Me.SplitZong.SplitterDistance = 165
        Me.SplitZong.TabIndex = 20
        '
        'btnTable
        '
        Me.btnTable.Location = New System.Drawing.Point(185, 126)
        Me.btnTable.Name = "btnTable"
        Me.btnTable.Size = New System.Drawing.Size(75, 25)
        Me.btnTable.TabIndex = 39
        Me.btnTable.Text = "识别梁表"
        Me.btnTable.UseVisualStyleBackColor = True
        Me.btnTable.Visible = False
        '
        'cbShow
        '
        Me.cbShow.AutoSize = True
        Me.cbShow.Checked = True
        Me.cbShow.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbShow.Location = New System.Drawing.Point(107, 126)
        Me.cbShow.Name = "cbShow"
        Me.cbShow.Size = New System.Drawing.Size(120, 16)
        Me.cbShow.TabIndex = 38
        Me.cbShow.Text = "只显示已提取图层"
        Me.cbShow.UseVisualStyleBackColor = True
        Me.cbShow.Visible = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label1.Font = New System.Drawing.Font("宋体", 6.0!)
        Me.Label1.Location = New System.Drawing.Point(66, 135)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(10, 8)
        Me.Label1.TabIndex = 36
        Me.Label1.Text = "▼"
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Button1.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Button1.Location = New System.Drawing.Point(9, 126)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 25)
        Me.Button1.TabIndex = 35
        Me.Button1.Text = "规则设置"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.UseVisualStyleBackColor = False
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.BtnDelZlAll)
        Me.GroupBox5.Controls.Add(Me.ListZL)
        Me.GroupBox5.Controls.Add(Me.BtnDelLine)
        Me.GroupBox5.Controls.Add(Me.BtnGetZL)
        Me.GroupBox5.Location = New System.Drawing.Point(222, 3)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(200, 117)
        Me.GroupBox5.TabIndex = 27
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "提取基础梁的边线图层"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.BtnDelZfAll)
        Me.GroupBox4.Controls.Add(Me.ListZF)
        Me.GroupBox4.Controls.Add(Me.BtnGetZF)
        Me.GroupBox4.Controls.Add(Me.BtnDelZF)
        Me.GroupBox4.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(200, 117)
        Me.GroupBox4.TabIndex = 26
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "提取基础梁的标注图层"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(427, 149)
        Me.TabControl1.TabIndex = 26
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(419, 123)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "规则"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cbLevel)
        Me.GroupBox3.Controls.Add(Me.tbName)
        Me.GroupBox3.Controls.Add(Me.tbMaxWidth)
        Me.GroupBox3.Controls.Add(Me.tbMinWidth)
        Me.GroupBox3.Controls.Add(Me.tNameBefore)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.tMaxSize)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.checkIsNoSize)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox3.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(413, 117)
        Me.GroupBox3.TabIndex = 21
        Me.GroupBox3.TabStop = False
        '
        'cbLevel
        '
        Me.cbLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbLevel.FormattingEnabled = True
        Me.cbLevel.Location = New System.Drawing.Point(119, 45)
        Me.cbLevel.Name = "cbLevel"
        Me.cbLevel.Size = New System.Drawing.Size(88, 20)
        Me.cbLevel.TabIndex = 62
        '
        'tbName
        '
        Me.tbName.Location = New System.Drawing.Point(208, 75)
        Me.tbName.Name = "tbName"
        Me.tbName.Size = New System.Drawing.Size(60, 21)
        Me.tbName.TabIndex = 61
        Me.tbName.Text = "JKL1"
        '
        'tbMaxWidth
        '
        Me.tbMaxWidth.Location = New System.Drawing.Point(344, 45)
        Me.tbMaxWidth.Name = "tbMaxWidth"
        Me.tbMaxWidth.Size = New System.Drawing.Size(64, 21)
        Me.tbMaxWidth.TabIndex = 60
        Me.tbMaxWidth.Text = "600"
        '
        'tbMinWidth
        '
        Me.tbMinWidth.Location = New System.Drawing.Point(344, 14)
        Me.tbMinWidth.Name = "tbMinWidth"
        Me.tbMinWidth.Size = New System.Drawing.Size(64, 21)
        Me.tbMinWidth.TabIndex = 30
        Me.tbMinWidth.Text = "100"
        '
        'tNameBefore
        '
        Me.tNameBefore.Location = New System.Drawing.Point(344, 77)
        Me.tNameBefore.Name = "tNameBefore"
        Me.tNameBefore.Size = New System.Drawing.Size(62, 21)
        Me.tNameBefore.TabIndex = 22
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(212, 50)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(137, 12)
        Me.Label4.TabIndex = 31
        Me.Label4.Text = "可生成梁最大宽度(mm)："
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(212, 19)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(137, 12)
        Me.Label3.TabIndex = 31
        Me.Label3.Text = "可生成梁最小宽度(mm)："
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 17)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(137, 12)
        Me.Label8.TabIndex = 20
        Me.Label8.Text = "梁连通的最大间距(mm)："
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(284, 81)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(65, 12)
        Me.Label9.TabIndex = 23
        Me.Label9.Text = "名称前缀："
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 49)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(107, 12)
        Me.Label6.TabIndex = 26
        Me.Label6.Text = "基础梁顶标高(m)："
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(419, 123)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "说明"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(413, 117)
        Me.GroupBox1.TabIndex = 21
        Me.GroupBox1.TabStop = False
        '
        'Label5
        '
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label5.Location = New System.Drawing.Point(3, 17)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(407, 97)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "1.基础梁标注提取:任意选择一个基础梁标注,同图层的标注将隐藏,提取直至标注图层全部隐藏,单击右键,点击取消或按""ESC""键退出提取操作。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2.基础梁边线提取:任意选" & _
    "择一个基础梁边线,同图层的边线将隐藏,提取直至边线图层全部隐藏,单击右键,点击取消或按""ESC""键退出提取操作。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'JCLForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(431, 322)
        Me.Controls.Add(Me.SplitZong)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "JCLForm"
        Me.ShowIcon = False
        Me.Text = "基础梁转化"
        Me.SplitZong.Panel1.ResumeLayout(False)
        Me.SplitZong.Panel1.PerformLayout()
        Me.SplitZong.Panel2.ResumeLayout(False)
        CType(Me.SplitZong, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitZong.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tMaxSize As System.Windows.Forms.TextBox
    Friend WithEvents BtnSelect As System.Windows.Forms.Button
    Friend WithEvents BtnSure As System.Windows.Forms.Button
    Friend WithEvents BtnDelZF As System.Windows.Forms.Button
    Friend WithEvents ListZF As System.Windows.Forms.ListBox
    Friend WithEvents BtnGetZF As System.Windows.Forms.Button
    Friend WithEvents BtnDelLine As System.Windows.Forms.Button
    Friend WithEvents ListZL As System.Windows.Forms.ListBox
    Friend WithEvents BtnGetZL As System.Windows.Forms.Button
    Friend WithEvents checkIsNoSize As System.Windows.Forms.CheckBox
    Friend WithEvents BtnDelZfAll As System.Windows.Forms.Button
    Friend WithEvents BtnDelZlAll As System.Windows.Forms.Button
    Friend WithEvents SplitZong As System.Windows.Forms.SplitContainer
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents tNameBefore As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents Label5 As System.Windows.Forms.Label

    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents Button1 As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label1 As Label
    Friend WithEvents cbShow As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbMinWidth As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbMaxWidth As System.Windows.Forms.TextBox
    Friend WithEvents btnTable As System.Windows.Forms.Button
    Friend WithEvents tbName As System.Windows.Forms.TextBox
    Friend WithEvents cbLevel As System.Windows.Forms.ComboBox
End Class
