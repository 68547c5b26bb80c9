<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RebarJointForm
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Button2 = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = ChrW(24037) & ChrW(20855) & ChrW(23545) & ChrW(35937)
        Me.GroupBox1.Size = New System.Drawing.Size(370, 78)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = ChrW(31579) & ChrW(36335) & ChrW(23454) & ChrW(20307)
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(77, 22)
        Me.TextBox1.Name = ChrW(25991) & ChrW(26412) & ChrW(26694)
        Me.TextBox1.Size = New System.Drawing.Size(287, 21)
        Me.TextBox1.TabIndex = 3
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(289, 49)
        Me.Button1.Name = ChrW(26039) & ChrW(25321) & ChrW(38050)
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = ChrW(36873) & ChrW(25321)
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 25)
        Me.Label1.Name = ChrW(26631) & ChrW(31614)
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = ChrW(65306) & ChrW(65288) & ChrW(20197) & ChrW(36887) & ChrW(21495) & ChrW(20998) & ChrW(38548) & ChrW(65289)
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.TextBox2)
        Me.GroupBox2.Controls.Add(Me.Button3)
        Me.GroupBox2.Controls.Add(Me.Button4)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 88)
        Me.GroupBox2.Name = ChrW(24403) & ChrW(22270) & ChrW(26694)
        Me.GroupBox2.Size = New System.Drawing.Size(370, 51)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = ChrW(36873) & ChrW(25321)
        '
        'TextBox2
        '
        Me.TextBox2.Enabled = False
        Me.TextBox2.Location = New System.Drawing.Point(101, 22)
        Me.TextBox2.Name = ChrW(25991) & ChrW(26412) & ChrW(26694)
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.Size = New System.Drawing.Size(116, 21)
        Me.TextBox2.TabIndex = 4
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(223, 20)
        Me.Button3.Name = ChrW(28857) & ChrW(20987)
        Me.Button3.Size = New System.Drawing.Size(75, 23)
        Me.Button3.TabIndex = 1
        Me.Button3.Text = ChrW(36873) & ChrW(25321)
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(304, 20)
        Me.Button4.Name = ChrW(26356) & ChrW(26032)
        Me.Button4.Size = New System.Drawing.Size(60, 23)
        Me.Button4.TabIndex = 2
        Me.Button4.Text = ChrW(37325) & ChrW(26032)
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 25)
        Me.Label2.Name = ChrW(26631) & ChrW(31614)
        Me.Label2.Size = New System.Drawing.Size(89, 12)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = ChrW(25439) & ChrW(21367) & ChrW(28874) & ChrW(32) & ChrW(28857) & ChrW(36317) & ChrW(31163) & ChrW(21491) & ChrW(28874) & ChrW(32) & ChrW(28857) & ChrW(36317) & ChrW(31163) & ChrW(65306)
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(3, 145)
        Me.Button2.Name = ChrW(20351) & ChrW(29992) & ChrW(35828) & ChrW(26126)
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 5
        Me.Button2.Text = ChrW(12304) & ChrW(20351) & ChrW(29992) & ChrW(35828) & ChrW(26126) & ChrW(12305)
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(9, 17)
        Me.Label3.Name = ChrW(26631) & ChrW(31614)
        Me.Label3.Size = New System.Drawing.Size(349, 30)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = ChrW(28857) & ChrW(20987) & ChrW(35760) & ChrW(36733) & ChrW(36317) & ChrW(31163) & ChrW(&HFF08) & ChrW(21333) & ChrW(20301) & ChrW(20026) & ChrW(27627) & ChrW(31859) & ChrW(63289) & ChrW(239) & ChrW(65292) & ChrW(28809) & ChrW(31995) & ChrW(24050) & ChrW(24314) & ChrW(31435) & ChrW(65292) & ChrW(28857) & ChrW(20987) & ChrW(37325) & ChrW(26032) & ChrW(21487) & ChrW(37325) & ChrW(26032) & ChrW(37325) & ChrW(26032) & ChrW(65307)
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Location = New System.Drawing.Point(3, 174)
        Me.GroupBox3.Name = ChrW(35828) & ChrW(26126)
        Me.GroupBox3.Size = New System.Drawing.Size(364, 83)
        Me.GroupBox3.TabIndex = 7
        Me.GroupBox3.TabStop = False
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(6, 47)
        Me.Label4.Name = ChrW(26631) & ChrW(31614)
        Me.Label4.Size = New System.Drawing.Size(349, 30)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = ChrW(25505) & ChrW(20316) & ChrW(65306) & ChrW(36873) & ChrW(25321) & ChrW(36335) & ChrW(24452) & ChrW(19978) & ChrW(26001) & ChrW(28857) & ChrW(65292) & ChrW(28857) & ChrW(20987) & ChrW(12304) & ChrW(23548) & ChrW(25509) & ChrW(12305) & ChrW(31561) & ChrW(24453) & ChrW(29983) & ChrW(25104) & ChrW(35828) & ChrW(26126) & ChrW(22359)
        '
        'RebarJointForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(376, 262)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font(ChrW(23435) & ChrW(20307), 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = ChrW(37492) & ChrW(31579) & ChrW(25509) & ChrW(22836)
        Me.ShowIcon = False
        Me.Text = ChrW(39318) & ChrW(31579) & ChrW(25509) & ChrW(22836)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
End Class
