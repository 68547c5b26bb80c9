<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ThickMultSetForm
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnYes = New System.Windows.Forms.Button()
        Me.btnCancle = New System.Windows.Forms.Button()
        Me.tbValue = New RaldaZa.NetExtension.ControlEx.TextBoxNum()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "结构层厚度："
        '
        'btnYes
        '
        Me.btnYes.Location = New System.Drawing.Point(12, 57)
        Me.btnYes.Name = "btnYes"
        Me.btnYes.Size = New System.Drawing.Size(75, 23)
        Me.btnYes.TabIndex = 2
        Me.btnYes.Text = "确定"
        Me.btnYes.UseVisualStyleBackColor = True
        '
        'btnCancle
        '
        Me.btnCancle.Location = New System.Drawing.Point(93, 57)
        Me.btnCancle.Name = "btnCancle"
        Me.btnCancle.Size = New System.Drawing.Size(75, 23)
        Me.btnCancle.TabIndex = 3
        Me.btnCancle.Text = "取消"
        Me.btnCancle.UseVisualStyleBackColor = True
        '
        'tbValue
        '
        Me.tbValue.AllowDecimal = False
        Me.tbValue.AllowEmpty = False
        Me.tbValue.AllowNegativeValue = False
        Me.tbValue.ForeColor = System.Drawing.Color.Black
        Me.tbValue.Location = New System.Drawing.Point(93, 21)
        Me.tbValue.Maximum = CType(10000, Long)
        Me.tbValue.Minimum = CType(0, Long)
        Me.tbValue.Name = "tbValue"
        Me.tbValue.Size = New System.Drawing.Size(75, 21)
        Me.tbValue.TabIndex = 4
        Me.tbValue.Text = "0"
        '
        'ThickMultSetForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(182, 92)
        Me.Controls.Add(Me.tbValue)
        Me.Controls.Add(Me.btnCancle)
        Me.Controls.Add(Me.btnYes)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ThickMultSetForm"
        Me.ShowIcon = False
        Me.Text = "批量修改"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents btnYes As Button
    Friend WithEvents btnCancle As Button
    Friend WithEvents tbValue As RaldaZa.NetExtension.ControlEx.TextBoxNum
End Class
