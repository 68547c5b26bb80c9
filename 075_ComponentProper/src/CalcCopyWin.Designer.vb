<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CalcCopyWin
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CalcCopyWin))
        Me.GroupSourCpt = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.ComboCptOur = New System.Windows.Forms.ComboBox
        Me.ComboCptClass = New System.Windows.Forms.ComboBox
        Me.ComboCptType = New System.Windows.Forms.ComboBox
        Me.ComboProType = New System.Windows.Forms.ComboBox
        Me.GroupAimCpt = New System.Windows.Forms.GroupBox
        Me.CheckedAimCpt = New System.Windows.Forms.CheckedListBox
        Me.ButtonIsNot = New System.Windows.Forms.Button
        Me.ButtonIsAll = New System.Windows.Forms.Button
        Me.ButtonCopy = New System.Windows.Forms.Button
        Me.ButtonExit = New System.Windows.Forms.Button
        Me.Label8 = New System.Windows.Forms.Label
        Me.ComboBoxGjView = New System.Windows.Forms.ComboBox
        Me.GroupSourCpt.SuspendLayout()
        Me.GroupAimCpt.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupSourCpt
        '
        Me.GroupSourCpt.Controls.Add(Me.Label8)
        Me.GroupSourCpt.Controls.Add(Me.ComboBoxGjView)
        Me.GroupSourCpt.Controls.Add(Me.Label3)
        Me.GroupSourCpt.Controls.Add(Me.Label2)
        Me.GroupSourCpt.Controls.Add(Me.Label1)
        Me.GroupSourCpt.Controls.Add(Me.ComboCptOur)
        Me.GroupSourCpt.Controls.Add(Me.ComboCptClass)
        Me.GroupSourCpt.Controls.Add(Me.ComboCptType)
        Me.GroupSourCpt.Controls.Add(Me.ComboProType)
        Me.GroupSourCpt.Location = New System.Drawing.Point(12, 23)
        Me.GroupSourCpt.Name = "GroupSourCpt"
        Me.GroupSourCpt.Size = New System.Drawing.Size(156, 308)
        Me.GroupSourCpt.TabIndex = 0
        Me.GroupSourCpt.TabStop = False
        Me.GroupSourCpt.Text = "源构件"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 155)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 12)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "源构件："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 77)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "构件类型："
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "图纸类型："
        '
        'ComboCptOur
        '
        Me.ComboCptOur.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboCptOur.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboCptOur.FormattingEnabled = True
        Me.ComboCptOur.Location = New System.Drawing.Point(6, 170)
        Me.ComboCptOur.Name = "ComboCptOur"
        Me.ComboCptOur.Size = New System.Drawing.Size(122, 20)
        Me.ComboCptOur.TabIndex = 5
        '
        'ComboCptClass
        '
        Me.ComboCptClass.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboCptClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboCptClass.FormattingEnabled = True
        Me.ComboCptClass.Location = New System.Drawing.Point(6, 121)
        Me.ComboCptClass.Name = "ComboCptClass"
        Me.ComboCptClass.Size = New System.Drawing.Size(122, 20)
        Me.ComboCptClass.TabIndex = 4
        '
        'ComboCptType
        '
        Me.ComboCptType.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboCptType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboCptType.FormattingEnabled = True
        Me.ComboCptType.Location = New System.Drawing.Point(6, 92)
        Me.ComboCptType.Name = "ComboCptType"
        Me.ComboCptType.Size = New System.Drawing.Size(122, 20)
        Me.ComboCptType.TabIndex = 3
        '
        'ComboProType
        '
        Me.ComboProType.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboProType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboProType.FormattingEnabled = True
        Me.ComboProType.Location = New System.Drawing.Point(6, 46)
        Me.ComboProType.Name = "ComboProType"
        Me.ComboProType.Size = New System.Drawing.Size(122, 20)
        Me.ComboProType.TabIndex = 2
        '
        'GroupAimCpt
        '
        Me.GroupAimCpt.Controls.Add(Me.CheckedAimCpt)
        Me.GroupAimCpt.Controls.Add(Me.ButtonIsNot)
        Me.GroupAimCpt.Controls.Add(Me.ButtonIsAll)
        Me.GroupAimCpt.Location = New System.Drawing.Point(181, 23)
        Me.GroupAimCpt.Name = "GroupAimCpt"
        Me.GroupAimCpt.Size = New System.Drawing.Size(156, 308)
        Me.GroupAimCpt.TabIndex = 1
        Me.GroupAimCpt.TabStop = False
        Me.GroupAimCpt.Text = "目标构件"
        '
        'CheckedAimCpt
        '
        Me.CheckedAimCpt.BackColor = System.Drawing.SystemColors.HighlightText
        Me.CheckedAimCpt.CheckOnClick = True
        Me.CheckedAimCpt.FormattingEnabled = True
        Me.CheckedAimCpt.Location = New System.Drawing.Point(11, 26)
        Me.CheckedAimCpt.Name = "CheckedAimCpt"
        Me.CheckedAimCpt.Size = New System.Drawing.Size(134, 228)
        Me.CheckedAimCpt.TabIndex = 3
        '
        'ButtonIsNot
        '
        Me.ButtonIsNot.Location = New System.Drawing.Point(82, 276)
        Me.ButtonIsNot.Name = "ButtonIsNot"
        Me.ButtonIsNot.Size = New System.Drawing.Size(63, 27)
        Me.ButtonIsNot.TabIndex = 2
        Me.ButtonIsNot.Text = "全不选"
        Me.ButtonIsNot.UseVisualStyleBackColor = True
        '
        'ButtonIsAll
        '
        Me.ButtonIsAll.Location = New System.Drawing.Point(11, 275)
        Me.ButtonIsAll.Name = "ButtonIsAll"
        Me.ButtonIsAll.Size = New System.Drawing.Size(63, 27)
        Me.ButtonIsAll.TabIndex = 1
        Me.ButtonIsAll.Text = "全选"
        Me.ButtonIsAll.UseVisualStyleBackColor = True
        '
        'ButtonCopy
        '
        Me.ButtonCopy.Location = New System.Drawing.Point(52, 351)
        Me.ButtonCopy.Name = "ButtonCopy"
        Me.ButtonCopy.Size = New System.Drawing.Size(71, 25)
        Me.ButtonCopy.TabIndex = 3
        Me.ButtonCopy.Text = "复制"
        Me.ButtonCopy.UseVisualStyleBackColor = True
        '
        'ButtonExit
        '
        Me.ButtonExit.Location = New System.Drawing.Point(216, 351)
        Me.ButtonExit.Name = "ButtonExit"
        Me.ButtonExit.Size = New System.Drawing.Size(71, 25)
        Me.ButtonExit.TabIndex = 4
        Me.ButtonExit.Text = "关闭"
        Me.ButtonExit.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(9, 237)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(65, 12)
        Me.Label8.TabIndex = 17
        Me.Label8.Text = "显示范围："
        '
        'ComboBoxGjView
        '
        Me.ComboBoxGjView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxGjView.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboBoxGjView.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxGjView.FormattingEnabled = True
        Me.ComboBoxGjView.Items.AddRange(New Object() {"全部", "本层", "非本层"})
        Me.ComboBoxGjView.Location = New System.Drawing.Point(78, 234)
        Me.ComboBoxGjView.Name = "ComboBoxGjView"
        Me.ComboBoxGjView.Size = New System.Drawing.Size(59, 20)
        Me.ComboBoxGjView.TabIndex = 16
        '
        'CalcCopyWin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(349, 401)
        Me.Controls.Add(Me.ButtonExit)
        Me.Controls.Add(Me.ButtonCopy)
        Me.Controls.Add(Me.GroupAimCpt)
        Me.Controls.Add(Me.GroupSourCpt)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CalcCopyWin"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "清单、定额复制"
        Me.GroupSourCpt.ResumeLayout(False)
        Me.GroupSourCpt.PerformLayout()
        Me.GroupAimCpt.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupSourCpt As System.Windows.Forms.GroupBox
    Friend WithEvents ComboCptOur As System.Windows.Forms.ComboBox
    Friend WithEvents ComboCptClass As System.Windows.Forms.ComboBox
    Friend WithEvents ComboCptType As System.Windows.Forms.ComboBox
    Friend WithEvents ComboProType As System.Windows.Forms.ComboBox
    Friend WithEvents GroupAimCpt As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonIsNot As System.Windows.Forms.Button
    Friend WithEvents ButtonIsAll As System.Windows.Forms.Button
    Friend WithEvents ButtonCopy As System.Windows.Forms.Button
    Friend WithEvents ButtonExit As System.Windows.Forms.Button
    Friend WithEvents CheckedAimCpt As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxGjView As System.Windows.Forms.ComboBox
End Class
