<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AutoPole
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Required designer variable.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    ''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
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

    'Required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AutoPole))
        Me.CheckBoxPointType = New System.Windows.Forms.CheckBox()
        Me.CheckBoxLType = New System.Windows.Forms.CheckBox()
        Me.CheckBoxTType = New System.Windows.Forms.CheckBox()
        Me.CheckBoxTenType = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBoxDoorLen = New System.Windows.Forms.TextBox()
        Me.TextBoxWallLen = New System.Windows.Forms.TextBox()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.ButtonCancle = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'CheckBoxPointType
        '
        Me.CheckBoxPointType.AutoSize = True
        Me.CheckBoxPointType.Location = New System.Drawing.Point(12, 22)
        Me.CheckBoxPointType.Name = "CheckBoxPointType"
        Me.CheckBoxPointType.Size = New System.Drawing.Size(96, 16)
        Me.CheckBoxPointType.TabIndex = 0
        Me.CheckBoxPointType.Text = "墙端点处布置"
        Me.CheckBoxPointType.UseVisualStyleBackColor = True
        '
        'CheckBoxLType
        '
        Me.CheckBoxLType.AutoSize = True
        Me.CheckBoxLType.Location = New System.Drawing.Point(153, 22)
        Me.CheckBoxLType.Name = "CheckBoxLType"
        Me.CheckBoxLType.Size = New System.Drawing.Size(90, 16)
        Me.CheckBoxLType.TabIndex = 1
        Me.CheckBoxLType.Text = "L型墙处布置"
        Me.CheckBoxLType.UseVisualStyleBackColor = True
        '
        'CheckBoxTType
        '
        Me.CheckBoxTType.AutoSize = True
        Me.CheckBoxTType.Location = New System.Drawing.Point(12, 62)
        Me.CheckBoxTType.Name = "CheckBoxTType"
        Me.CheckBoxTType.Size = New System.Drawing.Size(90, 16)
        Me.CheckBoxTType.TabIndex = 2
        Me.CheckBoxTType.Text = "T型墙处布置" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.CheckBoxTType.UseVisualStyleBackColor = True
        '
        'CheckBoxTenType
        '
        Me.CheckBoxTenType.AutoSize = True
        Me.CheckBoxTenType.Location = New System.Drawing.Point(153, 63)
        Me.CheckBoxTenType.Name = "CheckBoxTenType"
        Me.CheckBoxTenType.Size = New System.Drawing.Size(96, 16)
        Me.CheckBoxTenType.TabIndex = 3
        Me.CheckBoxTenType.Text = "十字型墙布置" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.CheckBoxTenType.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 98)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(161, 12)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "门窗宽度>=限定值(mm)时布置"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 129)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(173, 12)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "布置构造柱的最小砖墙长度(mm)"
        '
        'TextBoxDoorLen
        '
        Me.TextBoxDoorLen.Location = New System.Drawing.Point(179, 94)
        Me.TextBoxDoorLen.Name = "TextBoxDoorLen"
        Me.TextBoxDoorLen.Size = New System.Drawing.Size(70, 21)
        Me.TextBoxDoorLen.TabIndex = 6
        '
        'TextBoxWallLen
        '
        Me.TextBoxWallLen.Location = New System.Drawing.Point(179, 123)
        Me.TextBoxWallLen.Name = "TextBoxWallLen"
        Me.TextBoxWallLen.Size = New System.Drawing.Size(70, 21)
        Me.TextBoxWallLen.TabIndex = 7
        '
        'ButtonOk
        '
        Me.ButtonOk.Location = New System.Drawing.Point(37, 166)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(50, 26)
        Me.ButtonOk.TabIndex = 8
        Me.ButtonOk.Text = "确定" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'ButtonCancle
        '
        Me.ButtonCancle.Location = New System.Drawing.Point(152, 166)
        Me.ButtonCancle.Name = "ButtonCancle"
        Me.ButtonCancle.Size = New System.Drawing.Size(50, 26)
        Me.ButtonCancle.TabIndex = 9
        Me.ButtonCancle.Text = "取消"
        Me.ButtonCancle.UseVisualStyleBackColor = True
        '
        'AutoPole
        '
        Me.AcceptButton = Me.ButtonOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(256, 215)
        Me.Controls.Add(Me.ButtonCancle)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.TextBoxWallLen)
        Me.Controls.Add(Me.TextBoxDoorLen)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CheckBoxTenType)
        Me.Controls.Add(Me.CheckBoxTType)
        Me.Controls.Add(Me.CheckBoxLType)
        Me.Controls.Add(Me.CheckBoxPointType)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AutoPole"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "自动布置构造柱"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CheckBoxPointType As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxLType As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxTType As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxTenType As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBoxDoorLen As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxWallLen As System.Windows.Forms.TextBox
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents ButtonCancle As System.Windows.Forms.Button
End Class
