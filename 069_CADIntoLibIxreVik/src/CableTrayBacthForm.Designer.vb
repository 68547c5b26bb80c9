<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CableTrayBacthForm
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
        Me.BtnCel = New System.Windows.Forms.Button()
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.TxbOffset = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'CboGTType
        '
        Me.CboGTType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboGTType.FormattingEnabled = True
        Me.CboGTType.Location = New System.Drawing.Point(146, 19)
        Me.CboGTType.Name = "CboGTType"
        Me.CboGTType.Size = New System.Drawing.Size(200, 20)
        Me.CboGTType.TabIndex = 23
        '
        'BtnCel
        '
        Me.BtnCel.Location = New System.Drawing.Point(191, 92)
        Me.BtnCel.Name = "BtnCel"
        Me.BtnCel.Size = New System.Drawing.Size(75, 23)
        Me.BtnCel.TabIndex = 22
        Me.BtnCel.Text = "取消"
        Me.BtnCel.UseVisualStyleBackColor = True
        '
        'BtnOK
        '
        Me.BtnOK.Location = New System.Drawing.Point(272, 92)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(75, 23)
        Me.BtnOK.TabIndex = 21
        Me.BtnOK.Text = "确定"
        Me.BtnOK.UseVisualStyleBackColor = True
        '
        'TxbOffset
        '
        Me.TxbOffset.Location = New System.Drawing.Point(146, 54)
        Me.TxbOffset.Name = "TxbOffset"
        Me.TxbOffset.Size = New System.Drawing.Size(200, 21)
        Me.TxbOffset.TabIndex = 20
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 55)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(125, 12)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "桥架底部偏移值(mm)："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "桥架类型："
        '
        'CableTrayBacthForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(356, 127)
        Me.Controls.Add(Me.CboGTType)
        Me.Controls.Add(Me.BtnCel)
        Me.Controls.Add(Me.BtnOK)
        Me.Controls.Add(Me.TxbOffset)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CableTrayBacthForm"
        Me.ShowIcon = False
        Me.Text = "批量修改"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents CboGTType As System.Windows.Forms.ComboBox
    Friend WithEvents BtnCel As System.Windows.Forms.Button
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents TxbOffset As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
