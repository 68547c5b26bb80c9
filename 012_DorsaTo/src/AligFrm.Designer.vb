<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AligFrm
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.rbTop = New System.Windows.Forms.RadioButton()
        Me.rbCenter = New System.Windows.Forms.RadioButton()
        Me.rbBottom = New System.Windows.Forms.RadioButton()
        Me.btnAlign = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.groupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'groupBox1
        '
        Me.groupBox1.Controls.Add(Me.rbTop)
        Me.groupBox1.Controls.Add(Me.rbCenter)
        Me.groupBox1.Controls.Add(Me.rbBottom)
        Me.groupBox1.Location = New System.Drawing.Point(12, 12)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(220, 50)
        Me.groupBox1.TabIndex = 0
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "对齐方式"
        '
        'rbTop
        '
        Me.rbTop.AutoSize = True
        Me.rbTop.Location = New System.Drawing.Point(10, 20)
        Me.rbTop.Name = "rbTop"
        Me.rbTop.TabIndex = 0
        Me.rbTop.Text = "顶对齐"
        '
        'rbCenter
        '
        Me.rbCenter.AutoSize = True
        Me.rbCenter.Checked = True
        Me.rbCenter.Location = New System.Drawing.Point(80, 20)
        Me.rbCenter.Name = "rbCenter"
        Me.rbCenter.TabIndex = 1
        Me.rbCenter.TabStop = True
        Me.rbCenter.Text = "中对齐"
        '
        'rbBottom
        '
        Me.rbBottom.AutoSize = True
        Me.rbBottom.Location = New System.Drawing.Point(150, 20)
        Me.rbBottom.Name = "rbBottom"
        Me.rbBottom.TabIndex = 2
        Me.rbBottom.Text = "底对齐"
        '
        'btnAlign
        '
        Me.btnAlign.Location = New System.Drawing.Point(76, 74)
        Me.btnAlign.Name = "btnAlign"
        Me.btnAlign.Size = New System.Drawing.Size(74, 23)
        Me.btnAlign.TabIndex = 1
        Me.btnAlign.Text = "对齐"
        Me.btnAlign.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(158, 74)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(74, 23)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "关闭"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'AligFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(244, 109)
        Me.Controls.Add(Me.groupBox1)
        Me.Controls.Add(Me.btnAlign)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AligFrm"
        Me.Text = "管线对齐"
        Me.groupBox1.ResumeLayout(False)
        Me.groupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents groupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents rbTop As System.Windows.Forms.RadioButton
    Private WithEvents rbCenter As System.Windows.Forms.RadioButton
    Private WithEvents rbBottom As System.Windows.Forms.RadioButton
    Private WithEvents btnAlign As System.Windows.Forms.Button
    Private WithEvents btnClose As System.Windows.Forms.Button
End Class
