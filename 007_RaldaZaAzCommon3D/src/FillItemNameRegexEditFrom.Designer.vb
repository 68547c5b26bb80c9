<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FillItemNameRegexEditFrom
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
        Me.lblRegexEdit = New System.Windows.Forms.Label()
        Me.sbtnConfirm = New DevExpress.XtraEditors.SimpleButton()
        Me.sbtnCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.lblItemProperty = New System.Windows.Forms.Label()
        Me.txtRegexEdit = New DevExpress.XtraEditors.TextEdit()
        Me.txtItemProperty = New DevExpress.XtraEditors.TextEdit()
        CType(Me.txtRegexEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtItemProperty.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblRegexEdit
        '
        Me.lblRegexEdit.AutoSize = True
        Me.lblRegexEdit.Location = New System.Drawing.Point(12, 29)
        Me.lblRegexEdit.Name = "lblRegexEdit"
        Me.lblRegexEdit.Size = New System.Drawing.Size(71, 12)
        Me.lblRegexEdit.TabIndex = 1
        Me.lblRegexEdit.Text = "正则表达式:"
        '
        'sbtnConfirm
        '
        Me.sbtnConfirm.Location = New System.Drawing.Point(72, 94)
        Me.sbtnConfirm.Name = "sbtnConfirm"
        Me.sbtnConfirm.Size = New System.Drawing.Size(67, 23)
        Me.sbtnConfirm.TabIndex = 2
        Me.sbtnConfirm.Text = "确定"
        '
        'sbtnCancel
        '
        Me.sbtnCancel.Location = New System.Drawing.Point(189, 94)
        Me.sbtnCancel.Name = "sbtnCancel"
        Me.sbtnCancel.Size = New System.Drawing.Size(67, 23)
        Me.sbtnCancel.TabIndex = 3
        Me.sbtnCancel.Text = "取消"
        '
        'lblItemProperty
        '
        Me.lblItemProperty.AutoSize = True
        Me.lblItemProperty.Location = New System.Drawing.Point(12, 69)
        Me.lblItemProperty.Name = "lblItemProperty"
        Me.lblItemProperty.Size = New System.Drawing.Size(59, 12)
        Me.lblItemProperty.TabIndex = 4
        Me.lblItemProperty.Text = "替换格式:"
        '
        'txtRegexEdit
        '
        Me.txtRegexEdit.Location = New System.Drawing.Point(89, 24)
        Me.txtRegexEdit.Name = "txtRegexEdit"
        Me.txtRegexEdit.Size = New System.Drawing.Size(212, 20)
        Me.txtRegexEdit.TabIndex = 5
        '
        'txtItemProperty
        '
        Me.txtItemProperty.Location = New System.Drawing.Point(89, 64)
        Me.txtItemProperty.Name = "txtItemProperty"
        Me.txtItemProperty.Size = New System.Drawing.Size(212, 20)
        Me.txtItemProperty.TabIndex = 6
        '
        'FillItemNameRegexEditFrom
        '
        Me.AcceptButton = Me.sbtnConfirm
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(333, 129)
        Me.Controls.Add(Me.txtItemProperty)
        Me.Controls.Add(Me.txtRegexEdit)
        Me.Controls.Add(Me.lblItemProperty)
        Me.Controls.Add(Me.sbtnCancel)
        Me.Controls.Add(Me.sbtnConfirm)
        Me.Controls.Add(Me.lblRegexEdit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FillItemNameRegexEditFrom"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "选中填充"
        CType(Me.txtRegexEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtItemProperty.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblRegexEdit As Label
    Friend WithEvents sbtnConfirm As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbtnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblItemProperty As Label
    Friend WithEvents txtRegexEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtItemProperty As DevExpress.XtraEditors.TextEdit
End Class
