<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BacthForm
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
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TxbOffset = New System.Windows.Forms.TextBox()
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.BtnCel = New System.Windows.Forms.Button()
        Me.CboXTType = New System.Windows.Forms.ComboBox()
        Me.CboGTType = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "系统类型："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 53)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "管道类型："
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 87)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(113, 12)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "水平管偏移值(mm)："
        '
        'TxbOffset
        '
        Me.TxbOffset.Location = New System.Drawing.Point(146, 86)
        Me.TxbOffset.MaxLength = 100
        Me.TxbOffset.Name = "TxbOffset"
        Me.TxbOffset.Size = New System.Drawing.Size(121, 21)
        Me.TxbOffset.TabIndex = 3
        '
        'BtnOK
        '
        Me.BtnOK.Location = New System.Drawing.Point(199, 126)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(75, 23)
        Me.BtnOK.TabIndex = 6
        Me.BtnOK.Text = "确定"
        Me.BtnOK.UseVisualStyleBackColor = True
        '
        'BtnCel
        '
        Me.BtnCel.Location = New System.Drawing.Point(118, 126)
        Me.BtnCel.Name = "BtnCel"
        Me.BtnCel.Size = New System.Drawing.Size(75, 23)
        Me.BtnCel.TabIndex = 7
        Me.BtnCel.Text = "取消"
        Me.BtnCel.UseVisualStyleBackColor = True
        '
        'CboXTType
        '
        Me.CboXTType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboXTType.FormattingEnabled = True
        Me.CboXTType.Location = New System.Drawing.Point(146, 16)
        Me.CboXTType.Name = "CboXTType"
        Me.CboXTType.Size = New System.Drawing.Size(121, 20)
        Me.CboXTType.TabIndex = 8
        '
        'CboGTType
        '
        Me.CboGTType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboGTType.FormattingEnabled = True
        Me.CboGTType.Location = New System.Drawing.Point(146, 51)
        Me.CboGTType.Name = "CboGTType"
        Me.CboGTType.Size = New System.Drawing.Size(121, 20)
        Me.CboGTType.TabIndex = 8
        '
        'BacthForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(286, 161)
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
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BacthForm"
        Me.ShowIcon = False
        Me.Text = "批量修改"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents TxbOffset As TextBox
    Friend WithEvents BtnOK As Button
    Friend WithEvents BtnCel As Button
    Friend WithEvents CboXTType As ComboBox
    Friend WithEvents CboGTType As ComboBox
End Class
