<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PipeTagCreateFrm
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btn_PickboxTag = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cb_VerPipeSize = New System.Windows.Forms.CheckBox()
        Me.cb_VerPipeSysType = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cb_PipeLevel = New System.Windows.Forms.CheckBox()
        Me.cb_PipeSize = New System.Windows.Forms.CheckBox()
        Me.cb_PipeSysType = New System.Windows.Forms.CheckBox()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(308, 319)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(300, 293)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "管道"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btn_PickboxTag)
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(294, 287)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'btn_PickboxTag
        '
        Me.btn_PickboxTag.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_PickboxTag.Location = New System.Drawing.Point(213, 252)
        Me.btn_PickboxTag.Name = "btn_PickboxTag"
        Me.btn_PickboxTag.Size = New System.Drawing.Size(75, 30)
        Me.btn_PickboxTag.TabIndex = 2
        Me.btn_PickboxTag.Text = "框选标注"
        Me.btn_PickboxTag.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.cb_VerPipeSize)
        Me.GroupBox3.Controls.Add(Me.cb_VerPipeSysType)
        Me.GroupBox3.Location = New System.Drawing.Point(7, 128)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(281, 118)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "立管标注"
        '
        'cb_VerPipeSize
        '
        Me.cb_VerPipeSize.AutoSize = True
        Me.cb_VerPipeSize.Location = New System.Drawing.Point(125, 54)
        Me.cb_VerPipeSize.Name = "cb_VerPipeSize"
        Me.cb_VerPipeSize.Size = New System.Drawing.Size(48, 16)
        Me.cb_VerPipeSize.TabIndex = 0
        Me.cb_VerPipeSize.Text = "尺寸"
        Me.cb_VerPipeSize.UseVisualStyleBackColor = True
        '
        'cb_VerPipeSysType
        '
        Me.cb_VerPipeSysType.AutoSize = True
        Me.cb_VerPipeSysType.Location = New System.Drawing.Point(7, 54)
        Me.cb_VerPipeSysType.Name = "cb_VerPipeSysType"
        Me.cb_VerPipeSysType.Size = New System.Drawing.Size(72, 16)
        Me.cb_VerPipeSysType.TabIndex = 0
        Me.cb_VerPipeSysType.Text = "系统类型"
        Me.cb_VerPipeSysType.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.cb_PipeLevel)
        Me.GroupBox2.Controls.Add(Me.cb_PipeSize)
        Me.GroupBox2.Controls.Add(Me.cb_PipeSysType)
        Me.GroupBox2.Location = New System.Drawing.Point(7, 21)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(281, 92)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "横管标注"
        '
        'cb_PipeLevel
        '
        Me.cb_PipeLevel.AutoSize = True
        Me.cb_PipeLevel.Location = New System.Drawing.Point(219, 40)
        Me.cb_PipeLevel.Name = "cb_PipeLevel"
        Me.cb_PipeLevel.Size = New System.Drawing.Size(48, 16)
        Me.cb_PipeLevel.TabIndex = 0
        Me.cb_PipeLevel.Text = "偏移"
        Me.cb_PipeLevel.UseVisualStyleBackColor = True
        '
        'cb_PipeSize
        '
        Me.cb_PipeSize.AutoSize = True
        Me.cb_PipeSize.Location = New System.Drawing.Point(125, 40)
        Me.cb_PipeSize.Name = "cb_PipeSize"
        Me.cb_PipeSize.Size = New System.Drawing.Size(48, 16)
        Me.cb_PipeSize.TabIndex = 0
        Me.cb_PipeSize.Text = "尺寸"
        Me.cb_PipeSize.UseVisualStyleBackColor = True
        '
        'cb_PipeSysType
        '
        Me.cb_PipeSysType.AutoSize = True
        Me.cb_PipeSysType.Location = New System.Drawing.Point(7, 40)
        Me.cb_PipeSysType.Name = "cb_PipeSysType"
        Me.cb_PipeSysType.Size = New System.Drawing.Size(72, 16)
        Me.cb_PipeSysType.TabIndex = 0
        Me.cb_PipeSysType.Text = "系统类型"
        Me.cb_PipeSysType.UseVisualStyleBackColor = True
        '
        'PipeTagCreateFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(308, 319)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PipeTagCreateFrm"
        Me.Text = "管道标注"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btn_PickboxTag As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cb_VerPipeSize As System.Windows.Forms.CheckBox
    Friend WithEvents cb_VerPipeSysType As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cb_PipeLevel As System.Windows.Forms.CheckBox
    Friend WithEvents cb_PipeSize As System.Windows.Forms.CheckBox
    Friend WithEvents cb_PipeSysType As System.Windows.Forms.CheckBox
End Class
