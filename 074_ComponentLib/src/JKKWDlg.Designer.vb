<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JKKWDlg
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RadioBtnSingleMtj = New System.Windows.Forms.RadioButton()
        Me.RadioBtnDrawJKKW = New System.Windows.Forms.RadioButton()
        Me.RadioBtn2 = New System.Windows.Forms.RadioButton()
        Me.RadioBtn1 = New System.Windows.Forms.RadioButton()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(31, 139)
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
        Me.GroupBox1.Controls.Add(Me.RadioBtnSingleMtj)
        Me.GroupBox1.Controls.Add(Me.RadioBtnDrawJKKW)
        Me.GroupBox1.Controls.Add(Me.RadioBtn2)
        Me.GroupBox1.Controls.Add(Me.RadioBtn1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(164, 112)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "选择方式"
        '
        'RadioBtnSingleMtj
        '
        Me.RadioBtnSingleMtj.AutoSize = True
        Me.RadioBtnSingleMtj.Location = New System.Drawing.Point(29, 87)
        Me.RadioBtnSingleMtj.Name = "RadioBtnSingleMtj"
        Me.RadioBtnSingleMtj.Size = New System.Drawing.Size(107, 16)
        Me.RadioBtnSingleMtj.TabIndex = 1
        Me.RadioBtnSingleMtj.TabStop = True
        Me.RadioBtnSingleMtj.Text = "单个满堂基生成"
        Me.RadioBtnSingleMtj.UseVisualStyleBackColor = True
        '
        'RadioBtnDrawJKKW
        '
        Me.RadioBtnDrawJKKW.AutoSize = True
        Me.RadioBtnDrawJKKW.Location = New System.Drawing.Point(29, 65)
        Me.RadioBtnDrawJKKW.Name = "RadioBtnDrawJKKW"
        Me.RadioBtnDrawJKKW.Size = New System.Drawing.Size(71, 16)
        Me.RadioBtnDrawJKKW.TabIndex = 1
        Me.RadioBtnDrawJKKW.TabStop = True
        Me.RadioBtnDrawJKKW.Text = "绘制基坑"
        Me.RadioBtnDrawJKKW.UseVisualStyleBackColor = True
        '
        'RadioBtn2
        '
        Me.RadioBtn2.AutoSize = True
        Me.RadioBtn2.Location = New System.Drawing.Point(29, 43)
        Me.RadioBtn2.Name = "RadioBtn2"
        Me.RadioBtn2.Size = New System.Drawing.Size(71, 16)
        Me.RadioBtn2.TabIndex = 0
        Me.RadioBtn2.TabStop = True
        Me.RadioBtn2.Text = "按外墙面"
        Me.RadioBtn2.UseVisualStyleBackColor = True
        '
        'RadioBtn1
        '
        Me.RadioBtn1.AutoSize = True
        Me.RadioBtn1.Location = New System.Drawing.Point(29, 21)
        Me.RadioBtn1.Name = "RadioBtn1"
        Me.RadioBtn1.Size = New System.Drawing.Size(71, 16)
        Me.RadioBtn1.TabIndex = 0
        Me.RadioBtn1.TabStop = True
        Me.RadioBtn1.Text = "按满堂基"
        Me.RadioBtn1.UseVisualStyleBackColor = True
        '
        'JKKWDlg
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(189, 177)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "JKKWDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "基坑开挖"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioBtn2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioBtn1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioBtnDrawJKKW As System.Windows.Forms.RadioButton
    Friend WithEvents RadioBtnSingleMtj As System.Windows.Forms.RadioButton
End Class
