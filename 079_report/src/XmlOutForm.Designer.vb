<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class XmlOutForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(XmlOutForm))
        Me.BtnYes = New System.Windows.Forms.Button()
        Me.CheckFs = New System.Windows.Forms.CheckBox()
        Me.CheckZero = New System.Windows.Forms.CheckBox()
        Me.BtnClose = New System.Windows.Forms.Button()
        Me.CheckListgcl = New System.Windows.Forms.CheckedListBox()
        Me.BtnAll = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.BtnNotAll = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnYes
        '
        Me.BtnYes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnYes.Location = New System.Drawing.Point(131, 186)
        Me.BtnYes.Name = "BtnYes"
        Me.BtnYes.Size = New System.Drawing.Size(65, 23)
        Me.BtnYes.TabIndex = 0
        Me.BtnYes.Text = "导出"
        Me.BtnYes.UseVisualStyleBackColor = True
        '
        'CheckFs
        '
        Me.CheckFs.AutoSize = True
        Me.CheckFs.Location = New System.Drawing.Point(6, 20)
        Me.CheckFs.Name = "CheckFs"
        Me.CheckFs.Size = New System.Drawing.Size(72, 16)
        Me.CheckFs.TabIndex = 21
        Me.CheckFs.Text = "包含负数"
        Me.CheckFs.UseVisualStyleBackColor = True
        '
        'CheckZero
        '
        Me.CheckZero.AutoSize = True
        Me.CheckZero.Location = New System.Drawing.Point(6, 42)
        Me.CheckZero.Name = "CheckZero"
        Me.CheckZero.Size = New System.Drawing.Size(78, 16)
        Me.CheckZero.TabIndex = 22
        Me.CheckZero.Text = "包含0的数"
        Me.CheckZero.UseVisualStyleBackColor = True
        '
        'BtnClose
        '
        Me.BtnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnClose.Location = New System.Drawing.Point(202, 186)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(63, 23)
        Me.BtnClose.TabIndex = 23
        Me.BtnClose.Text = "关闭"
        Me.BtnClose.UseVisualStyleBackColor = True
        '
        'CheckListgcl
        '
        Me.CheckListgcl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckListgcl.CheckOnClick = True
        Me.CheckListgcl.FormattingEnabled = True
        Me.CheckListgcl.Location = New System.Drawing.Point(6, 20)
        Me.CheckListgcl.Name = "CheckListgcl"
        Me.CheckListgcl.Size = New System.Drawing.Size(143, 100)
        Me.CheckListgcl.TabIndex = 24
        '
        'BtnAll
        '
        Me.BtnAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnAll.Location = New System.Drawing.Point(12, 142)
        Me.BtnAll.Name = "BtnAll"
        Me.BtnAll.Size = New System.Drawing.Size(54, 23)
        Me.BtnAll.TabIndex = 25
        Me.BtnAll.Text = "全选"
        Me.BtnAll.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.BtnNotAll)
        Me.GroupBox1.Controls.Add(Me.CheckListgcl)
        Me.GroupBox1.Controls.Add(Me.BtnAll)
        Me.GroupBox1.Location = New System.Drawing.Point(0, 1)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(155, 171)
        Me.GroupBox1.TabIndex = 27
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "导出内容选择"
        '
        'BtnNotAll
        '
        Me.BtnNotAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnNotAll.Location = New System.Drawing.Point(90, 142)
        Me.BtnNotAll.Name = "BtnNotAll"
        Me.BtnNotAll.Size = New System.Drawing.Size(54, 23)
        Me.BtnNotAll.TabIndex = 26
        Me.BtnNotAll.Text = "全不选"
        Me.BtnNotAll.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.CheckFs)
        Me.GroupBox2.Controls.Add(Me.CheckZero)
        Me.GroupBox2.Location = New System.Drawing.Point(161, 1)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(115, 171)
        Me.GroupBox2.TabIndex = 28
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "导出设置条件"
        '
        'XmlOutForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(277, 212)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.BtnClose)
        Me.Controls.Add(Me.BtnYes)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "XmlOutForm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "导出晨曦计价格式文件"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtnYes As System.Windows.Forms.Button
    Friend WithEvents CheckFs As System.Windows.Forms.CheckBox
    Friend WithEvents CheckZero As System.Windows.Forms.CheckBox
    Friend WithEvents BtnClose As System.Windows.Forms.Button
    Friend WithEvents CheckListgcl As System.Windows.Forms.CheckedListBox
    Friend WithEvents BtnAll As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents BtnNotAll As System.Windows.Forms.Button
End Class
