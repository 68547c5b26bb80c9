<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StairLandingInfoForm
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.OKBtn = New System.Windows.Forms.Button()
        Me.CancleBtn = New System.Windows.Forms.Button()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.FjBox = New System.Windows.Forms.GroupBox()
        Me.FbjTextBox = New System.Windows.Forms.ComboBox()
        Me.FjTextBox = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.MjOrDjBox = New System.Windows.Forms.GroupBox()
        Me.GjTextBox = New System.Windows.Forms.ComboBox()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.FjBox.SuspendLayout()
        Me.MjOrDjBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(30, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(59, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "配筋信息:"
        '
        'OKBtn
        '
        Me.OKBtn.Location = New System.Drawing.Point(57, 8)
        Me.OKBtn.Name = "OKBtn"
        Me.OKBtn.Size = New System.Drawing.Size(75, 23)
        Me.OKBtn.TabIndex = 2
        Me.OKBtn.Text = "确定"
        Me.OKBtn.UseVisualStyleBackColor = True
        '
        'CancleBtn
        '
        Me.CancleBtn.Location = New System.Drawing.Point(164, 8)
        Me.CancleBtn.Name = "CancleBtn"
        Me.CancleBtn.Size = New System.Drawing.Size(75, 23)
        Me.CancleBtn.TabIndex = 3
        Me.CancleBtn.Text = "取消"
        Me.CancleBtn.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.FjBox)
        Me.SplitContainer1.Panel1.Controls.Add(Me.MjOrDjBox)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.OKBtn)
        Me.SplitContainer1.Panel2.Controls.Add(Me.CancleBtn)
        Me.SplitContainer1.Size = New System.Drawing.Size(280, 203)
        Me.SplitContainer1.SplitterDistance = 157
        Me.SplitContainer1.TabIndex = 4
        '
        'FjBox
        '
        Me.FjBox.Controls.Add(Me.FbjTextBox)
        Me.FjBox.Controls.Add(Me.FjTextBox)
        Me.FjBox.Controls.Add(Me.Label4)
        Me.FjBox.Controls.Add(Me.TextBox4)
        Me.FjBox.Controls.Add(Me.Label3)
        Me.FjBox.Controls.Add(Me.Label2)
        Me.FjBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FjBox.Location = New System.Drawing.Point(0, 57)
        Me.FjBox.Name = "FjBox"
        Me.FjBox.Size = New System.Drawing.Size(280, 100)
        Me.FjBox.TabIndex = 3
        Me.FjBox.TabStop = False
        Me.FjBox.Text = "负筋配筋信息"
        '
        'FbjTextBox
        '
        Me.FbjTextBox.FormattingEnabled = True
        Me.FbjTextBox.Location = New System.Drawing.Point(121, 44)
        Me.FbjTextBox.Name = "FbjTextBox"
        Me.FbjTextBox.Size = New System.Drawing.Size(100, 20)
        Me.FbjTextBox.TabIndex = 9
        '
        'FjTextBox
        '
        Me.FjTextBox.FormattingEnabled = True
        Me.FjTextBox.Location = New System.Drawing.Point(121, 17)
        Me.FjTextBox.Name = "FjTextBox"
        Me.FjTextBox.Size = New System.Drawing.Size(100, 20)
        Me.FjTextBox.TabIndex = 8
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(30, 73)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(59, 12)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "负筋长度:"
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(121, 70)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(100, 21)
        Me.TextBox4.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(30, 46)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(47, 12)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "分布筋:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(30, 19)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "负筋:"
        '
        'MjOrDjBox
        '
        Me.MjOrDjBox.Controls.Add(Me.GjTextBox)
        Me.MjOrDjBox.Controls.Add(Me.Label1)
        Me.MjOrDjBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.MjOrDjBox.Location = New System.Drawing.Point(0, 0)
        Me.MjOrDjBox.Margin = New System.Windows.Forms.Padding(3, 8, 3, 3)
        Me.MjOrDjBox.Name = "MjOrDjBox"
        Me.MjOrDjBox.Size = New System.Drawing.Size(280, 57)
        Me.MjOrDjBox.TabIndex = 2
        Me.MjOrDjBox.TabStop = False
        Me.MjOrDjBox.Text = "面筋(底筋)配筋信息"
        '
        'GjTextBox
        '
        Me.GjTextBox.FormattingEnabled = True
        Me.GjTextBox.Location = New System.Drawing.Point(121, 27)
        Me.GjTextBox.Name = "GjTextBox"
        Me.GjTextBox.Size = New System.Drawing.Size(100, 20)
        Me.GjTextBox.TabIndex = 8
        '
        'StairLandingInfoForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(280, 203)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "StairLandingInfoForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "信息修改"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.FjBox.ResumeLayout(False)
        Me.FjBox.PerformLayout()
        Me.MjOrDjBox.ResumeLayout(False)
        Me.MjOrDjBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents OKBtn As System.Windows.Forms.Button
    Friend WithEvents CancleBtn As System.Windows.Forms.Button
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents MjOrDjBox As System.Windows.Forms.GroupBox
    Friend WithEvents FjBox As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents GjTextBox As ComboBox
    Friend WithEvents FjTextBox As ComboBox
    Friend WithEvents FbjTextBox As ComboBox
End Class
