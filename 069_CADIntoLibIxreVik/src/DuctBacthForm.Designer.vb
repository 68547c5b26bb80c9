<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DuctBacthForm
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
        Me.CboGTType = New System.Windows.Forms.ComboBox()
        Me.CboXTType = New System.Windows.Forms.ComboBox()
        Me.BtnCel = New System.Windows.Forms.Button()
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.TxbOffset = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'CboGTType
        '
        Me.CboGTType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboGTType.FormattingEnabled = True
        Me.CboGTType.Location = New System.Drawing.Point(146, 51)
        Me.CboGTType.Name = "CboGTType"
        Me.CboGTType.Size = New System.Drawing.Size(121, 20)
        Me.CboGTType.TabIndex = 15
        '
        'CboXTType
        '
        Me.CboXTType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboXTType.FormattingEnabled = True
        Me.CboXTType.Location = New System.Drawing.Point(146, 16)
        Me.CboXTType.Name = "CboXTType"
        Me.CboXTType.Size = New System.Drawing.Size(121, 20)
        Me.CboXTType.TabIndex = 16
        '
        'BtnCel
        '
        Me.BtnCel.Location = New System.Drawing.Point(116, 126)
        Me.BtnCel.Name = "BtnCel"
        Me.BtnCel.Size = New System.Drawing.Size(75, 23)
        Me.BtnCel.TabIndex = 14
        Me.BtnCel.Text = "取消"
        Me.BtnCel.UseVisualStyleBackColor = True
        '
        'BtnOK
        '
        Me.BtnOK.Location = New System.Drawing.Point(197, 126)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(75, 23)
        Me.BtnOK.TabIndex = 13
        Me.BtnOK.Text = "确定"
        Me.BtnOK.UseVisualStyleBackColor = True
        '
        'TxbOffset
        '
        Me.TxbOffset.Location = New System.Drawing.Point(146, 86)
        Me.TxbOffset.Name = "TxbOffset"
        Me.TxbOffset.Size = New System.Drawing.Size(121, 21)
        Me.TxbOffset.TabIndex = 12
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 87)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(125, 12)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "管道底部偏移值(mm)："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 53)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "风管类型："
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "风管系统："
        '
        'DuctBacthForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 161)
        Me.Controls.Add(Me.CboGTType)
        Me.Controls.Add(Me.CboXTType)
        Me.Controls.Add(Me.BtnCel)
        Me.Controls.Add(Me.BtnOK)
        Me.Controls.Add(Me.TxbOffset)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DuctBacthForm"
        Me.ShowIcon = False
        Me.Text = "批量修改"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CboGTType As System.Windows.Forms.ComboBox
    Friend WithEvents CboXTType As System.Windows.Forms.ComboBox
    Friend WithEvents BtnCel As System.Windows.Forms.Button
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents TxbOffset As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
