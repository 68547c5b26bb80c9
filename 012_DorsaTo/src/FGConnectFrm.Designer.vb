<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FGConnectFrm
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
        Me.groupBox3 = New System.Windows.Forms.GroupBox()
        Me.btnS = New System.Windows.Forms.Button()
        Me.btnLink = New System.Windows.Forms.Button()
        Me.groupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'groupBox3
        '
        Me.groupBox3.Controls.Add(Me.btnS)
        Me.groupBox3.Controls.Add(Me.btnLink)
        Me.groupBox3.Location = New System.Drawing.Point(13, 15)
        Me.groupBox3.Name = "groupBox3"
        Me.groupBox3.Size = New System.Drawing.Size(123, 104)
        Me.groupBox3.TabIndex = 11
        Me.groupBox3.TabStop = False
        Me.groupBox3.Text = "风管连接"
        '
        'btnS
        '
        Me.btnS.Location = New System.Drawing.Point(22, 66)
        Me.btnS.Name = "btnS"
        Me.btnS.Size = New System.Drawing.Size(75, 23)
        Me.btnS.TabIndex = 14
        Me.btnS.Text = "来回弯"
        Me.btnS.UseVisualStyleBackColor = True
        '
        'btnLink
        '
        Me.btnLink.Location = New System.Drawing.Point(21, 29)
        Me.btnLink.Name = "btnLink"
        Me.btnLink.Size = New System.Drawing.Size(75, 23)
        Me.btnLink.TabIndex = 13
        Me.btnLink.Text = "连接"
        Me.btnLink.UseVisualStyleBackColor = True
        '
        'FGConnectFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(147, 128)
        Me.Controls.Add(Me.groupBox3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FGConnectFrm"
        Me.ShowIcon = False
        Me.Text = "风管连接"
        Me.groupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents groupBox3 As System.Windows.Forms.GroupBox
    Private WithEvents btnS As System.Windows.Forms.Button
    Private WithEvents btnLink As System.Windows.Forms.Button
End Class
