<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DrawForm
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
        Me.label1 = New System.Windows.Forms.Label()
        Me.cmbBoxBottom = New System.Windows.Forms.ComboBox()
        Me.txtBottom = New System.Windows.Forms.TextBox()
        Me.label2 = New System.Windows.Forms.Label()
        Me.cmbBoxTop = New System.Windows.Forms.ComboBox()
        Me.txtTop = New System.Windows.Forms.TextBox()
        Me.btnDraw = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(12, 15)
        Me.label1.Name = "label1"
        Me.label1.Text = "底部标高/偏移(mm)"
        '
        'cmbBoxBottom
        '
        Me.cmbBoxBottom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBoxBottom.Location = New System.Drawing.Point(130, 12)
        Me.cmbBoxBottom.Name = "cmbBoxBottom"
        Me.cmbBoxBottom.Size = New System.Drawing.Size(100, 20)
        Me.cmbBoxBottom.TabIndex = 0
        '
        'txtBottom
        '
        Me.txtBottom.Location = New System.Drawing.Point(236, 12)
        Me.txtBottom.Name = "txtBottom"
        Me.txtBottom.Size = New System.Drawing.Size(60, 21)
        Me.txtBottom.TabIndex = 1
        Me.txtBottom.Text = "0"
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(12, 45)
        Me.label2.Name = "label2"
        Me.label2.Text = "顶部标高/偏移(mm)"
        '
        'cmbBoxTop
        '
        Me.cmbBoxTop.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBoxTop.Location = New System.Drawing.Point(130, 42)
        Me.cmbBoxTop.Name = "cmbBoxTop"
        Me.cmbBoxTop.Size = New System.Drawing.Size(100, 20)
        Me.cmbBoxTop.TabIndex = 2
        '
        'txtTop
        '
        Me.txtTop.Location = New System.Drawing.Point(236, 42)
        Me.txtTop.Name = "txtTop"
        Me.txtTop.Size = New System.Drawing.Size(60, 21)
        Me.txtTop.TabIndex = 3
        Me.txtTop.Text = "0"
        '
        'btnDraw
        '
        Me.btnDraw.Location = New System.Drawing.Point(142, 78)
        Me.btnDraw.Name = "btnDraw"
        Me.btnDraw.Size = New System.Drawing.Size(74, 23)
        Me.btnDraw.TabIndex = 4
        Me.btnDraw.Text = "绘制"
        Me.btnDraw.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(222, 78)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(74, 23)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "关闭"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'DrawForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(308, 113)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.cmbBoxBottom)
        Me.Controls.Add(Me.txtBottom)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.cmbBoxTop)
        Me.Controls.Add(Me.txtTop)
        Me.Controls.Add(Me.btnDraw)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DrawForm"
        Me.Text = "绘制立管"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents label1 As System.Windows.Forms.Label
    Private WithEvents cmbBoxBottom As System.Windows.Forms.ComboBox
    Private WithEvents txtBottom As System.Windows.Forms.TextBox
    Private WithEvents label2 As System.Windows.Forms.Label
    Private WithEvents cmbBoxTop As System.Windows.Forms.ComboBox
    Private WithEvents txtTop As System.Windows.Forms.TextBox
    Private WithEvents btnDraw As System.Windows.Forms.Button
    Private WithEvents btnClose As System.Windows.Forms.Button
End Class
