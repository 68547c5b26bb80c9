<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DrawSideLine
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
        Me.ComBox_Level = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.Drawbtn = New DevExpress.XtraEditors.SimpleButton()
        Me.BtnFace = New System.Windows.Forms.RadioButton()
        Me.BtnLev = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        CType(Me.ComBox_Level.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ComBox_Level)
        Me.GroupBox1.Controls.Add(Me.Drawbtn)
        Me.GroupBox1.Controls.Add(Me.BtnFace)
        Me.GroupBox1.Controls.Add(Me.BtnLev)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 9)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(257, 172)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "边线绘制"
        '
        'ComBox_Level
        '
        Me.ComBox_Level.Location = New System.Drawing.Point(120, 35)
        Me.ComBox_Level.Name = "ComBox_Level"
        Me.ComBox_Level.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComBox_Level.Size = New System.Drawing.Size(118, 20)
        Me.ComBox_Level.TabIndex = 3
        '
        'Drawbtn
        '
        Me.Drawbtn.Location = New System.Drawing.Point(163, 120)
        Me.Drawbtn.Name = "Drawbtn"
        Me.Drawbtn.Size = New System.Drawing.Size(75, 23)
        Me.Drawbtn.TabIndex = 2
        Me.Drawbtn.Text = "绘制边线"
        '
        'BtnFace
        '
        Me.BtnFace.AutoSize = True
        Me.BtnFace.Location = New System.Drawing.Point(19, 80)
        Me.BtnFace.Name = "BtnFace"
        Me.BtnFace.Size = New System.Drawing.Size(119, 16)
        Me.BtnFace.TabIndex = 1
        Me.BtnFace.Text = "点选平面，绘制线"
        Me.BtnFace.UseVisualStyleBackColor = True
        '
        'BtnLev
        '
        Me.BtnLev.AutoSize = True
        Me.BtnLev.Checked = True
        Me.BtnLev.Location = New System.Drawing.Point(19, 38)
        Me.BtnLev.Name = "BtnLev"
        Me.BtnLev.Size = New System.Drawing.Size(95, 16)
        Me.BtnLev.TabIndex = 0
        Me.BtnLev.TabStop = True
        Me.BtnLev.Text = "按标高绘线："
        Me.BtnLev.UseVisualStyleBackColor = True
        '
        'DrawSideLine
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(280, 191)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DrawSideLine"
        Me.ShowIcon = False
        Me.Text = "边线绘制"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.ComBox_Level.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ComBox_Level As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents Drawbtn As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents BtnFace As System.Windows.Forms.RadioButton
    Friend WithEvents BtnLev As System.Windows.Forms.RadioButton
End Class
