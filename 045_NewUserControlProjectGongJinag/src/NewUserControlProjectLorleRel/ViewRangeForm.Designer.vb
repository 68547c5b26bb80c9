Namespace NewUserControlProjectLorleRel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ViewRangeForm
    Inherits System.Windows.Forms.Form

    '''<summary>
    '''Required designer variable.
    '''</summary>
    Private components As System.ComponentModel.IContainer

    '''<summary>
    '''Clean up any resources being used.
    '''</summary>
    '''<param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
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

    'Windows Form 设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ViewRangeForm))
        Me.BtSet = New System.Windows.Forms.Button()
        Me.TextBox1_1 = New System.Windows.Forms.TextBox()
        Me.TextBox1_2 = New System.Windows.Forms.TextBox()
        Me.TextBox1_3 = New System.Windows.Forms.TextBox()
        Me.TextBox2_3 = New System.Windows.Forms.TextBox()
        Me.TextBox2_2 = New System.Windows.Forms.TextBox()
        Me.TextBox2_1 = New System.Windows.Forms.TextBox()
        Me.TextBox3_3 = New System.Windows.Forms.TextBox()
        Me.TextBox3_2 = New System.Windows.Forms.TextBox()
        Me.TextBox3_1 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.TextBox3_4 = New System.Windows.Forms.TextBox()
        Me.TextBox2_4 = New System.Windows.Forms.TextBox()
        Me.TextBox1_4 = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtSet
        '
        Me.BtSet.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtSet.Location = New System.Drawing.Point(7, 185)
        Me.BtSet.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BtSet.Name = "BtSet"
        Me.BtSet.Size = New System.Drawing.Size(234, 21)
        Me.BtSet.TabIndex = 3
        Me.BtSet.Text = "重新设置范围"
        Me.BtSet.UseVisualStyleBackColor = True
        '
        'TextBox1_1
        '
        Me.TextBox1_1.Location = New System.Drawing.Point(7, 47)
        Me.TextBox1_1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TextBox1_1.Name = "TextBox1_1"
        Me.TextBox1_1.Size = New System.Drawing.Size(60, 21)
        Me.TextBox1_1.TabIndex = 4
        Me.TextBox1_1.Visible = False
        '
        'TextBox1_2
        '
        Me.TextBox1_2.Location = New System.Drawing.Point(7, 83)
        Me.TextBox1_2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TextBox1_2.Name = "TextBox1_2"
        Me.TextBox1_2.Size = New System.Drawing.Size(60, 21)
        Me.TextBox1_2.TabIndex = 5
        Me.TextBox1_2.Visible = False
        '
        'TextBox1_3
        '
        Me.TextBox1_3.Location = New System.Drawing.Point(7, 117)
        Me.TextBox1_3.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TextBox1_3.Name = "TextBox1_3"
        Me.TextBox1_3.Size = New System.Drawing.Size(60, 21)
        Me.TextBox1_3.TabIndex = 6
        Me.TextBox1_3.Visible = False
        '
        'TextBox2_3
        '
        Me.TextBox2_3.Location = New System.Drawing.Point(7, 117)
        Me.TextBox2_3.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TextBox2_3.Name = "TextBox2_3"
        Me.TextBox2_3.Size = New System.Drawing.Size(60, 21)
        Me.TextBox2_3.TabIndex = 9
        Me.TextBox2_3.Visible = False
        '
        'TextBox2_2
        '
        Me.TextBox2_2.Location = New System.Drawing.Point(7, 83)
        Me.TextBox2_2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TextBox2_2.Name = "TextBox2_2"
        Me.TextBox2_2.Size = New System.Drawing.Size(60, 21)
        Me.TextBox2_2.TabIndex = 8
        Me.TextBox2_2.Visible = False
        '
        'TextBox2_1
        '
        Me.TextBox2_1.Location = New System.Drawing.Point(7, 47)
        Me.TextBox2_1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TextBox2_1.Name = "TextBox2_1"
        Me.TextBox2_1.Size = New System.Drawing.Size(60, 21)
        Me.TextBox2_1.TabIndex = 7
        Me.TextBox2_1.Visible = False
        '
        'TextBox3_3
        '
        Me.TextBox3_3.Location = New System.Drawing.Point(7, 117)
        Me.TextBox3_3.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TextBox3_3.Name = "TextBox3_3"
        Me.TextBox3_3.Size = New System.Drawing.Size(60, 21)
        Me.TextBox3_3.TabIndex = 12
        Me.TextBox3_3.Visible = False
        '
        'TextBox3_2
        '
        Me.TextBox3_2.Location = New System.Drawing.Point(7, 83)
        Me.TextBox3_2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TextBox3_2.Name = "TextBox3_2"
        Me.TextBox3_2.Size = New System.Drawing.Size(60, 21)
        Me.TextBox3_2.TabIndex = 11
        Me.TextBox3_2.Visible = False
        '
        'TextBox3_1
        '
        Me.TextBox3_1.Location = New System.Drawing.Point(7, 47)
        Me.TextBox3_1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TextBox3_1.Name = "TextBox3_1"
        Me.TextBox3_1.Size = New System.Drawing.Size(60, 21)
        Me.TextBox3_1.TabIndex = 10
        Me.TextBox3_1.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(251, 51)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 12)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "<--顶"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(251, 85)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(59, 12)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "<--剖切面"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(251, 120)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(35, 12)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "<--底"
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(18, 13)
        Me.RadioButton1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(47, 16)
        Me.RadioButton1.TabIndex = 16
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "门窗"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(98, 13)
        Me.RadioButton2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(47, 16)
        Me.RadioButton2.TabIndex = 17
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "梁板"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Enabled = False
        Me.RadioButton3.Location = New System.Drawing.Point(178, 13)
        Me.RadioButton3.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(47, 16)
        Me.RadioButton3.TabIndex = 18
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.Text = "基础"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'TextBox3_4
        '
        Me.TextBox3_4.Location = New System.Drawing.Point(7, 152)
        Me.TextBox3_4.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TextBox3_4.Name = "TextBox3_4"
        Me.TextBox3_4.Size = New System.Drawing.Size(60, 21)
        Me.TextBox3_4.TabIndex = 21
        Me.TextBox3_4.Visible = False
        '
        'TextBox2_4
        '
        Me.TextBox2_4.Location = New System.Drawing.Point(7, 152)
        Me.TextBox2_4.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TextBox2_4.Name = "TextBox2_4"
        Me.TextBox2_4.Size = New System.Drawing.Size(60, 21)
        Me.TextBox2_4.TabIndex = 20
        Me.TextBox2_4.Visible = False
        '
        'TextBox1_4
        '
        Me.TextBox1_4.Location = New System.Drawing.Point(7, 152)
        Me.TextBox1_4.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TextBox1_4.Name = "TextBox1_4"
        Me.TextBox1_4.Size = New System.Drawing.Size(60, 21)
        Me.TextBox1_4.TabIndex = 19
        Me.TextBox1_4.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.TextBox1_1)
        Me.GroupBox1.Controls.Add(Me.TextBox1_2)
        Me.GroupBox1.Controls.Add(Me.TextBox1_3)
        Me.GroupBox1.Controls.Add(Me.TextBox1_4)
        Me.GroupBox1.Location = New System.Drawing.Point(7, -3)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(74, 181)
        Me.GroupBox1.TabIndex = 22
        Me.GroupBox1.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.TextBox2_4)
        Me.GroupBox2.Controls.Add(Me.TextBox2_1)
        Me.GroupBox2.Controls.Add(Me.TextBox2_2)
        Me.GroupBox2.Controls.Add(Me.TextBox2_3)
        Me.GroupBox2.Location = New System.Drawing.Point(86, -3)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox2.Size = New System.Drawing.Size(74, 181)
        Me.GroupBox2.TabIndex = 23
        Me.GroupBox2.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.TextBox3_1)
        Me.GroupBox3.Controls.Add(Me.TextBox3_2)
        Me.GroupBox3.Controls.Add(Me.TextBox3_4)
        Me.GroupBox3.Controls.Add(Me.TextBox3_3)
        Me.GroupBox3.Location = New System.Drawing.Point(167, -3)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox3.Size = New System.Drawing.Size(74, 181)
        Me.GroupBox3.TabIndex = 24
        Me.GroupBox3.TabStop = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(251, 155)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(47, 12)
        Me.Label4.TabIndex = 25
        Me.Label4.Text = "<--深度"
        '
        'ViewRangeForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(247, 213)
        Me.Controls.Add(Me.RadioButton1)
        Me.Controls.Add(Me.RadioButton3)
        Me.Controls.Add(Me.RadioButton2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.BtSet)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ViewRangeForm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "视图范围设置"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents BtSet As System.Windows.Forms.Button
    Friend WithEvents TextBox1_1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1_2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1_3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2_3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2_2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2_1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3_3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3_2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3_1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox3_4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2_4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1_4 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
End Class
End Namespace
