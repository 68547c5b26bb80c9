<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RoomSupplementChange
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
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.cb_RoomName = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.btn_GetText = New System.Windows.Forms.Button()
        Me.btn_GetPoint = New System.Windows.Forms.Button()
        Me.btn_GetBox = New System.Windows.Forms.Button()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        CType(Me.cb_RoomName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(13, 13)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(52, 14)
        Me.LabelControl1.TabIndex = 0
        Me.LabelControl1.Text = "房间名称:"
        '
        'cb_RoomName
        '
        Me.cb_RoomName.Location = New System.Drawing.Point(71, 10)
        Me.cb_RoomName.Name = "cb_RoomName"
        Me.cb_RoomName.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cb_RoomName.Size = New System.Drawing.Size(156, 20)
        Me.cb_RoomName.TabIndex = 1
        '
        'btn_GetText
        '
        Me.btn_GetText.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btn_GetText.Location = New System.Drawing.Point(233, 9)
        Me.btn_GetText.Name = "btn_GetText"
        Me.btn_GetText.Size = New System.Drawing.Size(70, 25)
        Me.btn_GetText.TabIndex = 7
        Me.btn_GetText.Text = "拾取"
        Me.btn_GetText.UseVisualStyleBackColor = True
        '
        'btn_GetPoint
        '
        Me.btn_GetPoint.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btn_GetPoint.Location = New System.Drawing.Point(71, 36)
        Me.btn_GetPoint.Name = "btn_GetPoint"
        Me.btn_GetPoint.Size = New System.Drawing.Size(70, 25)
        Me.btn_GetPoint.TabIndex = 8
        Me.btn_GetPoint.Text = "点选"
        Me.btn_GetPoint.UseVisualStyleBackColor = True
        '
        'btn_GetBox
        '
        Me.btn_GetBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btn_GetBox.Location = New System.Drawing.Point(157, 36)
        Me.btn_GetBox.Name = "btn_GetBox"
        Me.btn_GetBox.Size = New System.Drawing.Size(70, 25)
        Me.btn_GetBox.TabIndex = 9
        Me.btn_GetBox.Text = "窗选"
        Me.btn_GetBox.UseVisualStyleBackColor = True
        '
        'LabelControl2
        '
        Me.LabelControl2.Appearance.Font = New System.Drawing.Font("宋体", 11.0!)
        Me.LabelControl2.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LabelControl2.Appearance.Options.UseFont = True
        Me.LabelControl2.Appearance.Options.UseForeColor = True
        Me.LabelControl2.Location = New System.Drawing.Point(12, 67)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(294, 15)
        Me.LabelControl2.TabIndex = 10
        Me.LabelControl2.Text = "友情提示：ESC或右键取消可以退出选择状态"
        '
        'RoomSupplementChange
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(315, 93)
        Me.Controls.Add(Me.LabelControl2)
        Me.Controls.Add(Me.btn_GetBox)
        Me.Controls.Add(Me.btn_GetPoint)
        Me.Controls.Add(Me.btn_GetText)
        Me.Controls.Add(Me.cb_RoomName)
        Me.Controls.Add(Me.LabelControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RoomSupplementChange"
        Me.ShowIcon = False
        Me.Text = "房间补充转化"
        CType(Me.cb_RoomName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cb_RoomName As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents btn_GetText As System.Windows.Forms.Button
    Friend WithEvents btn_GetPoint As System.Windows.Forms.Button
    Friend WithEvents btn_GetBox As System.Windows.Forms.Button
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
End Class
