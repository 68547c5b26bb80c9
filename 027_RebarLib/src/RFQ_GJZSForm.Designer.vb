<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RFQ_GJZSForm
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
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.pnlsrc = New System.Windows.Forms.Panel()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.pnlsrc)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(508, 431)
        Me.Panel1.TabIndex = 0
        '
        'pnlsrc
        '
        Me.pnlsrc.BackColor = System.Drawing.Color.Black
        Me.pnlsrc.Location = New System.Drawing.Point(363, 327)
        Me.pnlsrc.Name = "pnlsrc"
        Me.pnlsrc.Size = New System.Drawing.Size(145, 104)
        Me.pnlsrc.TabIndex = 27
        Me.pnlsrc.Visible = False
        '
        'RFQ_GJZSForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(508, 431)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "RFQ_GJZSForm"
        Me.Text = "RFQ_GJZSForm"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents pnlsrc As Panel
End Class
