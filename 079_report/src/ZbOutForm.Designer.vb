<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ZbOutForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ZbOutForm))
        Me.GroupAimCpt = New System.Windows.Forms.GroupBox()
        Me.CheckedAimCpt = New System.Windows.Forms.CheckedListBox()
        Me.ButtonIsAll = New System.Windows.Forms.Button()
        Me.ButtonIsNot = New System.Windows.Forms.Button()
        Me.ButtonExit = New System.Windows.Forms.Button()
        Me.BtnOut = New System.Windows.Forms.Button()
        Me.GroupAimCpt.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupAimCpt
        '
        Me.GroupAimCpt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupAimCpt.Controls.Add(Me.CheckedAimCpt)
        Me.GroupAimCpt.Controls.Add(Me.ButtonIsAll)
        Me.GroupAimCpt.Controls.Add(Me.ButtonIsNot)
        Me.GroupAimCpt.Location = New System.Drawing.Point(3, 3)
        Me.GroupAimCpt.Name = "GroupAimCpt"
        Me.GroupAimCpt.Size = New System.Drawing.Size(232, 302)
        Me.GroupAimCpt.TabIndex = 9
        Me.GroupAimCpt.TabStop = False
        Me.GroupAimCpt.Text = "项目类型："
        '
        'CheckedAimCpt
        '
        Me.CheckedAimCpt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.CheckedAimCpt.CheckOnClick = True
        Me.CheckedAimCpt.FormattingEnabled = True
        Me.CheckedAimCpt.Location = New System.Drawing.Point(5, 15)
        Me.CheckedAimCpt.Name = "CheckedAimCpt"
        Me.CheckedAimCpt.Size = New System.Drawing.Size(221, 244)
        Me.CheckedAimCpt.TabIndex = 3
        '
        'ButtonIsAll
        '
        Me.ButtonIsAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonIsAll.Location = New System.Drawing.Point(41, 269)
        Me.ButtonIsAll.Name = "ButtonIsAll"
        Me.ButtonIsAll.Size = New System.Drawing.Size(60, 27)
        Me.ButtonIsAll.TabIndex = 1
        Me.ButtonIsAll.Text = "全选"
        Me.ButtonIsAll.UseVisualStyleBackColor = True
        '
        'ButtonIsNot
        '
        Me.ButtonIsNot.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonIsNot.Location = New System.Drawing.Point(133, 269)
        Me.ButtonIsNot.Name = "ButtonIsNot"
        Me.ButtonIsNot.Size = New System.Drawing.Size(60, 27)
        Me.ButtonIsNot.TabIndex = 2
        Me.ButtonIsNot.Text = "全不选"
        Me.ButtonIsNot.UseVisualStyleBackColor = True
        '
        'ButtonExit
        '
        Me.ButtonExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonExit.Location = New System.Drawing.Point(136, 311)
        Me.ButtonExit.Name = "ButtonExit"
        Me.ButtonExit.Size = New System.Drawing.Size(60, 27)
        Me.ButtonExit.TabIndex = 12
        Me.ButtonExit.Text = "关闭"
        Me.ButtonExit.UseVisualStyleBackColor = True
        '
        'BtnOut
        '
        Me.BtnOut.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnOut.Location = New System.Drawing.Point(44, 311)
        Me.BtnOut.Name = "BtnOut"
        Me.BtnOut.Size = New System.Drawing.Size(60, 27)
        Me.BtnOut.TabIndex = 13
        Me.BtnOut.Text = "导出"
        Me.BtnOut.UseVisualStyleBackColor = True
        '
        'ZbOutForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(236, 337)
        Me.Controls.Add(Me.BtnOut)
        Me.Controls.Add(Me.ButtonExit)
        Me.Controls.Add(Me.GroupAimCpt)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ZbOutForm"
        Me.ShowIcon = False
        Me.Text = "指标项目导出"
        Me.GroupAimCpt.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupAimCpt As System.Windows.Forms.GroupBox
    Friend WithEvents CheckedAimCpt As System.Windows.Forms.CheckedListBox
    Friend WithEvents ButtonIsAll As System.Windows.Forms.Button
    Friend WithEvents ButtonIsNot As System.Windows.Forms.Button
    Friend WithEvents ButtonExit As System.Windows.Forms.Button
    Friend WithEvents BtnOut As System.Windows.Forms.Button
End Class
