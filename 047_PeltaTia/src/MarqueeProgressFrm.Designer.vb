<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class MarqueeProgressFrm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.progBarUp = New System.Windows.Forms.ProgressBar()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lbPerCentDown = New System.Windows.Forms.Label()
        Me.lbPerCentUp = New System.Windows.Forms.Label()
        Me.lbYunTime = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lbDownTxt = New System.Windows.Forms.Label()
        Me.lbUpTxt = New System.Windows.Forms.Label()
        Me.progBarDown = New System.Windows.Forms.ProgressBar()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'progBarUp
        '
        Me.progBarUp.Location = New System.Drawing.Point(20, 42)
        Me.progBarUp.Name = "progBarUp"
        Me.progBarUp.Size = New System.Drawing.Size(496, 23)
        Me.progBarUp.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lbPerCentDown)
        Me.GroupBox1.Controls.Add(Me.lbPerCentUp)
        Me.GroupBox1.Controls.Add(Me.lbYunTime)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.lbDownTxt)
        Me.GroupBox1.Controls.Add(Me.lbUpTxt)
        Me.GroupBox1.Controls.Add(Me.progBarDown)
        Me.GroupBox1.Controls.Add(Me.progBarUp)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(538, 167)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'lbPerCentDown
        '
        Me.lbPerCentDown.AutoSize = True
        Me.lbPerCentDown.Location = New System.Drawing.Point(481, 85)
        Me.lbPerCentDown.Name = "lbPerCentDown"
        Me.lbPerCentDown.Size = New System.Drawing.Size(29, 12)
        Me.lbPerCentDown.TabIndex = 7
        Me.lbPerCentDown.Text = "0.00%"
        '
        'lbPerCentUp
        '
        Me.lbPerCentUp.AutoSize = True
        Me.lbPerCentUp.Location = New System.Drawing.Point(481, 27)
        Me.lbPerCentUp.Name = "lbPerCentUp"
        Me.lbPerCentUp.Size = New System.Drawing.Size(29, 12)
        Me.lbPerCentUp.TabIndex = 6
        Me.lbPerCentUp.Text = "0.00%"
        '
        'lbYunTime
        '
        Me.lbYunTime.AutoSize = True
        Me.lbYunTime.Location = New System.Drawing.Point(93, 143)
        Me.lbYunTime.Name = "lbYunTime"
        Me.lbYunTime.Size = New System.Drawing.Size(53, 12)
        Me.lbYunTime.TabIndex = 5
        Me.lbYunTime.Text = "0дёӘе…ғзү?"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(22, 143)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 12)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "е·ІиҝҗиҗҘж—¶й—?"
        '
        'lbDownTxt
        '
        Me.lbDownTxt.AutoSize = True
        Me.lbDownTxt.Location = New System.Drawing.Point(22, 85)
        Me.lbDownTxt.Name = "lbDownTxt"
        Me.lbDownTxt.Size = New System.Drawing.Size(41, 12)
        Me.lbDownTxt.TabIndex = 3
        Me.lbDownTxt.Text = "дёӢеұӮ..."
        '
        'lbUpTxt
        '
        Me.lbUpTxt.AutoSize = True
        Me.lbUpTxt.Location = New System.Drawing.Point(22, 27)
        Me.lbUpTxt.Name = "lbUpTxt"
        Me.lbUpTxt.Size = New System.Drawing.Size(41, 12)
        Me.lbUpTxt.TabIndex = 2
        Me.lbUpTxt.Text = "дёҠеұӮ..."
        '
        'progBarDown
        '
        Me.progBarDown.Location = New System.Drawing.Point(20, 100)
        Me.progBarDown.Name = "progBarDown"
        Me.progBarDown.Size = New System.Drawing.Size(496, 23)
        Me.progBarDown.TabIndex = 1
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(469, 185)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "еҸ–ж¶Ҳ"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'MarqueeProgressFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(567, 220)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "MarqueeProgressFrm"
        Me.Text = "ж‘„еғҸеӨҙдҪҚдҪ®ж ЎеҮҶ"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents progBarUp As System.Windows.Forms.ProgressBar
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lbYunTime As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lbDownTxt As System.Windows.Forms.Label
    Friend WithEvents lbUpTxt As System.Windows.Forms.Label
    Friend WithEvents progBarDown As System.Windows.Forms.ProgressBar
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lbPerCentDown As System.Windows.Forms.Label
    Friend WithEvents lbPerCentUp As System.Windows.Forms.Label
End Class
