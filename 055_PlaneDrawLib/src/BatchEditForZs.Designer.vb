<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BatchEditForZs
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
        Me.Replace_Edit = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton1 = New DevExpress.XtraEditors.SimpleButton()
        Me.linePatchName = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.major = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PatchColor = New DevExpress.XtraEditors.ColorPickEdit()
        CType(Me.linePatchName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.major.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PatchColor.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Replace_Edit
        '
        Me.Replace_Edit.Location = New System.Drawing.Point(240, 140)
        Me.Replace_Edit.Name = "Replace_Edit"
        Me.Replace_Edit.Size = New System.Drawing.Size(75, 23)
        Me.Replace_Edit.TabIndex = 15
        Me.Replace_Edit.Text = "取消"
        '
        'SimpleButton1
        '
        Me.SimpleButton1.Location = New System.Drawing.Point(142, 140)
        Me.SimpleButton1.Name = "SimpleButton1"
        Me.SimpleButton1.Size = New System.Drawing.Size(75, 23)
        Me.SimpleButton1.TabIndex = 14
        Me.SimpleButton1.Text = "确定"
        '
        'linePatchName
        '
        Me.linePatchName.Location = New System.Drawing.Point(142, 95)
        Me.linePatchName.Name = "linePatchName"
        Me.linePatchName.Properties.AutoComplete = False
        Me.linePatchName.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.linePatchName.Size = New System.Drawing.Size(173, 20)
        Me.linePatchName.TabIndex = 13
        '
        'major
        '
        Me.major.Location = New System.Drawing.Point(142, 23)
        Me.major.Name = "major"
        Me.major.Properties.AutoComplete = False
        Me.major.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.major.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.major.Size = New System.Drawing.Size(173, 20)
        Me.major.TabIndex = 11
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(26, 26)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(41, 12)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "专业："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(26, 63)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "图层颜色："
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(26, 100)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 12)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "线图层名称："
        '
        'PatchColor
        '
        Me.PatchColor.EditValue = System.Drawing.Color.Empty
        Me.PatchColor.Location = New System.Drawing.Point(142, 62)
        Me.PatchColor.Name = "PatchColor"
        Me.PatchColor.Properties.AutomaticColor = System.Drawing.Color.Black
        Me.PatchColor.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.PatchColor.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.Standard
        Me.PatchColor.Size = New System.Drawing.Size(173, 20)
        Me.PatchColor.TabIndex = 12
        '
        'BatchEditForZs
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(341, 187)
        Me.Controls.Add(Me.Replace_Edit)
        Me.Controls.Add(Me.SimpleButton1)
        Me.Controls.Add(Me.linePatchName)
        Me.Controls.Add(Me.major)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PatchColor)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BatchEditForZs"
        Me.ShowIcon = False
        Me.Text = "批量修改"
        CType(Me.linePatchName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.major.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PatchColor.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Replace_Edit As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SimpleButton1 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents linePatchName As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents major As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PatchColor As DevExpress.XtraEditors.ColorPickEdit
End Class
