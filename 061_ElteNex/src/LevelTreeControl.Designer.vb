<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class LevelTreeControl
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.treeListLevel = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn2 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.dgvFloor = New System.Windows.Forms.DataGridView()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnAddBottomLevel = New System.Windows.Forms.Button()
        Me.btnAddTopLevel = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtIdentical = New System.Windows.Forms.TextBox()
        Me.txtHeight = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnDeleteLevel = New System.Windows.Forms.Button()
        Me.btnBuildingName = New System.Windows.Forms.Button()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox1.SuspendLayout()
        CType(Me.treeListLevel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.dgvFloor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.HighlightText
        Me.GroupBox1.Controls.Add(Me.treeListLevel)
        Me.GroupBox1.Location = New System.Drawing.Point(0, 36)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(172, 320)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "楼层号"
        '
        'treeListLevel
        '
        Me.treeListLevel.Appearance.FocusedCell.BackColor = System.Drawing.Color.DodgerBlue
        Me.treeListLevel.Appearance.FocusedCell.Options.UseBackColor = True
        Me.treeListLevel.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn2})
        Me.treeListLevel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeListLevel.Location = New System.Drawing.Point(3, 17)
        Me.treeListLevel.Name = "treeListLevel"
        Me.treeListLevel.OptionsBehavior.AllowRecursiveNodeChecking = True
        Me.treeListLevel.OptionsBehavior.Editable = False
        Me.treeListLevel.OptionsView.ShowCheckBoxes = True
        Me.treeListLevel.OptionsView.ShowColumns = False
        Me.treeListLevel.OptionsView.ShowHorzLines = False
        Me.treeListLevel.OptionsView.ShowIndicator = False
        Me.treeListLevel.OptionsView.ShowVertLines = False
        Me.treeListLevel.Size = New System.Drawing.Size(166, 300)
        Me.treeListLevel.TabIndex = 3
        '
        'TreeListColumn2
        '
        Me.TreeListColumn2.Caption = "层高"
        Me.TreeListColumn2.FieldName = "层高"
        Me.TreeListColumn2.MinWidth = 70
        Me.TreeListColumn2.Name = "TreeListColumn2"
        Me.TreeListColumn2.Visible = True
        Me.TreeListColumn2.VisibleIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.BackColor = System.Drawing.SystemColors.HighlightText
        Me.GroupBox2.Controls.Add(Me.dgvFloor)
        Me.GroupBox2.Location = New System.Drawing.Point(172, 36)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(717, 320)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "模型楼层设置"
        '
        'dgvFloor
        '
        Me.dgvFloor.AllowUserToAddRows = False
        Me.dgvFloor.AllowUserToDeleteRows = False
        Me.dgvFloor.AllowUserToResizeColumns = False
        Me.dgvFloor.AllowUserToResizeRows = False
        Me.dgvFloor.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvFloor.BackgroundColor = System.Drawing.Color.White
        Me.dgvFloor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvFloor.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFloor.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column7, Me.Column2, Me.Column4, Me.Column3, Me.Column8, Me.Column5, Me.Column6})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvFloor.DefaultCellStyle = DataGridViewCellStyle1
        Me.dgvFloor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvFloor.Location = New System.Drawing.Point(3, 17)
        Me.dgvFloor.Name = "dgvFloor"
        Me.dgvFloor.RowHeadersVisible = False
        Me.dgvFloor.RowTemplate.Height = 23
        Me.dgvFloor.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvFloor.Size = New System.Drawing.Size(711, 300)
        Me.dgvFloor.TabIndex = 2
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.btnAddBottomLevel)
        Me.Panel1.Controls.Add(Me.GroupBox2)
        Me.Panel1.Controls.Add(Me.btnAddTopLevel)
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.txtIdentical)
        Me.Panel1.Controls.Add(Me.txtHeight)
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(889, 359)
        Me.Panel1.TabIndex = 2
        '
        'btnAddBottomLevel
        '
        Me.btnAddBottomLevel.Location = New System.Drawing.Point(351, 7)
        Me.btnAddBottomLevel.Name = "btnAddBottomLevel"
        Me.btnAddBottomLevel.Size = New System.Drawing.Size(75, 23)
        Me.btnAddBottomLevel.TabIndex = 20
        Me.btnAddBottomLevel.Text = "往下插入"
        Me.btnAddBottomLevel.UseVisualStyleBackColor = True
        '
        'btnAddTopLevel
        '
        Me.btnAddTopLevel.Location = New System.Drawing.Point(270, 7)
        Me.btnAddTopLevel.Name = "btnAddTopLevel"
        Me.btnAddTopLevel.Size = New System.Drawing.Size(75, 23)
        Me.btnAddTopLevel.TabIndex = 19
        Me.btnAddTopLevel.Text = "往上插入"
        Me.btnAddTopLevel.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(156, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(47, 12)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "相同几层"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(71, 12)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "层高（mm）"
        '
        'txtIdentical
        '
        Me.txtIdentical.Location = New System.Drawing.Point(209, 7)
        Me.txtIdentical.Name = "txtIdentical"
        Me.txtIdentical.Size = New System.Drawing.Size(45, 21)
        Me.txtIdentical.TabIndex = 17
        Me.txtIdentical.Text = "1"
        '
        'txtHeight
        '
        Me.txtHeight.Location = New System.Drawing.Point(92, 7)
        Me.txtHeight.Name = "txtHeight"
        Me.txtHeight.Size = New System.Drawing.Size(58, 21)
        Me.txtHeight.TabIndex = 15
        Me.txtHeight.Text = "3000"
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Location = New System.Drawing.Point(3, 405)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(889, 99)
        Me.GroupBox3.TabIndex = 14
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "勾选建构筑物名称"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(15, 64)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(257, 12)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "点击 插入楼层信息按钮 会根据勾选的建构筑物插入一层"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 44)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(149, 12)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "取消其他建构筑物的勾选"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(425, 12)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "提示：如果同一标高楼层面楼层同时有多个建构筑物勾选需单独"
        '
        'btnDeleteLevel
        '
        Me.btnDeleteLevel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDeleteLevel.Location = New System.Drawing.Point(34, 370)
        Me.btnDeleteLevel.Name = "btnDeleteLevel"
        Me.btnDeleteLevel.Size = New System.Drawing.Size(75, 23)
        Me.btnDeleteLevel.TabIndex = 13
        Me.btnDeleteLevel.Text = "删除楼层"
        Me.btnDeleteLevel.UseVisualStyleBackColor = True
        '
        'btnBuildingName
        '
        Me.btnBuildingName.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnBuildingName.Location = New System.Drawing.Point(200, 370)
        Me.btnBuildingName.Name = "btnBuildingName"
        Me.btnBuildingName.Size = New System.Drawing.Size(75, 23)
        Me.btnBuildingName.TabIndex = 21
        Me.btnBuildingName.Text = "生成楼层信息"
        Me.btnBuildingName.UseVisualStyleBackColor = True
        '
        'btnClear
        '
        Me.btnClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClear.Location = New System.Drawing.Point(281, 370)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(75, 23)
        Me.btnClear.TabIndex = 21
        Me.btnClear.Text = "全部取消"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'Column1
        '
        Me.Column1.DataPropertyName = "FloorName"
        Me.Column1.HeaderText = "楼层"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column7
        '
        Me.Column7.DataPropertyName = "LevelPlaneName"
        Me.Column7.HeaderText = "层名(自动生成)"
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        Me.Column7.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column2
        '
        Me.Column2.DataPropertyName = "StoryHeight"
        Me.Column2.HeaderText = "层高(mm)"
        Me.Column2.Name = "Column2"
        Me.Column2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column4
        '
        Me.Column4.DataPropertyName = "BottomElevation"
        Me.Column4.HeaderText = "底标高(m)"
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        Me.Column4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column3
        '
        Me.Column3.DataPropertyName = "TopElevation"
        Me.Column3.HeaderText = "顶标高(m)"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column3.Visible = False
        '
        'Column8
        '
        Me.Column8.DataPropertyName = "IsFirst"
        Me.Column8.HeaderText = "首层"
        Me.Column8.Name = "Column8"
        Me.Column8.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'Column5
        '
        Me.Column5.DataPropertyName = "LevelName"
        Me.Column5.HeaderText = "层名"
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        Me.Column5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column6
        '
        Me.Column6.DataPropertyName = "RevitId"
        Me.Column6.HeaderText = "RevitId"
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        Me.Column6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column6.Visible = False
        '
        'LevelTreeControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.btnBuildingName)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.btnDeleteLevel)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "LevelTreeControl"
        Me.Size = New System.Drawing.Size(895, 507)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.treeListLevel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.dgvFloor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Private WithEvents treeListLevel As DevExpress.XtraTreeList.TreeList
    Private WithEvents TreeListColumn2 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents dgvFloor As DataGridView
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents btnAddBottomLevel As Button
    Friend WithEvents btnAddTopLevel As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents txtIdentical As TextBox
    Friend WithEvents txtHeight As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents btnDeleteLevel As Button
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents btnBuildingName As Button
    Friend WithEvents btnClear As Button
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents Column7 As DataGridViewTextBoxColumn
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents Column4 As DataGridViewTextBoxColumn
    Friend WithEvents Column3 As DataGridViewTextBoxColumn
    Friend WithEvents Column8 As DataGridViewCheckBoxColumn
    Friend WithEvents Column5 As DataGridViewTextBoxColumn
    Friend WithEvents Column6 As DataGridViewTextBoxColumn
End Class
