<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SupplementRecogniFrm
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
        Me.ComboBoxEdit1 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ColorEdit1 = New DevExpress.XtraEditors.ColorEdit()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btn_drawSupplement = New System.Windows.Forms.Button()
        Me.btn_floorSlabSupplement = New System.Windows.Forms.Button()
        Me.btn_pointSupplement = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.btn_pointModifi = New System.Windows.Forms.Button()
        Me.btn_pickBoxModifi = New System.Windows.Forms.Button()
        CType(Me.ComboBoxEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.ColorEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'ComboBoxEdit1
        '
        Me.ComboBoxEdit1.Location = New System.Drawing.Point(17, 29)
        Me.ComboBoxEdit1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ComboBoxEdit1.Name = "ComboBoxEdit1"
        Me.ComboBoxEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBoxEdit1.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.ComboBoxEdit1.Size = New System.Drawing.Size(138, 20)
        Me.ComboBoxEdit1.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ColorEdit1)
        Me.GroupBox1.Controls.Add(Me.ComboBoxEdit1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 21)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(175, 101)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "分隔缝族类型"
        '
        'ColorEdit1
        '
        Me.ColorEdit1.EditValue = System.Drawing.Color.Empty
        Me.ColorEdit1.Location = New System.Drawing.Point(17, 65)
        Me.ColorEdit1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ColorEdit1.Name = "ColorEdit1"
        Me.ColorEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ColorEdit1.Size = New System.Drawing.Size(137, 20)
        Me.ColorEdit1.TabIndex = 1
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btn_drawSupplement)
        Me.GroupBox2.Controls.Add(Me.btn_floorSlabSupplement)
        Me.GroupBox2.Controls.Add(Me.btn_pointSupplement)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 141)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox2.Size = New System.Drawing.Size(175, 120)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "分隔缝补充"
        '
        'btn_drawSupplement
        '
        Me.btn_drawSupplement.Location = New System.Drawing.Point(16, 85)
        Me.btn_drawSupplement.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btn_drawSupplement.Name = "btn_drawSupplement"
        Me.btn_drawSupplement.Size = New System.Drawing.Size(138, 23)
        Me.btn_drawSupplement.TabIndex = 0
        Me.btn_drawSupplement.Text = "画线补充"
        Me.btn_drawSupplement.UseVisualStyleBackColor = True
        '
        'btn_floorSlabSupplement
        '
        Me.btn_floorSlabSupplement.Location = New System.Drawing.Point(16, 53)
        Me.btn_floorSlabSupplement.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btn_floorSlabSupplement.Name = "btn_floorSlabSupplement"
        Me.btn_floorSlabSupplement.Size = New System.Drawing.Size(138, 23)
        Me.btn_floorSlabSupplement.TabIndex = 0
        Me.btn_floorSlabSupplement.Text = "点选板边线补充"
        Me.btn_floorSlabSupplement.UseVisualStyleBackColor = True
        '
        'btn_pointSupplement
        '
        Me.btn_pointSupplement.Location = New System.Drawing.Point(16, 20)
        Me.btn_pointSupplement.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btn_pointSupplement.Name = "btn_pointSupplement"
        Me.btn_pointSupplement.Size = New System.Drawing.Size(138, 23)
        Me.btn_pointSupplement.TabIndex = 0
        Me.btn_pointSupplement.Text = "点选CAD线补充"
        Me.btn_pointSupplement.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.btn_pointModifi)
        Me.GroupBox3.Controls.Add(Me.btn_pickBoxModifi)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 281)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox3.Size = New System.Drawing.Size(175, 95)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "分隔缝修改"
        '
        'btn_pointModifi
        '
        Me.btn_pointModifi.Location = New System.Drawing.Point(14, 59)
        Me.btn_pointModifi.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btn_pointModifi.Name = "btn_pointModifi"
        Me.btn_pointModifi.Size = New System.Drawing.Size(139, 23)
        Me.btn_pointModifi.TabIndex = 0
        Me.btn_pointModifi.Text = "点选修改"
        Me.btn_pointModifi.UseVisualStyleBackColor = True
        '
        'btn_pickBoxModifi
        '
        Me.btn_pickBoxModifi.Location = New System.Drawing.Point(16, 24)
        Me.btn_pickBoxModifi.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btn_pickBoxModifi.Name = "btn_pickBoxModifi"
        Me.btn_pickBoxModifi.Size = New System.Drawing.Size(139, 23)
        Me.btn_pickBoxModifi.TabIndex = 0
        Me.btn_pickBoxModifi.Text = "窗选修改"
        Me.btn_pickBoxModifi.UseVisualStyleBackColor = True
        '
        'SupplementRecogniFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(200, 400)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SupplementRecogniFrm"
        Me.Text = "补充修改"
        CType(Me.ComboBoxEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.ColorEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ComboBoxEdit1 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btn_drawSupplement As System.Windows.Forms.Button
    Friend WithEvents btn_floorSlabSupplement As System.Windows.Forms.Button
    Friend WithEvents btn_pointSupplement As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents btn_pointModifi As System.Windows.Forms.Button
    Friend WithEvents btn_pickBoxModifi As System.Windows.Forms.Button
    Friend WithEvents ColorEdit1 As DevExpress.XtraEditors.ColorEdit
End Class
