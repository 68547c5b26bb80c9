<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ApplyToView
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
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.ProSelect = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Sheeted = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.Confirm_apply = New System.Windows.Forms.Button()
        Me.Replace_apply = New System.Windows.Forms.Button()
        Me.Col_Apply = New System.Windows.Forms.Button()
        Me.Expand_apply = New System.Windows.Forms.Button()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.Sheeted, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.ProSelect)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(228, 553)
        Me.SplitContainer1.SplitterDistance = 30
        Me.SplitContainer1.TabIndex = 0
        '
        'ProSelect
        '
        Me.ProSelect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ProSelect.FormattingEnabled = True
        Me.ProSelect.Location = New System.Drawing.Point(78, 6)
        Me.ProSelect.Name = "ProSelect"
        Me.ProSelect.Size = New System.Drawing.Size(135, 20)
        Me.ProSelect.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "方案选择："
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer2.IsSplitterFixed = True
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.GroupBox1)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.Confirm_apply)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Replace_apply)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Col_Apply)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Expand_apply)
        Me.SplitContainer2.Size = New System.Drawing.Size(228, 519)
        Me.SplitContainer2.SplitterDistance = 429
        Me.SplitContainer2.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.Sheeted)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(217, 429)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "已生成的图纸"
        '
        'Sheeted
        '
        Me.Sheeted.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1})
        Me.Sheeted.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Sheeted.Location = New System.Drawing.Point(3, 17)
        Me.Sheeted.Name = "Sheeted"
        Me.Sheeted.OptionsView.ShowColumns = False
        Me.Sheeted.OptionsView.ShowIndicator = False
        Me.Sheeted.Size = New System.Drawing.Size(211, 409)
        Me.Sheeted.TabIndex = 0
        '
        'TreeListColumn1
        '
        Me.TreeListColumn1.Caption = "TreeListColumn1"
        Me.TreeListColumn1.FieldName = "TreeListColumn1"
        Me.TreeListColumn1.Name = "TreeListColumn1"
        Me.TreeListColumn1.Visible = True
        Me.TreeListColumn1.VisibleIndex = 0
        '
        'Confirm_apply
        '
        Me.Confirm_apply.Location = New System.Drawing.Point(12, 49)
        Me.Confirm_apply.Name = "Confirm_apply"
        Me.Confirm_apply.Size = New System.Drawing.Size(75, 23)
        Me.Confirm_apply.TabIndex = 9
        Me.Confirm_apply.Text = "确定"
        Me.Confirm_apply.UseVisualStyleBackColor = True
        '
        'Replace_apply
        '
        Me.Replace_apply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Replace_apply.Location = New System.Drawing.Point(141, 49)
        Me.Replace_apply.Name = "Replace_apply"
        Me.Replace_apply.Size = New System.Drawing.Size(75, 23)
        Me.Replace_apply.TabIndex = 8
        Me.Replace_apply.Text = "取消"
        Me.Replace_apply.UseVisualStyleBackColor = True
        '
        'Col_Apply
        '
        Me.Col_Apply.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Col_Apply.Location = New System.Drawing.Point(141, 14)
        Me.Col_Apply.Name = "Col_Apply"
        Me.Col_Apply.Size = New System.Drawing.Size(75, 23)
        Me.Col_Apply.TabIndex = 7
        Me.Col_Apply.Text = "收缩"
        Me.Col_Apply.UseVisualStyleBackColor = True
        '
        'Expand_apply
        '
        Me.Expand_apply.Location = New System.Drawing.Point(12, 14)
        Me.Expand_apply.Name = "Expand_apply"
        Me.Expand_apply.Size = New System.Drawing.Size(75, 23)
        Me.Expand_apply.TabIndex = 6
        Me.Expand_apply.Text = "展开"
        Me.Expand_apply.UseVisualStyleBackColor = True
        '
        'ApplyToView
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(228, 553)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(244, 592)
        Me.Name = "ApplyToView"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "应用到视图"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.Sheeted, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents ProSelect As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents SplitContainer2 As SplitContainer
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Sheeted As DevExpress.XtraTreeList.TreeList
    Friend WithEvents Confirm_apply As Button
    Friend WithEvents Replace_apply As Button
    Friend WithEvents Col_Apply As Button
    Friend WithEvents Expand_apply As Button
    Friend WithEvents TreeListColumn1 As DevExpress.XtraTreeList.Columns.TreeListColumn
End Class
