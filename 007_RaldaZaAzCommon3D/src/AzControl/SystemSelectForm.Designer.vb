Namespace AzControl
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SystemSelectForm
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
        btnOK = New System.Windows.Forms.Button()
        btnCancel = New System.Windows.Forms.Button()
        slcSystemSelect = New SystemListControl()
        Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        '确定按钮
        '
        btnOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        btnOK.Location = New System.Drawing.Point(46, 314)
        btnOK.Name = "btnOK"
        btnOK.Size = New System.Drawing.Size(55, 23)
        btnOK.TabIndex = 1
        btnOK.Text = "确定"
        btnOK.UseVisualStyleBackColor = True
        '
        '取消按钮
        '
        btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        btnCancel.Location = New System.Drawing.Point(122, 314)
        btnCancel.Name = "btnCancel"
        btnCancel.Size = New System.Drawing.Size(55, 23)
        btnCancel.TabIndex = 2
        btnCancel.Text = "取消"
        btnCancel.UseVisualStyleBackColor = True
        '
        '节点选择控件
        '
        slcSystemSelect.ActiveSystem = Nothing
        slcSystemSelect.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right
        slcSystemSelect.Location = New System.Drawing.Point(0, 32)
        slcSystemSelect.MultipleSelect = True
        slcSystemSelect.Name = "slcSystemSelect"
        slcSystemSelect.ReadOnly = True
        slcSystemSelect.ShowAddSystemMenu = False
        slcSystemSelect.ShowProjectSystem = True
        slcSystemSelect.Size = New System.Drawing.Size(218, 275)
        slcSystemSelect.SystemManager = Nothing
        slcSystemSelect.TabIndex = 0
        '
        '文本
        '
        Label1.AutoSize = True
        Label1.ForeColor = System.Drawing.Color.Blue
        Label1.Location = New System.Drawing.Point(5, 5)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(197, 24)
        Label1.TabIndex = 3
        Label1.Text = "提示：使用Shif键或Ctrl键可以进行" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "多选。"
        '
        '对话框
        '
        AcceptButton = btnOK
        AutoScaleDimensions = New System.Drawing.SizeF(6F, 12F)
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        CancelButton = btnCancel
        ClientSize = New System.Drawing.Size(219, 342)
        Controls.Add(Label1)
        Controls.Add(btnCancel)
        Controls.Add(btnOK)
        Controls.Add(slcSystemSelect)
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        MaximizeBox = False
        MinimizeBox = False
        Name = "SystemSelectForm"
        ShowIcon = False
        ShowInTaskbar = False
        StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Text = "系统选择"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents slcSystemSelect As SystemListControl
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
End Namespace
