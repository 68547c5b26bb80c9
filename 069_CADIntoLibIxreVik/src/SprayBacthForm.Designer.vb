<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SprayBacthForm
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
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCel = New System.Windows.Forms.Button()
        Me.CboXTType = New System.Windows.Forms.ComboBox()
        Me.CboGTType = New System.Windows.Forms.ComboBox()
        Me.TxbOffset = New System.Windows.Forms.TextBox()
        Me.cmbDownType = New System.Windows.Forms.ComboBox()
        Me.txtDownOffset = New System.Windows.Forms.TextBox()
        Me.cmbUpType = New System.Windows.Forms.ComboBox()
        Me.txtUpOffset = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(25, 31)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "系统类型："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(25, 74)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "管道类型："
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(25, 117)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(101, 12)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "管道偏移值(mm)："
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(25, 160)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(77, 12)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "下喷头类型："
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(25, 203)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(113, 12)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "下喷头偏移值(mm)："
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(25, 246)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(77, 12)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "上喷头类型："
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(25, 289)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(113, 12)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "上喷头偏移值(mm)："
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(225, 328)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "确认"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCel
        '
        Me.btnCel.Location = New System.Drawing.Point(144, 328)
        Me.btnCel.Name = "btnCel"
        Me.btnCel.Size = New System.Drawing.Size(75, 23)
        Me.btnCel.TabIndex = 1
        Me.btnCel.Text = "取消"
        Me.btnCel.UseVisualStyleBackColor = True
        '
        'CboXTType
        '
        Me.CboXTType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboXTType.FormattingEnabled = True
        Me.CboXTType.Location = New System.Drawing.Point(144, 31)
        Me.CboXTType.Name = "CboXTType"
        Me.CboXTType.Size = New System.Drawing.Size(145, 20)
        Me.CboXTType.TabIndex = 2
        '
        'CboGTType
        '
        Me.CboGTType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboGTType.FormattingEnabled = True
        Me.CboGTType.Location = New System.Drawing.Point(144, 73)
        Me.CboGTType.Name = "CboGTType"
        Me.CboGTType.Size = New System.Drawing.Size(145, 20)
        Me.CboGTType.TabIndex = 2
        '
        'TxbOffset
        '
        Me.TxbOffset.Location = New System.Drawing.Point(144, 115)
        Me.TxbOffset.MaxLength = 100
        Me.TxbOffset.Name = "TxbOffset"
        Me.TxbOffset.Size = New System.Drawing.Size(145, 21)
        Me.TxbOffset.TabIndex = 3
        '
        'cmbDownType
        '
        Me.cmbDownType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDownType.FormattingEnabled = True
        Me.cmbDownType.Location = New System.Drawing.Point(144, 158)
        Me.cmbDownType.Name = "cmbDownType"
        Me.cmbDownType.Size = New System.Drawing.Size(145, 20)
        Me.cmbDownType.TabIndex = 2
        '
        'txtDownOffset
        '
        Me.txtDownOffset.Location = New System.Drawing.Point(144, 200)
        Me.txtDownOffset.MaxLength = 100
        Me.txtDownOffset.Name = "txtDownOffset"
        Me.txtDownOffset.Size = New System.Drawing.Size(145, 21)
        Me.txtDownOffset.TabIndex = 3
        '
        'cmbUpType
        '
        Me.cmbUpType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbUpType.FormattingEnabled = True
        Me.cmbUpType.Location = New System.Drawing.Point(144, 243)
        Me.cmbUpType.Name = "cmbUpType"
        Me.cmbUpType.Size = New System.Drawing.Size(145, 20)
        Me.cmbUpType.TabIndex = 2
        '
        'txtUpOffset
        '
        Me.txtUpOffset.Location = New System.Drawing.Point(144, 285)
        Me.txtUpOffset.MaxLength = 100
        Me.txtUpOffset.Name = "txtUpOffset"
        Me.txtUpOffset.Size = New System.Drawing.Size(145, 21)
        Me.txtUpOffset.TabIndex = 3
        '
        'SprayBacthForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(312, 365)
        Me.Controls.Add(Me.txtUpOffset)
        Me.Controls.Add(Me.txtDownOffset)
        Me.Controls.Add(Me.TxbOffset)
        Me.Controls.Add(Me.cmbUpType)
        Me.Controls.Add(Me.cmbDownType)
        Me.Controls.Add(Me.CboGTType)
        Me.Controls.Add(Me.CboXTType)
        Me.Controls.Add(Me.btnCel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SprayBacthForm"
        Me.ShowIcon = False
        Me.Text = "批量修改"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCel As Button
    Friend WithEvents CboXTType As ComboBox
    Friend WithEvents CboGTType As ComboBox
    Friend WithEvents TxbOffset As TextBox
    Friend WithEvents cmbDownType As ComboBox
    Friend WithEvents txtDownOffset As TextBox
    Friend WithEvents cmbUpType As ComboBox
    Friend WithEvents txtUpOffset As TextBox
End Class
