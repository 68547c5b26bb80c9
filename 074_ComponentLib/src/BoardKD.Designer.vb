<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BoardKD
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
        Me.Shape = New System.Windows.Forms.RadioButton()
        Me.Circle = New System.Windows.Forms.RadioButton()
        Me.Rectangle = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Shape)
        Me.GroupBox1.Controls.Add(Me.Circle)
        Me.GroupBox1.Controls.Add(Me.Rectangle)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(192, 100)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "选择方式"
        '
        'Shape
        '
        Me.Shape.AutoSize = True
        Me.Shape.Location = New System.Drawing.Point(25, 64)
        Me.Shape.Name = "Shape"
        Me.Shape.Size = New System.Drawing.Size(47, 16)
        Me.Shape.TabIndex = 0
        Me.Shape.TabStop = True
        Me.Shape.Text = "异性"
        Me.Shape.UseVisualStyleBackColor = True
        '
        'Circle
        '
        Me.Circle.AutoSize = True
        Me.Circle.Location = New System.Drawing.Point(25, 42)
        Me.Circle.Name = "Circle"
        Me.Circle.Size = New System.Drawing.Size(47, 16)
        Me.Circle.TabIndex = 0
        Me.Circle.TabStop = True
        Me.Circle.Text = "圆形"
        Me.Circle.UseVisualStyleBackColor = True
        '
        'Rectangle
        '
        Me.Rectangle.AutoSize = True
        Me.Rectangle.Location = New System.Drawing.Point(25, 20)
        Me.Rectangle.Name = "Rectangle"
        Me.Rectangle.Size = New System.Drawing.Size(47, 16)
        Me.Rectangle.TabIndex = 0
        Me.Rectangle.TabStop = True
        Me.Rectangle.Text = "矩形"
        Me.Rectangle.UseVisualStyleBackColor = True
        '
        'BoardKD
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(225, 123)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BoardKD"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "板上开洞"
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Shape As System.Windows.Forms.RadioButton
    Friend WithEvents Circle As System.Windows.Forms.RadioButton
    Friend WithEvents Rectangle As System.Windows.Forms.RadioButton
End Class
