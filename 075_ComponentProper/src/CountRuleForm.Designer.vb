<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CountRuleForm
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

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CountRuleForm))
        Me.ButtonExit = New System.Windows.Forms.Button
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.TextCountTerm = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.TextCountRule = New System.Windows.Forms.TextBox
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.ZDYformula = New System.Windows.Forms.Button
        Me.BtnCalcRuleTZ = New System.Windows.Forms.Button
        Me.TabPage1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonExit
        '
        Me.ButtonExit.Location = New System.Drawing.Point(276, 363)
        Me.ButtonExit.Name = "ButtonExit"
        Me.ButtonExit.Size = New System.Drawing.Size(64, 24)
        Me.ButtonExit.TabIndex = 1
        Me.ButtonExit.Text = "退出" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.ButtonExit.UseVisualStyleBackColor = True
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 21)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(333, 334)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "计算方法"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.TextCountTerm)
        Me.GroupBox2.Location = New System.Drawing.Point(15, 202)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(297, 126)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "计算条件"
        '
        'TextCountTerm
        '
        Me.TextCountTerm.BackColor = System.Drawing.SystemColors.HighlightText
        Me.TextCountTerm.Location = New System.Drawing.Point(6, 15)
        Me.TextCountTerm.Multiline = True
        Me.TextCountTerm.Name = "TextCountTerm"
        Me.TextCountTerm.Size = New System.Drawing.Size(285, 107)
        Me.TextCountTerm.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TextCountRule)
        Me.GroupBox1.Location = New System.Drawing.Point(15, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(297, 184)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "计算方法"
        '
        'TextCountRule
        '
        Me.TextCountRule.BackColor = System.Drawing.SystemColors.HighlightText
        Me.TextCountRule.Location = New System.Drawing.Point(6, 17)
        Me.TextCountRule.Multiline = True
        Me.TextCountRule.Name = "TextCountRule"
        Me.TextCountRule.Size = New System.Drawing.Size(285, 159)
        Me.TextCountRule.TabIndex = 0
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Location = New System.Drawing.Point(3, 2)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(341, 359)
        Me.TabControl1.TabIndex = 0
        '
        'ZDYformula
        '
        Me.ZDYformula.Location = New System.Drawing.Point(12, 365)
        Me.ZDYformula.Name = "ZDYformula"
        Me.ZDYformula.Size = New System.Drawing.Size(124, 20)
        Me.ZDYformula.TabIndex = 2
        Me.ZDYformula.Text = "计算项目自定义"
        Me.ZDYformula.UseVisualStyleBackColor = True
        '
        'BtnCalcRuleTZ
        '
        Me.BtnCalcRuleTZ.Location = New System.Drawing.Point(158, 361)
        Me.BtnCalcRuleTZ.Name = "BtnCalcRuleTZ"
        Me.BtnCalcRuleTZ.Size = New System.Drawing.Size(112, 24)
        Me.BtnCalcRuleTZ.TabIndex = 1
        Me.BtnCalcRuleTZ.Text = "计算规则调整"
        Me.BtnCalcRuleTZ.UseVisualStyleBackColor = True
        Me.BtnCalcRuleTZ.Visible = False
        '
        'CountRuleForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(348, 389)
        Me.Controls.Add(Me.ZDYformula)
        Me.Controls.Add(Me.BtnCalcRuleTZ)
        Me.Controls.Add(Me.ButtonExit)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CountRuleForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "计算规则"
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonExit As System.Windows.Forms.Button
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TextCountTerm As System.Windows.Forms.TextBox
    Friend WithEvents TextCountRule As System.Windows.Forms.TextBox
    Friend WithEvents ZDYformula As System.Windows.Forms.Button
    Friend WithEvents BtnCalcRuleTZ As System.Windows.Forms.Button
End Class
