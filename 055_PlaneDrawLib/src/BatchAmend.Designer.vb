<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BatchAmend
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Com_amend = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.Title_amend = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.Direc_amend = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.BtnOk_amend = New DevExpress.XtraEditors.SimpleButton()
        Me.BtnCancel_amend = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.Com_amend.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Title_amend.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Direc_amend.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.Label2.Location = New System.Drawing.Point(26, 106)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 12)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "方向："
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(26, 66)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 12)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "标题栏："
        '
        'Com_amend
        '
        Me.Com_amend.EditValue = "建筑"
        Me.Com_amend.Location = New System.Drawing.Point(87, 23)
        Me.Com_amend.Name = "Com_amend"
        Me.Com_amend.Properties.AutoComplete = False
        Me.Com_amend.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.Com_amend.Properties.DropDownRows = 6
        Me.Com_amend.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.Com_amend.Size = New System.Drawing.Size(158, 20)
        Me.Com_amend.TabIndex = 3
        '
        'Title_amend
        '
        Me.Title_amend.Location = New System.Drawing.Point(85, 61)
        Me.Title_amend.Name = "Title_amend"
        Me.Title_amend.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.Title_amend.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.Title_amend.Size = New System.Drawing.Size(158, 20)
        Me.Title_amend.TabIndex = 4
        '
        'Direc_amend
        '
        Me.Direc_amend.EditValue = "横向"
        Me.Direc_amend.Location = New System.Drawing.Point(85, 103)
        Me.Direc_amend.Name = "Direc_amend"
        Me.Direc_amend.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.Direc_amend.Properties.DropDownRows = 2
        Me.Direc_amend.Properties.Items.AddRange(New Object() {"横向", "竖向", "不修改"})
        Me.Direc_amend.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.Direc_amend.Size = New System.Drawing.Size(158, 20)
        Me.Direc_amend.TabIndex = 5
        '
        'BtnOk_amend
        '
        Me.BtnOk_amend.Location = New System.Drawing.Point(87, 144)
        Me.BtnOk_amend.Name = "BtnOk_amend"
        Me.BtnOk_amend.Size = New System.Drawing.Size(75, 23)
        Me.BtnOk_amend.TabIndex = 6
        Me.BtnOk_amend.Text = "确定"
        '
        'BtnCancel_amend
        '
        Me.BtnCancel_amend.Location = New System.Drawing.Point(170, 144)
        Me.BtnCancel_amend.Name = "BtnCancel_amend"
        Me.BtnCancel_amend.Size = New System.Drawing.Size(75, 23)
        Me.BtnCancel_amend.TabIndex = 7
        Me.BtnCancel_amend.Text = "取消"
        '
        'BatchAmend
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(280, 179)
        Me.Controls.Add(Me.BtnCancel_amend)
        Me.Controls.Add(Me.BtnOk_amend)
        Me.Controls.Add(Me.Direc_amend)
        Me.Controls.Add(Me.Title_amend)
        Me.Controls.Add(Me.Com_amend)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BatchAmend"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "批量修改"
        CType(Me.Com_amend.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Title_amend.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Direc_amend.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Com_amend As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents Title_amend As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents Direc_amend As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents BtnOk_amend As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents BtnCancel_amend As DevExpress.XtraEditors.SimpleButton
End Class
