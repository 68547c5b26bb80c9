<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AutoLayLoopGirderDlg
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

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmbPly1 = New System.Windows.Forms.ComboBox()
        Me.cmbLoop = New System.Windows.Forms.ComboBox()
        Me.cmbPly2 = New System.Windows.Forms.ComboBox()
        Me.RadioBtn3 = New System.Windows.Forms.RadioButton()
        Me.RadioBtn2 = New System.Windows.Forms.RadioButton()
        Me.RadioBtn1 = New System.Windows.Forms.RadioButton()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txt3 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txt2 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txt1 = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(231, 183)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 27)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 21)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "确定"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 21)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "取消"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmbPly1)
        Me.GroupBox1.Controls.Add(Me.cmbLoop)
        Me.GroupBox1.Controls.Add(Me.cmbPly2)
        Me.GroupBox1.Controls.Add(Me.RadioBtn3)
        Me.GroupBox1.Controls.Add(Me.RadioBtn2)
        Me.GroupBox1.Controls.Add(Me.RadioBtn1)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.txt3)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.txt2)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.txt1)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(369, 160)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "生成规则"
        '
        'cmbPly1
        '
        Me.cmbPly1.FormattingEnabled = True
        Me.cmbPly1.Items.AddRange(New Object() {"0", "100", "120", "150", "200", "250", "300"})
        Me.cmbPly1.Location = New System.Drawing.Point(65, 12)
        Me.cmbPly1.Name = "cmbPly1"
        Me.cmbPly1.Size = New System.Drawing.Size(64, 20)
        Me.cmbPly1.TabIndex = 3
        Me.cmbPly1.Text = "0"
        '
        'cmbLoop
        '
        Me.cmbLoop.FormattingEnabled = True
        Me.cmbLoop.Location = New System.Drawing.Point(107, 134)
        Me.cmbLoop.Name = "cmbLoop"
        Me.cmbLoop.Size = New System.Drawing.Size(98, 20)
        Me.cmbLoop.TabIndex = 3
        '
        'cmbPly2
        '
        Me.cmbPly2.FormattingEnabled = True
        Me.cmbPly2.Items.AddRange(New Object() {"0", "100", "120", "150", "200", "250", "300"})
        Me.cmbPly2.Location = New System.Drawing.Point(191, 12)
        Me.cmbPly2.Name = "cmbPly2"
        Me.cmbPly2.Size = New System.Drawing.Size(66, 20)
        Me.cmbPly2.TabIndex = 3
        Me.cmbPly2.Text = "200"
        '
        'RadioBtn3
        '
        Me.RadioBtn3.AutoSize = True
        Me.RadioBtn3.Location = New System.Drawing.Point(6, 104)
        Me.RadioBtn3.Name = "RadioBtn3"
        Me.RadioBtn3.Size = New System.Drawing.Size(14, 13)
        Me.RadioBtn3.TabIndex = 2
        Me.RadioBtn3.UseVisualStyleBackColor = True
        '
        'RadioBtn2
        '
        Me.RadioBtn2.AutoSize = True
        Me.RadioBtn2.Location = New System.Drawing.Point(6, 76)
        Me.RadioBtn2.Name = "RadioBtn2"
        Me.RadioBtn2.Size = New System.Drawing.Size(14, 13)
        Me.RadioBtn2.TabIndex = 2
        Me.RadioBtn2.UseVisualStyleBackColor = True
        '
        'RadioBtn1
        '
        Me.RadioBtn1.AutoSize = True
        Me.RadioBtn1.Checked = True
        Me.RadioBtn1.Location = New System.Drawing.Point(6, 48)
        Me.RadioBtn1.Name = "RadioBtn1"
        Me.RadioBtn1.Size = New System.Drawing.Size(14, 13)
        Me.RadioBtn1.TabIndex = 2
        Me.RadioBtn1.TabStop = True
        Me.RadioBtn1.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(240, 105)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(65, 12)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "m,布置圈梁"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(191, 77)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(77, 12)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "洞顶布置圈梁"
        '
        'txt3
        '
        Me.txt3.Location = New System.Drawing.Point(134, 96)
        Me.txt3.Name = "txt3"
        Me.txt3.Size = New System.Drawing.Size(100, 21)
        Me.txt3.TabIndex = 1
        Me.txt3.Text = "3"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(189, 49)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(125, 12)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "m时,墙半高处布置圈梁"
        '
        'txt2
        '
        Me.txt2.Location = New System.Drawing.Point(85, 68)
        Me.txt2.Name = "txt2"
        Me.txt2.Size = New System.Drawing.Size(100, 21)
        Me.txt2.TabIndex = 1
        Me.txt2.Text = "4"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(266, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(101, 12)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "mm的墙上布置圈梁"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(24, 137)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(77, 12)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "选择布置圈梁"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(26, 105)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(101, 12)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "墙顶布置，且每隔"
        '
        'txt1
        '
        Me.txt1.Location = New System.Drawing.Point(85, 40)
        Me.txt1.Name = "txt1"
        Me.txt1.Size = New System.Drawing.Size(100, 21)
        Me.txt1.TabIndex = 1
        Me.txt1.Text = "4"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(26, 77)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(53, 12)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "墙高超过"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(132, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 12)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "小于等于"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(26, 49)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 12)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "墙高超过"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "厚度大于"
        '
        'AutoLayLoopGirderDlg
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(389, 218)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AutoLayLoopGirderDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "自动布置圈梁"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents RadioBtn1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txt3 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txt2 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txt1 As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents RadioBtn3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioBtn2 As System.Windows.Forms.RadioButton
    Friend WithEvents cmbPly1 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbPly2 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbLoop As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label

End Class
