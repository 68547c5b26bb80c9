<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BoardHaunchedForm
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
        Me.GroupBox_JDSYT = New System.Windows.Forms.GroupBox()
        Me.TextBox_JYGD = New System.Windows.Forms.TextBox()
        Me.TextBox_JYKD = New System.Windows.Forms.TextBox()
        Me.GroupBox_JYCS = New System.Windows.Forms.GroupBox()
        Me.ComboBox_JYCD = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.ComboBox_JYGD = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.ComboBox_JYKD = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.Label_JYKD = New System.Windows.Forms.Label()
        Me.Label_JYGD = New System.Windows.Forms.Label()
        Me.Label_JYCD = New System.Windows.Forms.Label()
        Me.GroupBox_JYWZ = New System.Windows.Forms.GroupBox()
        Me.ComboBox_JYJD = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.Label_JYJD = New System.Windows.Forms.Label()
        Me.GroupBox_JYLXSZ = New System.Windows.Forms.GroupBox()
        Me.ComboBox_JYLX = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.ComboBox_JYXZ = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.Label_JYLX = New System.Windows.Forms.Label()
        Me.Label_JYXZ = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.GroupBox_JDSYT.SuspendLayout()
        Me.GroupBox_JYCS.SuspendLayout()
        CType(Me.ComboBox_JYCD.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBox_JYGD.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBox_JYKD.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox_JYWZ.SuspendLayout()
        CType(Me.ComboBox_JYJD.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox_JYLXSZ.SuspendLayout()
        CType(Me.ComboBox_JYLX.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBox_JYXZ.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox_JDSYT
        '
        Me.GroupBox_JDSYT.Controls.Add(Me.TextBox_JYGD)
        Me.GroupBox_JDSYT.Controls.Add(Me.TextBox_JYKD)
        Me.GroupBox_JDSYT.Controls.Add(Me.PictureBox1)
        Me.GroupBox_JDSYT.Location = New System.Drawing.Point(264, 13)
        Me.GroupBox_JDSYT.Name = "GroupBox_JDSYT"
        Me.GroupBox_JDSYT.Size = New System.Drawing.Size(223, 324)
        Me.GroupBox_JDSYT.TabIndex = 27
        Me.GroupBox_JDSYT.TabStop = False
        Me.GroupBox_JDSYT.Text = "节点示意图"
        '
        'TextBox_JYGD
        '
        Me.TextBox_JYGD.BackColor = System.Drawing.SystemColors.InfoText
        Me.TextBox_JYGD.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox_JYGD.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox_JYGD.ForeColor = System.Drawing.Color.Lime
        Me.TextBox_JYGD.Location = New System.Drawing.Point(12, 174)
        Me.TextBox_JYGD.Name = "TextBox_JYGD"
        Me.TextBox_JYGD.Size = New System.Drawing.Size(49, 22)
        Me.TextBox_JYGD.TabIndex = 3
        Me.TextBox_JYGD.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TextBox_JYKD
        '
        Me.TextBox_JYKD.BackColor = System.Drawing.SystemColors.InfoText
        Me.TextBox_JYKD.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox_JYKD.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox_JYKD.ForeColor = System.Drawing.Color.Lime
        Me.TextBox_JYKD.Location = New System.Drawing.Point(88, 123)
        Me.TextBox_JYKD.Name = "TextBox_JYKD"
        Me.TextBox_JYKD.Size = New System.Drawing.Size(50, 22)
        Me.TextBox_JYKD.TabIndex = 1
        Me.TextBox_JYKD.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'GroupBox_JYCS
        '
        Me.GroupBox_JYCS.Controls.Add(Me.ComboBox_JYCD)
        Me.GroupBox_JYCS.Controls.Add(Me.CheckBox6)
        Me.GroupBox_JYCS.Controls.Add(Me.ComboBox_JYGD)
        Me.GroupBox_JYCS.Controls.Add(Me.ComboBox_JYKD)
        Me.GroupBox_JYCS.Controls.Add(Me.Label_JYKD)
        Me.GroupBox_JYCS.Controls.Add(Me.Label_JYGD)
        Me.GroupBox_JYCS.Controls.Add(Me.Label_JYCD)
        Me.GroupBox_JYCS.Location = New System.Drawing.Point(13, 154)
        Me.GroupBox_JYCS.Name = "GroupBox_JYCS"
        Me.GroupBox_JYCS.Size = New System.Drawing.Size(245, 183)
        Me.GroupBox_JYCS.TabIndex = 26
        Me.GroupBox_JYCS.TabStop = False
        Me.GroupBox_JYCS.Text = "加腋参数"
        '
        'ComboBox_JYCD
        '
        Me.ComboBox_JYCD.EditValue = "跟随板厚"
        Me.ComboBox_JYCD.Location = New System.Drawing.Point(149, 80)
        Me.ComboBox_JYCD.Name = "ComboBox_JYCD"
        Me.ComboBox_JYCD.Properties.AutoComplete = False
        Me.ComboBox_JYCD.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBox_JYCD.Properties.Items.AddRange(New Object() {"跟随板厚"})
        Me.ComboBox_JYCD.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.ComboBox_JYCD.Size = New System.Drawing.Size(90, 20)
        Me.ComboBox_JYCD.TabIndex = 22
        '
        'CheckBox6
        '
        Me.CheckBox6.AutoSize = True
        Me.CheckBox6.Checked = True
        Me.CheckBox6.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox6.Location = New System.Drawing.Point(6, 117)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(120, 16)
        Me.CheckBox6.TabIndex = 8
        Me.CheckBox6.Text = "布置在被托梁下"
        Me.CheckBox6.UseVisualStyleBackColor = True
        '
        'ComboBox_JYGD
        '
        Me.ComboBox_JYGD.EditValue = "800"
        Me.ComboBox_JYGD.Location = New System.Drawing.Point(149, 48)
        Me.ComboBox_JYGD.Name = "ComboBox_JYGD"
        Me.ComboBox_JYGD.Properties.AutoComplete = False
        Me.ComboBox_JYGD.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBox_JYGD.Properties.Items.AddRange(New Object() {"800", "900", "1000"})
        Me.ComboBox_JYGD.Size = New System.Drawing.Size(90, 20)
        Me.ComboBox_JYGD.TabIndex = 19
        '
        'ComboBox_JYKD
        '
        Me.ComboBox_JYKD.EditValue = "800"
        Me.ComboBox_JYKD.Location = New System.Drawing.Point(149, 16)
        Me.ComboBox_JYKD.Name = "ComboBox_JYKD"
        Me.ComboBox_JYKD.Properties.AutoComplete = False
        Me.ComboBox_JYKD.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBox_JYKD.Properties.Items.AddRange(New Object() {"800", "900", "1000"})
        Me.ComboBox_JYKD.Size = New System.Drawing.Size(90, 20)
        Me.ComboBox_JYKD.TabIndex = 18
        '
        'Label_JYKD
        '
        Me.Label_JYKD.AutoSize = True
        Me.Label_JYKD.Location = New System.Drawing.Point(6, 85)
        Me.Label_JYKD.Name = "Label_JYKD"
        Me.Label_JYKD.Size = New System.Drawing.Size(101, 12)
        Me.Label_JYKD.TabIndex = 11
        Me.Label_JYKD.Text = "加腋梁端部宽度"
        '
        'Label_JYGD
        '
        Me.Label_JYGD.AutoSize = True
        Me.Label_JYGD.Location = New System.Drawing.Point(6, 53)
        Me.Label_JYGD.Name = "Label_JYGD"
        Me.Label_JYGD.Size = New System.Drawing.Size(149, 12)
        Me.Label_JYGD.TabIndex = 10
        Me.Label_JYGD.Text = "加腋梁端部高度h1（mm）"
        '
        'Label_JYCD
        '
        Me.Label_JYCD.AutoSize = True
        Me.Label_JYCD.Location = New System.Drawing.Point(6, 21)
        Me.Label_JYCD.Name = "Label_JYCD"
        Me.Label_JYCD.Size = New System.Drawing.Size(149, 12)
        Me.Label_JYCD.TabIndex = 9
        Me.Label_JYCD.Text = "加腋长度L(mm)"
        '
        'GroupBox_JYWZ
        '
        Me.GroupBox_JYWZ.Controls.Add(Me.ComboBox_JYJD)
        Me.GroupBox_JYWZ.Controls.Add(Me.Label_JYJD)
        Me.GroupBox_JYWZ.Location = New System.Drawing.Point(12, 98)
        Me.GroupBox_JYWZ.Name = "GroupBox_JYWZ"
        Me.GroupBox_JYWZ.Size = New System.Drawing.Size(245, 50)
        Me.GroupBox_JYWZ.TabIndex = 25
        Me.GroupBox_JYWZ.TabStop = False
        Me.GroupBox_JYWZ.Text = "加腋位置"
        '
        'ComboBox_JYJD
        '
        Me.ComboBox_JYJD.EditValue = "节点为梁"
        Me.ComboBox_JYJD.Location = New System.Drawing.Point(80, 18)
        Me.ComboBox_JYJD.Name = "ComboBox_JYJD"
        Me.ComboBox_JYJD.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBox_JYJD.Properties.Items.AddRange(New Object() {"节点为梁", "节点为墙"})
        Me.ComboBox_JYJD.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.ComboBox_JYJD.Size = New System.Drawing.Size(159, 20)
        Me.ComboBox_JYJD.TabIndex = 20
        '
        'Label_JYJD
        '
        Me.Label_JYJD.AutoSize = True
        Me.Label_JYJD.Location = New System.Drawing.Point(9, 21)
        Me.Label_JYJD.Name = "Label_JYJD"
        Me.Label_JYJD.Size = New System.Drawing.Size(65, 12)
        Me.Label_JYJD.TabIndex = 0
        Me.Label_JYJD.Text = "节点类型："
        '
        'GroupBox_JYLXSZ
        '
        Me.GroupBox_JYLXSZ.Controls.Add(Me.ComboBox_JYLX)
        Me.GroupBox_JYLXSZ.Controls.Add(Me.ComboBox_JYXZ)
        Me.GroupBox_JYLXSZ.Controls.Add(Me.Label_JYLX)
        Me.GroupBox_JYLXSZ.Controls.Add(Me.Label_JYXZ)
        Me.GroupBox_JYLXSZ.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox_JYLXSZ.Name = "GroupBox_JYLXSZ"
        Me.GroupBox_JYLXSZ.Size = New System.Drawing.Size(245, 80)
        Me.GroupBox_JYLXSZ.TabIndex = 24
        Me.GroupBox_JYLXSZ.TabStop = False
        Me.GroupBox_JYLXSZ.Text = "加腋类型设置"
        '
        'ComboBox_JYLX
        '
        Me.ComboBox_JYLX.EditValue = "C"
        Me.ComboBox_JYLX.Location = New System.Drawing.Point(80, 50)
        Me.ComboBox_JYLX.Name = "ComboBox_JYLX"
        Me.ComboBox_JYLX.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBox_JYLX.Properties.Items.AddRange(New Object() {"C", "P"})
        Me.ComboBox_JYLX.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.ComboBox_JYLX.Size = New System.Drawing.Size(159, 20)
        Me.ComboBox_JYLX.TabIndex = 21
        '
        'ComboBox_JYXZ
        '
        Me.ComboBox_JYXZ.EditValue = "加腋梁"
        Me.ComboBox_JYXZ.Location = New System.Drawing.Point(80, 20)
        Me.ComboBox_JYXZ.Name = "ComboBox_JYXZ"
        Me.ComboBox_JYXZ.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBox_JYXZ.Properties.Items.AddRange(New Object() {"加腋梁"})
        Me.ComboBox_JYXZ.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.ComboBox_JYXZ.Size = New System.Drawing.Size(159, 20)
        Me.ComboBox_JYXZ.TabIndex = 22
        '
        'Label_JYLX
        '
        Me.Label_JYLX.AutoSize = True
        Me.Label_JYLX.Location = New System.Drawing.Point(9, 53)
        Me.Label_JYLX.Name = "Label_JYLX"
        Me.Label_JYLX.Size = New System.Drawing.Size(65, 12)
        Me.Label_JYLX.TabIndex = 1
        Me.Label_JYLX.Text = "加腋类型："
        '
        'Label_JYXZ
        '
        Me.Label_JYXZ.AutoSize = True
        Me.Label_JYXZ.Location = New System.Drawing.Point(9, 21)
        Me.Label_JYXZ.Name = "Label_JYXZ"
        Me.Label_JYXZ.Size = New System.Drawing.Size(65, 12)
        Me.Label_JYXZ.TabIndex = 0
        Me.Label_JYXZ.Text = "加腋性质："
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(329, 343)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 31
        Me.Button1.Text = "板定位布置"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.Location = New System.Drawing.Point(409, 343)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 32
        Me.Button2.Text = "手动布置"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(3, 17)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(217, 304)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'BoardHaunchedForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(499, 373)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.GroupBox_JDSYT)
        Me.Controls.Add(Me.GroupBox_JYCS)
        Me.Controls.Add(Me.GroupBox_JYWZ)
        Me.Controls.Add(Me.GroupBox_JYLXSZ)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BoardHaunchedForm"
        Me.ShowIcon = False
        Me.Text = "板加腋布置"
        Me.GroupBox_JDSYT.ResumeLayout(False)
        Me.GroupBox_JDSYT.PerformLayout()
        Me.GroupBox_JYCS.ResumeLayout(False)
        Me.GroupBox_JYCS.PerformLayout()
        CType(Me.ComboBox_JYCD.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBox_JYGD.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBox_JYKD.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox_JYWZ.ResumeLayout(False)
        Me.GroupBox_JYWZ.PerformLayout()
        CType(Me.ComboBox_JYJD.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox_JYLXSZ.ResumeLayout(False)
        Me.GroupBox_JYLXSZ.PerformLayout()
        CType(Me.ComboBox_JYLX.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBox_JYXZ.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox_JDSYT As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox_JYGD As System.Windows.Forms.TextBox
    Friend WithEvents TextBox_JYKD As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox_JYCS As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBox_JYCD As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBox_JYGD As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents ComboBox_JYKD As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents Label_JYKD As System.Windows.Forms.Label
    Friend WithEvents Label_JYGD As System.Windows.Forms.Label
    Friend WithEvents Label_JYCD As System.Windows.Forms.Label
    Friend WithEvents GroupBox_JYWZ As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBox_JYJD As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents Label_JYJD As System.Windows.Forms.Label
    Friend WithEvents GroupBox_JYLXSZ As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBox_JYLX As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents ComboBox_JYXZ As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents Label_JYLX As System.Windows.Forms.Label
    Friend WithEvents Label_JYXZ As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
End Class
