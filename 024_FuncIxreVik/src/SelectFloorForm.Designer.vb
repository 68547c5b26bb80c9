<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectFloorForm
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.DGVLevel = New System.Windows.Forms.DataGridView
        Me.LevelName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ColLevel = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.BtnOpen = New System.Windows.Forms.Button
        Me.BtnClose = New System.Windows.Forms.Button
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.GroupBox1.SuspendLayout()
        CType(Me.DGVLevel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.DGVLevel)
        Me.GroupBox1.Location = New System.Drawing.Point(2, 12)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(309, 397)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "当前视图非平面视图，请在以下平面视图中使用此功能"
        '
        'DGVLevel
        '
        Me.DGVLevel.AllowUserToAddRows = False
        Me.DGVLevel.AllowUserToDeleteRows = False
        Me.DGVLevel.AllowUserToResizeColumns = False
        Me.DGVLevel.AllowUserToResizeRows = False
        Me.DGVLevel.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DGVLevel.BackgroundColor = System.Drawing.SystemColors.Control
        Me.DGVLevel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DGVLevel.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGVLevel.ColumnHeadersVisible = False
        Me.DGVLevel.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.LevelName, Me.ColLevel})
        Me.DGVLevel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGVLevel.Location = New System.Drawing.Point(2, 17)
        Me.DGVLevel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.DGVLevel.Name = "DGVLevel"
        Me.DGVLevel.ReadOnly = True
        Me.DGVLevel.RowHeadersVisible = False
        Me.DGVLevel.RowTemplate.Height = 23
        Me.DGVLevel.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGVLevel.Size = New System.Drawing.Size(305, 377)
        Me.DGVLevel.TabIndex = 4
        '
        'LevelName
        '
        Me.LevelName.HeaderText = "标高名"
        Me.LevelName.Name = "LevelName"
        Me.LevelName.ReadOnly = True
        Me.LevelName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColLevel
        '
        Me.ColLevel.HeaderText = "标高"
        Me.ColLevel.Name = "ColLevel"
        Me.ColLevel.ReadOnly = True
        Me.ColLevel.Visible = False
        '
        'BtnOpen
        '
        Me.BtnOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnOpen.Location = New System.Drawing.Point(136, 440)
        Me.BtnOpen.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BtnOpen.Name = "BtnOpen"
        Me.BtnOpen.Size = New System.Drawing.Size(74, 23)
        Me.BtnOpen.TabIndex = 1
        Me.BtnOpen.Text = "打开视图"
        Me.BtnOpen.UseVisualStyleBackColor = True
        '
        'BtnClose
        '
        Me.BtnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnClose.Location = New System.Drawing.Point(227, 440)
        Me.BtnClose.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(74, 23)
        Me.BtnClose.TabIndex = 2
        Me.BtnClose.Text = "关闭"
        Me.BtnClose.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Checked = True
        Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox1.Location = New System.Drawing.Point(12, 419)
        Me.CheckBox1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(168, 16)
        Me.CheckBox1.TabIndex = 3
        Me.CheckBox1.Text = "只显示标高设置已勾选楼层"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'SelectFloorForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(315, 475)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.BtnClose)
        Me.Controls.Add(Me.BtnOpen)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SelectFloorForm"
        Me.ShowIcon = False
        Me.Text = "选择楼层平面"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.DGVLevel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents BtnOpen As System.Windows.Forms.Button
    Friend WithEvents BtnClose As System.Windows.Forms.Button
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents DGVLevel As System.Windows.Forms.DataGridView
    Friend WithEvents LevelName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColLevel As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
