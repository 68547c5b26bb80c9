<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ZbCopyForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ZbCopyForm))
        Me.ComboCptOur = New System.Windows.Forms.ComboBox()
        Me.GroupAimCpt = New System.Windows.Forms.GroupBox()
        Me.CheckedAimCpt = New System.Windows.Forms.CheckedListBox()
        Me.ButtonIsAll = New System.Windows.Forms.Button()
        Me.ButtonIsNot = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ButtonCopy = New System.Windows.Forms.Button()
        Me.ButtonExit = New System.Windows.Forms.Button()
        Me.GroupAimCpt.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ComboCptOur
        '
        Me.ComboCptOur.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboCptOur.FormattingEnabled = True
        Me.ComboCptOur.Location = New System.Drawing.Point(5, 20)
        Me.ComboCptOur.Name = "ComboCptOur"
        Me.ComboCptOur.Size = New System.Drawing.Size(172, 20)
        Me.ComboCptOur.TabIndex = 6
        '
        'GroupAimCpt
        '
        Me.GroupAimCpt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupAimCpt.Controls.Add(Me.CheckedAimCpt)
        Me.GroupAimCpt.Controls.Add(Me.ButtonIsAll)
        Me.GroupAimCpt.Controls.Add(Me.ButtonIsNot)
        Me.GroupAimCpt.Location = New System.Drawing.Point(2, 63)
        Me.GroupAimCpt.Name = "GroupAimCpt"
        Me.GroupAimCpt.Size = New System.Drawing.Size(191, 264)
        Me.GroupAimCpt.TabIndex = 8
        Me.GroupAimCpt.TabStop = False
        Me.GroupAimCpt.Text = "目标项目类型："
        '
        'CheckedAimCpt
        '
        Me.CheckedAimCpt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.CheckedAimCpt.CheckOnClick = True
        Me.CheckedAimCpt.FormattingEnabled = True
        Me.CheckedAimCpt.Location = New System.Drawing.Point(5, 20)
        Me.CheckedAimCpt.Name = "CheckedAimCpt"
        Me.CheckedAimCpt.Size = New System.Drawing.Size(180, 196)
        Me.CheckedAimCpt.TabIndex = 3
        '
        'ButtonIsAll
        '
        Me.ButtonIsAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonIsAll.Location = New System.Drawing.Point(18, 231)
        Me.ButtonIsAll.Name = "ButtonIsAll"
        Me.ButtonIsAll.Size = New System.Drawing.Size(63, 27)
        Me.ButtonIsAll.TabIndex = 1
        Me.ButtonIsAll.Text = "全选"
        Me.ButtonIsAll.UseVisualStyleBackColor = True
        '
        'ButtonIsNot
        '
        Me.ButtonIsNot.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonIsNot.Location = New System.Drawing.Point(106, 231)
        Me.ButtonIsNot.Name = "ButtonIsNot"
        Me.ButtonIsNot.Size = New System.Drawing.Size(63, 27)
        Me.ButtonIsNot.TabIndex = 2
        Me.ButtonIsNot.Text = "全不选"
        Me.ButtonIsNot.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.ComboCptOur)
        Me.GroupBox1.Location = New System.Drawing.Point(2, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(191, 54)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "源项目类型："
        '
        'ButtonCopy
        '
        Me.ButtonCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonCopy.Location = New System.Drawing.Point(12, 342)
        Me.ButtonCopy.Name = "ButtonCopy"
        Me.ButtonCopy.Size = New System.Drawing.Size(71, 25)
        Me.ButtonCopy.TabIndex = 10
        Me.ButtonCopy.Text = "复制"
        Me.ButtonCopy.UseVisualStyleBackColor = True
        '
        'ButtonExit
        '
        Me.ButtonExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonExit.Location = New System.Drawing.Point(108, 342)
        Me.ButtonExit.Name = "ButtonExit"
        Me.ButtonExit.Size = New System.Drawing.Size(71, 25)
        Me.ButtonExit.TabIndex = 11
        Me.ButtonExit.Text = "关闭"
        Me.ButtonExit.UseVisualStyleBackColor = True
        '
        'ZbCopyForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(206, 369)
        Me.Controls.Add(Me.ButtonExit)
        Me.Controls.Add(Me.ButtonCopy)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupAimCpt)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ZbCopyForm"
        Me.ShowIcon = False
        Me.Text = "指标复制"
        Me.GroupAimCpt.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ComboCptOur As System.Windows.Forms.ComboBox
    Friend WithEvents GroupAimCpt As System.Windows.Forms.GroupBox
    Friend WithEvents CheckedAimCpt As System.Windows.Forms.CheckedListBox
    Friend WithEvents ButtonIsNot As System.Windows.Forms.Button
    Friend WithEvents ButtonIsAll As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonCopy As System.Windows.Forms.Button
    Friend WithEvents ButtonExit As System.Windows.Forms.Button
End Class
