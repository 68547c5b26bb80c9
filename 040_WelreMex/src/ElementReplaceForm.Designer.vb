<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ElementReplaceForm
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rdoDoor = New System.Windows.Forms.RadioButton()
        Me.rdoBeam = New System.Windows.Forms.RadioButton()
        Me.rdoWall = New System.Windows.Forms.RadioButton()
        Me.rdoPole = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rdoReplaceName = New System.Windows.Forms.RadioButton()
        Me.rdoAddPreName = New System.Windows.Forms.RadioButton()
        Me.btnCheckReport = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.lblTip3 = New System.Windows.Forms.Label()
        Me.lblTip2 = New System.Windows.Forms.Label()
        Me.lblTip1 = New System.Windows.Forms.Label()
        Me.lblTipTitle = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.btnExecutePart = New System.Windows.Forms.Button()
        Me.ListBoxMark = New System.Windows.Forms.ListBox()
        Me.btnExecuteAnly = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnPickRvt = New System.Windows.Forms.Button()
        Me.btnPickCad = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.rdoDoor)
        Me.GroupBox1.Controls.Add(Me.rdoBeam)
        Me.GroupBox1.Controls.Add(Me.rdoWall)
        Me.GroupBox1.Controls.Add(Me.rdoPole)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(270, 50)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "构件类型"
        '
        'rdoDoor
        '
        Me.rdoDoor.AutoSize = True
        Me.rdoDoor.Location = New System.Drawing.Point(193, 20)
        Me.rdoDoor.Name = "rdoDoor"
        Me.rdoDoor.Size = New System.Drawing.Size(47, 16)
        Me.rdoDoor.TabIndex = 3
        Me.rdoDoor.Text = "门窗"
        Me.rdoDoor.UseVisualStyleBackColor = True
        '
        'rdoBeam
        '
        Me.rdoBeam.AutoSize = True
        Me.rdoBeam.Checked = True
        Me.rdoBeam.Location = New System.Drawing.Point(129, 20)
        Me.rdoBeam.Name = "rdoBeam"
        Me.rdoBeam.Size = New System.Drawing.Size(35, 16)
        Me.rdoBeam.TabIndex = 2
        Me.rdoBeam.TabStop = True
        Me.rdoBeam.Text = "梁"
        Me.rdoBeam.UseVisualStyleBackColor = True
        '
        'rdoWall
        '
        Me.rdoWall.AccessibleDescription = "all"
        Me.rdoWall.AutoSize = True
        Me.rdoWall.Location = New System.Drawing.Point(72, 20)
        Me.rdoWall.Name = "rdoWall"
        Me.rdoWall.Size = New System.Drawing.Size(35, 16)
        Me.rdoWall.TabIndex = 1
        Me.rdoWall.Text = "墙"
        Me.rdoWall.UseVisualStyleBackColor = True
        '
        'rdoPole
        '
        Me.rdoPole.AutoSize = True
        Me.rdoPole.Location = New System.Drawing.Point(18, 20)
        Me.rdoPole.Name = "rdoPole"
        Me.rdoPole.Size = New System.Drawing.Size(35, 16)
        Me.rdoPole.TabIndex = 0
        Me.rdoPole.Text = "柱"
        Me.rdoPole.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.rdoReplaceName)
        Me.GroupBox2.Controls.Add(Me.rdoAddPreName)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 68)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(186, 48)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "改名方式"
        '
        'rdoReplaceName
        '
        Me.rdoReplaceName.AccessibleDescription = "all"
        Me.rdoReplaceName.AutoSize = True
        Me.rdoReplaceName.Location = New System.Drawing.Point(95, 20)
        Me.rdoReplaceName.Name = "rdoReplaceName"
        Me.rdoReplaceName.Size = New System.Drawing.Size(83, 16)
        Me.rdoReplaceName.TabIndex = 1
        Me.rdoReplaceName.Text = "替换原名称"
        Me.rdoReplaceName.UseVisualStyleBackColor = True
        '
        'rdoAddPreName
        '
        Me.rdoAddPreName.AutoSize = True
        Me.rdoAddPreName.Checked = True
        Me.rdoAddPreName.Location = New System.Drawing.Point(18, 20)
        Me.rdoAddPreName.Name = "rdoAddPreName"
        Me.rdoAddPreName.Size = New System.Drawing.Size(71, 16)
        Me.rdoAddPreName.TabIndex = 0
        Me.rdoAddPreName.TabStop = True
        Me.rdoAddPreName.Text = "添加前缀"
        Me.rdoAddPreName.UseVisualStyleBackColor = True
        '
        'btnCheckReport
        '
        Me.btnCheckReport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCheckReport.Location = New System.Drawing.Point(205, 85)
        Me.btnCheckReport.Name = "btnCheckReport"
        Me.btnCheckReport.Size = New System.Drawing.Size(65, 23)
        Me.btnCheckReport.TabIndex = 2
        Me.btnCheckReport.Text = "核查列表"
        Me.btnCheckReport.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.lblTip3)
        Me.GroupBox4.Controls.Add(Me.lblTip2)
        Me.GroupBox4.Controls.Add(Me.lblTip1)
        Me.GroupBox4.Controls.Add(Me.lblTipTitle)
        Me.GroupBox4.Controls.Add(Me.Label1)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 274)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(270, 125)
        Me.GroupBox4.TabIndex = 4
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "提示"
        '
        'lblTip3
        '
        Me.lblTip3.AutoSize = True
        Me.lblTip3.Location = New System.Drawing.Point(55, 103)
        Me.lblTip3.Name = "lblTip3"
        Me.lblTip3.Size = New System.Drawing.Size(173, 12)
        Me.lblTip3.TabIndex = 4
        Me.lblTip3.Text = "则新名称为：""KL1(1) 300x400"""
        '
        'lblTip2
        '
        Me.lblTip2.AutoSize = True
        Me.lblTip2.Location = New System.Drawing.Point(55, 81)
        Me.lblTip2.Name = "lblTip2"
        Me.lblTip2.Size = New System.Drawing.Size(173, 12)
        Me.lblTip2.TabIndex = 3
        Me.lblTip2.Text = "提取识别出的名称为：""KL1(1)"""
        '
        'lblTip1
        '
        Me.lblTip1.AutoSize = True
        Me.lblTip1.Location = New System.Drawing.Point(55, 59)
        Me.lblTip1.Name = "lblTip1"
        Me.lblTip1.Size = New System.Drawing.Size(119, 12)
        Me.lblTip1.TabIndex = 2
        Me.lblTip1.Text = "原名称为：""300x400"""
        '
        'lblTipTitle
        '
        Me.lblTipTitle.AutoSize = True
        Me.lblTipTitle.Location = New System.Drawing.Point(4, 38)
        Me.lblTipTitle.Name = "lblTipTitle"
        Me.lblTipTitle.Size = New System.Drawing.Size(89, 12)
        Me.lblTipTitle.TabIndex = 1
        Me.lblTipTitle.Text = "添加前缀示例："
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(263, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "标注支持类型：常规注释、标记、文字、CAD标注"
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.btnPickCad)
        Me.GroupBox3.Controls.Add(Me.btnExecutePart)
        Me.GroupBox3.Controls.Add(Me.ListBoxMark)
        Me.GroupBox3.Controls.Add(Me.btnExecuteAnly)
        Me.GroupBox3.Controls.Add(Me.btnDelete)
        Me.GroupBox3.Controls.Add(Me.btnPickRvt)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 122)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(270, 146)
        Me.GroupBox3.TabIndex = 5
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "提取标注"
        '
        'btnExecutePart
        '
        Me.btnExecutePart.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExecutePart.Location = New System.Drawing.Point(193, 94)
        Me.btnExecutePart.Name = "btnExecutePart"
        Me.btnExecutePart.Size = New System.Drawing.Size(65, 23)
        Me.btnExecutePart.TabIndex = 5
        Me.btnExecutePart.Text = "框选识别"
        Me.btnExecutePart.UseVisualStyleBackColor = True
        '
        'ListBoxMark
        '
        Me.ListBoxMark.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListBoxMark.FormattingEnabled = True
        Me.ListBoxMark.ItemHeight = 12
        Me.ListBoxMark.Location = New System.Drawing.Point(6, 17)
        Me.ListBoxMark.Name = "ListBoxMark"
        Me.ListBoxMark.Size = New System.Drawing.Size(180, 124)
        Me.ListBoxMark.TabIndex = 4
        '
        'btnExecuteAnly
        '
        Me.btnExecuteAnly.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExecuteAnly.Location = New System.Drawing.Point(193, 119)
        Me.btnExecuteAnly.Name = "btnExecuteAnly"
        Me.btnExecuteAnly.Size = New System.Drawing.Size(65, 23)
        Me.btnExecuteAnly.TabIndex = 3
        Me.btnExecuteAnly.Text = "一键识别"
        Me.btnExecuteAnly.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Location = New System.Drawing.Point(193, 68)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(65, 23)
        Me.btnDelete.TabIndex = 2
        Me.btnDelete.Text = "删除"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnPickRvt
        '
        Me.btnPickRvt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPickRvt.Location = New System.Drawing.Point(192, 16)
        Me.btnPickRvt.Name = "btnPickRvt"
        Me.btnPickRvt.Size = New System.Drawing.Size(66, 23)
        Me.btnPickRvt.TabIndex = 1
        Me.btnPickRvt.Text = "提取Rvt"
        Me.btnPickRvt.UseVisualStyleBackColor = True
        '
        'btnPickCad
        '
        Me.btnPickCad.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPickCad.Location = New System.Drawing.Point(193, 42)
        Me.btnPickCad.Name = "btnPickCad"
        Me.btnPickCad.Size = New System.Drawing.Size(65, 23)
        Me.btnPickCad.TabIndex = 6
        Me.btnPickCad.Text = "提取Cad"
        Me.btnPickCad.UseVisualStyleBackColor = True
        '
        'ElementReplaceForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(294, 411)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.btnCheckReport)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ElementReplaceForm"
        Me.ShowIcon = False
        Me.Text = "图形改名"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents rdoDoor As RadioButton
    Friend WithEvents rdoBeam As RadioButton
    Friend WithEvents rdoWall As RadioButton
    Friend WithEvents rdoPole As RadioButton
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents rdoReplaceName As RadioButton
    Friend WithEvents rdoAddPreName As RadioButton
    Friend WithEvents btnCheckReport As Button
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents ListBoxMark As ListBox
    Friend WithEvents btnExecuteAnly As Button
    Friend WithEvents btnDelete As Button
    Friend WithEvents btnPickRvt As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents lblTipTitle As Label
    Friend WithEvents lblTip3 As Label
    Friend WithEvents lblTip2 As Label
    Friend WithEvents lblTip1 As Label
    Friend WithEvents btnExecutePart As Button
    Friend WithEvents btnPickCad As Button
End Class
