<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NumberChangeForm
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
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCel = New System.Windows.Forms.Button()
        Me.txbQZ = New System.Windows.Forms.TextBox()
        Me.txbHZ = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(23, 34)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "编号加前缀："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(23, 82)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 12)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "编号加后缀："
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(25, 126)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "确定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCel
        '
        Me.btnCel.Location = New System.Drawing.Point(177, 126)
        Me.btnCel.Name = "btnCel"
        Me.btnCel.Size = New System.Drawing.Size(75, 23)
        Me.btnCel.TabIndex = 1
        Me.btnCel.Text = "取消"
        Me.btnCel.UseVisualStyleBackColor = True
        '
        'txbQZ
        '
        Me.txbQZ.Location = New System.Drawing.Point(111, 31)
        Me.txbQZ.Name = "txbQZ"
        Me.txbQZ.Size = New System.Drawing.Size(141, 21)
        Me.txbQZ.TabIndex = 2
        '
        'txbHZ
        '
        Me.txbHZ.Location = New System.Drawing.Point(111, 79)
        Me.txbHZ.Name = "txbHZ"
        Me.txbHZ.Size = New System.Drawing.Size(141, 21)
        Me.txbHZ.TabIndex = 2
        '
        'NumberChangeForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(268, 169)
        Me.Controls.Add(Me.txbHZ)
        Me.Controls.Add(Me.txbQZ)
        Me.Controls.Add(Me.btnCel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NumberChangeForm"
        Me.ShowIcon = False
        Me.Text = "编号修改"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCel As System.Windows.Forms.Button
    Friend WithEvents txbQZ As System.Windows.Forms.TextBox
    Friend WithEvents txbHZ As System.Windows.Forms.TextBox
End Class
