Namespace AzControl
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SystemEditForm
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
        prgSystem = New System.Windows.Forms.PropertyGrid()
        btnOK = New System.Windows.Forms.Button()
        btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'prgSystem
        '
        prgSystem.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right
        prgSystem.Location = New System.Drawing.Point(0, 0)
        prgSystem.Name = "prgSystem"
        prgSystem.Size = New System.Drawing.Size(229, 326)
        prgSystem.TabIndex = 0
        prgSystem.ToolbarVisible = False
        '
        'btnOK
        '
        btnOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        btnOK.Location = New System.Drawing.Point(26, 341)
        btnOK.Name = "btnOK"
        btnOK.Size = New System.Drawing.Size(75, 23)
        btnOK.TabIndex = 1
        btnOK.Text = "确定"
        btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        btnCancel.Location = New System.Drawing.Point(128, 341)
        btnCancel.Name = "btnCancel"
        btnCancel.Size = New System.Drawing.Size(75, 23)
        btnCancel.TabIndex = 2
        btnCancel.Text = "取消"
        btnCancel.UseVisualStyleBackColor = True
        '
        'SystemEditForm
        '
        AcceptButton = btnOK
        AutoScaleDimensions = New System.Drawing.SizeF(6F, 12F)
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        CancelButton = btnCancel
        ClientSize = New System.Drawing.Size(230, 371)
        Controls.Add(btnCancel)
        Controls.Add(btnOK)
        Controls.Add(prgSystem)
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        MaximizeBox = False
        MinimizeBox = False
        Name = "SystemEditForm"
        ShowIcon = False
        ShowInTaskbar = False
        Text = "系统编辑"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents prgSystem As System.Windows.Forms.PropertyGrid
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
End Namespace
