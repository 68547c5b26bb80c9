<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OrderFrm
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
        Me.cbOrderCharacter1 = New System.Windows.Forms.ComboBox()
        Me.cbOrderCharacter2 = New System.Windows.Forms.ComboBox()
        Me.cbOrderCharacter3 = New System.Windows.Forms.ComboBox()
        Me.cbOrderCharacter4 = New System.Windows.Forms.ComboBox()
        Me.cbOrderCharacter5 = New System.Windows.Forms.ComboBox()
        Me.rbtnAsc1 = New System.Windows.Forms.RadioButton()
        Me.rbtnDesc1 = New System.Windows.Forms.RadioButton()
        Me.rbtnDesc2 = New System.Windows.Forms.RadioButton()
        Me.rbtnAsc2 = New System.Windows.Forms.RadioButton()
        Me.rbtnDesc3 = New System.Windows.Forms.RadioButton()
        Me.rbtnAsc3 = New System.Windows.Forms.RadioButton()
        Me.rbtnDesc4 = New System.Windows.Forms.RadioButton()
        Me.rbtnAsc4 = New System.Windows.Forms.RadioButton()
        Me.rbtnDesc5 = New System.Windows.Forms.RadioButton()
        Me.rbtnAsc5 = New System.Windows.Forms.RadioButton()
        Me.chkIsTotal1 = New System.Windows.Forms.CheckBox()
        Me.chkIsTotal2 = New System.Windows.Forms.CheckBox()
        Me.chkIsTotal3 = New System.Windows.Forms.CheckBox()
        Me.chkIsTotal4 = New System.Windows.Forms.CheckBox()
        Me.chkIsTotal5 = New System.Windows.Forms.CheckBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(24, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "排序方式："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(24, 65)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 12)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "否则按："
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(24, 102)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 12)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "否则按："
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(24, 139)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 12)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "否则按："
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(24, 176)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 12)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "否则按："
        '
        'cbOrderCharacter1
        '
        Me.cbOrderCharacter1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbOrderCharacter1.FormattingEnabled = True
        Me.cbOrderCharacter1.Location = New System.Drawing.Point(96, 28)
        Me.cbOrderCharacter1.Name = "cbOrderCharacter1"
        Me.cbOrderCharacter1.Size = New System.Drawing.Size(121, 20)
        Me.cbOrderCharacter1.TabIndex = 0
        '
        'cbOrderCharacter2
        '
        Me.cbOrderCharacter2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbOrderCharacter2.FormattingEnabled = True
        Me.cbOrderCharacter2.Location = New System.Drawing.Point(96, 62)
        Me.cbOrderCharacter2.Name = "cbOrderCharacter2"
        Me.cbOrderCharacter2.Size = New System.Drawing.Size(121, 20)
        Me.cbOrderCharacter2.TabIndex = 4
        '
        'cbOrderCharacter3
        '
        Me.cbOrderCharacter3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbOrderCharacter3.FormattingEnabled = True
        Me.cbOrderCharacter3.Location = New System.Drawing.Point(96, 99)
        Me.cbOrderCharacter3.Name = "cbOrderCharacter3"
        Me.cbOrderCharacter3.Size = New System.Drawing.Size(121, 20)
        Me.cbOrderCharacter3.TabIndex = 8
        '
        'cbOrderCharacter4
        '
        Me.cbOrderCharacter4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbOrderCharacter4.FormattingEnabled = True
        Me.cbOrderCharacter4.Location = New System.Drawing.Point(96, 136)
        Me.cbOrderCharacter4.Name = "cbOrderCharacter4"
        Me.cbOrderCharacter4.Size = New System.Drawing.Size(121, 20)
        Me.cbOrderCharacter4.TabIndex = 12
        '
        'cbOrderCharacter5
        '
        Me.cbOrderCharacter5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbOrderCharacter5.FormattingEnabled = True
        Me.cbOrderCharacter5.Location = New System.Drawing.Point(96, 173)
        Me.cbOrderCharacter5.Name = "cbOrderCharacter5"
        Me.cbOrderCharacter5.Size = New System.Drawing.Size(121, 20)
        Me.cbOrderCharacter5.TabIndex = 16
        '
        'rbtnAsc1
        '
        Me.rbtnAsc1.AutoCheck = False
        Me.rbtnAsc1.AutoSize = True
        Me.rbtnAsc1.Location = New System.Drawing.Point(260, 32)
        Me.rbtnAsc1.Name = "rbtnAsc1"
        Me.rbtnAsc1.Size = New System.Drawing.Size(47, 16)
        Me.rbtnAsc1.TabIndex = 1
        Me.rbtnAsc1.Text = "升序"
        Me.rbtnAsc1.UseVisualStyleBackColor = True
        '
        'rbtnDesc1
        '
        Me.rbtnDesc1.AutoCheck = False
        Me.rbtnDesc1.AutoSize = True
        Me.rbtnDesc1.Location = New System.Drawing.Point(329, 32)
        Me.rbtnDesc1.Name = "rbtnDesc1"
        Me.rbtnDesc1.Size = New System.Drawing.Size(47, 16)
        Me.rbtnDesc1.TabIndex = 2
        Me.rbtnDesc1.Text = "降序"
        Me.rbtnDesc1.UseVisualStyleBackColor = True
        '
        'rbtnDesc2
        '
        Me.rbtnDesc2.AutoCheck = False
        Me.rbtnDesc2.AutoSize = True
        Me.rbtnDesc2.Location = New System.Drawing.Point(329, 66)
        Me.rbtnDesc2.Name = "rbtnDesc2"
        Me.rbtnDesc2.Size = New System.Drawing.Size(47, 16)
        Me.rbtnDesc2.TabIndex = 6
        Me.rbtnDesc2.Text = "降序"
        Me.rbtnDesc2.UseVisualStyleBackColor = True
        '
        'rbtnAsc2
        '
        Me.rbtnAsc2.AutoCheck = False
        Me.rbtnAsc2.AutoSize = True
        Me.rbtnAsc2.Location = New System.Drawing.Point(260, 66)
        Me.rbtnAsc2.Name = "rbtnAsc2"
        Me.rbtnAsc2.Size = New System.Drawing.Size(47, 16)
        Me.rbtnAsc2.TabIndex = 5
        Me.rbtnAsc2.TabStop = True
        Me.rbtnAsc2.Text = "升序"
        Me.rbtnAsc2.UseVisualStyleBackColor = True
        '
        'rbtnDesc3
        '
        Me.rbtnDesc3.AutoCheck = False
        Me.rbtnDesc3.AutoSize = True
        Me.rbtnDesc3.Location = New System.Drawing.Point(329, 103)
        Me.rbtnDesc3.Name = "rbtnDesc3"
        Me.rbtnDesc3.Size = New System.Drawing.Size(47, 16)
        Me.rbtnDesc3.TabIndex = 10
        Me.rbtnDesc3.Text = "降序"
        Me.rbtnDesc3.UseVisualStyleBackColor = True
        '
        'rbtnAsc3
        '
        Me.rbtnAsc3.AutoCheck = False
        Me.rbtnAsc3.AutoSize = True
        Me.rbtnAsc3.Location = New System.Drawing.Point(260, 103)
        Me.rbtnAsc3.Name = "rbtnAsc3"
        Me.rbtnAsc3.Size = New System.Drawing.Size(47, 16)
        Me.rbtnAsc3.TabIndex = 9
        Me.rbtnAsc3.Text = "升序"
        Me.rbtnAsc3.UseVisualStyleBackColor = True
        '
        'rbtnDesc4
        '
        Me.rbtnDesc4.AutoCheck = False
        Me.rbtnDesc4.AutoSize = True
        Me.rbtnDesc4.Location = New System.Drawing.Point(329, 135)
        Me.rbtnDesc4.Name = "rbtnDesc4"
        Me.rbtnDesc4.Size = New System.Drawing.Size(47, 16)
        Me.rbtnDesc4.TabIndex = 14
        Me.rbtnDesc4.Text = "降序"
        Me.rbtnDesc4.UseVisualStyleBackColor = True
        '
        'rbtnAsc4
        '
        Me.rbtnAsc4.AutoCheck = False
        Me.rbtnAsc4.AutoSize = True
        Me.rbtnAsc4.Location = New System.Drawing.Point(260, 135)
        Me.rbtnAsc4.Name = "rbtnAsc4"
        Me.rbtnAsc4.Size = New System.Drawing.Size(47, 16)
        Me.rbtnAsc4.TabIndex = 13
        Me.rbtnAsc4.Text = "升序"
        Me.rbtnAsc4.UseVisualStyleBackColor = True
        '
        'rbtnDesc5
        '
        Me.rbtnDesc5.AutoCheck = False
        Me.rbtnDesc5.AutoSize = True
        Me.rbtnDesc5.Location = New System.Drawing.Point(329, 172)
        Me.rbtnDesc5.Name = "rbtnDesc5"
        Me.rbtnDesc5.Size = New System.Drawing.Size(47, 16)
        Me.rbtnDesc5.TabIndex = 18
        Me.rbtnDesc5.Text = "降序"
        Me.rbtnDesc5.UseVisualStyleBackColor = True
        '
        'rbtnAsc5
        '
        Me.rbtnAsc5.AutoCheck = False
        Me.rbtnAsc5.AutoSize = True
        Me.rbtnAsc5.Location = New System.Drawing.Point(260, 172)
        Me.rbtnAsc5.Name = "rbtnAsc5"
        Me.rbtnAsc5.Size = New System.Drawing.Size(47, 16)
        Me.rbtnAsc5.TabIndex = 17
        Me.rbtnAsc5.Text = "升序"
        Me.rbtnAsc5.UseVisualStyleBackColor = True
        '
        'chkIsTotal1
        '
        Me.chkIsTotal1.AutoSize = True
        Me.chkIsTotal1.Location = New System.Drawing.Point(418, 32)
        Me.chkIsTotal1.Name = "chkIsTotal1"
        Me.chkIsTotal1.Size = New System.Drawing.Size(120, 16)
        Me.chkIsTotal1.TabIndex = 3
        Me.chkIsTotal1.Text = "按此特征字段合计"
        Me.chkIsTotal1.UseVisualStyleBackColor = True
        '
        'chkIsTotal2
        '
        Me.chkIsTotal2.AutoSize = True
        Me.chkIsTotal2.Location = New System.Drawing.Point(418, 66)
        Me.chkIsTotal2.Name = "chkIsTotal2"
        Me.chkIsTotal2.Size = New System.Drawing.Size(120, 16)
        Me.chkIsTotal2.TabIndex = 7
        Me.chkIsTotal2.Text = "按此特征字段合计"
        Me.chkIsTotal2.UseVisualStyleBackColor = True
        '
        'chkIsTotal3
        '
        Me.chkIsTotal3.AutoSize = True
        Me.chkIsTotal3.Location = New System.Drawing.Point(418, 103)
        Me.chkIsTotal3.Name = "chkIsTotal3"
        Me.chkIsTotal3.Size = New System.Drawing.Size(120, 16)
        Me.chkIsTotal3.TabIndex = 11
        Me.chkIsTotal3.Text = "按此特征字段合计"
        Me.chkIsTotal3.UseVisualStyleBackColor = True
        '
        'chkIsTotal4
        '
        Me.chkIsTotal4.AutoSize = True
        Me.chkIsTotal4.Location = New System.Drawing.Point(418, 135)
        Me.chkIsTotal4.Name = "chkIsTotal4"
        Me.chkIsTotal4.Size = New System.Drawing.Size(120, 16)
        Me.chkIsTotal4.TabIndex = 15
        Me.chkIsTotal4.Text = "按此特征字段合计"
        Me.chkIsTotal4.UseVisualStyleBackColor = True
        '
        'chkIsTotal5
        '
        Me.chkIsTotal5.AutoSize = True
        Me.chkIsTotal5.Location = New System.Drawing.Point(418, 172)
        Me.chkIsTotal5.Name = "chkIsTotal5"
        Me.chkIsTotal5.Size = New System.Drawing.Size(120, 16)
        Me.chkIsTotal5.TabIndex = 19
        Me.chkIsTotal5.Text = "按此特征字段合计"
        Me.chkIsTotal5.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(366, 207)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 20
        Me.btnOK.Text = "确 定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(456, 207)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 21
        Me.btnCancel.Text = "取 消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'OrderFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(559, 242)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.chkIsTotal5)
        Me.Controls.Add(Me.chkIsTotal4)
        Me.Controls.Add(Me.chkIsTotal3)
        Me.Controls.Add(Me.chkIsTotal2)
        Me.Controls.Add(Me.chkIsTotal1)
        Me.Controls.Add(Me.rbtnDesc5)
        Me.Controls.Add(Me.rbtnAsc5)
        Me.Controls.Add(Me.rbtnDesc4)
        Me.Controls.Add(Me.rbtnAsc4)
        Me.Controls.Add(Me.rbtnDesc3)
        Me.Controls.Add(Me.rbtnAsc3)
        Me.Controls.Add(Me.rbtnDesc2)
        Me.Controls.Add(Me.rbtnAsc2)
        Me.Controls.Add(Me.rbtnDesc1)
        Me.Controls.Add(Me.rbtnAsc1)
        Me.Controls.Add(Me.cbOrderCharacter5)
        Me.Controls.Add(Me.cbOrderCharacter4)
        Me.Controls.Add(Me.cbOrderCharacter3)
        Me.Controls.Add(Me.cbOrderCharacter2)
        Me.Controls.Add(Me.cbOrderCharacter1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "OrderFrm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "排序成组"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cbOrderCharacter1 As System.Windows.Forms.ComboBox
    Friend WithEvents cbOrderCharacter2 As System.Windows.Forms.ComboBox
    Friend WithEvents cbOrderCharacter3 As System.Windows.Forms.ComboBox
    Friend WithEvents cbOrderCharacter4 As System.Windows.Forms.ComboBox
    Friend WithEvents cbOrderCharacter5 As System.Windows.Forms.ComboBox
    Friend WithEvents rbtnAsc1 As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnDesc1 As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnDesc2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnAsc2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnDesc3 As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnAsc3 As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnDesc4 As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnAsc4 As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnDesc5 As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnAsc5 As System.Windows.Forms.RadioButton
    Friend WithEvents chkIsTotal1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkIsTotal2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkIsTotal3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkIsTotal4 As System.Windows.Forms.CheckBox
    Friend WithEvents chkIsTotal5 As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
