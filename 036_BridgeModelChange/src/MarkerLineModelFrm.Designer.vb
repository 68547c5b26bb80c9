<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class MarkerLineModelFrm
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
        Me.rbSolidLine = New System.Windows.Forms.RadioButton()
        Me.rbDashedLine = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cbeSolidLine = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.tbDiatance = New System.Windows.Forms.TextBox()
        Me.cbeDashedLine = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnPickCurve = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.cbeSolidLine.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.cbeDashedLine.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'rbSolidLine
        '
        Me.rbSolidLine.AutoSize = True
        Me.rbSolidLine.Location = New System.Drawing.Point(13, 13)
        Me.rbSolidLine.Name = "rbSolidLine"
        Me.rbSolidLine.Size = New System.Drawing.Size(71, 16)
        Me.rbSolidLine.TabIndex = 0
        Me.rbSolidLine.TabStop = True
        Me.rbSolidLine.Text = "实线标线"
        Me.rbSolidLine.UseVisualStyleBackColor = True
        '
        'rbDashedLine
        '
        Me.rbDashedLine.AutoSize = True
        Me.rbDashedLine.Location = New System.Drawing.Point(12, 98)
        Me.rbDashedLine.Name = "rbDashedLine"
        Me.rbDashedLine.Size = New System.Drawing.Size(71, 16)
        Me.rbDashedLine.TabIndex = 1
        Me.rbDashedLine.TabStop = True
        Me.rbDashedLine.Text = "虚线标线"
        Me.rbDashedLine.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cbeSolidLine)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(13, 35)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(307, 56)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        '
        'cbeSolidLine
        '
        Me.cbeSolidLine.Location = New System.Drawing.Point(164, 21)
        Me.cbeSolidLine.Name = "cbeSolidLine"
        Me.cbeSolidLine.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbeSolidLine.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cbeSolidLine.Size = New System.Drawing.Size(137, 20)
        Me.cbeSolidLine.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(125, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "选择标线族（线性）："
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.tbDiatance)
        Me.GroupBox2.Controls.Add(Me.cbeDashedLine)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Location = New System.Drawing.Point(13, 121)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(307, 89)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        '
        'tbDiatance
        '
        Me.tbDiatance.Location = New System.Drawing.Point(164, 54)
        Me.tbDiatance.Name = "tbDiatance"
        Me.tbDiatance.Size = New System.Drawing.Size(137, 21)
        Me.tbDiatance.TabIndex = 2
        Me.tbDiatance.Text = "5000"
        '
        'cbeDashedLine
        '
        Me.cbeDashedLine.Location = New System.Drawing.Point(164, 17)
        Me.cbeDashedLine.Name = "cbeDashedLine"
        Me.cbeDashedLine.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbeDashedLine.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cbeDashedLine.Size = New System.Drawing.Size(137, 20)
        Me.cbeDashedLine.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 58)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(143, 12)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "虚线中心点间距值（mm）:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(137, 12)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "选择标线族（点构件）："
        '
        'btnPickCurve
        '
        Me.btnPickCurve.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.btnPickCurve.Location = New System.Drawing.Point(228, 220)
        Me.btnPickCurve.Name = "btnPickCurve"
        Me.btnPickCurve.Size = New System.Drawing.Size(82, 29)
        Me.btnPickCurve.TabIndex = 4
        Me.btnPickCurve.Text = "提取线布置"
        Me.btnPickCurve.UseVisualStyleBackColor = True
        '
        'MarkerLineModelFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(332, 257)
        Me.Controls.Add(Me.btnPickCurve)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.rbDashedLine)
        Me.Controls.Add(Me.rbSolidLine)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MarkerLineModelFrm"
        Me.Text = "标线建模"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.cbeSolidLine.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.cbeDashedLine.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents rbSolidLine As RadioButton
    Friend WithEvents rbDashedLine As RadioButton
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents cbeSolidLine As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents cbeDashedLine As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents btnPickCurve As Button
    Friend WithEvents tbDiatance As TextBox
End Class
