<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.ButtonCK = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ButtonALL = New System.Windows.Forms.Button()
        Me.ButtonNotALL = New System.Windows.Forms.Button()
        Me.CheckListBoxLG = New System.Windows.Forms.CheckedListBox()
        Me.CheckOnly = New System.Windows.Forms.CheckBox()
        Me.CheckALL = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'ButtonCK
        '
        Me.ButtonCK.Location = New System.Drawing.Point(83, 250)
        Me.ButtonCK.Name = "ButtonCK"
        Me.ButtonCK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCK.TabIndex = 1
        Me.ButtonCK.Text = "开始检查"
        Me.ButtonCK.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 80)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "检查条件"
        '
        'ButtonALL
        '
        Me.ButtonALL.Location = New System.Drawing.Point(19, 221)
        Me.ButtonALL.Name = "ButtonALL"
        Me.ButtonALL.Size = New System.Drawing.Size(75, 23)
        Me.ButtonALL.TabIndex = 4
        Me.ButtonALL.Text = "全选"
        Me.ButtonALL.UseVisualStyleBackColor = True
        '
        'ButtonNotALL
        '
        Me.ButtonNotALL.Location = New System.Drawing.Point(150, 221)
        Me.ButtonNotALL.Name = "ButtonNotALL"
        Me.ButtonNotALL.Size = New System.Drawing.Size(75, 23)
        Me.ButtonNotALL.TabIndex = 5
        Me.ButtonNotALL.Text = "全不选"
        Me.ButtonNotALL.UseVisualStyleBackColor = True
        '
        'CheckListBoxLG
        '
        Me.CheckListBoxLG.CheckOnClick = True
        Me.CheckListBoxLG.FormattingEnabled = True
        Me.CheckListBoxLG.Items.AddRange(New Object() {"没有清单（定额）的构件", "检查房间无门", "检查门窗洞标高是否超过墙梁", "检测构件重复", "检查过梁布置是否合法", "检查板是否重复"})
        Me.CheckListBoxLG.Location = New System.Drawing.Point(12, 99)
        Me.CheckListBoxLG.Name = "CheckListBoxLG"
        Me.CheckListBoxLG.Size = New System.Drawing.Size(240, 100)
        Me.CheckListBoxLG.TabIndex = 6
        '
        'CheckOnly
        '
        Me.CheckOnly.AutoSize = True
        Me.CheckOnly.Checked = True
        Me.CheckOnly.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckOnly.Location = New System.Drawing.Point(22, 37)
        Me.CheckOnly.Name = "CheckOnly"
        Me.CheckOnly.Size = New System.Drawing.Size(72, 16)
        Me.CheckOnly.TabIndex = 8
        Me.CheckOnly.Text = "当前图纸"
        Me.CheckOnly.UseVisualStyleBackColor = True
        '
        'CheckALL
        '
        Me.CheckALL.AutoSize = True
        Me.CheckALL.Location = New System.Drawing.Point(150, 37)
        Me.CheckALL.Name = "CheckALL"
        Me.CheckALL.Size = New System.Drawing.Size(72, 16)
        Me.CheckALL.TabIndex = 9
        Me.CheckALL.Text = "整个工程"
        Me.CheckALL.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(264, 287)
        Me.Controls.Add(Me.CheckALL)
        Me.Controls.Add(Me.CheckOnly)
        Me.Controls.Add(Me.CheckListBoxLG)
        Me.Controls.Add(Me.ButtonNotALL)
        Me.Controls.Add(Me.ButtonALL)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ButtonCK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form1"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "合法性检查"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButtonCK As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ButtonALL As System.Windows.Forms.Button
    Friend WithEvents ButtonNotALL As System.Windows.Forms.Button
    Friend WithEvents CheckListBoxLG As System.Windows.Forms.CheckedListBox
    Friend WithEvents CheckOnly As System.Windows.Forms.CheckBox
    Friend WithEvents CheckALL As System.Windows.Forms.CheckBox
End Class
