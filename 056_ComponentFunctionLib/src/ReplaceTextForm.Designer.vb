<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReplaceTextForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txbContent = New System.Windows.Forms.TextBox()
        Me.txbReplace = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCel = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(25, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "内容："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(25, 70)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 12)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "替换为："
        '
        'txbContent
        '
        Me.txbContent.Location = New System.Drawing.Point(98, 19)
        Me.txbContent.Name = "txbContent"
        Me.txbContent.Size = New System.Drawing.Size(183, 21)
        Me.txbContent.TabIndex = 2
        '
        'txbReplace
        '
        Me.txbReplace.Location = New System.Drawing.Point(98, 67)
        Me.txbReplace.Name = "txbReplace"
        Me.txbReplace.Size = New System.Drawing.Size(183, 21)
        Me.txbReplace.TabIndex = 2
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(27, 121)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "替换"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCel
        '
        Me.btnCel.Location = New System.Drawing.Point(206, 121)
        Me.btnCel.Name = "btnCel"
        Me.btnCel.Size = New System.Drawing.Size(75, 23)
        Me.btnCel.TabIndex = 3
        Me.btnCel.Text = "取消"
        Me.btnCel.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.Red
        Me.Label3.Location = New System.Drawing.Point(36, 98)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(245, 12)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "仅作用于""管道编号""和""直径(mm)""两个参数。"
        '
        'ReplaceTextForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(302, 152)
        Me.Controls.Add(Me.btnCel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txbReplace)
        Me.Controls.Add(Me.txbContent)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ReplaceTextForm"
        Me.ShowIcon = False
        Me.Text = "文本替换"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents txbContent As TextBox
    Friend WithEvents txbReplace As TextBox
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCel As Button
    Friend WithEvents Label3 As Label
End Class
