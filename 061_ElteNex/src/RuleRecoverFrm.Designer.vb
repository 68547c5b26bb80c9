<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RuleRecoverFrm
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rbtnCptType = New System.Windows.Forms.RadioButton()
        Me.rbtnProje = New System.Windows.Forms.RadioButton()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCanle = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbtnProje)
        Me.GroupBox1.Controls.Add(Me.rbtnCptType)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 100)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "应用规则范围"
        '
        'rbtnCptType
        '
        Me.rbtnCptType.AutoSize = True
        Me.rbtnCptType.Checked = True
        Me.rbtnCptType.Location = New System.Drawing.Point(52, 29)
        Me.rbtnCptType.Name = "rbtnCptType"
        Me.rbtnCptType.Size = New System.Drawing.Size(71, 16)
        Me.rbtnCptType.TabIndex = 0
        Me.rbtnCptType.TabStop = True
        Me.rbtnCptType.Text = "构件类型"
        Me.rbtnCptType.UseVisualStyleBackColor = True
        '
        'rbtnProje
        '
        Me.rbtnProje.AutoSize = True
        Me.rbtnProje.Location = New System.Drawing.Point(52, 61)
        Me.rbtnProje.Name = "rbtnProje"
        Me.rbtnProje.Size = New System.Drawing.Size(71, 16)
        Me.rbtnProje.TabIndex = 0
        Me.rbtnProje.Text = "整个工程"
        Me.rbtnProje.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(32, 134)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "确定(&O)"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCanle
        '
        Me.btnCanle.Location = New System.Drawing.Point(113, 134)
        Me.btnCanle.Name = "btnCanle"
        Me.btnCanle.Size = New System.Drawing.Size(75, 23)
        Me.btnCanle.TabIndex = 2
        Me.btnCanle.Text = "取消(&C)"
        Me.btnCanle.UseVisualStyleBackColor = True
        '
        'RuleRecoverFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(227, 174)
        Me.Controls.Add(Me.btnCanle)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RuleRecoverFrm"
        Me.ShowIcon = False
        Me.Text = "还原规则"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents rbtnProje As RadioButton
    Friend WithEvents rbtnCptType As RadioButton
    Friend WithEvents btnOk As Button
    Friend WithEvents btnCanle As Button
End Class
