<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BatchModify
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btn_fcolor = New DevExpress.XtraEditors.ColorPickEdit()
        Me.btn_fpic = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btn_lcolor = New DevExpress.XtraEditors.ColorPickEdit()
        Me.btn_lstyle = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Btn_Batch_ok = New System.Windows.Forms.Button()
        Me.Btn_Batch_Replace = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.btn_fcolor.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_fpic.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.btn_lcolor.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_lstyle.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.btn_fcolor)
        Me.GroupBox1.Controls.Add(Me.btn_fpic)
        Me.GroupBox1.Location = New System.Drawing.Point(11, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(288, 131)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "填充修改"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(24, 79)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "填充图案："
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(24, 42)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "填充颜色："
        '
        'btn_fcolor
        '
        Me.btn_fcolor.EditValue = System.Drawing.Color.Empty
        Me.btn_fcolor.Location = New System.Drawing.Point(109, 39)
        Me.btn_fcolor.Name = "btn_fcolor"
        Me.btn_fcolor.Properties.AutomaticColor = System.Drawing.Color.Black
        Me.btn_fcolor.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.btn_fcolor.Size = New System.Drawing.Size(140, 20)
        Me.btn_fcolor.TabIndex = 4
        '
        'btn_fpic
        '
        Me.btn_fpic.EditValue = System.Drawing.Color.Empty
        Me.btn_fpic.Location = New System.Drawing.Point(109, 76)
        Me.btn_fpic.Name = "btn_fpic"
        Me.btn_fpic.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.btn_fpic.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.btn_fpic.Size = New System.Drawing.Size(140, 20)
        Me.btn_fpic.TabIndex = 5
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btn_lcolor)
        Me.GroupBox2.Controls.Add(Me.btn_lstyle)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Location = New System.Drawing.Point(11, 149)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(288, 131)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "线修改："
        '
        'btn_lcolor
        '
        Me.btn_lcolor.EditValue = System.Drawing.Color.Empty
        Me.btn_lcolor.Location = New System.Drawing.Point(109, 37)
        Me.btn_lcolor.Name = "btn_lcolor"
        Me.btn_lcolor.Properties.AutomaticColor = System.Drawing.Color.Black
        Me.btn_lcolor.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.btn_lcolor.Size = New System.Drawing.Size(140, 20)
        Me.btn_lcolor.TabIndex = 7
        '
        'btn_lstyle
        '
        Me.btn_lstyle.EditValue = System.Drawing.Color.Empty
        Me.btn_lstyle.Location = New System.Drawing.Point(109, 77)
        Me.btn_lstyle.Name = "btn_lstyle"
        Me.btn_lstyle.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.btn_lstyle.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.btn_lstyle.Size = New System.Drawing.Size(140, 20)
        Me.btn_lstyle.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(24, 85)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(35, 12)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "线型:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(24, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 12)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "线颜色："
        '
        'Btn_Batch_ok
        '
        Me.Btn_Batch_ok.Location = New System.Drawing.Point(132, 286)
        Me.Btn_Batch_ok.Name = "Btn_Batch_ok"
        Me.Btn_Batch_ok.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Batch_ok.TabIndex = 2
        Me.Btn_Batch_ok.Text = "确定"
        Me.Btn_Batch_ok.UseVisualStyleBackColor = True
        '
        'Btn_Batch_Replace
        '
        Me.Btn_Batch_Replace.Location = New System.Drawing.Point(220, 286)
        Me.Btn_Batch_Replace.Name = "Btn_Batch_Replace"
        Me.Btn_Batch_Replace.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Batch_Replace.TabIndex = 3
        Me.Btn_Batch_Replace.Text = "取消"
        Me.Btn_Batch_Replace.UseVisualStyleBackColor = True
        '
        'BatchModify
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(307, 321)
        Me.Controls.Add(Me.Btn_Batch_Replace)
        Me.Controls.Add(Me.Btn_Batch_ok)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BatchModify"
        Me.ShowIcon = False
        Me.Text = "批量修改"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.btn_fcolor.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_fpic.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.btn_lcolor.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_lstyle.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Btn_Batch_ok As Button
    Friend WithEvents Btn_Batch_Replace As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents btn_fcolor As DevExpress.XtraEditors.ColorPickEdit
    Friend WithEvents btn_fpic As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents btn_lcolor As DevExpress.XtraEditors.ColorPickEdit
    Friend WithEvents btn_lstyle As DevExpress.XtraEditors.ComboBoxEdit
End Class
