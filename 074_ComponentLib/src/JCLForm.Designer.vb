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
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.BtnDel = New System.Windows.Forms.Button()
        Me.BtnPointChangle = New System.Windows.Forms.Button()
        Me.BtnSheZhi = New System.Windows.Forms.Button()
        Me.BtnSelect = New System.Windows.Forms.Button()
        Me.BtnCheXiao = New System.Windows.Forms.Button()
        Me.BtnSure = New System.Windows.Forms.Button()
        Me.BtnClose = New System.Windows.Forms.Button()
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
        Me.checkIsNoSize = New System.Windows.Forms.CheckBox()
        Me.CheckComText = New System.Windows.Forms.CheckBox()
        Me.CheckByQZ = New System.Windows.Forms.CheckBox()
        Me.SplitZong = New System.Windows.Forms.SplitContainer()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.TextNameBefore = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SplitZong.Panel1.SuspendLayout()
        Me.SplitZong.Panel2.SuspendLayout()
        Me.SplitZong.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(129, 40)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(100, 21)
        Me.TextBox1.TabIndex = 0
        Me.TextBox1.Text = "1000"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.BtnDel)
        Me.GroupBox1.Controls.Add(Me.BtnPointChangle)
        Me.GroupBox1.Controls.Add(Me.BtnSheZhi)
        Me.GroupBox1.Controls.Add(Me.BtnSelect)
        Me.GroupBox1.Controls.Add(Me.BtnCheXiao)
        Me.GroupBox1.Controls.Add(Me.BtnSure)
        Me.GroupBox1.Controls.Add(Me.BtnClose)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Right
        Me.GroupBox1.Location = New System.Drawing.Point(428, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(93, 379)
        Me.GroupBox1.TabIndex = 15
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "转化范围："
        '
        'BtnDel
        '
        Me.BtnDel.Location = New System.Drawing.Point(5, 164)
        Me.BtnDel.Name = "BtnDel"
        Me.BtnDel.Size = New System.Drawing.Size(83, 25)
        Me.BtnDel.TabIndex = 17
        Me.BtnDel.Text = "删除"
        Me.BtnDel.UseVisualStyleBackColor = True
        '
        'BtnPointChangle
        '
        Me.BtnPointChangle.Location = New System.Drawing.Point(6, 195)
        Me.BtnPointChangle.Name = "BtnPointChangle"
        Me.BtnPointChangle.Size = New System.Drawing.Size(83, 25)
        Me.BtnPointChangle.TabIndex = 17
        Me.BtnPointChangle.Text = "点选转化"
        Me.BtnPointChangle.UseVisualStyleBackColor = True
        Me.BtnPointChangle.Visible = False
        '
        'BtnSheZhi
        '
        Me.BtnSheZhi.Location = New System.Drawing.Point(6, 104)
        Me.BtnSheZhi.Name = "BtnSheZhi"
        Me.BtnSheZhi.Size = New System.Drawing.Size(82, 25)
        Me.BtnSheZhi.TabIndex = 15
        Me.BtnSheZhi.Text = "设置"
        Me.BtnSheZhi.UseVisualStyleBackColor = True
        '
        'BtnSelect
        '
        Me.BtnSelect.Location = New System.Drawing.Point(6, 44)
        Me.BtnSelect.Name = "BtnSelect"
        Me.BtnSelect.Size = New System.Drawing.Size(82, 23)
        Me.BtnSelect.TabIndex = 4
        Me.BtnSelect.Text = "窗选转化"
        Me.BtnSelect.UseVisualStyleBackColor = True
        '
        'BtnCheXiao
        '
        Me.BtnCheXiao.Location = New System.Drawing.Point(6, 73)
        Me.BtnCheXiao.Name = "BtnCheXiao"
        Me.BtnCheXiao.Size = New System.Drawing.Size(82, 25)
        Me.BtnCheXiao.TabIndex = 14
        Me.BtnCheXiao.Text = "撤销"
        Me.BtnCheXiao.UseVisualStyleBackColor = True
        '
        'BtnSure
        '
        Me.BtnSure.Location = New System.Drawing.Point(6, 15)
        Me.BtnSure.Name = "BtnSure"
        Me.BtnSure.Size = New System.Drawing.Size(83, 23)
        Me.BtnSure.TabIndex = 12
        Me.BtnSure.Text = "自动转化"
        Me.BtnSure.UseVisualStyleBackColor = True
        '
        'BtnClose
        '
        Me.BtnClose.Location = New System.Drawing.Point(6, 135)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(82, 23)
        Me.BtnClose.TabIndex = 13
        Me.BtnClose.Text = "关闭窗口"
        Me.BtnClose.UseVisualStyleBackColor = True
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
        Me.SplitContainer1.Size = New System.Drawing.Size(428, 261)
        Me.SplitContainer1.SplitterDistance = 204
        Me.SplitContainer1.TabIndex = 11
        '
        'BtnDelZfAll
        '
        Me.BtnDelZfAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelZfAll.Location = New System.Drawing.Point(143, 229)
        Me.BtnDelZfAll.Name = "BtnDelZfAll"
        Me.BtnDelZfAll.Size = New System.Drawing.Size(54, 25)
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
        Me.Label1.Size = New System.Drawing.Size(125, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "提取基础梁的标注图层"
        '
        'BtnDelZF
        '
        Me.BtnDelZF.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelZF.Location = New System.Drawing.Point(67, 229)
        Me.BtnDelZF.Name = "BtnDelZF"
        Me.BtnDelZF.Size = New System.Drawing.Size(54, 25)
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
        Me.ListZF.Size = New System.Drawing.Size(196, 192)
        Me.ListZF.TabIndex = 1
        '
        'BtnGetZF
        '
        Me.BtnGetZF.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnGetZF.Location = New System.Drawing.Point(2, 229)
        Me.BtnGetZF.Name = "BtnGetZF"
        Me.BtnGetZF.Size = New System.Drawing.Size(54, 25)
        Me.BtnGetZF.TabIndex = 2
        Me.BtnGetZF.Text = "提取"
        Me.BtnGetZF.UseVisualStyleBackColor = True
        '
        'BtnDelZlAll
        '
        Me.BtnDelZlAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelZlAll.Location = New System.Drawing.Point(148, 229)
        Me.BtnDelZlAll.Name = "BtnDelZlAll"
        Me.BtnDelZlAll.Size = New System.Drawing.Size(54, 25)
        Me.BtnDelZlAll.TabIndex = 6
        Me.BtnDelZlAll.Text = "清空"
        Me.BtnDelZlAll.UseVisualStyleBackColor = True
        '
        'BtnDelLine
        '
        Me.BtnDelLine.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelLine.Location = New System.Drawing.Point(77, 229)
        Me.BtnDelLine.Name = "BtnDelLine"
        Me.BtnDelLine.Size = New System.Drawing.Size(54, 25)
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
        Me.ListZL.Size = New System.Drawing.Size(214, 192)
        Me.ListZL.TabIndex = 1
        '
        'BtnGetZL
        '
        Me.BtnGetZL.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnGetZL.Location = New System.Drawing.Point(6, 229)
        Me.BtnGetZL.Name = "BtnGetZL"
        Me.BtnGetZL.Size = New System.Drawing.Size(54, 25)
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
        Me.Label2.Size = New System.Drawing.Size(125, 12)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "提取基础梁的边线图层"
        '
        'checkIsNoSize
        '
        Me.checkIsNoSize.AutoSize = True
        Me.checkIsNoSize.Checked = True
        Me.checkIsNoSize.CheckState = System.Windows.Forms.CheckState.Checked
        Me.checkIsNoSize.Location = New System.Drawing.Point(9, 18)
        Me.checkIsNoSize.Name = "checkIsNoSize"
        Me.checkIsNoSize.Size = New System.Drawing.Size(156, 16)
        Me.checkIsNoSize.TabIndex = 17
        Me.checkIsNoSize.Text = "无尺寸无名称的梁也转化"
        Me.checkIsNoSize.UseVisualStyleBackColor = True
        '
        'CheckComText
        '
        Me.CheckComText.AutoSize = True
        Me.CheckComText.Location = New System.Drawing.Point(8, 83)
        Me.CheckComText.Name = "CheckComText"
        Me.CheckComText.Size = New System.Drawing.Size(96, 16)
        Me.CheckComText.TabIndex = 18
        Me.CheckComText.Text = "字体进行组合"
        Me.CheckComText.UseVisualStyleBackColor = True
        '
        'CheckByQZ
        '
        Me.CheckByQZ.AutoSize = True
        Me.CheckByQZ.Checked = True
        Me.CheckByQZ.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckByQZ.Location = New System.Drawing.Point(210, 18)
        Me.CheckByQZ.Name = "CheckByQZ"
        Me.CheckByQZ.Size = New System.Drawing.Size(168, 16)
        Me.CheckByQZ.TabIndex = 19
        Me.CheckByQZ.Text = "梁的跨度根据独立基础与柱"
        Me.CheckByQZ.UseVisualStyleBackColor = True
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
        Me.SplitZong.Panel1.Controls.Add(Me.SplitContainer1)
        '
        'SplitZong.Panel2
        '
        Me.SplitZong.Panel2.Controls.Add(Me.GroupBox3)
        Me.SplitZong.Size = New System.Drawing.Size(428, 379)
        Me.SplitZong.SplitterDistance = 261
        Me.SplitZong.TabIndex = 20
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.TextNameBefore)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.CheckComText)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.checkIsNoSize)
        Me.GroupBox3.Controls.Add(Me.TextBox1)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.CheckByQZ)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox3.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(424, 110)
        Me.GroupBox3.TabIndex = 21
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "设置"
        '
        'TextNameBefore
        '
        Me.TextNameBefore.Location = New System.Drawing.Point(128, 67)
        Me.TextNameBefore.Name = "TextNameBefore"
        Me.TextNameBefore.Size = New System.Drawing.Size(101, 21)
        Me.TextNameBefore.TabIndex = 22
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(56, 70)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(65, 12)
        Me.Label9.TabIndex = 23
        Me.Label9.Text = "名称前缀："
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(236, 43)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(17, 12)
        Me.Label4.TabIndex = 21
        Me.Label4.Text = "mm"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(8, 43)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(113, 12)
        Me.Label8.TabIndex = 20
        Me.Label8.Text = "梁连通的最大间距："
        '
        'JCLForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(521, 379)
        Me.Controls.Add(Me.SplitZong)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "JCLForm"
        Me.ShowIcon = False
        Me.Text = "基础梁转换"
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitZong.Panel1.ResumeLayout(False)
        Me.SplitZong.Panel2.ResumeLayout(False)
        Me.SplitZong.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents BtnSelect As Button
    Friend WithEvents BtnClose As Button
    Friend WithEvents BtnSure As Button
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents Label1 As Label
    Friend WithEvents BtnDelZF As Button
    Friend WithEvents ListZF As ListBox
    Friend WithEvents BtnGetZF As Button
    Friend WithEvents BtnDelLine As Button
    Friend WithEvents ListZL As ListBox
    Friend WithEvents BtnGetZL As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents checkIsNoSize As CheckBox
    Friend WithEvents CheckComText As CheckBox
    Friend WithEvents CheckByQZ As CheckBox
    Friend WithEvents BtnDelZfAll As Button
    Friend WithEvents BtnDelZlAll As Button
    Friend WithEvents SplitZong As SplitContainer
    Friend WithEvents Label8 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents BtnCheXiao As Button
    Friend WithEvents BtnSheZhi As Button
    Friend WithEvents BtnPointChangle As Button
    Friend WithEvents TextNameBefore As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents BtnDel As Button
End Class
