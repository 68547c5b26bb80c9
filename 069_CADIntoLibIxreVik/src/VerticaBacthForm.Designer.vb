<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VerticaBacthForm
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
        Me.txbDiameter = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtUpOffset = New System.Windows.Forms.TextBox()
        Me.cboUpLevel = New System.Windows.Forms.ComboBox()
        Me.cboBottomLevel = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtBottomOffset = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'CboGTType
        '
        Me.CboGTType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboGTType.FormattingEnabled = True
        Me.CboGTType.Location = New System.Drawing.Point(146, 39)
        Me.CboGTType.Name = "CboGTType"
        Me.CboGTType.Size = New System.Drawing.Size(121, 20)
        Me.CboGTType.TabIndex = 15
        '
        'CboXTType
        '
        Me.CboXTType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboXTType.FormattingEnabled = True
        Me.CboXTType.Location = New System.Drawing.Point(146, 6)
        Me.CboXTType.Name = "CboXTType"
        Me.CboXTType.Size = New System.Drawing.Size(121, 20)
        Me.CboXTType.TabIndex = 16
        '
        'BtnCel
        '
        Me.BtnCel.Location = New System.Drawing.Point(111, 238)
        Me.BtnCel.Name = "BtnCel"
        Me.BtnCel.Size = New System.Drawing.Size(75, 23)
        Me.BtnCel.TabIndex = 14
        Me.BtnCel.Text = "取消"
        Me.BtnCel.UseVisualStyleBackColor = True
        '
        'BtnOK
        '
        Me.BtnOK.Location = New System.Drawing.Point(192, 238)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(75, 23)
        Me.BtnOK.TabIndex = 13
        Me.BtnOK.Text = "确定"
        Me.BtnOK.UseVisualStyleBackColor = True
        '
        'txbDiameter
        '
        Me.txbDiameter.Location = New System.Drawing.Point(146, 72)
        Me.txbDiameter.Name = "txbDiameter"
        Me.txbDiameter.Size = New System.Drawing.Size(121, 21)
        Me.txbDiameter.TabIndex = 12
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 75)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 12)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "直径(mm)："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "管道类型："
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "系统类型："
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 108)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 12)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "管顶标高："
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 174)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 12)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "管底标高："
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 141)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(101, 12)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "管顶偏移值(mm)："
        '
        'txtUpOffset
        '
        Me.txtUpOffset.Location = New System.Drawing.Point(146, 139)
        Me.txtUpOffset.MaxLength = 100
        Me.txtUpOffset.Name = "txtUpOffset"
        Me.txtUpOffset.Size = New System.Drawing.Size(121, 21)
        Me.txtUpOffset.TabIndex = 12
        '
        'cboUpLevel
        '
        Me.cboUpLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUpLevel.FormattingEnabled = True
        Me.cboUpLevel.Location = New System.Drawing.Point(146, 106)
        Me.cboUpLevel.Name = "cboUpLevel"
        Me.cboUpLevel.Size = New System.Drawing.Size(121, 20)
        Me.cboUpLevel.TabIndex = 16
        '
        'cboBottomLevel
        '
        Me.cboBottomLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBottomLevel.FormattingEnabled = True
        Me.cboBottomLevel.Location = New System.Drawing.Point(146, 173)
        Me.cboBottomLevel.Name = "cboBottomLevel"
        Me.cboBottomLevel.Size = New System.Drawing.Size(121, 20)
        Me.cboBottomLevel.TabIndex = 15
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 207)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(101, 12)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "管底偏移值(mm)："
        '
        'txtBottomOffset
        '
        Me.txtBottomOffset.Location = New System.Drawing.Point(146, 206)
        Me.txtBottomOffset.MaxLength = 100
        Me.txtBottomOffset.Name = "txtBottomOffset"
        Me.txtBottomOffset.Size = New System.Drawing.Size(121, 21)
        Me.txtBottomOffset.TabIndex = 12
        '
        'VerticaBacthForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(277, 273)
        Me.Controls.Add(Me.cboBottomLevel)
        Me.Controls.Add(Me.CboGTType)
        Me.Controls.Add(Me.cboUpLevel)
        Me.Controls.Add(Me.CboXTType)
        Me.Controls.Add(Me.BtnCel)
        Me.Controls.Add(Me.BtnOK)
        Me.Controls.Add(Me.txtBottomOffset)
        Me.Controls.Add(Me.txtUpOffset)
        Me.Controls.Add(Me.txbDiameter)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "VerticaBacthForm"
        Me.ShowIcon = False
        Me.Text = "批量修改"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CboGTType As System.Windows.Forms.ComboBox
    Friend WithEvents CboXTType As System.Windows.Forms.ComboBox
    Friend WithEvents BtnCel As System.Windows.Forms.Button
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents txbDiameter As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtUpOffset As System.Windows.Forms.TextBox
    Friend WithEvents cboUpLevel As System.Windows.Forms.ComboBox
    Friend WithEvents cboBottomLevel As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtBottomOffset As System.Windows.Forms.TextBox
End Class
