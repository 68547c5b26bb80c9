<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TTJParamDlg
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
        Me.ComboParam = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BtnRight = New System.Windows.Forms.Button()
        Me.BtnMid = New System.Windows.Forms.Button()
        Me.Btnleft = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ComboParam
        '
        Me.ComboParam.FormattingEnabled = True
        Me.ComboParam.Items.AddRange(New Object() {"居中", "靠左", "靠右"})
        Me.ComboParam.Location = New System.Drawing.Point(70, 39)
        Me.ComboParam.Name = "ComboParam"
        Me.ComboParam.Size = New System.Drawing.Size(186, 20)
        Me.ComboParam.TabIndex = 3
        Me.ComboParam.Text = "居中"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 42)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "左边宽度"
        '
        'BtnRight
        '
        Me.BtnRight.Location = New System.Drawing.Point(181, 10)
        Me.BtnRight.Name = "BtnRight"
        Me.BtnRight.Size = New System.Drawing.Size(75, 23)
        Me.BtnRight.TabIndex = 6
        Me.BtnRight.Text = "靠右"
        Me.BtnRight.UseVisualStyleBackColor = True
        '
        'BtnMid
        '
        Me.BtnMid.Location = New System.Drawing.Point(95, 10)
        Me.BtnMid.Name = "BtnMid"
        Me.BtnMid.Size = New System.Drawing.Size(75, 23)
        Me.BtnMid.TabIndex = 5
        Me.BtnMid.Text = "居中"
        Me.BtnMid.UseVisualStyleBackColor = True
        '
        'Btnleft
        '
        Me.Btnleft.Location = New System.Drawing.Point(13, 10)
        Me.Btnleft.Name = "Btnleft"
        Me.Btnleft.Size = New System.Drawing.Size(75, 23)
        Me.Btnleft.TabIndex = 4
        Me.Btnleft.Text = "靠左"
        Me.Btnleft.UseVisualStyleBackColor = True
        '
        'TTJParamDlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(266, 66)
        Me.Controls.Add(Me.BtnRight)
        Me.Controls.Add(Me.BtnMid)
        Me.Controls.Add(Me.Btnleft)
        Me.Controls.Add(Me.ComboParam)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TTJParamDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "参数设置"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ComboParam As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BtnRight As System.Windows.Forms.Button
    Friend WithEvents BtnMid As System.Windows.Forms.Button
    Friend WithEvents Btnleft As System.Windows.Forms.Button

End Class
