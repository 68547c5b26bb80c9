<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormulaCopy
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

    '注意 : 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Choise = New System.Windows.Forms.Button()
        Me.Copy = New System.Windows.Forms.Button()
        Me.Quit = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.GroupAimCpt = New System.Windows.Forms.GroupBox()
        Me.CheckedAimCpt = New System.Windows.Forms.CheckedListBox()
        Me.ButtonIsNot = New System.Windows.Forms.Button()
        Me.ButtonIsAll = New System.Windows.Forms.Button()
        Me.GroupAimCpt.SuspendLayout()
        Me.SuspendLayout()
        '
        'Choise
        '
        Me.Choise.Location = New System.Drawing.Point(14, 24)
        Me.Choise.Name = "Choise"
        Me.Choise.Size = New System.Drawing.Size(96, 23)
        Me.Choise.TabIndex = 0
        Me.Choise.Text = "选择源数据库"
        Me.Choise.UseVisualStyleBackColor = True
        '
        'Copy
        '
        Me.Copy.Location = New System.Drawing.Point(25, 135)
        Me.Copy.Name = "Copy"
        Me.Copy.Size = New System.Drawing.Size(75, 23)
        Me.Copy.TabIndex = 1
        Me.Copy.Text = "复制"
        Me.Copy.UseVisualStyleBackColor = True
        '
        'Quit
        '
        Me.Quit.Location = New System.Drawing.Point(144, 135)
        Me.Quit.Name = "Quit"
        Me.Quit.Size = New System.Drawing.Size(75, 23)
        Me.Quit.TabIndex = 2
        Me.Quit.Text = "取消"
        Me.Quit.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 71)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "数据库路径"
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox1.Location = New System.Drawing.Point(14, 96)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(222, 21)
        Me.TextBox1.TabIndex = 4
        '
        'GroupAimCpt
        '
        Me.GroupAimCpt.Controls.Add(Me.CheckedAimCpt)
        Me.GroupAimCpt.Controls.Add(Me.ButtonIsNot)
        Me.GroupAimCpt.Controls.Add(Me.ButtonIsAll)
        Me.GroupAimCpt.Location = New System.Drawing.Point(251, 12)
        Me.GroupAimCpt.Name = "GroupAimCpt"
        Me.GroupAimCpt.Size = New System.Drawing.Size(156, 186)
        Me.GroupAimCpt.TabIndex = 5
        Me.GroupAimCpt.TabStop = False
        Me.GroupAimCpt.Text = "目标工程"
        '
        'CheckedAimCpt
        '
        Me.CheckedAimCpt.BackColor = System.Drawing.SystemColors.HighlightText
        Me.CheckedAimCpt.CheckOnClick = True
        Me.CheckedAimCpt.FormattingEnabled = True
        Me.CheckedAimCpt.HorizontalScrollbar = True
        Me.CheckedAimCpt.Location = New System.Drawing.Point(11, 18)
        Me.CheckedAimCpt.Name = "CheckedAimCpt"
        Me.CheckedAimCpt.Size = New System.Drawing.Size(134, 132)
        Me.CheckedAimCpt.TabIndex = 3
        '
        'ButtonIsNot
        '
        Me.ButtonIsNot.Location = New System.Drawing.Point(82, 153)
        Me.ButtonIsNot.Name = "ButtonIsNot"
        Me.ButtonIsNot.Size = New System.Drawing.Size(63, 27)
        Me.ButtonIsNot.TabIndex = 2
        Me.ButtonIsNot.Text = "全否"
        Me.ButtonIsNot.UseVisualStyleBackColor = True
        '
        'ButtonIsAll
        '
        Me.ButtonIsAll.Location = New System.Drawing.Point(11, 153)
        Me.ButtonIsAll.Name = "ButtonIsAll"
        Me.ButtonIsAll.Size = New System.Drawing.Size(63, 27)
        Me.ButtonIsAll.TabIndex = 1
        Me.ButtonIsAll.Text = "全选"
        Me.ButtonIsAll.UseVisualStyleBackColor = True
        '
        'FormulaCopy
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(435, 214)
        Me.Controls.Add(Me.GroupAimCpt)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Quit)
        Me.Controls.Add(Me.Copy)
        Me.Controls.Add(Me.Choise)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormulaCopy"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "公式库复制"
        Me.GroupAimCpt.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Choise As System.Windows.Forms.Button
    Friend WithEvents Copy As System.Windows.Forms.Button
    Friend WithEvents Quit As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents GroupAimCpt As System.Windows.Forms.GroupBox
    Friend WithEvents CheckedAimCpt As System.Windows.Forms.CheckedListBox
    Friend WithEvents ButtonIsNot As System.Windows.Forms.Button
    Friend WithEvents ButtonIsAll As System.Windows.Forms.Button
End Class
