<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CadRoomResultForm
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
        Me.lbRoom = New System.Windows.Forms.Label()
        Me.lbTj = New System.Windows.Forms.Label()
        Me.lbQq = New System.Windows.Forms.Label()
        Me.lbTp = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lbNqm = New System.Windows.Forms.Label()
        Me.lbLdm = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lbRoom
        '
        Me.lbRoom.AutoSize = True
        Me.lbRoom.Location = New System.Drawing.Point(38, 25)
        Me.lbRoom.Name = "lbRoom"
        Me.lbRoom.Size = New System.Drawing.Size(77, 12)
        Me.lbRoom.TabIndex = 0
        Me.lbRoom.Text = "识别房间个数"
        '
        'lbTj
        '
        Me.lbTj.AutoSize = True
        Me.lbTj.Location = New System.Drawing.Point(38, 55)
        Me.lbTj.Name = "lbTj"
        Me.lbTj.Size = New System.Drawing.Size(77, 12)
        Me.lbTj.TabIndex = 1
        Me.lbTj.Text = "识别踢脚个数"
        '
        'lbQq
        '
        Me.lbQq.AutoSize = True
        Me.lbQq.Location = New System.Drawing.Point(38, 85)
        Me.lbQq.Name = "lbQq"
        Me.lbQq.Size = New System.Drawing.Size(77, 12)
        Me.lbQq.TabIndex = 2
        Me.lbQq.Text = "识别墙裙个数"
        '
        'lbTp
        '
        Me.lbTp.AutoSize = True
        Me.lbTp.Location = New System.Drawing.Point(38, 115)
        Me.lbTp.Name = "lbTp"
        Me.lbTp.Size = New System.Drawing.Size(77, 12)
        Me.lbTp.TabIndex = 3
        Me.lbTp.Text = "识别天棚个数"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(38, 145)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(77, 12)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "识别房间个数"
        '
        'lbNqm
        '
        Me.lbNqm.AutoSize = True
        Me.lbNqm.Location = New System.Drawing.Point(38, 145)
        Me.lbNqm.Name = "lbNqm"
        Me.lbNqm.Size = New System.Drawing.Size(89, 12)
        Me.lbNqm.TabIndex = 5
        Me.lbNqm.Text = "识别内墙面个数"
        '
        'lbLdm
        '
        Me.lbLdm.AutoSize = True
        Me.lbLdm.Location = New System.Drawing.Point(38, 175)
        Me.lbLdm.Name = "lbLdm"
        Me.lbLdm.Size = New System.Drawing.Size(89, 12)
        Me.lbLdm.TabIndex = 6
        Me.lbLdm.Text = "识别楼地面个数"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(169, 250)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(53, 23)
        Me.Button1.TabIndex = 7
        Me.Button1.Text = "确定"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 205)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(227, 12)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Reivt无法生成包含下方括号内字符的构件"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 223)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(179, 12)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "（\,:,{,},[,],|,;,<,>,?,`,~）"
        '
        'CadRoomResultForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(245, 285)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.lbLdm)
        Me.Controls.Add(Me.lbNqm)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lbTp)
        Me.Controls.Add(Me.lbQq)
        Me.Controls.Add(Me.lbTj)
        Me.Controls.Add(Me.lbRoom)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CadRoomResultForm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "识别结果"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbRoom As System.Windows.Forms.Label
    Friend WithEvents lbTj As System.Windows.Forms.Label
    Friend WithEvents lbQq As System.Windows.Forms.Label
    Friend WithEvents lbTp As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lbNqm As System.Windows.Forms.Label
    Friend WithEvents lbLdm As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
