<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BillQuotaXMTZFrm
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
        Me.BillNavigateControl1 = New RaldaZa.AzCommon3D.AzControl.BillNavigateControl()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'BillNavigateControl1
        '
        Me.BillNavigateControl1.BillQuotaManager = Nothing
        Me.BillNavigateControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BillNavigateControl1.Location = New System.Drawing.Point(0, 0)
        Me.BillNavigateControl1.Name = "BillNavigateControl1"
        Me.BillNavigateControl1.Size = New System.Drawing.Size(778, 296)
        Me.BillNavigateControl1.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.BillNavigateControl1)
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(778, 296)
        Me.Panel1.TabIndex = 1
        '
        'BillQuotaXMTZFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(785, 304)
        Me.Controls.Add(Me.Panel1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BillQuotaXMTZFrm"
        Me.ShowIcon = False
        Me.Text = "编辑工料内容"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BillNavigateControl1 As RaldaZa.AzCommon3D.AzControl.BillNavigateControl
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
