<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WYSBFrm
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.rdoElbow = New System.Windows.Forms.RadioButton()
        Me.rdoP = New System.Windows.Forms.RadioButton()
        Me.rdoS = New System.Windows.Forms.RadioButton()
        Me.groupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'groupBox1
        '
        Me.groupBox1.Controls.Add(Me.rdoElbow)
        Me.groupBox1.Controls.Add(Me.rdoP)
        Me.groupBox1.Controls.Add(Me.rdoS)
        Me.groupBox1.Location = New System.Drawing.Point(12, 8)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(196, 96)
        Me.groupBox1.TabIndex = 0
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "连接方式"
        '
        'rdoElbow
        '
        Me.rdoElbow.AutoSize = True
        Me.rdoElbow.Checked = True
        Me.rdoElbow.Location = New System.Drawing.Point(16, 20)
        Me.rdoElbow.Name = "rdoElbow"
        Me.rdoElbow.TabIndex = 0
        Me.rdoElbow.TabStop = True
        Me.rdoElbow.Text = "弯头连接"
        '
        'rdoP
        '
        Me.rdoP.AutoSize = True
        Me.rdoP.Location = New System.Drawing.Point(16, 44)
        Me.rdoP.Name = "rdoP"
        Me.rdoP.TabIndex = 1
        Me.rdoP.Text = "P型存水弯"
        '
        'rdoS
        '
        Me.rdoS.AutoSize = True
        Me.rdoS.Location = New System.Drawing.Point(16, 68)
        Me.rdoS.Name = "rdoS"
        Me.rdoS.TabIndex = 2
        Me.rdoS.Text = "S型存水弯"
        '
        'WYSBFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(220, 116)
        Me.Controls.Add(Me.groupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "WYSBFrm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "卫浴设备连接"
        Me.groupBox1.ResumeLayout(False)
        Me.groupBox1.PerformLayout()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents groupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rdoElbow As System.Windows.Forms.RadioButton
    Friend WithEvents rdoP As System.Windows.Forms.RadioButton
    Friend WithEvents rdoS As System.Windows.Forms.RadioButton
End Class
