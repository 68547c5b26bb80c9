<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateDetailViewForm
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cbxDisplayStyle = New System.Windows.Forms.ComboBox
        Me.cbxDetailLevel = New System.Windows.Forms.ComboBox
        Me.cbxScale = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnDrawRegion = New System.Windows.Forms.Button
        Me.btnAxis = New System.Windows.Forms.Button
        Me.cbxViewRange = New System.Windows.Forms.ComboBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.cbxDisplayStyle)
        Me.GroupBox1.Controls.Add(Me.cbxDetailLevel)
        Me.GroupBox1.Controls.Add(Me.cbxScale)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(239, 130)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "视图样式"
        '
        'cbxDisplayStyle
        '
        Me.cbxDisplayStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxDisplayStyle.FormattingEnabled = True
        Me.cbxDisplayStyle.Location = New System.Drawing.Point(112, 88)
        Me.cbxDisplayStyle.Name = "cbxDisplayStyle"
        Me.cbxDisplayStyle.Size = New System.Drawing.Size(100, 20)
        Me.cbxDisplayStyle.TabIndex = 8
        '
        'cbxDetailLevel
        '
        Me.cbxDetailLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxDetailLevel.FormattingEnabled = True
        Me.cbxDetailLevel.Location = New System.Drawing.Point(112, 59)
        Me.cbxDetailLevel.Name = "cbxDetailLevel"
        Me.cbxDetailLevel.Size = New System.Drawing.Size(100, 20)
        Me.cbxDetailLevel.TabIndex = 7
        '
        'cbxScale
        '
        Me.cbxScale.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxScale.FormattingEnabled = True
        Me.cbxScale.Location = New System.Drawing.Point(112, 32)
        Me.cbxScale.Name = "cbxScale"
        Me.cbxScale.Size = New System.Drawing.Size(100, 20)
        Me.cbxScale.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(29, 91)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 12)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "视觉样式："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(29, 62)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "详细程度："
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(29, 35)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "视图比例 1："
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.cbxViewRange)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 148)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(239, 73)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "视图范围"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(29, 35)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(77, 12)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "视图剖切值："
        '
        'btnDrawRegion
        '
        Me.btnDrawRegion.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDrawRegion.Location = New System.Drawing.Point(95, 227)
        Me.btnDrawRegion.Name = "btnDrawRegion"
        Me.btnDrawRegion.Size = New System.Drawing.Size(75, 23)
        Me.btnDrawRegion.TabIndex = 2
        Me.btnDrawRegion.Text = "绘制范围"
        Me.btnDrawRegion.UseVisualStyleBackColor = True
        '
        'btnAxis
        '
        Me.btnAxis.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAxis.Location = New System.Drawing.Point(176, 227)
        Me.btnAxis.Name = "btnAxis"
        Me.btnAxis.Size = New System.Drawing.Size(75, 23)
        Me.btnAxis.TabIndex = 3
        Me.btnAxis.Text = "输入轴号"
        Me.btnAxis.UseVisualStyleBackColor = True
        '
        'cbxViewRange
        '
        Me.cbxViewRange.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxViewRange.FormattingEnabled = True
        Me.cbxViewRange.Location = New System.Drawing.Point(112, 32)
        Me.cbxViewRange.Name = "cbxViewRange"
        Me.cbxViewRange.Size = New System.Drawing.Size(100, 20)
        Me.cbxViewRange.TabIndex = 9
        '
        'CreateDetailViewForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(263, 256)
        Me.Controls.Add(Me.btnAxis)
        Me.Controls.Add(Me.btnDrawRegion)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CreateDetailViewForm"
        Me.ShowIcon = False
        Me.Text = "平面详图"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnDrawRegion As System.Windows.Forms.Button
    Friend WithEvents btnAxis As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cbxScale As System.Windows.Forms.ComboBox
    Friend WithEvents cbxDetailLevel As System.Windows.Forms.ComboBox
    Friend WithEvents cbxDisplayStyle As System.Windows.Forms.ComboBox
    Friend WithEvents cbxViewRange As System.Windows.Forms.ComboBox
End Class
