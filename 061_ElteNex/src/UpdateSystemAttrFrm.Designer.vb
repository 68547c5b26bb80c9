<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UpdateSystemAttrFrm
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
        Me.cmbEditName = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cmbEditUpdateValue = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.sbtnOk = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.cmbEditName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbEditUpdateValue.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmbEditName
        '
        Me.cmbEditName.Location = New System.Drawing.Point(12, 22)
        Me.cmbEditName.Name = "cmbEditName"
        Me.cmbEditName.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbEditName.Size = New System.Drawing.Size(100, 20)
        Me.cmbEditName.TabIndex = 0
        '
        'cmbEditUpdateValue
        '
        Me.cmbEditUpdateValue.Location = New System.Drawing.Point(132, 22)
        Me.cmbEditUpdateValue.Name = "cmbEditUpdateValue"
        Me.cmbEditUpdateValue.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbEditUpdateValue.Size = New System.Drawing.Size(172, 20)
        Me.cmbEditUpdateValue.TabIndex = 1
        '
        'sbtnOk
        '
        Me.sbtnOk.Location = New System.Drawing.Point(132, 65)
        Me.sbtnOk.Name = "sbtnOk"
        Me.sbtnOk.Size = New System.Drawing.Size(75, 23)
        Me.sbtnOk.TabIndex = 2
        Me.sbtnOk.Text = "确定"
        '
        'UpdateSystemAttrFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(333, 100)
        Me.Controls.Add(Me.sbtnOk)
        Me.Controls.Add(Me.cmbEditUpdateValue)
        Me.Controls.Add(Me.cmbEditName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "UpdateSystemAttrFrm"
        Me.ShowIcon = False
        Me.Text = "属性批量修改"
        CType(Me.cmbEditName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbEditUpdateValue.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmbEditName As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cmbEditUpdateValue As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents sbtnOk As DevExpress.XtraEditors.SimpleButton
End Class
