<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewFrm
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
        Me.Ok_New = New System.Windows.Forms.Button()
        Me.Cancel_New = New System.Windows.Forms.Button()
        Me.Major_New = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.TItle_New = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.Direc_New = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.View_New = New DevExpress.XtraEditors.ButtonEdit()
        Me.Sheetnum_New = New DevExpress.XtraEditors.TextEdit()
        Me.Sheetname_New = New DevExpress.XtraEditors.TextEdit()
        CType(Me.Major_New.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TItle_New.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Direc_New.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.View_New.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheetnum_New.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheetname_New.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(26, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "专业："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(26, 63)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "图纸编号："
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(26, 100)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 12)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "图纸名称："
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(26, 137)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 12)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "添加视图："
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(26, 211)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(35, 12)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "方向;"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(26, 174)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(53, 12)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "标题栏："
        '
        'Ok_New
        '
        Me.Ok_New.Location = New System.Drawing.Point(167, 258)
        Me.Ok_New.Name = "Ok_New"
        Me.Ok_New.Size = New System.Drawing.Size(75, 23)
        Me.Ok_New.TabIndex = 6
        Me.Ok_New.Text = "确定"
        Me.Ok_New.UseVisualStyleBackColor = True
        '
        'Cancel_New
        '
        Me.Cancel_New.Location = New System.Drawing.Point(248, 258)
        Me.Cancel_New.Name = "Cancel_New"
        Me.Cancel_New.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_New.TabIndex = 7
        Me.Cancel_New.Text = "取消"
        Me.Cancel_New.UseVisualStyleBackColor = True
        '
        'Major_New
        '
        Me.Major_New.EditValue = "建筑"
        Me.Major_New.Location = New System.Drawing.Point(121, 23)
        Me.Major_New.Name = "Major_New"
        Me.Major_New.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.Major_New.Properties.Items.AddRange(New Object() {"建筑", "结构", "无"})
        Me.Major_New.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.Major_New.Size = New System.Drawing.Size(195, 20)
        Me.Major_New.TabIndex = 8
        '
        'TItle_New
        '
        Me.TItle_New.Location = New System.Drawing.Point(121, 169)
        Me.TItle_New.Name = "TItle_New"
        Me.TItle_New.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.TItle_New.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.TItle_New.Size = New System.Drawing.Size(195, 20)
        Me.TItle_New.TabIndex = 12
        '
        'Direc_New
        '
        Me.Direc_New.EditValue = "横向"
        Me.Direc_New.Location = New System.Drawing.Point(121, 206)
        Me.Direc_New.Name = "Direc_New"
        Me.Direc_New.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.Direc_New.Properties.DropDownRows = 2
        Me.Direc_New.Properties.Items.AddRange(New Object() {"横向", "竖向"})
        Me.Direc_New.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.Direc_New.Size = New System.Drawing.Size(195, 20)
        Me.Direc_New.TabIndex = 13
        '
        'View_New
        '
        Me.View_New.Location = New System.Drawing.Point(121, 132)
        Me.View_New.Name = "View_New"
        Me.View_New.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.View_New.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.View_New.Size = New System.Drawing.Size(195, 20)
        Me.View_New.TabIndex = 11
        '
        'Sheetnum_New
        '
        Me.Sheetnum_New.Location = New System.Drawing.Point(121, 58)
        Me.Sheetnum_New.Name = "Sheetnum_New"
        Me.Sheetnum_New.Size = New System.Drawing.Size(194, 20)
        Me.Sheetnum_New.TabIndex = 14
        '
        'Sheetname_New
        '
        Me.Sheetname_New.Location = New System.Drawing.Point(121, 97)
        Me.Sheetname_New.Name = "Sheetname_New"
        Me.Sheetname_New.Size = New System.Drawing.Size(196, 20)
        Me.Sheetname_New.TabIndex = 15
        '
        'NewFrm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(335, 297)
        Me.Controls.Add(Me.Sheetname_New)
        Me.Controls.Add(Me.Sheetnum_New)
        Me.Controls.Add(Me.Direc_New)
        Me.Controls.Add(Me.TItle_New)
        Me.Controls.Add(Me.Major_New)
        Me.Controls.Add(Me.Cancel_New)
        Me.Controls.Add(Me.Ok_New)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.View_New)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NewFrm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "新建"
        CType(Me.Major_New.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TItle_New.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Direc_New.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.View_New.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheetnum_New.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheetname_New.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Ok_New As System.Windows.Forms.Button
    Friend WithEvents Cancel_New As System.Windows.Forms.Button
    Friend WithEvents Major_New As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents TItle_New As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents Direc_New As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents View_New As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents Sheetnum_New As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Sheetname_New As DevExpress.XtraEditors.TextEdit
End Class
