<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BAMForm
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
        Me.ImportButton = New System.Windows.Forms.Button()
        Me.MdbPathTextBox = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.SqlitePathTextBox = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ImportButton
        '
        Me.ImportButton.Location = New System.Drawing.Point(104, 107)
        Me.ImportButton.Name = "ImportButton"
        Me.ImportButton.Size = New System.Drawing.Size(75, 23)
        Me.ImportButton.TabIndex = 0
        Me.ImportButton.Text = "导出EXCEL"
        Me.ImportButton.UseVisualStyleBackColor = True
        '
        'MdbPathTextBox
        '
        Me.MdbPathTextBox.Location = New System.Drawing.Point(129, 26)
        Me.MdbPathTextBox.Name = "MdbPathTextBox"
        Me.MdbPathTextBox.Size = New System.Drawing.Size(236, 21)
        Me.MdbPathTextBox.TabIndex = 15
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(22, 29)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(89, 12)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "MD数据库路径"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(371, 24)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 16
        Me.Button2.Text = "选择文件"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'SqlitePathTextBox
        '
        Me.SqlitePathTextBox.Location = New System.Drawing.Point(129, 62)
        Me.SqlitePathTextBox.Name = "SqlitePathTextBox"
        Me.SqlitePathTextBox.Size = New System.Drawing.Size(236, 21)
        Me.SqlitePathTextBox.TabIndex = 18
        Me.SqlitePathTextBox.Text = "BudgetAdjust.db"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(22, 65)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 12)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "SDB数据库路径"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(271, 107)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(75, 23)
        Me.Button3.TabIndex = 0
        Me.Button3.Text = "输出EXCEL"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'BAMForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(452, 165)
        Me.Controls.Add(Me.SqlitePathTextBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MdbPathTextBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.ImportButton)
        Me.Name = "BAMForm"
        Me.Text = "BAMForm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ImportButton As System.Windows.Forms.Button
    Friend WithEvents MdbPathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents SqlitePathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
End Class
