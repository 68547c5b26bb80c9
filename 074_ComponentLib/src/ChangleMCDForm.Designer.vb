<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChangleMCDForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ChangleMCDForm))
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
        Me.GroupSet = New System.Windows.Forms.GroupBox()
        Me.TextPC = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.BtnIsNeedChangle = New System.Windows.Forms.CheckBox()
        Me.TextD = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextC = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextM = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.BtnSelect = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.BtnChange = New System.Windows.Forms.Button()
        Me.BtnClose = New System.Windows.Forms.Button()
        Me.GroupSelect = New System.Windows.Forms.GroupBox()
        Me.BtnDel = New System.Windows.Forms.Button()
        Me.BtnPointChangle = New System.Windows.Forms.Button()
        Me.BtnSheZhi = New System.Windows.Forms.Button()
        Me.BtnCheXiao = New System.Windows.Forms.Button()
        Me.SplitZong = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupSet.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupSelect.SuspendLayout()
        Me.SplitZong.Panel1.SuspendLayout()
        Me.SplitZong.Panel2.SuspendLayout()
        Me.SplitZong.SuspendLayout()
        Me.SuspendLayout()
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
        Me.SplitContainer1.Size = New System.Drawing.Size(459, 272)
        Me.SplitContainer1.SplitterDistance = 213
        Me.SplitContainer1.TabIndex = 2
        '
        'BtnDelZfAll
        '
        Me.BtnDelZfAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelZfAll.Location = New System.Drawing.Point(125, 239)
        Me.BtnDelZfAll.Name = "BtnDelZfAll"
        Me.BtnDelZfAll.Size = New System.Drawing.Size(65, 26)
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
        Me.Label1.Text = "提取门窗洞的标注图层"
        '
        'BtnDelZF
        '
        Me.BtnDelZF.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelZF.Location = New System.Drawing.Point(69, 240)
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
        Me.ListZF.Size = New System.Drawing.Size(203, 192)
        Me.ListZF.TabIndex = 1
        '
        'BtnGetZF
        '
        Me.BtnGetZF.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnGetZF.Location = New System.Drawing.Point(3, 240)
        Me.BtnGetZF.Name = "BtnGetZF"
        Me.BtnGetZF.Size = New System.Drawing.Size(50, 25)
        Me.BtnGetZF.TabIndex = 2
        Me.BtnGetZF.Text = "提取"
        Me.BtnGetZF.UseVisualStyleBackColor = True
        '
        'BtnDelZlAll
        '
        Me.BtnDelZlAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelZlAll.Location = New System.Drawing.Point(137, 238)
        Me.BtnDelZlAll.Name = "BtnDelZlAll"
        Me.BtnDelZlAll.Size = New System.Drawing.Size(65, 26)
        Me.BtnDelZlAll.TabIndex = 6
        Me.BtnDelZlAll.Text = "清空"
        Me.BtnDelZlAll.UseVisualStyleBackColor = True
        '
        'BtnDelLine
        '
        Me.BtnDelLine.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelLine.Location = New System.Drawing.Point(70, 239)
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
        Me.ListZL.Location = New System.Drawing.Point(8, 25)
        Me.ListZL.Name = "ListZL"
        Me.ListZL.Size = New System.Drawing.Size(225, 192)
        Me.ListZL.TabIndex = 1
        '
        'BtnGetZL
        '
        Me.BtnGetZL.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnGetZL.Location = New System.Drawing.Point(8, 240)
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
        Me.Label2.Size = New System.Drawing.Size(125, 12)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "提取门窗洞的边线图层"
        '
        'GroupSet
        '
        Me.GroupSet.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupSet.Controls.Add(Me.TextPC)
        Me.GroupSet.Controls.Add(Me.Label9)
        Me.GroupSet.Controls.Add(Me.BtnIsNeedChangle)
        Me.GroupSet.Controls.Add(Me.TextD)
        Me.GroupSet.Controls.Add(Me.Label5)
        Me.GroupSet.Controls.Add(Me.TextC)
        Me.GroupSet.Controls.Add(Me.Label6)
        Me.GroupSet.Controls.Add(Me.TextM)
        Me.GroupSet.Controls.Add(Me.Label4)
        Me.GroupSet.Location = New System.Drawing.Point(3, 3)
        Me.GroupSet.Name = "GroupSet"
        Me.GroupSet.Size = New System.Drawing.Size(447, 105)
        Me.GroupSet.TabIndex = 3
        Me.GroupSet.TabStop = False
        Me.GroupSet.Text = "门窗洞设置"
        '
        'TextPC
        '
        Me.TextPC.Location = New System.Drawing.Point(269, 42)
        Me.TextPC.Name = "TextPC"
        Me.TextPC.Size = New System.Drawing.Size(85, 21)
        Me.TextPC.TabIndex = 27
        Me.TextPC.Text = "PC"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(186, 45)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(77, 12)
        Me.Label9.TabIndex = 26
        Me.Label9.Text = "飘窗识别符："
        '
        'BtnIsNeedChangle
        '
        Me.BtnIsNeedChangle.AutoSize = True
        Me.BtnIsNeedChangle.Location = New System.Drawing.Point(19, 75)
        Me.BtnIsNeedChangle.Name = "BtnIsNeedChangle"
        Me.BtnIsNeedChangle.Size = New System.Drawing.Size(168, 16)
        Me.BtnIsNeedChangle.TabIndex = 25
        Me.BtnIsNeedChangle.Text = "未定义属性的门窗洞也转化"
        Me.BtnIsNeedChangle.UseVisualStyleBackColor = True
        '
        'TextD
        '
        Me.TextD.Location = New System.Drawing.Point(269, 15)
        Me.TextD.Name = "TextD"
        Me.TextD.Size = New System.Drawing.Size(85, 21)
        Me.TextD.TabIndex = 21
        Me.TextD.Text = "D"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(200, 18)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 12)
        Me.Label5.TabIndex = 20
        Me.Label5.Text = "洞识别符："
        '
        'TextC
        '
        Me.TextC.Location = New System.Drawing.Point(83, 42)
        Me.TextC.Name = "TextC"
        Me.TextC.Size = New System.Drawing.Size(85, 21)
        Me.TextC.TabIndex = 19
        Me.TextC.Text = "C"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(17, 45)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 12)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "窗识别符："
        '
        'TextM
        '
        Me.TextM.Location = New System.Drawing.Point(83, 14)
        Me.TextM.Name = "TextM"
        Me.TextM.Size = New System.Drawing.Size(85, 21)
        Me.TextM.TabIndex = 15
        Me.TextM.Text = "M"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(17, 17)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 12)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "门识别符："
        '
        'BtnSelect
        '
        Me.BtnSelect.Location = New System.Drawing.Point(8, 52)
        Me.BtnSelect.Name = "BtnSelect"
        Me.BtnSelect.Size = New System.Drawing.Size(75, 25)
        Me.BtnSelect.TabIndex = 24
        Me.BtnSelect.Text = "窗选转化"
        Me.BtnSelect.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 114)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(449, 91)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "说明"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(5, 31)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(275, 12)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "2：确认已有门窗洞的属性列表，否则请先转化表。"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(5, 17)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(325, 14)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "1：确认需转化的门窗洞的位置已有墙体，否则无效。"
        '
        'BtnChange
        '
        Me.BtnChange.Location = New System.Drawing.Point(8, 21)
        Me.BtnChange.Name = "BtnChange"
        Me.BtnChange.Size = New System.Drawing.Size(75, 25)
        Me.BtnChange.TabIndex = 5
        Me.BtnChange.Text = "自动转化"
        Me.BtnChange.UseVisualStyleBackColor = True
        '
        'BtnClose
        '
        Me.BtnClose.Location = New System.Drawing.Point(8, 144)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(75, 25)
        Me.BtnClose.TabIndex = 8
        Me.BtnClose.Text = "关闭窗口"
        Me.BtnClose.UseVisualStyleBackColor = True
        '
        'GroupSelect
        '
        Me.GroupSelect.Controls.Add(Me.BtnDel)
        Me.GroupSelect.Controls.Add(Me.BtnPointChangle)
        Me.GroupSelect.Controls.Add(Me.BtnSheZhi)
        Me.GroupSelect.Controls.Add(Me.BtnCheXiao)
        Me.GroupSelect.Controls.Add(Me.BtnSelect)
        Me.GroupSelect.Controls.Add(Me.BtnClose)
        Me.GroupSelect.Controls.Add(Me.BtnChange)
        Me.GroupSelect.Dock = System.Windows.Forms.DockStyle.Right
        Me.GroupSelect.Location = New System.Drawing.Point(459, 0)
        Me.GroupSelect.Name = "GroupSelect"
        Me.GroupSelect.Size = New System.Drawing.Size(93, 488)
        Me.GroupSelect.TabIndex = 9
        Me.GroupSelect.TabStop = False
        Me.GroupSelect.Text = "转化选择"
        '
        'BtnDel
        '
        Me.BtnDel.Location = New System.Drawing.Point(6, 175)
        Me.BtnDel.Name = "BtnDel"
        Me.BtnDel.Size = New System.Drawing.Size(75, 25)
        Me.BtnDel.TabIndex = 27
        Me.BtnDel.Text = "删除"
        Me.BtnDel.UseVisualStyleBackColor = True
        '
        'BtnPointChangle
        '
        Me.BtnPointChangle.Location = New System.Drawing.Point(8, 206)
        Me.BtnPointChangle.Name = "BtnPointChangle"
        Me.BtnPointChangle.Size = New System.Drawing.Size(75, 25)
        Me.BtnPointChangle.TabIndex = 27
        Me.BtnPointChangle.Text = "点选转化"
        Me.BtnPointChangle.UseVisualStyleBackColor = True
        Me.BtnPointChangle.Visible = False
        '
        'BtnSheZhi
        '
        Me.BtnSheZhi.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSheZhi.Location = New System.Drawing.Point(8, 82)
        Me.BtnSheZhi.Name = "BtnSheZhi"
        Me.BtnSheZhi.Size = New System.Drawing.Size(75, 25)
        Me.BtnSheZhi.TabIndex = 26
        Me.BtnSheZhi.Text = "设置"
        Me.BtnSheZhi.UseVisualStyleBackColor = True
        '
        'BtnCheXiao
        '
        Me.BtnCheXiao.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCheXiao.Location = New System.Drawing.Point(8, 113)
        Me.BtnCheXiao.Name = "BtnCheXiao"
        Me.BtnCheXiao.Size = New System.Drawing.Size(75, 25)
        Me.BtnCheXiao.TabIndex = 25
        Me.BtnCheXiao.Text = "撤销"
        Me.BtnCheXiao.UseVisualStyleBackColor = True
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
        Me.SplitZong.Panel2.Controls.Add(Me.GroupSet)
        Me.SplitZong.Panel2.Controls.Add(Me.GroupBox1)
        Me.SplitZong.Size = New System.Drawing.Size(459, 488)
        Me.SplitZong.SplitterDistance = 272
        Me.SplitZong.TabIndex = 10
        '
        'ChangleMCDForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(552, 488)
        Me.Controls.Add(Me.SplitZong)
        Me.Controls.Add(Me.GroupSelect)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(2, 2)
        Me.MaximizeBox = False
        Me.Name = "ChangleMCDForm"
        Me.ShowIcon = False
        Me.Text = "转化门窗洞"
        Me.TopMost = True
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupSet.ResumeLayout(False)
        Me.GroupSet.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupSelect.ResumeLayout(False)
        Me.SplitZong.Panel1.ResumeLayout(False)
        Me.SplitZong.Panel2.ResumeLayout(False)
        Me.SplitZong.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BtnDelZF As System.Windows.Forms.Button
    Friend WithEvents ListZF As System.Windows.Forms.ListBox
    Friend WithEvents BtnGetZF As System.Windows.Forms.Button
    Friend WithEvents BtnDelLine As System.Windows.Forms.Button
    Friend WithEvents ListZL As System.Windows.Forms.ListBox
    Friend WithEvents BtnGetZL As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupSet As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextM As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TextC As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextD As System.Windows.Forms.TextBox
    Friend WithEvents BtnSelect As System.Windows.Forms.Button
    Friend WithEvents BtnIsNeedChangle As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents BtnChange As System.Windows.Forms.Button
    Friend WithEvents BtnClose As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextPC As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents BtnDelZfAll As System.Windows.Forms.Button
    Friend WithEvents BtnDelZlAll As System.Windows.Forms.Button
    Friend WithEvents GroupSelect As System.Windows.Forms.GroupBox
    Friend WithEvents SplitZong As System.Windows.Forms.SplitContainer
    Friend WithEvents BtnSheZhi As System.Windows.Forms.Button
    Friend WithEvents BtnCheXiao As System.Windows.Forms.Button
    Friend WithEvents BtnPointChangle As System.Windows.Forms.Button
    Friend WithEvents BtnDel As System.Windows.Forms.Button
End Class
