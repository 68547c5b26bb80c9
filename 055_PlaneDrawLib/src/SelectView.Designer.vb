<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectView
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
        Me.treeListView = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.Replace = New System.Windows.Forms.Button()
        Me.OK = New System.Windows.Forms.Button()
        Me.Shrink = New System.Windows.Forms.Button()
        Me.Expand = New System.Windows.Forms.Button()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.treeListView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.treeListView)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Replace)
        Me.SplitContainer1.Panel2.Controls.Add(Me.OK)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Shrink)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Expand)
        Me.SplitContainer1.Size = New System.Drawing.Size(224, 546)
        Me.SplitContainer1.SplitterDistance = 465
        Me.SplitContainer1.TabIndex = 0
        '
        'treeListView
        '
        Me.treeListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.treeListView.Appearance.FocusedCell.BackColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(141, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.treeListView.Appearance.FocusedCell.Options.UseBackColor = True
        Me.treeListView.Appearance.FocusedRow.BackColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(141, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.treeListView.Appearance.FocusedRow.Options.UseBackColor = True
        Me.treeListView.Appearance.SelectedRow.BackColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(141, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.treeListView.Appearance.SelectedRow.Options.UseBackColor = True
        Me.treeListView.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1})
        Me.treeListView.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.treeListView.Location = New System.Drawing.Point(5, 3)
        Me.treeListView.MinWidth = 24
        Me.treeListView.Name = "treeListView"
        Me.treeListView.OptionsBehavior.Editable = False
        Me.treeListView.OptionsView.ShowCheckBoxes = True
        Me.treeListView.OptionsView.ShowColumns = False
        Me.treeListView.OptionsView.ShowHorzLines = False
        Me.treeListView.OptionsView.ShowIndicator = False
        Me.treeListView.OptionsView.ShowTreeLines = DevExpress.Utils.DefaultBoolean.[True]
        Me.treeListView.RowHeight = 22
        Me.treeListView.Size = New System.Drawing.Size(214, 459)
        Me.treeListView.TabIndex = 3
        '
        'TreeListColumn1
        '
        Me.TreeListColumn1.Caption = "TreeListColumn1"
        Me.TreeListColumn1.FieldName = "TreeListColumn1"
        Me.TreeListColumn1.Name = "TreeListColumn1"
        Me.TreeListColumn1.Visible = True
        Me.TreeListColumn1.VisibleIndex = 0
        '
        'Replace
        '
        Me.Replace.Location = New System.Drawing.Point(133, 43)
        Me.Replace.Name = "Replace"
        Me.Replace.Size = New System.Drawing.Size(75, 23)
        Me.Replace.TabIndex = 4
        Me.Replace.Text = "取消"
        Me.Replace.UseVisualStyleBackColor = True
        '
        'OK
        '
        Me.OK.Location = New System.Drawing.Point(15, 43)
        Me.OK.Name = "OK"
        Me.OK.Size = New System.Drawing.Size(75, 23)
        Me.OK.TabIndex = 3
        Me.OK.Text = "确定"
        Me.OK.UseVisualStyleBackColor = True
        '
        'Shrink
        '
        Me.Shrink.Location = New System.Drawing.Point(133, 9)
        Me.Shrink.Name = "Shrink"
        Me.Shrink.Size = New System.Drawing.Size(75, 23)
        Me.Shrink.TabIndex = 2
        Me.Shrink.Text = "收缩"
        Me.Shrink.UseVisualStyleBackColor = True
        '
        'Expand
        '
        Me.Expand.Location = New System.Drawing.Point(15, 9)
        Me.Expand.Name = "Expand"
        Me.Expand.Size = New System.Drawing.Size(75, 23)
        Me.Expand.TabIndex = 1
        Me.Expand.Text = "展开"
        Me.Expand.UseVisualStyleBackColor = True
        '
        'SelectView
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(224, 546)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(240, 585)
        Me.Name = "SelectView"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "选择视图"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.treeListView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents treeListView As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn1 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents Replace As System.Windows.Forms.Button
    Friend WithEvents OK As System.Windows.Forms.Button
    Friend WithEvents Shrink As System.Windows.Forms.Button
    Friend WithEvents Expand As System.Windows.Forms.Button
End Class
