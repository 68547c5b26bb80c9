<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CopyToOthersForm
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
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.SourceTreeList = New System.Windows.Forms.TreeView
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.TargetTreeView = New DevExpress.XtraTreeList.TreeList
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn
        Me.ClearAllBtn = New System.Windows.Forms.Button
        Me.SeleceAllBtn = New System.Windows.Forms.Button
        Me.ShrinkBtn = New System.Windows.Forms.Button
        Me.ExpandBtn = New System.Windows.Forms.Button
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.CancleBtn = New System.Windows.Forms.Button
        Me.OKBtn = New System.Windows.Forms.Button
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.TargetTreeView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.GroupBox1)
        Me.SplitContainer2.Panel1.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.GroupBox2)
        Me.SplitContainer2.Panel2.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.SplitContainer2.Size = New System.Drawing.Size(453, 301)
        Me.SplitContainer2.SplitterDistance = 201
        Me.SplitContainer2.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.SourceTreeList)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 5)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(201, 296)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "构件来源列表"
        '
        'SourceTreeList
        '
        Me.SourceTreeList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SourceTreeList.Location = New System.Drawing.Point(2, 17)
        Me.SourceTreeList.Name = "SourceTreeList"
        Me.SourceTreeList.Size = New System.Drawing.Size(197, 276)
        Me.SourceTreeList.TabIndex = 0
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.Location = New System.Drawing.Point(3, 17)
        Me.SplitContainer3.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.TargetTreeView)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.ClearAllBtn)
        Me.SplitContainer3.Panel2.Controls.Add(Me.SeleceAllBtn)
        Me.SplitContainer3.Panel2.Controls.Add(Me.ShrinkBtn)
        Me.SplitContainer3.Panel2.Controls.Add(Me.ExpandBtn)
        Me.SplitContainer3.Size = New System.Drawing.Size(242, 276)
        Me.SplitContainer3.SplitterDistance = 238
        Me.SplitContainer3.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.SplitContainer3)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(0, 5)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(248, 296)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "目标构件列表"
        '
        'TargetTreeView
        '
        Me.TargetTreeView.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1})
        Me.TargetTreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TargetTreeView.Location = New System.Drawing.Point(0, 0)
        Me.TargetTreeView.Name = "TargetTreeView"
        Me.TargetTreeView.OptionsBehavior.Editable = False
        Me.TargetTreeView.OptionsView.ShowCheckBoxes = True
        Me.TargetTreeView.OptionsView.ShowColumns = False
        Me.TargetTreeView.OptionsView.ShowHorzLines = False
        Me.TargetTreeView.OptionsView.ShowIndicator = False
        Me.TargetTreeView.OptionsView.ShowVertLines = False
        Me.TargetTreeView.Size = New System.Drawing.Size(242, 238)
        Me.TargetTreeView.TabIndex = 0
        '
        'TreeListColumn1
        '
        Me.TreeListColumn1.Caption = "名称"
        Me.TreeListColumn1.FieldName = "名称"
        Me.TreeListColumn1.Name = "名称"
        Me.TreeListColumn1.Visible = True
        Me.TreeListColumn1.VisibleIndex = 0
        '
        'ClearAllBtn
        '
        Me.ClearAllBtn.Location = New System.Drawing.Point(182, 6)
        Me.ClearAllBtn.Name = "ClearAllBtn"
        Me.ClearAllBtn.Size = New System.Drawing.Size(55, 23)
        Me.ClearAllBtn.TabIndex = 9
        Me.ClearAllBtn.Text = "全消"
        Me.ClearAllBtn.UseVisualStyleBackColor = True
        '
        'SeleceAllBtn
        '
        Me.SeleceAllBtn.Location = New System.Drawing.Point(123, 6)
        Me.SeleceAllBtn.Name = "SeleceAllBtn"
        Me.SeleceAllBtn.Size = New System.Drawing.Size(55, 23)
        Me.SeleceAllBtn.TabIndex = 8
        Me.SeleceAllBtn.Text = "全选"
        Me.SeleceAllBtn.UseVisualStyleBackColor = True
        '
        'ShrinkBtn
        '
        Me.ShrinkBtn.Location = New System.Drawing.Point(64, 6)
        Me.ShrinkBtn.Name = "ShrinkBtn"
        Me.ShrinkBtn.Size = New System.Drawing.Size(55, 23)
        Me.ShrinkBtn.TabIndex = 7
        Me.ShrinkBtn.Text = "单缩"
        Me.ShrinkBtn.UseVisualStyleBackColor = True
        '
        'ExpandBtn
        '
        Me.ExpandBtn.Location = New System.Drawing.Point(7, 6)
        Me.ExpandBtn.Name = "ExpandBtn"
        Me.ExpandBtn.Size = New System.Drawing.Size(55, 23)
        Me.ExpandBtn.TabIndex = 6
        Me.ExpandBtn.Text = "展开"
        Me.ExpandBtn.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.CancleBtn)
        Me.SplitContainer1.Panel2.Controls.Add(Me.OKBtn)
        Me.SplitContainer1.Size = New System.Drawing.Size(453, 340)
        Me.SplitContainer1.SplitterDistance = 301
        Me.SplitContainer1.TabIndex = 0
        '
        'CancleBtn
        '
        Me.CancleBtn.Location = New System.Drawing.Point(258, 6)
        Me.CancleBtn.Name = "CancleBtn"
        Me.CancleBtn.Size = New System.Drawing.Size(75, 23)
        Me.CancleBtn.TabIndex = 1
        Me.CancleBtn.Text = "取消"
        Me.CancleBtn.UseVisualStyleBackColor = True
        '
        'OKBtn
        '
        Me.OKBtn.Location = New System.Drawing.Point(113, 6)
        Me.OKBtn.Name = "OKBtn"
        Me.OKBtn.Size = New System.Drawing.Size(75, 23)
        Me.OKBtn.TabIndex = 0
        Me.OKBtn.Text = "确定"
        Me.OKBtn.UseVisualStyleBackColor = True
        '
        'CopyToOthersForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(453, 340)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CopyToOthersForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "复制图元到他处"
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.TargetTreeView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents CancleBtn As System.Windows.Forms.Button
    Friend WithEvents OKBtn As System.Windows.Forms.Button
    Friend WithEvents ClearAllBtn As System.Windows.Forms.Button
    Friend WithEvents SeleceAllBtn As System.Windows.Forms.Button
    Friend WithEvents ShrinkBtn As System.Windows.Forms.Button
    Friend WithEvents ExpandBtn As System.Windows.Forms.Button
    Friend WithEvents TargetTreeView As DevExpress.XtraTreeList.TreeList
    Friend WithEvents SourceTreeList As System.Windows.Forms.TreeView
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TreeListColumn1 As DevExpress.XtraTreeList.Columns.TreeListColumn
End Class
