<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProgressForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProgressForm))
        Me.prgTip = New System.Windows.Forms.ProgressBar()
        Me.labelTip = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'prgTip
        '
        Me.prgTip.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.prgTip.Location = New System.Drawing.Point(3, 23)
        Me.prgTip.Name = "prgTip"
        Me.prgTip.Size = New System.Drawing.Size(360, 27)
        Me.prgTip.Step = 1
        Me.prgTip.TabIndex = 3
        '
        'labelTip
        '
        Me.labelTip.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labelTip.Location = New System.Drawing.Point(1, 2)
        Me.labelTip.Name = "labelTip"
        Me.labelTip.Size = New System.Drawing.Size(360, 17)
        Me.labelTip.TabIndex = 2
        Me.labelTip.Text = "进度信息"
        Me.labelTip.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ProgressForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(365, 55)
        Me.Controls.Add(Me.prgTip)
        Me.Controls.Add(Me.labelTip)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ProgressForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents prgTip As System.Windows.Forms.ProgressBar
    Friend WithEvents labelTip As System.Windows.Forms.Label
End Class
