<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FloorForm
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
    Me.btnOpen = New System.Windows.Forms.Button()
    Me.groupBox3 = New System.Windows.Forms.GroupBox()
    Me.ListBox1 = New System.Windows.Forms.ListBox()
    Me.groupBox3.SuspendLayout()
    Me.SuspendLayout()
    '
    'btnClose
    '
    Me.btnClose.Location = New System.Drawing.Point(232, 252)
    Me.btnClose.Name = "btnClose"
    Me.btnClose.Size = New System.Drawing.Size(75, 23)
    Me.btnClose.TabIndex = 18
    Me.btnClose.Text = "关闭"
    Me.btnClose.UseVisualStyleBackColor = True
    '
    'btnOpen
    '
    Me.btnOpen.Location = New System.Drawing.Point(82, 252)
    Me.btnOpen.Name = "btnOpen"
    Me.btnOpen.Size = New System.Drawing.Size(75, 23)
    Me.btnOpen.TabIndex = 17
    Me.btnOpen.Text = "打开"
    Me.btnOpen.UseVisualStyleBackColor = True
    '
    'groupBox3
    '
    Me.groupBox3.Controls.Add(Me.ListBox1)
    Me.groupBox3.Location = New System.Drawing.Point(12, 12)
    Me.groupBox3.Name = "groupBox3"
    Me.groupBox3.Size = New System.Drawing.Size(366, 233)
    Me.groupBox3.TabIndex = 16
    Me.groupBox3.TabStop = False
    Me.groupBox3.Text = "楼层选择"
    '
    'ListBox1
    '
    Me.ListBox1.BackColor = System.Drawing.SystemColors.HighlightText
    Me.ListBox1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ListBox1.FormattingEnabled = True
    Me.ListBox1.ItemHeight = 12
    Me.ListBox1.Location = New System.Drawing.Point(3, 17)
    Me.ListBox1.Name = "ListBox1"
    Me.ListBox1.Size = New System.Drawing.Size(360, 213)
    Me.ListBox1.TabIndex = 3
    '
    'FloorForm
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(390, 287)
    Me.Controls.Add(Me.btnClose)
    Me.Controls.Add(Me.btnOpen)
    Me.Controls.Add(Me.groupBox3)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "FloorForm"
    Me.ShowIcon = False
    Me.Text = "选择平面"
    Me.groupBox3.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Private WithEvents btnClose As System.Windows.Forms.Button
  Private WithEvents btnOpen As System.Windows.Forms.Button
  Private WithEvents groupBox3 As System.Windows.Forms.GroupBox
  Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
End Class
