<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MultiLayoutForm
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
        Me.Label5 = New System.Windows.Forms.Label()
        Me.rdoEndToStart = New System.Windows.Forms.RadioButton()
        Me.rdoStartToEnd = New System.Windows.Forms.RadioButton()
        Me.txtEndPosition = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtStartPosition = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnByDistance = New System.Windows.Forms.Button()
        Me.btnByCount = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtSplitDistance = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtSupportCount = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.rdoEndToStart)
        Me.GroupBox1.Controls.Add(Me.rdoStartToEnd)
        Me.GroupBox1.Controls.Add(Me.txtEndPosition)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.txtStartPosition)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(217, 150)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "距离设置"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(20, 124)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(191, 12)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "提示:终止距离为0时,视为管线端点"
        '
        'rdoEndToStart
        '
        Me.rdoEndToStart.AutoSize = True
        Me.rdoEndToStart.Location = New System.Drawing.Point(116, 20)
        Me.rdoEndToStart.Name = "rdoEndToStart"
        Me.rdoEndToStart.Size = New System.Drawing.Size(95, 16)
        Me.rdoEndToStart.TabIndex = 6
        Me.rdoEndToStart.TabStop = True
        Me.rdoEndToStart.Text = "从终点到起点"
        Me.rdoEndToStart.UseVisualStyleBackColor = True
        '
        'rdoStartToEnd
        '
        Me.rdoStartToEnd.AutoSize = True
        Me.rdoStartToEnd.Checked = True
        Me.rdoStartToEnd.Location = New System.Drawing.Point(20, 20)
        Me.rdoStartToEnd.Name = "rdoStartToEnd"
        Me.rdoStartToEnd.Size = New System.Drawing.Size(95, 16)
        Me.rdoStartToEnd.TabIndex = 5
        Me.rdoStartToEnd.TabStop = True
        Me.rdoStartToEnd.Text = "从起点到终点"
        Me.rdoStartToEnd.UseVisualStyleBackColor = True
        '
        'txtEndPosition
        '
        Me.txtEndPosition.Location = New System.Drawing.Point(106, 89)
        Me.txtEndPosition.Name = "txtEndPosition"
        Me.txtEndPosition.Size = New System.Drawing.Size(85, 21)
        Me.txtEndPosition.TabIndex = 4
        Me.txtEndPosition.Text = "0"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(20, 93)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(89, 12)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "终止距离(mm)："
        '
        'txtStartPosition
        '
        Me.txtStartPosition.Location = New System.Drawing.Point(106, 55)
        Me.txtStartPosition.Name = "txtStartPosition"
        Me.txtStartPosition.Size = New System.Drawing.Size(85, 21)
        Me.txtStartPosition.TabIndex = 2
        Me.txtStartPosition.Text = "250"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(20, 59)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "起始距离(mm)："
        '
        'btnByDistance
        '
        Me.btnByDistance.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnByDistance.Location = New System.Drawing.Point(116, 56)
        Me.btnByDistance.Name = "btnByDistance"
        Me.btnByDistance.Size = New System.Drawing.Size(75, 23)
        Me.btnByDistance.TabIndex = 1
        Me.btnByDistance.Text = "按间距布置"
        Me.btnByDistance.UseVisualStyleBackColor = True
        '
        'btnByCount
        '
        Me.btnByCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnByCount.Location = New System.Drawing.Point(114, 54)
        Me.btnByCount.Name = "btnByCount"
        Me.btnByCount.Size = New System.Drawing.Size(75, 23)
        Me.btnByCount.TabIndex = 2
        Me.btnByCount.Text = "按数量布置"
        Me.btnByCount.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtSplitDistance)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.btnByDistance)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 168)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(217, 95)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "按间距布置"
        '
        'txtSplitDistance
        '
        Me.txtSplitDistance.Location = New System.Drawing.Point(106, 24)
        Me.txtSplitDistance.Name = "txtSplitDistance"
        Me.txtSplitDistance.Size = New System.Drawing.Size(85, 21)
        Me.txtSplitDistance.TabIndex = 5
        Me.txtSplitDistance.Text = "4000"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(20, 28)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(89, 12)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "分布间距(mm)："
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtSupportCount)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.btnByCount)
        Me.GroupBox3.Location = New System.Drawing.Point(14, 269)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(215, 89)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "按数量布置"
        '
        'txtSupportCount
        '
        Me.txtSupportCount.Location = New System.Drawing.Point(104, 23)
        Me.txtSupportCount.Name = "txtSupportCount"
        Me.txtSupportCount.Size = New System.Drawing.Size(85, 21)
        Me.txtSupportCount.TabIndex = 7
        Me.txtSupportCount.Text = "5"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(18, 27)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 12)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "支吊架个数："
        '
        'MultiLayoutForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(241, 370)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MultiLayoutForm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "批量布置"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnByDistance As System.Windows.Forms.Button
    Friend WithEvents btnByCount As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtStartPosition As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtSplitDistance As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtSupportCount As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents rdoEndToStart As System.Windows.Forms.RadioButton
    Friend WithEvents rdoStartToEnd As System.Windows.Forms.RadioButton
    Friend WithEvents txtEndPosition As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
