<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Doordlg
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
        Me.BtnPole = New System.Windows.Forms.Button()
        Me.BtnAxes = New System.Windows.Forms.Button()
        Me.BtnWall = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'BtnPole
        '
        Me.BtnPole.Location = New System.Drawing.Point(180, 12)
        Me.BtnPole.Name = "BtnPole"
        Me.BtnPole.Size = New System.Drawing.Size(75, 23)
        Me.BtnPole.TabIndex = 5
        Me.BtnPole.Text = "按柱子"
        Me.BtnPole.UseVisualStyleBackColor = True
        '
        'BtnAxes
        '
        Me.BtnAxes.Location = New System.Drawing.Point(94, 12)
        Me.BtnAxes.Name = "BtnAxes"
        Me.BtnAxes.Size = New System.Drawing.Size(75, 23)
        Me.BtnAxes.TabIndex = 4
        Me.BtnAxes.Text = "按轴线"
        Me.BtnAxes.UseVisualStyleBackColor = True
        '
        'BtnWall
        '
        Me.BtnWall.Location = New System.Drawing.Point(12, 12)
        Me.BtnWall.Name = "BtnWall"
        Me.BtnWall.Size = New System.Drawing.Size(75, 23)
        Me.BtnWall.TabIndex = 3
        Me.BtnWall.Text = "按墙"
        Me.BtnWall.UseVisualStyleBackColor = True
        '
        'Doordlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(262, 53)
        Me.Controls.Add(Me.BtnPole)
        Me.Controls.Add(Me.BtnAxes)
        Me.Controls.Add(Me.BtnWall)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Doordlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "门窗布置方式"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtnPole As System.Windows.Forms.Button
    Friend WithEvents BtnAxes As System.Windows.Forms.Button
    Friend WithEvents BtnWall As System.Windows.Forms.Button
End Class
