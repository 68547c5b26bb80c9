<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DrawGDForm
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
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnDraw = New System.Windows.Forms.Button()
        Me.groupBox4 = New System.Windows.Forms.GroupBox()
        Me.txtBottom = New System.Windows.Forms.TextBox()
        Me.txtTop = New System.Windows.Forms.TextBox()
        Me.cmbBoxTop = New System.Windows.Forms.ComboBox()
        Me.label13 = New System.Windows.Forms.Label()
        Me.cmbBoxBottom = New System.Windows.Forms.ComboBox()
        Me.label2 = New System.Windows.Forms.Label()
        Me.label11 = New System.Windows.Forms.Label()
        Me.label12 = New System.Windows.Forms.Label()
        Me.groupBox3 = New System.Windows.Forms.GroupBox()
        Me.cmbBoxWidth = New System.Windows.Forms.ComboBox()
        Me.cmbBoxSys = New System.Windows.Forms.ComboBox()
        Me.label8 = New System.Windows.Forms.Label()
        Me.label5 = New System.Windows.Forms.Label()
        Me.cmbBoxType = New System.Windows.Forms.ComboBox()
        Me.label4 = New System.Windows.Forms.Label()
        Me.groupBox4.SuspendLayout()
        Me.groupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(140, 294)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 19
        Me.btnClose.Text = "关闭"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnDraw
        '
        Me.btnDraw.Location = New System.Drawing.Point(35, 294)
        Me.btnDraw.Name = "btnDraw"
        Me.btnDraw.Size = New System.Drawing.Size(75, 23)
        Me.btnDraw.TabIndex = 18
        Me.btnDraw.Text = "布置"
        Me.btnDraw.UseVisualStyleBackColor = True
        '
        'groupBox4
        '
        Me.groupBox4.Controls.Add(Me.txtBottom)
        Me.groupBox4.Controls.Add(Me.txtTop)
        Me.groupBox4.Controls.Add(Me.cmbBoxTop)
        Me.groupBox4.Controls.Add(Me.label13)
        Me.groupBox4.Controls.Add(Me.cmbBoxBottom)
        Me.groupBox4.Controls.Add(Me.label2)
        Me.groupBox4.Controls.Add(Me.label11)
        Me.groupBox4.Controls.Add(Me.label12)
        Me.groupBox4.Location = New System.Drawing.Point(15, 140)
        Me.groupBox4.Name = "groupBox4"
        Me.groupBox4.Size = New System.Drawing.Size(218, 136)
        Me.groupBox4.TabIndex = 17
        Me.groupBox4.TabStop = False
        Me.groupBox4.Text = "高度设置"
        '
        'txtBottom
        '
        Me.txtBottom.Location = New System.Drawing.Point(81, 103)
        Me.txtBottom.Name = "txtBottom"
        Me.txtBottom.Size = New System.Drawing.Size(120, 21)
        Me.txtBottom.TabIndex = 24
        Me.txtBottom.Text = "0"
        '
        'txtTop
        '
        Me.txtTop.Location = New System.Drawing.Point(79, 47)
        Me.txtTop.Name = "txtTop"
        Me.txtTop.Size = New System.Drawing.Size(121, 21)
        Me.txtTop.TabIndex = 24
        Me.txtTop.Text = "0"
        '
        'cmbBoxTop
        '
        Me.cmbBoxTop.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBoxTop.FormattingEnabled = True
        Me.cmbBoxTop.Location = New System.Drawing.Point(79, 20)
        Me.cmbBoxTop.Name = "cmbBoxTop"
        Me.cmbBoxTop.Size = New System.Drawing.Size(121, 20)
        Me.cmbBoxTop.TabIndex = 7
        '
        'label13
        '
        Me.label13.AutoSize = True
        Me.label13.Location = New System.Drawing.Point(20, 24)
        Me.label13.Name = "label13"
        Me.label13.Size = New System.Drawing.Size(53, 12)
        Me.label13.TabIndex = 22
        Me.label13.Text = "顶部参照"
        '
        'cmbBoxBottom
        '
        Me.cmbBoxBottom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBoxBottom.FormattingEnabled = True
        Me.cmbBoxBottom.Location = New System.Drawing.Point(80, 75)
        Me.cmbBoxBottom.Name = "cmbBoxBottom"
        Me.cmbBoxBottom.Size = New System.Drawing.Size(121, 20)
        Me.cmbBoxBottom.TabIndex = 9
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(19, 52)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(53, 12)
        Me.label2.TabIndex = 23
        Me.label2.Text = "偏移(mm)"
        '
        'label11
        '
        Me.label11.AutoSize = True
        Me.label11.Location = New System.Drawing.Point(21, 80)
        Me.label11.Name = "label11"
        Me.label11.Size = New System.Drawing.Size(53, 12)
        Me.label11.TabIndex = 22
        Me.label11.Text = "底部参照"
        '
        'label12
        '
        Me.label12.AutoSize = True
        Me.label12.Location = New System.Drawing.Point(20, 106)
        Me.label12.Name = "label12"
        Me.label12.Size = New System.Drawing.Size(53, 12)
        Me.label12.TabIndex = 23
        Me.label12.Text = "偏移(mm)"
        '
        'groupBox3
        '
        Me.groupBox3.Controls.Add(Me.cmbBoxWidth)
        Me.groupBox3.Controls.Add(Me.cmbBoxSys)
        Me.groupBox3.Controls.Add(Me.label8)
        Me.groupBox3.Controls.Add(Me.label5)
        Me.groupBox3.Controls.Add(Me.cmbBoxType)
        Me.groupBox3.Controls.Add(Me.label4)
        Me.groupBox3.Location = New System.Drawing.Point(15, 12)
        Me.groupBox3.Name = "groupBox3"
        Me.groupBox3.Size = New System.Drawing.Size(218, 112)
        Me.groupBox3.TabIndex = 16
        Me.groupBox3.TabStop = False
        Me.groupBox3.Text = "管道设置"
        '
        'cmbBoxWidth
        '
        Me.cmbBoxWidth.FormattingEnabled = True
        Me.cmbBoxWidth.Items.AddRange(New Object() {"随连接管尺寸", "15", "20", "25", "32", "40", "50", "65", "80", "90", "100", "125", "150", "200", "250", "300", "350", "400", "450", "500", "550", "600"})
        Me.cmbBoxWidth.Location = New System.Drawing.Point(79, 77)
        Me.cmbBoxWidth.Name = "cmbBoxWidth"
        Me.cmbBoxWidth.Size = New System.Drawing.Size(121, 20)
        Me.cmbBoxWidth.TabIndex = 5
        '
        'cmbBoxSys
        '
        Me.cmbBoxSys.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBoxSys.FormattingEnabled = True
        Me.cmbBoxSys.Location = New System.Drawing.Point(79, 48)
        Me.cmbBoxSys.Name = "cmbBoxSys"
        Me.cmbBoxSys.Size = New System.Drawing.Size(121, 20)
        Me.cmbBoxSys.TabIndex = 3
        '
        'label8
        '
        Me.label8.AutoSize = True
        Me.label8.Location = New System.Drawing.Point(20, 80)
        Me.label8.Name = "label8"
        Me.label8.Size = New System.Drawing.Size(53, 12)
        Me.label8.TabIndex = 18
        Me.label8.Text = "直径(mm)"
        '
        'label5
        '
        Me.label5.AutoSize = True
        Me.label5.Location = New System.Drawing.Point(20, 51)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(53, 12)
        Me.label5.TabIndex = 18
        Me.label5.Text = "管道系统"
        '
        'cmbBoxType
        '
        Me.cmbBoxType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBoxType.FormattingEnabled = True
        Me.cmbBoxType.Location = New System.Drawing.Point(80, 20)
        Me.cmbBoxType.Name = "cmbBoxType"
        Me.cmbBoxType.Size = New System.Drawing.Size(121, 20)
        Me.cmbBoxType.TabIndex = 2
        '
        'label4
        '
        Me.label4.AutoSize = True
        Me.label4.Location = New System.Drawing.Point(20, 23)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(53, 12)
        Me.label4.TabIndex = 2
        Me.label4.Text = "管道类型"
        '
        'DrawGDForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(249, 332)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnDraw)
        Me.Controls.Add(Me.groupBox4)
        Me.Controls.Add(Me.groupBox3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DrawGDForm"
        Me.ShowIcon = False
        Me.Text = "绘制立管"
        Me.groupBox4.ResumeLayout(False)
        Me.groupBox4.PerformLayout()
        Me.groupBox3.ResumeLayout(False)
        Me.groupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents btnClose As System.Windows.Forms.Button
    Private WithEvents btnDraw As System.Windows.Forms.Button
    Private WithEvents groupBox4 As System.Windows.Forms.GroupBox
    Private WithEvents txtBottom As System.Windows.Forms.TextBox
    Private WithEvents txtTop As System.Windows.Forms.TextBox
    Private WithEvents cmbBoxTop As System.Windows.Forms.ComboBox
    Private WithEvents label13 As System.Windows.Forms.Label
    Private WithEvents cmbBoxBottom As System.Windows.Forms.ComboBox
    Private WithEvents label2 As System.Windows.Forms.Label
    Private WithEvents label11 As System.Windows.Forms.Label
    Private WithEvents label12 As System.Windows.Forms.Label
    Private WithEvents groupBox3 As System.Windows.Forms.GroupBox
    Private WithEvents cmbBoxWidth As System.Windows.Forms.ComboBox
    Private WithEvents cmbBoxSys As System.Windows.Forms.ComboBox
    Private WithEvents label8 As System.Windows.Forms.Label
    Private WithEvents label5 As System.Windows.Forms.Label
    Private WithEvents cmbBoxType As System.Windows.Forms.ComboBox
    Private WithEvents label4 As System.Windows.Forms.Label
End Class
