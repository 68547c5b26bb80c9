<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormBegin
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ListProj = New System.Windows.Forms.ListBox()
        Me.PupDel = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Del = New System.Windows.Forms.ToolStripMenuItem()
        Me.reName = New System.Windows.Forms.ToolStripMenuItem()
        Me.ButtonYes = New System.Windows.Forms.Button()
        Me.ButtonNo = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtPath = New System.Windows.Forms.TextBox()
        Me.BtnNew = New System.Windows.Forms.Button()
        Me.BtnOpen = New System.Windows.Forms.Button()
        Me.BtnChangName = New System.Windows.Forms.Button()
        Me.PupDel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ListProj
        '
        Me.ListProj.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ListProj.ContextMenuStrip = Me.PupDel
        Me.ListProj.FormattingEnabled = True
        Me.ListProj.IntegralHeight = False
        Me.ListProj.ItemHeight = 12
        Me.ListProj.Items.AddRange(New Object() {"打开更多工程..."})
        Me.ListProj.Location = New System.Drawing.Point(7, 35)
        Me.ListProj.Name = "ListProj"
        Me.ListProj.Size = New System.Drawing.Size(500, 202)
        Me.ListProj.TabIndex = 2
        '
        'PupDel
        '
        Me.PupDel.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Del, Me.reName})
        Me.PupDel.Name = "PupDel"
        Me.PupDel.Size = New System.Drawing.Size(107, 48)
        '
        'Del
        '
        Me.Del.Name = "Del"
        Me.Del.Size = New System.Drawing.Size(106, 22)
        Me.Del.Text = "删除"
        '
        'reName
        '
        Me.reName.Name = "reName"
        Me.reName.Size = New System.Drawing.Size(106, 22)
        Me.reName.Text = "重命名"
        '
        'ButtonYes
        '
        Me.ButtonYes.Location = New System.Drawing.Point(351, 6)
        Me.ButtonYes.Name = "ButtonYes"
        Me.ButtonYes.Size = New System.Drawing.Size(75, 23)
        Me.ButtonYes.TabIndex = 3
        Me.ButtonYes.Text = "确认"
        Me.ButtonYes.UseVisualStyleBackColor = True
        '
        'ButtonNo
        '
        Me.ButtonNo.Location = New System.Drawing.Point(432, 6)
        Me.ButtonNo.Name = "ButtonNo"
        Me.ButtonNo.Size = New System.Drawing.Size(75, 23)
        Me.ButtonNo.TabIndex = 4
        Me.ButtonNo.Text = "取消"
        Me.ButtonNo.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 246)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "工程路径："
        '
        'txtPath
        '
        Me.txtPath.BackColor = System.Drawing.SystemColors.HighlightText
        Me.txtPath.Location = New System.Drawing.Point(75, 243)
        Me.txtPath.Name = "txtPath"
        Me.txtPath.Size = New System.Drawing.Size(432, 21)
        Me.txtPath.TabIndex = 7
        '
        'BtnNew
        '
        Me.BtnNew.Location = New System.Drawing.Point(15, 6)
        Me.BtnNew.Name = "BtnNew"
        Me.BtnNew.Size = New System.Drawing.Size(63, 23)
        Me.BtnNew.TabIndex = 3
        Me.BtnNew.Text = "新建工程"
        Me.BtnNew.UseVisualStyleBackColor = True
        '
        'BtnOpen
        '
        Me.BtnOpen.Location = New System.Drawing.Point(84, 6)
        Me.BtnOpen.Name = "BtnOpen"
        Me.BtnOpen.Size = New System.Drawing.Size(102, 23)
        Me.BtnOpen.TabIndex = 3
        Me.BtnOpen.Text = "打开更多工程"
        Me.BtnOpen.UseVisualStyleBackColor = True
        '
        'BtnChangName
        '
        Me.BtnChangName.Location = New System.Drawing.Point(192, 6)
        Me.BtnChangName.Name = "BtnChangName"
        Me.BtnChangName.Size = New System.Drawing.Size(64, 23)
        Me.BtnChangName.TabIndex = 3
        Me.BtnChangName.Text = "更名复制"
        Me.BtnChangName.UseVisualStyleBackColor = True
        '
        'FormBegin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(519, 270)
        Me.Controls.Add(Me.txtPath)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ListProj)
        Me.Controls.Add(Me.BtnNew)
        Me.Controls.Add(Me.ButtonNo)
        Me.Controls.Add(Me.ButtonYes)
        Me.Controls.Add(Me.BtnOpen)
        Me.Controls.Add(Me.BtnChangName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormBegin"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "欢迎"
        Me.PupDel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ListProj As System.Windows.Forms.ListBox
    Friend WithEvents ButtonYes As System.Windows.Forms.Button
    Friend WithEvents ButtonNo As System.Windows.Forms.Button
    Friend WithEvents PupDel As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents Del As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPath As System.Windows.Forms.TextBox
    Friend WithEvents BtnNew As System.Windows.Forms.Button
    Friend WithEvents BtnOpen As System.Windows.Forms.Button
    Friend WithEvents BtnChangName As System.Windows.Forms.Button
    Friend WithEvents reName As System.Windows.Forms.ToolStripMenuItem
End Class
