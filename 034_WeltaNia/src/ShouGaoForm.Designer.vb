<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ShouGaoForm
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.BtnNotAll = New System.Windows.Forms.Button()
        Me.CheckListgcl = New System.Windows.Forms.CheckedListBox()
        Me.BtnAll = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CheckGridCom = New System.Windows.Forms.CheckBox()
        Me.CheckFs = New System.Windows.Forms.CheckBox()
        Me.CheckZero = New System.Windows.Forms.CheckBox()
        Me.BtnYes = New System.Windows.Forms.Button()
        Me.BtnClose = New System.Windows.Forms.Button()
        Me.CheckOpen = New System.Windows.Forms.CheckBox()
        Me.TreeViewCom = New System.Windows.Forms.TreeView()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.RadioBtnDEswl = New System.Windows.Forms.RadioButton()
        Me.RadioBtnQDswl = New System.Windows.Forms.RadioButton()
        Me.RadioBtnqdde = New System.Windows.Forms.RadioButton()
        Me.CheckOpen17 = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.BtnNotAll)
        Me.GroupBox1.Controls.Add(Me.CheckListgcl)
        Me.GroupBox1.Controls.Add(Me.BtnAll)
        Me.GroupBox1.Location = New System.Drawing.Point(170, 45)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(155, 259)
        Me.GroupBox1.TabIndex = 28
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "导出内容选择"
        '
        'BtnNotAll
        '
        Me.BtnNotAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnNotAll.Location = New System.Drawing.Point(90, 230)
        Me.BtnNotAll.Name = "BtnNotAll"
        Me.BtnNotAll.Size = New System.Drawing.Size(54, 23)
        Me.BtnNotAll.TabIndex = 26
        Me.BtnNotAll.Text = "全不选"
        Me.BtnNotAll.UseVisualStyleBackColor = True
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
        Me.CheckListgcl.Size = New System.Drawing.Size(149, 196)
        Me.CheckListgcl.TabIndex = 24
        '
        'BtnAll
        '
        Me.BtnAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnAll.Location = New System.Drawing.Point(12, 230)
        Me.BtnAll.Name = "BtnAll"
        Me.BtnAll.Size = New System.Drawing.Size(54, 23)
        Me.BtnAll.TabIndex = 25
        Me.BtnAll.Text = "全选"
        Me.BtnAll.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.CheckGridCom)
        Me.GroupBox2.Controls.Add(Me.CheckFs)
        Me.GroupBox2.Controls.Add(Me.CheckZero)
        Me.GroupBox2.Location = New System.Drawing.Point(331, 45)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(139, 263)
        Me.GroupBox2.TabIndex = 29
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "导出设置条件"
        '
        'CheckGridCom
        '
        Me.CheckGridCom.AutoSize = True
        Me.CheckGridCom.Location = New System.Drawing.Point(6, 64)
        Me.CheckGridCom.Name = "CheckGridCom"
        Me.CheckGridCom.Size = New System.Drawing.Size(84, 16)
        Me.CheckGridCom.TabIndex = 26
        Me.CheckGridCom.Text = "合并梁式子"
        Me.CheckGridCom.UseVisualStyleBackColor = True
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
        'BtnYes
        '
        Me.BtnYes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnYes.Location = New System.Drawing.Point(325, 314)
        Me.BtnYes.Name = "BtnYes"
        Me.BtnYes.Size = New System.Drawing.Size(65, 23)
        Me.BtnYes.TabIndex = 30
        Me.BtnYes.Text = "导出"
        Me.BtnYes.UseVisualStyleBackColor = True
        '
        'BtnClose
        '
        Me.BtnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnClose.Location = New System.Drawing.Point(398, 314)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(63, 23)
        Me.BtnClose.TabIndex = 31
        Me.BtnClose.Text = "关闭"
        Me.BtnClose.UseVisualStyleBackColor = True
        '
        'CheckOpen
        '
        Me.CheckOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckOpen.AutoSize = True
        Me.CheckOpen.Location = New System.Drawing.Point(8, 323)
        Me.CheckOpen.Name = "CheckOpen"
        Me.CheckOpen.Size = New System.Drawing.Size(156, 16)
        Me.CheckOpen.TabIndex = 27
        Me.CheckOpen.Text = "导出后用08晨曦手稿打开"
        Me.CheckOpen.UseVisualStyleBackColor = True
        '
        'TreeViewCom
        '
        Me.TreeViewCom.CheckBoxes = True
        Me.TreeViewCom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewCom.Location = New System.Drawing.Point(3, 17)
        Me.TreeViewCom.Name = "TreeViewCom"
        Me.TreeViewCom.Size = New System.Drawing.Size(150, 233)
        Me.TreeViewCom.TabIndex = 32
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.TreeViewCom)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 45)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(156, 253)
        Me.GroupBox3.TabIndex = 33
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "构件列表"
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.RadioBtnDEswl)
        Me.GroupBox4.Controls.Add(Me.RadioBtnQDswl)
        Me.GroupBox4.Controls.Add(Me.RadioBtnqdde)
        Me.GroupBox4.Location = New System.Drawing.Point(1, 3)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(469, 309)
        Me.GroupBox4.TabIndex = 34
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "选择导出结果"
        '
        'RadioBtnDEswl
        '
        Me.RadioBtnDEswl.AutoSize = True
        Me.RadioBtnDEswl.Location = New System.Drawing.Point(236, 20)
        Me.RadioBtnDEswl.Name = "RadioBtnDEswl"
        Me.RadioBtnDEswl.Size = New System.Drawing.Size(107, 16)
        Me.RadioBtnDEswl.TabIndex = 27
        Me.RadioBtnDEswl.Text = "实物定额工程量"
        Me.RadioBtnDEswl.UseVisualStyleBackColor = True
        '
        'RadioBtnQDswl
        '
        Me.RadioBtnQDswl.AutoSize = True
        Me.RadioBtnQDswl.Location = New System.Drawing.Point(123, 20)
        Me.RadioBtnQDswl.Name = "RadioBtnQDswl"
        Me.RadioBtnQDswl.Size = New System.Drawing.Size(107, 16)
        Me.RadioBtnQDswl.TabIndex = 0
        Me.RadioBtnQDswl.Text = "实物清单工程量"
        Me.RadioBtnQDswl.UseVisualStyleBackColor = True
        '
        'RadioBtnqdde
        '
        Me.RadioBtnqdde.AutoSize = True
        Me.RadioBtnqdde.Checked = True
        Me.RadioBtnqdde.Location = New System.Drawing.Point(12, 20)
        Me.RadioBtnqdde.Name = "RadioBtnqdde"
        Me.RadioBtnqdde.Size = New System.Drawing.Size(107, 16)
        Me.RadioBtnqdde.TabIndex = 0
        Me.RadioBtnqdde.TabStop = True
        Me.RadioBtnqdde.Text = "清单定额工程量"
        Me.RadioBtnqdde.UseVisualStyleBackColor = True
        '
        'CheckOpen17
        '
        Me.CheckOpen17.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckOpen17.AutoSize = True
        Me.CheckOpen17.Location = New System.Drawing.Point(8, 323)
        Me.CheckOpen17.Name = "CheckOpen17"
        Me.CheckOpen17.Size = New System.Drawing.Size(156, 16)
        Me.CheckOpen17.TabIndex = 35
        Me.CheckOpen17.Text = "导出后用17晨曦手稿打开"
        Me.CheckOpen17.UseVisualStyleBackColor = True
        '
        'ShouGaoForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(473, 349)
        Me.Controls.Add(Me.CheckOpen17)
        Me.Controls.Add(Me.CheckOpen)
        Me.Controls.Add(Me.BtnClose)
        Me.Controls.Add(Me.BtnYes)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox4)
        Me.Name = "ShouGaoForm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "导出晨曦手稿文件"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents BtnNotAll As System.Windows.Forms.Button
    Friend WithEvents CheckListgcl As System.Windows.Forms.CheckedListBox
    Friend WithEvents BtnAll As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckFs As System.Windows.Forms.CheckBox
    Friend WithEvents CheckZero As System.Windows.Forms.CheckBox
    Friend WithEvents BtnYes As System.Windows.Forms.Button
    Friend WithEvents BtnClose As System.Windows.Forms.Button
    Friend WithEvents CheckGridCom As System.Windows.Forms.CheckBox
    Friend WithEvents CheckOpen As System.Windows.Forms.CheckBox
    Friend WithEvents TreeViewCom As System.Windows.Forms.TreeView
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioBtnQDswl As System.Windows.Forms.RadioButton
    Friend WithEvents RadioBtnqdde As System.Windows.Forms.RadioButton
    Friend WithEvents CheckOpen17 As System.Windows.Forms.CheckBox
    Friend WithEvents RadioBtnDEswl As System.Windows.Forms.RadioButton
End Class
