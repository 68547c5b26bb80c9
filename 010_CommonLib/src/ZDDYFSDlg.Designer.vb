<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ZDDYFSDlg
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.RadioBtnProj = New System.Windows.Forms.RadioButton
        Me.RadioBtnClass = New System.Windows.Forms.RadioButton
        Me.RadioBtnSngleCPT = New System.Windows.Forms.RadioButton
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(64, 119)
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
        Me.GroupBox1.Controls.Add(Me.RadioBtnProj)
        Me.GroupBox1.Controls.Add(Me.RadioBtnClass)
        Me.GroupBox1.Controls.Add(Me.RadioBtnSngleCPT)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 100)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "方式"
        '
        'RadioBtnProj
        '
        Me.RadioBtnProj.AutoSize = True
        Me.RadioBtnProj.Location = New System.Drawing.Point(25, 64)
        Me.RadioBtnProj.Name = "RadioBtnProj"
        Me.RadioBtnProj.Size = New System.Drawing.Size(71, 16)
        Me.RadioBtnProj.TabIndex = 0
        Me.RadioBtnProj.Text = "工程构件"
        Me.RadioBtnProj.UseVisualStyleBackColor = True
        '
        'RadioBtnClass
        '
        Me.RadioBtnClass.AutoSize = True
        Me.RadioBtnClass.Location = New System.Drawing.Point(25, 42)
        Me.RadioBtnClass.Name = "RadioBtnClass"
        Me.RadioBtnClass.Size = New System.Drawing.Size(71, 16)
        Me.RadioBtnClass.TabIndex = 0
        Me.RadioBtnClass.Text = "当类构件"
        Me.RadioBtnClass.UseVisualStyleBackColor = True
        '
        'RadioBtnSngleCPT
        '
        Me.RadioBtnSngleCPT.AutoSize = True
        Me.RadioBtnSngleCPT.Checked = True
        Me.RadioBtnSngleCPT.Location = New System.Drawing.Point(25, 20)
        Me.RadioBtnSngleCPT.Name = "RadioBtnSngleCPT"
        Me.RadioBtnSngleCPT.Size = New System.Drawing.Size(71, 16)
        Me.RadioBtnSngleCPT.TabIndex = 0
        Me.RadioBtnSngleCPT.TabStop = True
        Me.RadioBtnSngleCPT.Text = "当前构件"
        Me.RadioBtnSngleCPT.UseVisualStyleBackColor = True
        '
        'ZDDYFSDlg
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(222, 157)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ZDDYFSDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "自动调用方式"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioBtnProj As System.Windows.Forms.RadioButton
    Friend WithEvents RadioBtnClass As System.Windows.Forms.RadioButton
    Friend WithEvents RadioBtnSngleCPT As System.Windows.Forms.RadioButton

End Class
