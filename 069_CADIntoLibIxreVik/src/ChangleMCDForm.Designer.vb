<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChangleMCDForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ChangleMCDForm))
        Me.BtnDelZfAll = New System.Windows.Forms.Button()
        Me.BtnDelZF = New System.Windows.Forms.Button()
        Me.ListZF = New System.Windows.Forms.ListBox()
        Me.BtnGetZF = New System.Windows.Forms.Button()
        Me.BtnDelZlAll = New System.Windows.Forms.Button()
        Me.BtnDelLine = New System.Windows.Forms.Button()
        Me.ListZL = New System.Windows.Forms.ListBox()
        Me.BtnGetZL = New System.Windows.Forms.Button()
        Me.GroupSet = New System.Windows.Forms.GroupBox()
        Me.TextPC = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextC = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextM = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.SplitZong = New System.Windows.Forms.SplitContainer()
        Me.btnMCDTable = New System.Windows.Forms.Button()
        Me.BtnChange = New System.Windows.Forms.Button()
        Me.BtnSelect = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rdb_match = New System.Windows.Forms.RadioButton()
        Me.rdb_auto = New System.Windows.Forms.RadioButton()
        Me.cbShow = New System.Windows.Forms.CheckBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupSet.SuspendLayout()
        CType(Me.SplitZong, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitZong.Panel1.SuspendLayout()
        Me.SplitZong.Panel2.SuspendLayout()
        Me.SplitZong.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnDelZfAll
        '
        Me.BtnDelZfAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelZfAll.Location = New System.Drawing.Point(134, 87)
        Me.BtnDelZfAll.Name = "BtnDelZfAll"
        Me.BtnDelZfAll.Size = New System.Drawing.Size(60, 25)
        Me.BtnDelZfAll.TabIndex = 5
        Me.BtnDelZfAll.Text = "清空"
        Me.BtnDelZfAll.UseVisualStyleBackColor = True
        '
        'BtnDelZF
        '
        Me.BtnDelZF.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelZF.Location = New System.Drawing.Point(134, 59)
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
        Me.ListZF.Location = New System.Drawing.Point(6, 24)
        Me.ListZF.Name = "ListZF"
        Me.ListZF.Size = New System.Drawing.Size(120, 88)
        Me.ListZF.TabIndex = 1
        '
        'BtnGetZF
        '
        Me.BtnGetZF.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnGetZF.Location = New System.Drawing.Point(134, 28)
        Me.BtnGetZF.Name = "BtnGetZF"
        Me.BtnGetZF.Size = New System.Drawing.Size(60, 25)
        Me.BtnGetZF.TabIndex = 2
        Me.BtnGetZF.Text = "提取"
        Me.BtnGetZF.UseVisualStyleBackColor = True
        '
        'BtnDelZlAll
        '
        Me.BtnDelZlAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelZlAll.Location = New System.Drawing.Point(132, 88)
        Me.BtnDelZlAll.Name = "BtnDelZlAll"
        Me.BtnDelZlAll.Size = New System.Drawing.Size(60, 25)
        Me.BtnDelZlAll.TabIndex = 6
        Me.BtnDelZlAll.Text = "清空"
        Me.BtnDelZlAll.UseVisualStyleBackColor = True
        '
        'BtnDelLine
        '
        Me.BtnDelLine.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelLine.Location = New System.Drawing.Point(132, 57)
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
        Me.ListZL.Location = New System.Drawing.Point(6, 25)
        Me.ListZL.Name = "ListZL"
        Me.ListZL.Size = New System.Drawing.Size(120, 88)
        Me.ListZL.TabIndex = 1
        '
        'BtnGetZL
        '
        Me.BtnGetZL.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnGetZL.Location = New System.Drawing.Point(133, 28)
        Me.BtnGetZL.Name = "BtnGetZL"
        Me.BtnGetZL.Size = New System.Drawing.Size(60, 25)
        Me.BtnGetZL.TabIndex = 3
        Me.BtnGetZL.Text = "提取"
        Me.BtnGetZL.UseVisualStyleBackColor = True
        '
        'GroupSet
        '
        Me.GroupSet.Controls.Add(Me.TextPC)
        Me.GroupSet.Controls.Add(Me.Label9)
        Me.GroupSet.Controls.Add(Me.TextC)
        Me.GroupSet.Controls.Add(Me.Label6)
        Me.GroupSet.Controls.Add(Me.TextM)
        Me.GroupSet.Controls.Add(Me.Label4)
        Me.GroupSet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupSet.Location = New System.Drawing.Point(3, 3)
        Me.GroupSet.Name = "GroupSet"
        Me.GroupSet.Size = New System.Drawing.Size(405, 80)
        Me.GroupSet.TabIndex = 3
        Me.GroupSet.TabStop = False
        '
        'TextPC
        '
        Me.TextPC.Location = New System.Drawing.Point(283, 15)
        Me.TextPC.Name = "TextPC"
        Me.TextPC.Size = New System.Drawing.Size(104, 21)
        Me.TextPC.TabIndex = 27
        Me.TextPC.Text = "PC"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(200, 20)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(77, 12)
        Me.Label9.TabIndex = 26
        Me.Label9.Text = "飘窗识别符："
        '
        'TextC
        '
        Me.TextC.Location = New System.Drawing.Point(79, 46)
        Me.TextC.Name = "TextC"
        Me.TextC.Size = New System.Drawing.Size(89, 21)
        Me.TextC.TabIndex = 19
        Me.TextC.Text = "C"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(7, 51)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 12)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "窗识别符："
        '
        'TextM
        '
        Me.TextM.Location = New System.Drawing.Point(79, 15)
        Me.TextM.Name = "TextM"
        Me.TextM.Size = New System.Drawing.Size(89, 21)
        Me.TextM.TabIndex = 15
        Me.TextM.Text = "M"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 19)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 12)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "门识别符："
        '
        'Label7
        '
        Me.Label7.AutoEllipsis = True
        Me.Label7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label7.Location = New System.Drawing.Point(3, 17)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(399, 73)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "1.门窗洞标注提取:任意选择一个门窗洞标注,同图层的标注将隐藏,提取直至标注图层全部隐藏,单击右键,点击取消或按""ESC""键退出提取操作。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2.门窗洞边线提" &
    "取:任意选择一个门窗洞边线,同图层的边线将隐藏,提取直至边线图层全部隐藏,单击右键,点击取消或按""ESC""键退出提取操作。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "3：确认需转化的门窗洞的位置已有墙体，否则无效。" & Global.Microsoft.VisualBasic.ChrW(13) &
    Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "4：确认已有门窗洞的属性列表，否则请先转化表。"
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
        Me.SplitZong.Panel1.Controls.Add(Me.Label2)
        Me.SplitZong.Panel1.Controls.Add(Me.btnMCDTable)
        Me.SplitZong.Panel1.Controls.Add(Me.BtnChange)
        Me.SplitZong.Panel1.Controls.Add(Me.BtnSelect)
        Me.SplitZong.Panel1.Controls.Add(Me.Label1)
        Me.SplitZong.Panel1.Controls.Add(Me.Button1)
        Me.SplitZong.Panel1.Controls.Add(Me.GroupBox3)
        Me.SplitZong.Panel1.Controls.Add(Me.GroupBox1)
        '
        'SplitZong.Panel2
        '
        Me.SplitZong.Panel2.Controls.Add(Me.TabControl1)
        Me.SplitZong.Size = New System.Drawing.Size(423, 305)
        Me.SplitZong.SplitterDistance = 185
        Me.SplitZong.TabIndex = 10
        '
        'btnMCDTable
        '
        Me.btnMCDTable.Location = New System.Drawing.Point(154, 149)
        Me.btnMCDTable.Name = "btnMCDTable"
        Me.btnMCDTable.Size = New System.Drawing.Size(92, 25)
        Me.btnMCDTable.TabIndex = 1
        Me.btnMCDTable.Text = "识别门窗洞表"
        Me.btnMCDTable.UseVisualStyleBackColor = True
        '
        'BtnChange
        '
        Me.BtnChange.Location = New System.Drawing.Point(334, 149)
        Me.BtnChange.Name = "BtnChange"
        Me.BtnChange.Size = New System.Drawing.Size(75, 25)
        Me.BtnChange.TabIndex = 2
        Me.BtnChange.Text = "一键转化"
        Me.BtnChange.UseVisualStyleBackColor = True
        '
        'BtnSelect
        '
        Me.BtnSelect.Location = New System.Drawing.Point(253, 149)
        Me.BtnSelect.Name = "BtnSelect"
        Me.BtnSelect.Size = New System.Drawing.Size(75, 25)
        Me.BtnSelect.TabIndex = 55
        Me.BtnSelect.Text = "框选转化"
        Me.BtnSelect.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label1.Font = New System.Drawing.Font("宋体", 6.0!)
        Me.Label1.Location = New System.Drawing.Point(68, 160)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(10, 8)
        Me.Label1.TabIndex = 37
        Me.Label1.Text = "▼"
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Button1.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Button1.Location = New System.Drawing.Point(10, 149)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 25)
        Me.Button1.TabIndex = 25
        Me.Button1.Text = "规则设置"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.UseVisualStyleBackColor = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.BtnDelZlAll)
        Me.GroupBox3.Controls.Add(Me.ListZL)
        Me.GroupBox3.Controls.Add(Me.BtnDelLine)
        Me.GroupBox3.Controls.Add(Me.BtnGetZL)
        Me.GroupBox3.Location = New System.Drawing.Point(209, 3)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(200, 121)
        Me.GroupBox3.TabIndex = 29
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "提取门窗洞的边线图层"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rdb_match)
        Me.GroupBox1.Controls.Add(Me.BtnDelZfAll)
        Me.GroupBox1.Controls.Add(Me.rdb_auto)
        Me.GroupBox1.Controls.Add(Me.ListZF)
        Me.GroupBox1.Controls.Add(Me.cbShow)
        Me.GroupBox1.Controls.Add(Me.BtnGetZF)
        Me.GroupBox1.Controls.Add(Me.BtnDelZF)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 121)
        Me.GroupBox1.TabIndex = 28
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "提取门窗洞的标注图层"
        '
        'rdb_match
        '
        Me.rdb_match.AutoSize = True
        Me.rdb_match.Location = New System.Drawing.Point(6, 75)
        Me.rdb_match.Name = "rdb_match"
        Me.rdb_match.Size = New System.Drawing.Size(107, 16)
        Me.rdb_match.TabIndex = 44
        Me.rdb_match.TabStop = True
        Me.rdb_match.Text = "匹配已有门窗族"
        Me.rdb_match.UseVisualStyleBackColor = True
        Me.rdb_match.Visible = False
        '
        'rdb_auto
        '
        Me.rdb_auto.AutoSize = True
        Me.rdb_auto.Location = New System.Drawing.Point(6, 53)
        Me.rdb_auto.Name = "rdb_auto"
        Me.rdb_auto.Size = New System.Drawing.Size(107, 16)
        Me.rdb_auto.TabIndex = 45
        Me.rdb_auto.TabStop = True
        Me.rdb_auto.Text = "自动生成门窗族"
        Me.rdb_auto.UseVisualStyleBackColor = True
        Me.rdb_auto.Visible = False
        '
        'cbShow
        '
        Me.cbShow.AutoSize = True
        Me.cbShow.Checked = True
        Me.cbShow.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbShow.Location = New System.Drawing.Point(134, 0)
        Me.cbShow.Name = "cbShow"
        Me.cbShow.Size = New System.Drawing.Size(120, 16)
        Me.cbShow.TabIndex = 39
        Me.cbShow.Text = "只显示已提取图层"
        Me.cbShow.UseVisualStyleBackColor = True
        Me.cbShow.Visible = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(419, 112)
        Me.TabControl1.TabIndex = 28
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupSet)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(411, 86)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "规则"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(411, 99)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "说明"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(405, 93)
        Me.GroupBox2.TabIndex = 11
        Me.GroupBox2.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.Red
        Me.Label2.Location = New System.Drawing.Point(8, 128)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(329, 12)
        Me.Label2.TabIndex = 57
        Me.Label2.Text = "友情提示：先识别门窗洞表获取门窗尺寸可一步到位转化门窗"
        '
        'ChangleMCDForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(423, 305)
        Me.Controls.Add(Me.SplitZong)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(2, 2)
        Me.MinimizeBox = False
        Me.Name = "ChangleMCDForm"
        Me.ShowIcon = False
        Me.Text = "门窗洞转化"
        Me.GroupSet.ResumeLayout(False)
        Me.GroupSet.PerformLayout()
        Me.SplitZong.Panel1.ResumeLayout(False)
        Me.SplitZong.Panel1.PerformLayout()
        Me.SplitZong.Panel2.ResumeLayout(False)
        CType(Me.SplitZong, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitZong.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BtnDelZF As Button
    Friend WithEvents ListZF As ListBox
    Friend WithEvents BtnGetZF As Button
    Friend WithEvents BtnDelLine As Button
    Friend WithEvents ListZL As ListBox
    Friend WithEvents BtnGetZL As Button
    Friend WithEvents GroupSet As GroupBox
    Friend WithEvents Label4 As Label
    Friend WithEvents TextM As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents TextC As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents TextPC As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents BtnDelZfAll As Button
    Friend WithEvents BtnDelZlAll As Button
    Friend WithEvents SplitZong As SplitContainer
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents Button1 As Button
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label1 As Label
    Friend WithEvents cbShow As CheckBox
    Friend WithEvents rdb_match As RadioButton
    Friend WithEvents rdb_auto As RadioButton
    Friend WithEvents btnMCDTable As Button
    Friend WithEvents BtnChange As Button
    Friend WithEvents BtnSelect As Button
    Friend WithEvents Label2 As Label
End Class
