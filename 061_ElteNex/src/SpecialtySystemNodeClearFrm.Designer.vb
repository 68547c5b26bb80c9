<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SpecialtySystemNodeClearFrm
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.sbtnClerNode = New DevExpress.XtraEditors.SimpleButton()
        Me.sbtnClearSpercialty = New DevExpress.XtraEditors.SimpleButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(31, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(305, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "点击[清除节点]按钮将删除管段系统结构下的所有结构节点"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(31, 55)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(341, 12)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "点击[清除专业系统]按钮将删除所有专业分类下的管段系统节点"
        '
        'sbtnClerNode
        '
        Me.sbtnClerNode.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.sbtnClerNode.Location = New System.Drawing.Point(57, 120)
        Me.sbtnClerNode.Name = "sbtnClerNode"
        Me.sbtnClerNode.Size = New System.Drawing.Size(93, 23)
        Me.sbtnClerNode.TabIndex = 9
        Me.sbtnClerNode.Text = "清除节点"
        '
        'sbtnClearSpercialty
        '
        Me.sbtnClearSpercialty.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.sbtnClearSpercialty.Location = New System.Drawing.Point(197, 120)
        Me.sbtnClearSpercialty.Name = "sbtnClearSpercialty"
        Me.sbtnClearSpercialty.Size = New System.Drawing.Size(96, 23)
        Me.sbtnClearSpercialty.TabIndex = 9
        Me.sbtnClearSpercialty.Text = "清除专业系统"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(31, 84)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(233, 12)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "本操作无法撤结，请谨慎使用本功能！！！！"
        '
        'SpecialtySystemNodeClearFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(395, 165)
        Me.Controls.Add(Me.sbtnClearSpercialty)
        Me.Controls.Add(Me.sbtnClerNode)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SpecialtySystemNodeClearFrm"
        Me.ShowIcon = False
        Me.Text = "系统节点清理"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents sbtnClerNode As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbtnClearSpercialty As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Label3 As Label
End Class
