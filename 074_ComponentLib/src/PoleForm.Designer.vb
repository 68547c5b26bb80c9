<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PoleForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PoleForm))
        Me.SplitTiqu = New System.Windows.Forms.SplitContainer()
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
        Me.BtnSelect = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextNameBefore = New System.Windows.Forms.TextBox()
        Me.BtnChange = New System.Windows.Forms.Button()
        Me.BtnClose = New System.Windows.Forms.Button()
        Me.BtnIsNeedChangle = New System.Windows.Forms.CheckBox()
        Me.CheckComText = New System.Windows.Forms.CheckBox()
        Me.GrpSelect = New System.Windows.Forms.GroupBox()
        Me.BtnSheZhi = New System.Windows.Forms.Button()
        Me.BtnCheXiao = New System.Windows.Forms.Button()
        Me.BtnDel = New System.Windows.Forms.Button()
        Me.BtnPointChangle = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmbNoNameZH = New System.Windows.Forms.ComboBox()
        Me.txtQGZZ = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtGZZ = New System.Windows.Forms.TextBox()
        Me.txtQZ = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtKJZ = New System.Windows.Forms.TextBox()
        Me.SplitZong = New System.Windows.Forms.SplitContainer()
        CType(Me.SplitTiqu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitTiqu.Panel1.SuspendLayout()
        Me.SplitTiqu.Panel2.SuspendLayout()
        Me.SplitTiqu.SuspendLayout()
        Me.GrpSelect.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.SplitZong, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitZong.Panel1.SuspendLayout()
        Me.SplitZong.Panel2.SuspendLayout()
        Me.SplitZong.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitTiqu
        '
        Me.SplitTiqu.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitTiqu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitTiqu.Location = New System.Drawing.Point(0, 0)
        Me.SplitTiqu.Name = "SplitTiqu"
        '
        'SplitTiqu.Panel1
        '
        Me.SplitTiqu.Panel1.Controls.Add(Me.BtnDelZfAll)
        Me.SplitTiqu.Panel1.Controls.Add(Me.Label1)
        Me.SplitTiqu.Panel1.Controls.Add(Me.BtnDelZF)
        Me.SplitTiqu.Panel1.Controls.Add(Me.ListZF)
        Me.SplitTiqu.Panel1.Controls.Add(Me.BtnGetZF)
        '
        'SplitTiqu.Panel2
        '
        Me.SplitTiqu.Panel2.Controls.Add(Me.BtnDelZlAll)
        Me.SplitTiqu.Panel2.Controls.Add(Me.BtnDelLine)
        Me.SplitTiqu.Panel2.Controls.Add(Me.ListZL)
        Me.SplitTiqu.Panel2.Controls.Add(Me.BtnGetZL)
        Me.SplitTiqu.Panel2.Controls.Add(Me.Label2)
        Me.SplitTiqu.Size = New System.Drawing.Size(437, 227)
        Me.SplitTiqu.SplitterDistance = 218
        Me.SplitTiqu.TabIndex = 1
        '
        'BtnDelZfAll
        '
        Me.BtnDelZfAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelZfAll.Location = New System.Drawing.Point(157, 194)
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
        Me.Label1.Text = "提取柱的标注图层"
        '
        'BtnDelZF
        '
        Me.BtnDelZF.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelZF.Location = New System.Drawing.Point(84, 194)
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
        Me.ListZF.Location = New System.Drawing.Point(3, 25)
        Me.ListZF.Name = "ListZF"
        Me.ListZF.Size = New System.Drawing.Size(208, 144)
        Me.ListZF.TabIndex = 1
        '
        'BtnGetZF
        '
        Me.BtnGetZF.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnGetZF.Location = New System.Drawing.Point(6, 194)
        Me.BtnGetZF.Name = "BtnGetZF"
        Me.BtnGetZF.Size = New System.Drawing.Size(50, 25)
        Me.BtnGetZF.TabIndex = 2
        Me.BtnGetZF.Text = "提取"
        Me.BtnGetZF.UseVisualStyleBackColor = True
        '
        'BtnDelZlAll
        '
        Me.BtnDelZlAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelZlAll.Location = New System.Drawing.Point(157, 194)
        Me.BtnDelZlAll.Name = "BtnDelZlAll"
        Me.BtnDelZlAll.Size = New System.Drawing.Size(50, 25)
        Me.BtnDelZlAll.TabIndex = 6
        Me.BtnDelZlAll.Text = "清空"
        Me.BtnDelZlAll.UseVisualStyleBackColor = True
        '
        'BtnDelLine
        '
        Me.BtnDelLine.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelLine.Location = New System.Drawing.Point(76, 194)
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
        Me.ListZL.Location = New System.Drawing.Point(3, 25)
        Me.ListZL.Name = "ListZL"
        Me.ListZL.Size = New System.Drawing.Size(204, 144)
        Me.ListZL.TabIndex = 1
        '
        'BtnGetZL
        '
        Me.BtnGetZL.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnGetZL.Location = New System.Drawing.Point(5, 194)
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
        Me.Label2.Text = "提取柱的边线图层"
        '
        'BtnSelect
        '
        Me.BtnSelect.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSelect.Location = New System.Drawing.Point(7, 83)
        Me.BtnSelect.Name = "BtnSelect"
        Me.BtnSelect.Size = New System.Drawing.Size(81, 23)
        Me.BtnSelect.TabIndex = 3
        Me.BtnSelect.Text = "窗选转化"
        Me.BtnSelect.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(8, 81)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(65, 12)
        Me.Label9.TabIndex = 15
        Me.Label9.Text = "名称前缀："
        '
        'TextNameBefore
        '
        Me.TextNameBefore.Location = New System.Drawing.Point(79, 77)
        Me.TextNameBefore.Name = "TextNameBefore"
        Me.TextNameBefore.Size = New System.Drawing.Size(140, 21)
        Me.TextNameBefore.TabIndex = 14
        '
        'BtnChange
        '
        Me.BtnChange.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnChange.Location = New System.Drawing.Point(8, 21)
        Me.BtnChange.Name = "BtnChange"
        Me.BtnChange.Size = New System.Drawing.Size(80, 25)
        Me.BtnChange.TabIndex = 4
        Me.BtnChange.Text = "自动转化"
        Me.BtnChange.UseVisualStyleBackColor = True
        '
        'BtnClose
        '
        Me.BtnClose.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnClose.Location = New System.Drawing.Point(8, 173)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(80, 25)
        Me.BtnClose.TabIndex = 5
        Me.BtnClose.Text = "关闭窗口"
        Me.BtnClose.UseVisualStyleBackColor = True
        '
        'BtnIsNeedChangle
        '
        Me.BtnIsNeedChangle.AutoSize = True
        Me.BtnIsNeedChangle.Checked = True
        Me.BtnIsNeedChangle.CheckState = System.Windows.Forms.CheckState.Checked
        Me.BtnIsNeedChangle.Location = New System.Drawing.Point(227, 79)
        Me.BtnIsNeedChangle.Name = "BtnIsNeedChangle"
        Me.BtnIsNeedChangle.Size = New System.Drawing.Size(114, 16)
        Me.BtnIsNeedChangle.TabIndex = 12
        Me.BtnIsNeedChangle.Text = "没名称标注转成:"
        Me.BtnIsNeedChangle.UseVisualStyleBackColor = True
        '
        'CheckComText
        '
        Me.CheckComText.AutoSize = True
        Me.CheckComText.Location = New System.Drawing.Point(310, 124)
        Me.CheckComText.Name = "CheckComText"
        Me.CheckComText.Size = New System.Drawing.Size(96, 16)
        Me.CheckComText.TabIndex = 13
        Me.CheckComText.Text = "字体进行组合"
        Me.CheckComText.UseVisualStyleBackColor = True
        '
        'GrpSelect
        '
        Me.GrpSelect.Controls.Add(Me.BtnSheZhi)
        Me.GrpSelect.Controls.Add(Me.BtnSelect)
        Me.GrpSelect.Controls.Add(Me.BtnCheXiao)
        Me.GrpSelect.Controls.Add(Me.BtnDel)
        Me.GrpSelect.Controls.Add(Me.BtnClose)
        Me.GrpSelect.Controls.Add(Me.BtnPointChangle)
        Me.GrpSelect.Controls.Add(Me.BtnChange)
        Me.GrpSelect.Dock = System.Windows.Forms.DockStyle.Right
        Me.GrpSelect.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GrpSelect.Location = New System.Drawing.Point(437, 0)
        Me.GrpSelect.Name = "GrpSelect"
        Me.GrpSelect.Size = New System.Drawing.Size(94, 385)
        Me.GrpSelect.TabIndex = 14
        Me.GrpSelect.TabStop = False
        Me.GrpSelect.Text = "转化选择"
        '
        'BtnSheZhi
        '
        Me.BtnSheZhi.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSheZhi.Location = New System.Drawing.Point(8, 143)
        Me.BtnSheZhi.Name = "BtnSheZhi"
        Me.BtnSheZhi.Size = New System.Drawing.Size(80, 25)
        Me.BtnSheZhi.TabIndex = 10
        Me.BtnSheZhi.Text = "设置"
        Me.BtnSheZhi.UseVisualStyleBackColor = True
        '
        'BtnCheXiao
        '
        Me.BtnCheXiao.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCheXiao.Location = New System.Drawing.Point(7, 112)
        Me.BtnCheXiao.Name = "BtnCheXiao"
        Me.BtnCheXiao.Size = New System.Drawing.Size(81, 25)
        Me.BtnCheXiao.TabIndex = 9
        Me.BtnCheXiao.Text = "撤销"
        Me.BtnCheXiao.UseVisualStyleBackColor = True
        '
        'BtnDel
        '
        Me.BtnDel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnDel.Location = New System.Drawing.Point(8, 204)
        Me.BtnDel.Name = "BtnDel"
        Me.BtnDel.Size = New System.Drawing.Size(80, 25)
        Me.BtnDel.TabIndex = 5
        Me.BtnDel.Text = "删除"
        Me.BtnDel.UseVisualStyleBackColor = True
        '
        'BtnPointChangle
        '
        Me.BtnPointChangle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnPointChangle.Location = New System.Drawing.Point(8, 52)
        Me.BtnPointChangle.Name = "BtnPointChangle"
        Me.BtnPointChangle.Size = New System.Drawing.Size(80, 25)
        Me.BtnPointChangle.TabIndex = 5
        Me.BtnPointChangle.Text = "点选转化"
        Me.BtnPointChangle.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmbNoNameZH)
        Me.GroupBox1.Controls.Add(Me.txtQGZZ)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtGZZ)
        Me.GroupBox1.Controls.Add(Me.txtQZ)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.txtKJZ)
        Me.GroupBox1.Controls.Add(Me.CheckComText)
        Me.GroupBox1.Controls.Add(Me.BtnIsNeedChangle)
        Me.GroupBox1.Controls.Add(Me.TextNameBefore)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(433, 150)
        Me.GroupBox1.TabIndex = 16
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "设置"
        '
        'cmbNoNameZH
        '
        Me.cmbNoNameZH.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNoNameZH.FormattingEnabled = True
        Me.cmbNoNameZH.Items.AddRange(New Object() {"框架柱", "构造柱", "墙柱", "墙构造柱"})
        Me.cmbNoNameZH.Location = New System.Drawing.Point(342, 77)
        Me.cmbNoNameZH.Name = "cmbNoNameZH"
        Me.cmbNoNameZH.Size = New System.Drawing.Size(88, 20)
        Me.cmbNoNameZH.TabIndex = 28
        '
        'txtQGZZ
        '
        Me.txtQGZZ.Location = New System.Drawing.Point(298, 44)
        Me.txtQGZZ.Name = "txtQGZZ"
        Me.txtQGZZ.Size = New System.Drawing.Size(129, 21)
        Me.txtQGZZ.TabIndex = 27
        Me.txtQGZZ.Text = "QGZ"
        Me.txtQGZZ.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(236, 47)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 12)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = "墙构造柱："
        Me.Label3.Visible = False
        '
        'txtGZZ
        '
        Me.txtGZZ.Location = New System.Drawing.Point(298, 17)
        Me.txtGZZ.Name = "txtGZZ"
        Me.txtGZZ.Size = New System.Drawing.Size(129, 21)
        Me.txtGZZ.TabIndex = 26
        Me.txtGZZ.Text = "GZ"
        '
        'txtQZ
        '
        Me.txtQZ.Location = New System.Drawing.Point(71, 47)
        Me.txtQZ.Name = "txtQZ"
        Me.txtQZ.Size = New System.Drawing.Size(163, 21)
        Me.txtQZ.TabIndex = 23
        Me.txtQZ.Text = "AZ,YAZ,YBZ,YDZ,YYZ,YJZ,GBZ,GDZ,GAZ,GJZ,GYZ,JZ,DZ,QZ"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 17)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 12)
        Me.Label4.TabIndex = 20
        Me.Label4.Text = "框架柱："
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(17, 47)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(41, 12)
        Me.Label6.TabIndex = 21
        Me.Label6.Text = "墙柱："
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(251, 20)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(53, 12)
        Me.Label10.TabIndex = 24
        Me.Label10.Text = "构造柱："
        '
        'txtKJZ
        '
        Me.txtKJZ.Location = New System.Drawing.Point(72, 14)
        Me.txtKJZ.Name = "txtKJZ"
        Me.txtKJZ.Size = New System.Drawing.Size(163, 21)
        Me.txtKJZ.TabIndex = 22
        Me.txtKJZ.Text = "KZ,LZ"
        '
        'SplitZong
        '
        Me.SplitZong.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitZong.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitZong.Location = New System.Drawing.Point(0, 0)
        Me.SplitZong.Name = "SplitZong"
        Me.SplitZong.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitZong.Panel1
        '
        Me.SplitZong.Panel1.Controls.Add(Me.SplitTiqu)
        '
        'SplitZong.Panel2
        '
        Me.SplitZong.Panel2.Controls.Add(Me.GroupBox1)
        Me.SplitZong.Size = New System.Drawing.Size(437, 385)
        Me.SplitZong.SplitterDistance = 227
        Me.SplitZong.TabIndex = 7
        '
        'PoleForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(531, 385)
        Me.Controls.Add(Me.SplitZong)
        Me.Controls.Add(Me.GrpSelect)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "PoleForm"
        Me.ShowIcon = False
        Me.Text = "柱转化"
        Me.TopMost = True
        Me.SplitTiqu.Panel1.ResumeLayout(False)
        Me.SplitTiqu.Panel1.PerformLayout()
        Me.SplitTiqu.Panel2.ResumeLayout(False)
        Me.SplitTiqu.Panel2.PerformLayout()
        CType(Me.SplitTiqu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitTiqu.ResumeLayout(False)
        Me.GrpSelect.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.SplitZong.Panel1.ResumeLayout(False)
        Me.SplitZong.Panel2.ResumeLayout(False)
        CType(Me.SplitZong, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitZong.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitTiqu As System.Windows.Forms.SplitContainer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BtnDelZF As System.Windows.Forms.Button
    Friend WithEvents ListZF As System.Windows.Forms.ListBox
    Friend WithEvents BtnGetZF As System.Windows.Forms.Button
    Friend WithEvents BtnDelLine As System.Windows.Forms.Button
    Friend WithEvents ListZL As System.Windows.Forms.ListBox
    Friend WithEvents BtnGetZL As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents BtnSelect As System.Windows.Forms.Button
    Friend WithEvents BtnChange As System.Windows.Forms.Button
    Friend WithEvents BtnClose As System.Windows.Forms.Button
    Friend WithEvents BtnIsNeedChangle As System.Windows.Forms.CheckBox
    Friend WithEvents CheckComText As System.Windows.Forms.CheckBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextNameBefore As System.Windows.Forms.TextBox
    Friend WithEvents BtnDelZfAll As System.Windows.Forms.Button
    Friend WithEvents BtnDelZlAll As System.Windows.Forms.Button

    Friend WithEvents GrpSelect As GroupBox
    Friend WithEvents BtnPointChangle As Button
    Friend WithEvents BtnCheXiao As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents BtnSheZhi As Button
    Friend WithEvents SplitZong As SplitContainer
    Friend WithEvents txtQGZZ As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents txtGZZ As TextBox
    Friend WithEvents txtQZ As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents txtKJZ As TextBox
    Friend WithEvents cmbNoNameZH As ComboBox
    Friend WithEvents BtnDel As Button
End Class
