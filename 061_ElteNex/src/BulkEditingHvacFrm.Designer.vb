Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Mask
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BulkEditingHvacFrm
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
        Me.sbtnConfirm = New DevExpress.XtraEditors.SimpleButton()
        Me.sbtnCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtHangerDiameter = New DevExpress.XtraEditors.TextEdit()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmboxMaterial = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cmboxSystemType = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cmboxSpecialityType = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        CType(Me.txtHangerDiameter.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmboxMaterial.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmboxSystemType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmboxSpecialityType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'sbtnConfirm
        '
        Me.sbtnConfirm.Location = New System.Drawing.Point(144, 175)
        Me.sbtnConfirm.Name = "sbtnConfirm"
        Me.sbtnConfirm.Size = New System.Drawing.Size(75, 23)
        Me.sbtnConfirm.TabIndex = 9
        Me.sbtnConfirm.Text = "确定"
        '
        'sbtnCancel
        '
        Me.sbtnCancel.Location = New System.Drawing.Point(30, 175)
        Me.sbtnCancel.Name = "sbtnCancel"
        Me.sbtnCancel.Size = New System.Drawing.Size(75, 23)
        Me.sbtnCancel.TabIndex = 8
        Me.sbtnCancel.Text = "取消"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtHangerDiameter)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.cmboxMaterial)
        Me.GroupBox1.Controls.Add(Me.cmboxSystemType)
        Me.GroupBox1.Controls.Add(Me.cmboxSpecialityType)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(224, 148)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        '
        'txtHangerDiameter
        '
        Me.txtHangerDiameter.Location = New System.Drawing.Point(93, 111)
        Me.txtHangerDiameter.Name = "txtHangerDiameter"
        Me.txtHangerDiameter.Properties.Mask.EditMask = "\d+"
        Me.txtHangerDiameter.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.RegEx
        Me.txtHangerDiameter.Properties.Mask.UseMaskAsDisplayFormat = True
        Me.txtHangerDiameter.Size = New System.Drawing.Size(114, 20)
        Me.txtHangerDiameter.TabIndex = 10
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 114)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "吊架规格："
        '
        'cmboxMaterial
        '
        Me.cmboxMaterial.Location = New System.Drawing.Point(93, 81)
        Me.cmboxMaterial.Name = "cmboxMaterial"
        Me.cmboxMaterial.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmboxMaterial.Properties.Items.AddRange(New Object() {"未定义", "铸铁", "碳钢", "不锈钢", "铜", "塑料", "铝"})
        Me.cmboxMaterial.Size = New System.Drawing.Size(114, 20)
        Me.cmboxMaterial.TabIndex = 8
        '
        'cmboxSystemType
        '
        Me.cmboxSystemType.Location = New System.Drawing.Point(93, 53)
        Me.cmboxSystemType.Name = "cmboxSystemType"
        Me.cmboxSystemType.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmboxSystemType.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmboxSystemType.Size = New System.Drawing.Size(114, 20)
        Me.cmboxSystemType.TabIndex = 7
        '
        'cmboxSpecialityType
        '
        Me.cmboxSpecialityType.Location = New System.Drawing.Point(93, 25)
        Me.cmboxSpecialityType.Name = "cmboxSpecialityType"
        Me.cmboxSpecialityType.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmboxSpecialityType.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmboxSpecialityType.Size = New System.Drawing.Size(114, 20)
        Me.cmboxSpecialityType.TabIndex = 6
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(40, 82)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(41, 12)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "材　质"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(16, 56)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(65, 12)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "系统类型："
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(16, 29)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 12)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "专业类型："
        '
        'BulkEditingHvacFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(250, 212)
        Me.Controls.Add(Me.sbtnConfirm)
        Me.Controls.Add(Me.sbtnCancel)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BulkEditingHvacFrm"
        Me.ShowIcon = False
        Me.Text = "属性编辑"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.txtHangerDiameter.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmboxMaterial.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmboxSystemType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmboxSpecialityType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents sbtnConfirm As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbtnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmboxMaterial As ComboBoxEdit
    Friend WithEvents cmboxSystemType As ComboBoxEdit
    Friend WithEvents cmboxSpecialityType As ComboBoxEdit
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtHangerDiameter As TextEdit
End Class
