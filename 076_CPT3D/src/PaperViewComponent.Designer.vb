<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PaperViewComponent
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PaperViewComponent))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RdiBtnClear = New System.Windows.Forms.CheckBox()
        Me.TreeViewPaperCom = New System.Windows.Forms.TreeView()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RdiBtnClear)
        Me.GroupBox1.Controls.Add(Me.TreeViewPaperCom)
        Me.GroupBox1.Location = New System.Drawing.Point(23, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(196, 320)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "选择构件类型"
        '
        'RdiBtnClear
        '
        Me.RdiBtnClear.AutoSize = True
        Me.RdiBtnClear.Checked = True
        Me.RdiBtnClear.CheckState = System.Windows.Forms.CheckState.Checked
        Me.RdiBtnClear.Location = New System.Drawing.Point(50, 298)
        Me.RdiBtnClear.Name = "RdiBtnClear"
        Me.RdiBtnClear.Size = New System.Drawing.Size(72, 16)
        Me.RdiBtnClear.TabIndex = 1
        Me.RdiBtnClear.Text = "清除缓存"
        Me.RdiBtnClear.UseVisualStyleBackColor = True
        '
        'TreeViewPaperCom
        '
        Me.TreeViewPaperCom.BackColor = System.Drawing.SystemColors.HighlightText
        Me.TreeViewPaperCom.CheckBoxes = True
        Me.TreeViewPaperCom.Location = New System.Drawing.Point(0, 31)
        Me.TreeViewPaperCom.Name = "TreeViewPaperCom"
        Me.TreeViewPaperCom.Size = New System.Drawing.Size(196, 251)
        Me.TreeViewPaperCom.TabIndex = 0
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(70, 338)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "确定"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'PaperViewComponent
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(244, 386)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "PaperViewComponent"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "选择显示构件类型"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TreeViewPaperCom As System.Windows.Forms.TreeView
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents RdiBtnClear As System.Windows.Forms.CheckBox
End Class
