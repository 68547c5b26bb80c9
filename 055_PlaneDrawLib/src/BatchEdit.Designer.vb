<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BatchEdit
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
        Me.linePatchName = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.FillName = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.SimpleButton1 = New DevExpress.XtraEditors.SimpleButton()
        Me.PatchColor = New DevExpress.XtraEditors.ColorPickEdit()
        Me.Replace_Edit = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.linePatchName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FillName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PatchColor.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(27, 33)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "线图层名称："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(27, 69)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "图层颜色："
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(27, 105)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(89, 12)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "填充图层名称："
        '
        'linePatchName
        '
        Me.linePatchName.Location = New System.Drawing.Point(143, 30)
        Me.linePatchName.Name = "linePatchName"
        Me.linePatchName.Properties.AutoComplete = False
        Me.linePatchName.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.linePatchName.Size = New System.Drawing.Size(173, 20)
        Me.linePatchName.TabIndex = 3
        '
        'FillName
        '
        Me.FillName.Location = New System.Drawing.Point(143, 102)
        Me.FillName.Name = "FillName"
        Me.FillName.Properties.AutoComplete = False
        Me.FillName.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.FillName.Size = New System.Drawing.Size(173, 20)
        Me.FillName.TabIndex = 5
        '
        'SimpleButton1
        '
        Me.SimpleButton1.Location = New System.Drawing.Point(143, 147)
        Me.SimpleButton1.Name = "SimpleButton1"
        Me.SimpleButton1.Size = New System.Drawing.Size(75, 23)
        Me.SimpleButton1.TabIndex = 6
        Me.SimpleButton1.Text = "确定"
        '
        'PatchColor
        '
        Me.PatchColor.EditValue = System.Drawing.Color.Empty
        Me.PatchColor.Location = New System.Drawing.Point(143, 69)
        Me.PatchColor.Name = "PatchColor"
        Me.PatchColor.Properties.AutomaticColor = System.Drawing.Color.Black
        Me.PatchColor.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.PatchColor.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.Standard
        Me.PatchColor.Size = New System.Drawing.Size(173, 20)
        Me.PatchColor.TabIndex = 4
        '
        'Replace_Edit
        '
        Me.Replace_Edit.Location = New System.Drawing.Point(241, 147)
        Me.Replace_Edit.Name = "Replace_Edit"
        Me.Replace_Edit.Size = New System.Drawing.Size(75, 23)
        Me.Replace_Edit.TabIndex = 7
        Me.Replace_Edit.Text = "取消"
        '
        'BatchEdit
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(341, 187)
        Me.Controls.Add(Me.Replace_Edit)
        Me.Controls.Add(Me.SimpleButton1)
        Me.Controls.Add(Me.FillName)
        Me.Controls.Add(Me.linePatchName)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PatchColor)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "BatchEdit"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "批量修改"
        CType(Me.linePatchName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FillName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PatchColor.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents linePatchName As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents FillName As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents SimpleButton1 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents PatchColor As DevExpress.XtraEditors.ColorPickEdit
    Friend WithEvents Replace_Edit As DevExpress.XtraEditors.SimpleButton
End Class
