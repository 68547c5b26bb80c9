<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GirderAttribute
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
        Me.label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboLeftWidth = New System.Windows.Forms.ComboBox()
        Me.ComboDBG = New System.Windows.Forms.ComboBox()
        Me.BtnLeft = New System.Windows.Forms.Button()
        Me.BtnMid = New System.Windows.Forms.Button()
        Me.BtnRight = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(12, 51)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(65, 12)
        Me.label1.TabIndex = 1
        Me.label1.Text = "左边宽度："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 83)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(107, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "楼层 顶标高(mm)："
        '
        'ComboLeftWidth
        '
        Me.ComboLeftWidth.FormattingEnabled = True
        Me.ComboLeftWidth.Items.AddRange(New Object() {"0", "120"})
        Me.ComboLeftWidth.Location = New System.Drawing.Point(104, 48)
        Me.ComboLeftWidth.Name = "ComboLeftWidth"
        Me.ComboLeftWidth.Size = New System.Drawing.Size(147, 20)
        Me.ComboLeftWidth.TabIndex = 3
        '
        'ComboDBG
        '
        Me.ComboDBG.FormattingEnabled = True
        Me.ComboDBG.Items.AddRange(New Object() {"随属性", "2800", "3000", "3300", "3600", "3900", "4200", "4500"})
        Me.ComboDBG.Location = New System.Drawing.Point(104, 75)
        Me.ComboDBG.Name = "ComboDBG"
        Me.ComboDBG.Size = New System.Drawing.Size(147, 20)
        Me.ComboDBG.TabIndex = 3
        '
        'BtnLeft
        '
        Me.BtnLeft.Location = New System.Drawing.Point(14, 12)
        Me.BtnLeft.Name = "BtnLeft"
        Me.BtnLeft.Size = New System.Drawing.Size(75, 23)
        Me.BtnLeft.TabIndex = 4
        Me.BtnLeft.Text = "靠左"
        Me.BtnLeft.UseVisualStyleBackColor = True
        '
        'BtnMid
        '
        Me.BtnMid.Location = New System.Drawing.Point(95, 12)
        Me.BtnMid.Name = "BtnMid"
        Me.BtnMid.Size = New System.Drawing.Size(75, 23)
        Me.BtnMid.TabIndex = 4
        Me.BtnMid.Text = "居中"
        Me.BtnMid.UseVisualStyleBackColor = True
        '
        'BtnRight
        '
        Me.BtnRight.Location = New System.Drawing.Point(176, 12)
        Me.BtnRight.Name = "BtnRight"
        Me.BtnRight.Size = New System.Drawing.Size(75, 23)
        Me.BtnRight.TabIndex = 4
        Me.BtnRight.Text = "靠右"
        Me.BtnRight.UseVisualStyleBackColor = True
        '
        'GirderAttribute
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(263, 107)
        Me.Controls.Add(Me.BtnRight)
        Me.Controls.Add(Me.BtnMid)
        Me.Controls.Add(Me.BtnLeft)
        Me.Controls.Add(Me.ComboDBG)
        Me.Controls.Add(Me.ComboLeftWidth)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "GirderAttribute"
        Me.ShowInTaskbar = False
        Me.Text = "属性"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboDBG As System.Windows.Forms.ComboBox
    Public WithEvents ComboLeftWidth As System.Windows.Forms.ComboBox
    Friend WithEvents BtnLeft As System.Windows.Forms.Button
    Friend WithEvents BtnMid As System.Windows.Forms.Button
    Friend WithEvents BtnRight As System.Windows.Forms.Button
End Class
