<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RaberPropertySettingForm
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
        Me.groupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnS = New System.Windows.Forms.Button()
        Me.groupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'groupBox3
        '
        Me.groupBox3.Controls.Add(Me.Label1)
        Me.groupBox3.Location = New System.Drawing.Point(12, 12)
        Me.groupBox3.Name = "groupBox3"
        Me.groupBox3.Size = New System.Drawing.Size(284, 67)
        Me.groupBox3.TabIndex = 12
        Me.groupBox3.TabStop = False
        Me.groupBox3.Text = "钢筋参数"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(269, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "请框选需要添加角弯曲率与角度参数的钢筋实例。"
        '
        'btnS
        '
        Me.btnS.Location = New System.Drawing.Point(221, 94)
        Me.btnS.Name = "btnS"
        Me.btnS.Size = New System.Drawing.Size(75, 23)
        Me.btnS.TabIndex = 14
        Me.btnS.Text = "一键生成"
        Me.btnS.UseVisualStyleBackColor = True
        '
        'RaberPropertySettingForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(304, 121)
        Me.Controls.Add(Me.btnS)
        Me.Controls.Add(Me.groupBox3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RaberPropertySettingForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "钢筋参数"
        Me.groupBox3.ResumeLayout(False)
        Me.groupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents groupBox3 As Windows.Forms.GroupBox
    Friend WithEvents Label1 As Windows.Forms.Label
    Private WithEvents btnS As Windows.Forms.Button
End Class
