<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CopyQdCl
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CopyQdCl))
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.BtnOk = New System.Windows.Forms.Button()
        Me.RadioBtnCype = New System.Windows.Forms.RadioButton()
        Me.RadioBtnNO = New System.Windows.Forms.RadioButton()
        Me.RadioBtnAdd = New System.Windows.Forms.RadioButton()
        Me.GroupBoxCheck = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBoxCheck.SuspendLayout()
        Me.SuspendLayout()
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.ForeColor = System.Drawing.Color.DarkMagenta
        Me.CheckBox1.Location = New System.Drawing.Point(12, 154)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(276, 16)
        Me.CheckBox1.TabIndex = 2
        Me.CheckBox1.Text = "后续遇到此情况，均按本方式处理，不再提示。"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'BtnOk
        '
        Me.BtnOk.Location = New System.Drawing.Point(140, 176)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(75, 23)
        Me.BtnOk.TabIndex = 4
        Me.BtnOk.Text = "确定"
        Me.BtnOk.UseVisualStyleBackColor = True
        '
        'RadioBtnCype
        '
        Me.RadioBtnCype.AutoSize = True
        Me.RadioBtnCype.Location = New System.Drawing.Point(6, 20)
        Me.RadioBtnCype.Name = "RadioBtnCype"
        Me.RadioBtnCype.Size = New System.Drawing.Size(377, 16)
        Me.RadioBtnCype.TabIndex = 5
        Me.RadioBtnCype.Text = "1、覆盖本工程的清单及其定额，本工程其他构件如有套用将被清空"
        Me.RadioBtnCype.UseVisualStyleBackColor = True
        '
        'RadioBtnNO
        '
        Me.RadioBtnNO.AutoSize = True
        Me.RadioBtnNO.Location = New System.Drawing.Point(6, 42)
        Me.RadioBtnNO.Name = "RadioBtnNO"
        Me.RadioBtnNO.Size = New System.Drawing.Size(281, 16)
        Me.RadioBtnNO.TabIndex = 6
        Me.RadioBtnNO.Text = "2、不覆盖本工程清单，导入构件后重套清单定额"
        Me.RadioBtnNO.UseVisualStyleBackColor = True
        '
        'RadioBtnAdd
        '
        Me.RadioBtnAdd.AutoSize = True
        Me.RadioBtnAdd.Checked = True
        Me.RadioBtnAdd.Location = New System.Drawing.Point(6, 64)
        Me.RadioBtnAdd.Name = "RadioBtnAdd"
        Me.RadioBtnAdd.Size = New System.Drawing.Size(197, 16)
        Me.RadioBtnAdd.TabIndex = 7
        Me.RadioBtnAdd.TabStop = True
        Me.RadioBtnAdd.Text = "3、添加新的清单，清单编码另编"
        Me.RadioBtnAdd.UseVisualStyleBackColor = True
        '
        'GroupBoxCheck
        '
        Me.GroupBoxCheck.Controls.Add(Me.RadioBtnCype)
        Me.GroupBoxCheck.Controls.Add(Me.RadioBtnNO)
        Me.GroupBoxCheck.Controls.Add(Me.RadioBtnAdd)
        Me.GroupBoxCheck.Location = New System.Drawing.Point(12, 50)
        Me.GroupBoxCheck.Name = "GroupBoxCheck"
        Me.GroupBoxCheck.Size = New System.Drawing.Size(384, 98)
        Me.GroupBoxCheck.TabIndex = 10
        Me.GroupBoxCheck.TabStop = False
        Me.GroupBoxCheck.Text = "请选择处理方式:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 12)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Label1"
        '
        'CopyQdCl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(408, 229)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.GroupBoxCheck)
        Me.Controls.Add(Me.BtnOk)
        Me.Controls.Add(Me.CheckBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CopyQdCl"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "导入构件，清单定额不对应处理方式选择"
        Me.GroupBoxCheck.ResumeLayout(False)
        Me.GroupBoxCheck.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents BtnOk As System.Windows.Forms.Button
    Friend WithEvents RadioBtnCype As System.Windows.Forms.RadioButton
    Friend WithEvents RadioBtnNO As System.Windows.Forms.RadioButton
    Friend WithEvents RadioBtnAdd As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBoxCheck As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
