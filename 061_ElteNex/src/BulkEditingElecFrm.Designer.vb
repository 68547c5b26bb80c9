<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BulkEditingElecFrm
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
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmboxWiringType = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cmboxSystemType = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cmboxSpecialityType = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.txtLayType = New DevExpress.XtraEditors.TextEdit()
        Me.txtPipeModel = New DevExpress.XtraEditors.TextEdit()
        Me.txtWiringCount2 = New DevExpress.XtraEditors.TextEdit()
        Me.txtWiringModel2 = New DevExpress.XtraEditors.TextEdit()
        Me.txtWiringCount1 = New DevExpress.XtraEditors.TextEdit()
        Me.sbtnCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.sbtnConfirm = New DevExpress.XtraEditors.SimpleButton()
        Me.GroupBox1.SuspendLayout()
        CType(Me.cmboxWiringType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmboxSystemType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmboxSpecialityType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtLayType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPipeModel.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtWiringCount2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtWiringModel2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtWiringCount1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(71, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "电缆根数1："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(17, 59)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(71, 12)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "电缆根数2："
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(17, 86)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(71, 12)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "电缆型号2："
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(17, 113)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 12)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "管径规格："
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(17, 140)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 12)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "敷设类型："
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(17, 167)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 12)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "专业类型："
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(17, 194)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(65, 12)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "系统类型："
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(17, 221)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(65, 12)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "配线类型："
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmboxWiringType)
        Me.GroupBox1.Controls.Add(Me.cmboxSystemType)
        Me.GroupBox1.Controls.Add(Me.cmboxSpecialityType)
        Me.GroupBox1.Controls.Add(Me.txtLayType)
        Me.GroupBox1.Controls.Add(Me.txtPipeModel)
        Me.GroupBox1.Controls.Add(Me.txtWiringCount2)
        Me.GroupBox1.Controls.Add(Me.txtWiringModel2)
        Me.GroupBox1.Controls.Add(Me.txtWiringCount1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(224, 258)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'cmboxWiringType
        '
        Me.cmboxWiringType.Location = New System.Drawing.Point(94, 217)
        Me.cmboxWiringType.Name = "cmboxWiringType"
        Me.cmboxWiringType.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmboxWiringType.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmboxWiringType.Size = New System.Drawing.Size(114, 20)
        Me.cmboxWiringType.TabIndex = 8
        '
        'cmboxSystemType
        '
        Me.cmboxSystemType.Location = New System.Drawing.Point(94, 190)
        Me.cmboxSystemType.Name = "cmboxSystemType"
        Me.cmboxSystemType.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmboxSystemType.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmboxSystemType.Size = New System.Drawing.Size(114, 20)
        Me.cmboxSystemType.TabIndex = 7
        '
        'cmboxSpecialityType
        '
        Me.cmboxSpecialityType.Location = New System.Drawing.Point(94, 163)
        Me.cmboxSpecialityType.Name = "cmboxSpecialityType"
        Me.cmboxSpecialityType.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmboxSpecialityType.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmboxSpecialityType.Size = New System.Drawing.Size(114, 20)
        Me.cmboxSpecialityType.TabIndex = 6
        '
        'txtLayType
        '
        Me.txtLayType.EditValue = "桥架"
        Me.txtLayType.Location = New System.Drawing.Point(94, 136)
        Me.txtLayType.Name = "txtLayType"
        Me.txtLayType.Properties.NullValuePrompt = "需要手填"
        Me.txtLayType.Properties.NullValuePromptShowForEmptyValue = True
        Me.txtLayType.Size = New System.Drawing.Size(114, 20)
        Me.txtLayType.TabIndex = 5
        '
        'txtPipeModel
        '
        Me.txtPipeModel.EditValue = "0"
        Me.txtPipeModel.Location = New System.Drawing.Point(94, 109)
        Me.txtPipeModel.Name = "txtPipeModel"
        Me.txtPipeModel.Properties.Mask.EditMask = "\d+X?\d*"
        Me.txtPipeModel.Properties.Mask.UseMaskAsDisplayFormat = True
        Me.txtPipeModel.Properties.NullValuePrompt = "请输入如：mm^2x0.75+2.4^2x0.75或32等"
        Me.txtPipeModel.Properties.NullValuePromptShowForEmptyValue = True
        Me.txtPipeModel.Size = New System.Drawing.Size(114, 20)
        Me.txtPipeModel.TabIndex = 4
        '
        'txtWiringCount2
        '
        Me.txtWiringCount2.Location = New System.Drawing.Point(94, 82)
        Me.txtWiringCount2.Name = "txtWiringCount2"
        Me.txtWiringCount2.Properties.Mask.EditMask = "\d+"
        Me.txtWiringCount2.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.RegEx
        Me.txtWiringCount2.Properties.Mask.UseMaskAsDisplayFormat = True
        Me.txtWiringCount2.Properties.MaxLength = 2
        Me.txtWiringCount2.Size = New System.Drawing.Size(114, 20)
        Me.txtWiringCount2.TabIndex = 3
        '
        'txtWiringModel2
        '
        Me.txtWiringModel2.Location = New System.Drawing.Point(94, 55)
        Me.txtWiringModel2.Name = "txtWiringModel2"
        Me.txtWiringModel2.Size = New System.Drawing.Size(114, 20)
        Me.txtWiringModel2.TabIndex = 2
        '
        'txtWiringCount1
        '
        Me.txtWiringCount1.Location = New System.Drawing.Point(94, 26)
        Me.txtWiringCount1.Name = "txtWiringCount1"
        Me.txtWiringCount1.Properties.Mask.EditMask = "\d+"
        Me.txtWiringCount1.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.RegEx
        Me.txtWiringCount1.Properties.Mask.UseMaskAsDisplayFormat = True
        Me.txtWiringCount1.Properties.MaxLength = 2
        Me.txtWiringCount1.Size = New System.Drawing.Size(114, 20)
        Me.txtWiringCount1.TabIndex = 1
        '
        'sbtnCancel
        '
        Me.sbtnCancel.Location = New System.Drawing.Point(31, 287)
        Me.sbtnCancel.Name = "sbtnCancel"
        Me.sbtnCancel.Size = New System.Drawing.Size(75, 23)
        Me.sbtnCancel.TabIndex = 2
        Me.sbtnCancel.Text = "取消"
        '
        'sbtnConfirm
        '
        Me.sbtnConfirm.Location = New System.Drawing.Point(145, 287)
        Me.sbtnConfirm.Name = "sbtnConfirm"
        Me.sbtnConfirm.Size = New System.Drawing.Size(75, 23)
        Me.sbtnConfirm.TabIndex = 3
        Me.sbtnConfirm.Text = "确定"
        '
        'BulkEditingElecFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(250, 322)
        Me.Controls.Add(Me.sbtnConfirm)
        Me.Controls.Add(Me.sbtnCancel)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BulkEditingElecFrm"
        Me.ShowIcon = False
        Me.Text = "修改电气数值表"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.cmboxWiringType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmboxSystemType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmboxSpecialityType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtLayType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPipeModel.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtWiringCount2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtWiringModel2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtWiringCount1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents txtWiringCount1 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents cmboxWiringType As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cmboxSystemType As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cmboxSpecialityType As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents txtLayType As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtPipeModel As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtWiringCount2 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtWiringModel2 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents sbtnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbtnConfirm As DevExpress.XtraEditors.SimpleButton
End Class
