<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GirderChangleForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GirderChangleForm))
        Me.BtnSelect = New System.Windows.Forms.Button()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.BtnDelZfAll = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BtnDelZF = New System.Windows.Forms.Button()
        Me.ListZF = New System.Windows.Forms.ListBox()
        Me.BtnGetZF = New System.Windows.Forms.Button()
        Me.BtnDelZlAll = New System.Windows.Forms.Button()
        Me.BtnDelLine = New System.Windows.Forms.Button()
        Me.ListZL = New System.Windows.Forms.ListBox()
        Me.BtnGetZL = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.BtnSure = New System.Windows.Forms.Button()
        Me.BtnClose = New System.Windows.Forms.Button()
        Me.CheckIsNoSize = New System.Windows.Forms.CheckBox()
        Me.TextBoxMaxLen = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CheckByQZ = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.CheckComText = New System.Windows.Forms.CheckBox()
        Me.TextCL = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextLL = New System.Windows.Forms.TextBox()
        Me.TextDL = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextKL = New System.Windows.Forms.TextBox()
        Me.GrpSelect = New System.Windows.Forms.GroupBox()
        Me.BtnSheZhi = New System.Windows.Forms.Button()
        Me.BtnCheXiao = New System.Windows.Forms.Button()
        Me.BtnDel = New System.Windows.Forms.Button()
        Me.BtnPointChangle = New System.Windows.Forms.Button()
        Me.SplitZong = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GrpSelect.SuspendLayout()
        Me.SplitZong.Panel1.SuspendLayout()
        Me.SplitZong.Panel2.SuspendLayout()
        Me.SplitZong.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnSelect
        '
        Me.BtnSelect.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSelect.Location = New System.Drawing.Point(6, 49)
        Me.BtnSelect.Name = "BtnSelect"
        Me.BtnSelect.Size = New System.Drawing.Size(82, 23)
        Me.BtnSelect.TabIndex = 4
        Me.BtnSelect.Text = "窗选转化"
        Me.BtnSelect.UseVisualStyleBackColor = True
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
        Me.SplitContainer1.Panel1.Controls.Add(Me.BtnDelZfAll)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.BtnDelZF)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ListZF)
        Me.SplitContainer1.Panel1.Controls.Add(Me.BtnGetZF)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.BtnDelZlAll)
        Me.SplitContainer1.Panel2.Controls.Add(Me.BtnDelLine)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ListZL)
        Me.SplitContainer1.Panel2.Controls.Add(Me.BtnGetZL)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label2)
        Me.SplitContainer1.Size = New System.Drawing.Size(399, 255)
        Me.SplitContainer1.SplitterDistance = 199
        Me.SplitContainer1.TabIndex = 5
        '
        'BtnDelZfAll
        '
        Me.BtnDelZfAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelZfAll.Location = New System.Drawing.Point(120, 221)
        Me.BtnDelZfAll.Name = "BtnDelZfAll"
        Me.BtnDelZfAll.Size = New System.Drawing.Size(50, 25)
        Me.BtnDelZfAll.TabIndex = 5
        Me.BtnDelZfAll.Text = "清空"
        Me.BtnDelZfAll.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label1.Location = New System.Drawing.Point(3, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(101, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "提取梁的标注图层"
        '
        'BtnDelZF
        '
        Me.BtnDelZF.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelZF.Location = New System.Drawing.Point(64, 221)
        Me.BtnDelZF.Name = "BtnDelZF"
        Me.BtnDelZF.Size = New System.Drawing.Size(50, 25)
        Me.BtnDelZF.TabIndex = 3
        Me.BtnDelZF.Text = "删除"
        Me.BtnDelZF.UseVisualStyleBackColor = True
        '
        'ListZF
        '
        Me.ListZF.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListZF.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ListZF.FormattingEnabled = True
        Me.ListZF.ItemHeight = 12
        Me.ListZF.Location = New System.Drawing.Point(2, 25)
        Me.ListZF.Name = "ListZF"
        Me.ListZF.Size = New System.Drawing.Size(191, 180)
        Me.ListZF.TabIndex = 1
        '
        'BtnGetZF
        '
        Me.BtnGetZF.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnGetZF.Location = New System.Drawing.Point(3, 221)
        Me.BtnGetZF.Name = "BtnGetZF"
        Me.BtnGetZF.Size = New System.Drawing.Size(50, 25)
        Me.BtnGetZF.TabIndex = 2
        Me.BtnGetZF.Text = "提取"
        Me.BtnGetZF.UseVisualStyleBackColor = True
        '
        'BtnDelZlAll
        '
        Me.BtnDelZlAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelZlAll.Location = New System.Drawing.Point(115, 221)
        Me.BtnDelZlAll.Name = "BtnDelZlAll"
        Me.BtnDelZlAll.Size = New System.Drawing.Size(50, 25)
        Me.BtnDelZlAll.TabIndex = 6
        Me.BtnDelZlAll.Text = "清空"
        Me.BtnDelZlAll.UseVisualStyleBackColor = True
        '
        'BtnDelLine
        '
        Me.BtnDelLine.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelLine.Location = New System.Drawing.Point(58, 221)
        Me.BtnDelLine.Name = "BtnDelLine"
        Me.BtnDelLine.Size = New System.Drawing.Size(50, 25)
        Me.BtnDelLine.TabIndex = 4
        Me.BtnDelLine.Text = "删除"
        Me.BtnDelLine.UseVisualStyleBackColor = True
        '
        'ListZL
        '
        Me.ListZL.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListZL.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ListZL.FormattingEnabled = True
        Me.ListZL.ItemHeight = 12
        Me.ListZL.Location = New System.Drawing.Point(2, 25)
        Me.ListZL.Name = "ListZL"
        Me.ListZL.Size = New System.Drawing.Size(192, 180)
        Me.ListZL.TabIndex = 1
        '
        'BtnGetZL
        '
        Me.BtnGetZL.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnGetZL.Location = New System.Drawing.Point(2, 221)
        Me.BtnGetZL.Name = "BtnGetZL"
        Me.BtnGetZL.Size = New System.Drawing.Size(50, 25)
        Me.BtnGetZL.TabIndex = 3
        Me.BtnGetZL.Text = "提取"
        Me.BtnGetZL.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label2.Location = New System.Drawing.Point(3, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(101, 12)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "提取梁的边线图层"
        '
        'BtnSure
        '
        Me.BtnSure.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSure.Location = New System.Drawing.Point(6, 20)
        Me.BtnSure.Name = "BtnSure"
        Me.BtnSure.Size = New System.Drawing.Size(82, 23)
        Me.BtnSure.TabIndex = 6
        Me.BtnSure.Text = "自动转化"
        Me.BtnSure.UseVisualStyleBackColor = True
        '
        'BtnClose
        '
        Me.BtnClose.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnClose.Location = New System.Drawing.Point(6, 140)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(82, 23)
        Me.BtnClose.TabIndex = 7
        Me.BtnClose.Text = "关闭窗口"
        Me.BtnClose.UseVisualStyleBackColor = True
        '
        'CheckIsNoSize
        '
        Me.CheckIsNoSize.AutoSize = True
        Me.CheckIsNoSize.Checked = True
        Me.CheckIsNoSize.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckIsNoSize.Location = New System.Drawing.Point(8, 96)
        Me.CheckIsNoSize.Name = "CheckIsNoSize"
        Me.CheckIsNoSize.Size = New System.Drawing.Size(156, 16)
        Me.CheckIsNoSize.TabIndex = 5
        Me.CheckIsNoSize.Text = "无尺寸无名称的梁也转化"
        Me.CheckIsNoSize.UseVisualStyleBackColor = True
        '
        'TextBoxMaxLen
        '
        Me.TextBoxMaxLen.Location = New System.Drawing.Point(122, 69)
        Me.TextBoxMaxLen.Name = "TextBoxMaxLen"
        Me.TextBoxMaxLen.Size = New System.Drawing.Size(73, 21)
        Me.TextBoxMaxLen.TabIndex = 0
        Me.TextBoxMaxLen.Text = "1000"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(202, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(17, 12)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "mm"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CheckByQZ)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.CheckComText)
        Me.GroupBox2.Controls.Add(Me.TextCL)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.CheckIsNoSize)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.TextLL)
        Me.GroupBox2.Controls.Add(Me.TextBoxMaxLen)
        Me.GroupBox2.Controls.Add(Me.TextDL)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.TextKL)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(395, 162)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "设置"
        '
        'CheckByQZ
        '
        Me.CheckByQZ.AutoSize = True
        Me.CheckByQZ.Checked = True
        Me.CheckByQZ.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckByQZ.Location = New System.Drawing.Point(241, 71)
        Me.CheckByQZ.Name = "CheckByQZ"
        Me.CheckByQZ.Size = New System.Drawing.Size(120, 16)
        Me.CheckByQZ.TabIndex = 20
        Me.CheckByQZ.Text = "根据墙柱判断跨度"
        Me.CheckByQZ.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(5, 72)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(113, 12)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "梁连通的最大间距："
        '
        'CheckComText
        '
        Me.CheckComText.AutoSize = True
        Me.CheckComText.Location = New System.Drawing.Point(179, 96)
        Me.CheckComText.Name = "CheckComText"
        Me.CheckComText.Size = New System.Drawing.Size(96, 16)
        Me.CheckComText.TabIndex = 11
        Me.CheckComText.Text = "字体进行组合"
        Me.CheckComText.UseVisualStyleBackColor = True
        '
        'TextCL
        '
        Me.TextCL.Location = New System.Drawing.Point(224, 41)
        Me.TextCL.Name = "TextCL"
        Me.TextCL.Size = New System.Drawing.Size(122, 21)
        Me.TextCL.TabIndex = 19
        Me.TextCL.Text = "L"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(177, 44)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(41, 12)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "次梁："
        '
        'TextLL
        '
        Me.TextLL.Location = New System.Drawing.Point(224, 14)
        Me.TextLL.Name = "TextLL"
        Me.TextLL.Size = New System.Drawing.Size(122, 21)
        Me.TextLL.TabIndex = 18
        Me.TextLL.Text = "LL"
        '
        'TextDL
        '
        Me.TextDL.Location = New System.Drawing.Point(64, 41)
        Me.TextDL.Name = "TextDL"
        Me.TextDL.Size = New System.Drawing.Size(97, 21)
        Me.TextDL.TabIndex = 15
        Me.TextDL.Text = "DL"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(5, 17)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 12)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "框架梁："
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 44)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 12)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "独立梁："
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(177, 17)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(41, 12)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "连梁："
        '
        'TextKL
        '
        Me.TextKL.Location = New System.Drawing.Point(64, 14)
        Me.TextKL.Name = "TextKL"
        Me.TextKL.Size = New System.Drawing.Size(97, 21)
        Me.TextKL.TabIndex = 14
        Me.TextKL.Text = "KL"
        '
        'GrpSelect
        '
        Me.GrpSelect.Controls.Add(Me.BtnSheZhi)
        Me.GrpSelect.Controls.Add(Me.BtnCheXiao)
        Me.GrpSelect.Controls.Add(Me.BtnDel)
        Me.GrpSelect.Controls.Add(Me.BtnPointChangle)
        Me.GrpSelect.Controls.Add(Me.BtnClose)
        Me.GrpSelect.Controls.Add(Me.BtnSure)
        Me.GrpSelect.Controls.Add(Me.BtnSelect)
        Me.GrpSelect.Dock = System.Windows.Forms.DockStyle.Right
        Me.GrpSelect.Location = New System.Drawing.Point(399, 0)
        Me.GrpSelect.Name = "GrpSelect"
        Me.GrpSelect.Size = New System.Drawing.Size(90, 425)
        Me.GrpSelect.TabIndex = 13
        Me.GrpSelect.TabStop = False
        Me.GrpSelect.Text = "转化选择"
        '
        'BtnSheZhi
        '
        Me.BtnSheZhi.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSheZhi.Location = New System.Drawing.Point(6, 109)
        Me.BtnSheZhi.Name = "BtnSheZhi"
        Me.BtnSheZhi.Size = New System.Drawing.Size(80, 25)
        Me.BtnSheZhi.TabIndex = 11
        Me.BtnSheZhi.Text = "设置"
        Me.BtnSheZhi.UseVisualStyleBackColor = True
        '
        'BtnCheXiao
        '
        Me.BtnCheXiao.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCheXiao.Location = New System.Drawing.Point(6, 78)
        Me.BtnCheXiao.Name = "BtnCheXiao"
        Me.BtnCheXiao.Size = New System.Drawing.Size(82, 25)
        Me.BtnCheXiao.TabIndex = 10
        Me.BtnCheXiao.Text = "撤销"
        Me.BtnCheXiao.UseVisualStyleBackColor = True
        '
        'BtnDel
        '
        Me.BtnDel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnDel.Location = New System.Drawing.Point(4, 169)
        Me.BtnDel.Name = "BtnDel"
        Me.BtnDel.Size = New System.Drawing.Size(82, 25)
        Me.BtnDel.TabIndex = 8
        Me.BtnDel.Text = "删除"
        Me.BtnDel.UseVisualStyleBackColor = True
        '
        'BtnPointChangle
        '
        Me.BtnPointChangle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnPointChangle.Location = New System.Drawing.Point(4, 200)
        Me.BtnPointChangle.Name = "BtnPointChangle"
        Me.BtnPointChangle.Size = New System.Drawing.Size(82, 25)
        Me.BtnPointChangle.TabIndex = 8
        Me.BtnPointChangle.Text = "点选转化"
        Me.BtnPointChangle.UseVisualStyleBackColor = True
        Me.BtnPointChangle.Visible = False
        '
        'SplitZong
        '
        Me.SplitZong.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitZong.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitZong.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitZong.Location = New System.Drawing.Point(0, 0)
        Me.SplitZong.Margin = New System.Windows.Forms.Padding(1)
        Me.SplitZong.Name = "SplitZong"
        Me.SplitZong.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitZong.Panel1
        '
        Me.SplitZong.Panel1.Controls.Add(Me.SplitContainer1)
        '
        'SplitZong.Panel2
        '
        Me.SplitZong.Panel2.Controls.Add(Me.GroupBox2)
        Me.SplitZong.Size = New System.Drawing.Size(399, 425)
        Me.SplitZong.SplitterDistance = 255
        Me.SplitZong.TabIndex = 14
        '
        'GirderChangleForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(489, 425)
        Me.Controls.Add(Me.SplitZong)
        Me.Controls.Add(Me.GrpSelect)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "GirderChangleForm"
        Me.ShowIcon = False
        Me.Text = "梁转化"
        Me.TopMost = True
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GrpSelect.ResumeLayout(False)
        Me.SplitZong.Panel1.ResumeLayout(False)
        Me.SplitZong.Panel2.ResumeLayout(False)
        Me.SplitZong.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtnSelect As System.Windows.Forms.Button
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BtnDelZF As System.Windows.Forms.Button
    Friend WithEvents ListZF As System.Windows.Forms.ListBox
    Friend WithEvents BtnGetZF As System.Windows.Forms.Button
    Friend WithEvents BtnDelLine As System.Windows.Forms.Button
    Friend WithEvents ListZL As System.Windows.Forms.ListBox
    Friend WithEvents BtnGetZL As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents BtnSure As System.Windows.Forms.Button
    Friend WithEvents BtnClose As System.Windows.Forms.Button
    Friend WithEvents CheckIsNoSize As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxMaxLen As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckComText As System.Windows.Forms.CheckBox
    Friend WithEvents TextCL As System.Windows.Forms.TextBox
    Friend WithEvents TextLL As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TextDL As System.Windows.Forms.TextBox
    Friend WithEvents TextKL As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents CheckByQZ As System.Windows.Forms.CheckBox
    Friend WithEvents BtnDelZfAll As System.Windows.Forms.Button
    Friend WithEvents BtnDelZlAll As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents GrpSelect As System.Windows.Forms.GroupBox
    Friend WithEvents BtnPointChangle As System.Windows.Forms.Button
    Friend WithEvents BtnCheXiao As System.Windows.Forms.Button
    Friend WithEvents BtnSheZhi As System.Windows.Forms.Button
    Friend WithEvents SplitZong As System.Windows.Forms.SplitContainer
    Friend WithEvents BtnDel As System.Windows.Forms.Button
End Class
