<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataCopyFrom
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DataCopyFrom))
        Me.GroupSourCpt = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboCptClass = New System.Windows.Forms.ComboBox()
        Me.ComboCptType = New System.Windows.Forms.ComboBox()
        Me.ComboProType = New System.Windows.Forms.ComboBox()
        Me.ButtonFile = New System.Windows.Forms.Button()
        Me.GroupAimCpt = New System.Windows.Forms.GroupBox()
        Me.CheckedAimCpt = New System.Windows.Forms.CheckedListBox()
        Me.ButtonIsNot = New System.Windows.Forms.Button()
        Me.ButtonIsAll = New System.Windows.Forms.Button()
        Me.ButtonCopy = New System.Windows.Forms.Button()
        Me.ButtonExit = New System.Windows.Forms.Button()
        Me.GroupBoxText = New System.Windows.Forms.GroupBox()
        Me.TextBoxMesg = New System.Windows.Forms.TextBox()
        Me.TextBoxTemMesg = New System.Windows.Forms.TextBox()
        Me.GroupSourCpt.SuspendLayout()
        Me.GroupAimCpt.SuspendLayout()
        Me.GroupBoxText.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupSourCpt
        '
        Me.GroupSourCpt.Controls.Add(Me.Label2)
        Me.GroupSourCpt.Controls.Add(Me.Label1)
        Me.GroupSourCpt.Controls.Add(Me.ComboCptClass)
        Me.GroupSourCpt.Controls.Add(Me.ComboCptType)
        Me.GroupSourCpt.Controls.Add(Me.ComboProType)
        Me.GroupSourCpt.Location = New System.Drawing.Point(9, 45)
        Me.GroupSourCpt.Name = "GroupSourCpt"
        Me.GroupSourCpt.Size = New System.Drawing.Size(156, 138)
        Me.GroupSourCpt.TabIndex = 0
        Me.GroupSourCpt.TabStop = False
        Me.GroupSourCpt.Text = "选择构件分类"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 59)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "构件类型："
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "图纸类型："
        '
        'ComboCptClass
        '
        Me.ComboCptClass.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboCptClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboCptClass.FormattingEnabled = True
        Me.ComboCptClass.Location = New System.Drawing.Point(6, 106)
        Me.ComboCptClass.Name = "ComboCptClass"
        Me.ComboCptClass.Size = New System.Drawing.Size(122, 20)
        Me.ComboCptClass.TabIndex = 4
        '
        'ComboCptType
        '
        Me.ComboCptType.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboCptType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboCptType.FormattingEnabled = True
        Me.ComboCptType.Location = New System.Drawing.Point(6, 75)
        Me.ComboCptType.Name = "ComboCptType"
        Me.ComboCptType.Size = New System.Drawing.Size(122, 20)
        Me.ComboCptType.TabIndex = 3
        '
        'ComboProType
        '
        Me.ComboProType.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboProType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboProType.FormattingEnabled = True
        Me.ComboProType.Location = New System.Drawing.Point(6, 34)
        Me.ComboProType.Name = "ComboProType"
        Me.ComboProType.Size = New System.Drawing.Size(122, 20)
        Me.ComboProType.TabIndex = 2
        '
        'ButtonFile
        '
        Me.ButtonFile.Location = New System.Drawing.Point(23, 16)
        Me.ButtonFile.Name = "ButtonFile"
        Me.ButtonFile.Size = New System.Drawing.Size(118, 23)
        Me.ButtonFile.TabIndex = 6
        Me.ButtonFile.Text = ">>  选择文件"
        Me.ButtonFile.UseVisualStyleBackColor = True
        '
        'GroupAimCpt
        '
        Me.GroupAimCpt.Controls.Add(Me.CheckedAimCpt)
        Me.GroupAimCpt.Controls.Add(Me.ButtonIsNot)
        Me.GroupAimCpt.Controls.Add(Me.ButtonIsAll)
        Me.GroupAimCpt.Location = New System.Drawing.Point(195, 16)
        Me.GroupAimCpt.Name = "GroupAimCpt"
        Me.GroupAimCpt.Size = New System.Drawing.Size(156, 334)
        Me.GroupAimCpt.TabIndex = 1
        Me.GroupAimCpt.TabStop = False
        Me.GroupAimCpt.Text = "选择目标构件"
        '
        'CheckedAimCpt
        '
        Me.CheckedAimCpt.BackColor = System.Drawing.SystemColors.HighlightText
        Me.CheckedAimCpt.CheckOnClick = True
        Me.CheckedAimCpt.FormattingEnabled = True
        Me.CheckedAimCpt.HorizontalScrollbar = True
        Me.CheckedAimCpt.Location = New System.Drawing.Point(11, 18)
        Me.CheckedAimCpt.Name = "CheckedAimCpt"
        Me.CheckedAimCpt.Size = New System.Drawing.Size(134, 276)
        Me.CheckedAimCpt.TabIndex = 3
        '
        'ButtonIsNot
        '
        Me.ButtonIsNot.Location = New System.Drawing.Point(82, 301)
        Me.ButtonIsNot.Name = "ButtonIsNot"
        Me.ButtonIsNot.Size = New System.Drawing.Size(63, 27)
        Me.ButtonIsNot.TabIndex = 2
        Me.ButtonIsNot.Text = "全不选"
        Me.ButtonIsNot.UseVisualStyleBackColor = True
        '
        'ButtonIsAll
        '
        Me.ButtonIsAll.Location = New System.Drawing.Point(11, 300)
        Me.ButtonIsAll.Name = "ButtonIsAll"
        Me.ButtonIsAll.Size = New System.Drawing.Size(63, 27)
        Me.ButtonIsAll.TabIndex = 1
        Me.ButtonIsAll.Text = "全选"
        Me.ButtonIsAll.UseVisualStyleBackColor = True
        '
        'ButtonCopy
        '
        Me.ButtonCopy.Location = New System.Drawing.Point(48, 365)
        Me.ButtonCopy.Name = "ButtonCopy"
        Me.ButtonCopy.Size = New System.Drawing.Size(71, 25)
        Me.ButtonCopy.TabIndex = 3
        Me.ButtonCopy.Text = "导入"
        Me.ButtonCopy.UseVisualStyleBackColor = True
        '
        'ButtonExit
        '
        Me.ButtonExit.Location = New System.Drawing.Point(235, 365)
        Me.ButtonExit.Name = "ButtonExit"
        Me.ButtonExit.Size = New System.Drawing.Size(71, 25)
        Me.ButtonExit.TabIndex = 4
        Me.ButtonExit.Text = "关闭"
        Me.ButtonExit.UseVisualStyleBackColor = True
        '
        'GroupBoxText
        '
        Me.GroupBoxText.Controls.Add(Me.TextBoxMesg)
        Me.GroupBoxText.Controls.Add(Me.TextBoxTemMesg)
        Me.GroupBoxText.Location = New System.Drawing.Point(9, 189)
        Me.GroupBoxText.Name = "GroupBoxText"
        Me.GroupBoxText.Size = New System.Drawing.Size(180, 161)
        Me.GroupBoxText.TabIndex = 13
        Me.GroupBoxText.TabStop = False
        Me.GroupBoxText.Text = "说明"
        '
        'TextBoxMesg
        '
        Me.TextBoxMesg.BackColor = System.Drawing.SystemColors.Control
        Me.TextBoxMesg.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxMesg.Cursor = System.Windows.Forms.Cursors.Default
        Me.TextBoxMesg.ForeColor = System.Drawing.Color.Red
        Me.TextBoxMesg.Location = New System.Drawing.Point(6, 82)
        Me.TextBoxMesg.Multiline = True
        Me.TextBoxMesg.Name = "TextBoxMesg"
        Me.TextBoxMesg.ReadOnly = True
        Me.TextBoxMesg.Size = New System.Drawing.Size(168, 34)
        Me.TextBoxMesg.TabIndex = 1
        '
        'TextBoxTemMesg
        '
        Me.TextBoxTemMesg.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxTemMesg.Cursor = System.Windows.Forms.Cursors.Default
        Me.TextBoxTemMesg.Location = New System.Drawing.Point(6, 16)
        Me.TextBoxTemMesg.Multiline = True
        Me.TextBoxTemMesg.Name = "TextBoxTemMesg"
        Me.TextBoxTemMesg.ReadOnly = True
        Me.TextBoxTemMesg.Size = New System.Drawing.Size(168, 65)
        Me.TextBoxTemMesg.TabIndex = 0
        '
        'DataCopyFrom
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(363, 407)
        Me.Controls.Add(Me.GroupBoxText)
        Me.Controls.Add(Me.ButtonExit)
        Me.Controls.Add(Me.ButtonCopy)
        Me.Controls.Add(Me.ButtonFile)
        Me.Controls.Add(Me.GroupAimCpt)
        Me.Controls.Add(Me.GroupSourCpt)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DataCopyFrom"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "构件导入"
        Me.GroupSourCpt.ResumeLayout(False)
        Me.GroupSourCpt.PerformLayout()
        Me.GroupAimCpt.ResumeLayout(False)
        Me.GroupBoxText.ResumeLayout(False)
        Me.GroupBoxText.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupSourCpt As System.Windows.Forms.GroupBox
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
    Friend WithEvents ButtonFile As System.Windows.Forms.Button
    Friend WithEvents GroupBoxText As System.Windows.Forms.GroupBox
    Friend WithEvents TextBoxTemMesg As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxMesg As System.Windows.Forms.TextBox

End Class
