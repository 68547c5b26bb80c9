<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LoadTipForm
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.btnLoadFamily = New System.Windows.Forms.Button()
        Me.btnOnlineLoad = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(353, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "项目中没有可使用的族，请点击下方按钮载入相应的族到项目中。" & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(12, 53)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(143, 12)
        Me.LinkLabel1.TabIndex = 1
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "在线族库灰显是什么情况?"
        '
        'btnLoadFamily
        '
        Me.btnLoadFamily.Location = New System.Drawing.Point(210, 76)
        Me.btnLoadFamily.Name = "btnLoadFamily"
        Me.btnLoadFamily.Size = New System.Drawing.Size(75, 23)
        Me.btnLoadFamily.TabIndex = 2
        Me.btnLoadFamily.Text = "载入族"
        Me.btnLoadFamily.UseVisualStyleBackColor = True
        Me.btnLoadFamily.Visible = False
        '
        'btnOnlineLoad
        '
        Me.btnOnlineLoad.Location = New System.Drawing.Point(291, 76)
        Me.btnOnlineLoad.Name = "btnOnlineLoad"
        Me.btnOnlineLoad.Size = New System.Drawing.Size(75, 23)
        Me.btnOnlineLoad.TabIndex = 3
        Me.btnOnlineLoad.Text = "在线族库"
        Me.btnOnlineLoad.UseVisualStyleBackColor = True
        '
        'LoadTipForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(380, 105)
        Me.Controls.Add(Me.btnOnlineLoad)
        Me.Controls.Add(Me.btnLoadFamily)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LoadTipForm"
        Me.Text = "提示"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel1 As LinkLabel
    Friend WithEvents btnLoadFamily As Button
    Friend WithEvents btnOnlineLoad As Button
End Class
