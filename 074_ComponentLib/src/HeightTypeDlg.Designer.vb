<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HeightTypeDlg
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.RadioBtnXD = New System.Windows.Forms.RadioButton()
        Me.RadioBtnjd = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'RadioBtnXD
        '
        Me.RadioBtnXD.AutoSize = True
        Me.RadioBtnXD.Location = New System.Drawing.Point(10, 20)
        Me.RadioBtnXD.Name = "RadioBtnXD"
        Me.RadioBtnXD.Size = New System.Drawing.Size(95, 16)
        Me.RadioBtnXD.TabIndex = 1
        Me.RadioBtnXD.TabStop = True
        Me.RadioBtnXD.Text = "相对标高(mm)"
        Me.RadioBtnXD.UseVisualStyleBackColor = True
        '
        'RadioBtnjd
        '
        Me.RadioBtnjd.AutoSize = True
        Me.RadioBtnjd.Location = New System.Drawing.Point(122, 20)
        Me.RadioBtnjd.Name = "RadioBtnjd"
        Me.RadioBtnjd.Size = New System.Drawing.Size(89, 16)
        Me.RadioBtnjd.TabIndex = 1
        Me.RadioBtnjd.TabStop = True
        Me.RadioBtnjd.Text = "绝对标高(m)"
        Me.RadioBtnjd.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioBtnjd)
        Me.GroupBox1.Controls.Add(Me.RadioBtnXD)
        Me.GroupBox1.Location = New System.Drawing.Point(2, 2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(226, 44)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        '
        'HeightTypeDlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(234, 53)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "HeightTypeDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "标高高度选择"
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents RadioBtnXD As System.Windows.Forms.RadioButton
    Friend WithEvents RadioBtnjd As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
End Class
