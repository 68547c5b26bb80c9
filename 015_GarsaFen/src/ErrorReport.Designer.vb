<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ErrorReport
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
        Me.components = New System.ComponentModel.Container()
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("房间名称")
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TVRoom = New System.Windows.Forms.TreeView()
        Me.CBBLevel = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.DGVZs = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BindingSource1 = New System.Windows.Forms.BindingSource(Me.components)
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.DGVZs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TVRoom)
        Me.GroupBox1.Controls.Add(Me.CBBLevel)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(181, 271)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "房间列表"
        '
        'TVRoom
        '
        Me.TVRoom.BackColor = System.Drawing.SystemColors.Window
        Me.TVRoom.Location = New System.Drawing.Point(9, 45)
        Me.TVRoom.Name = "TVRoom"
        TreeNode1.Name = "roomNode"
        TreeNode1.Tag = "Node1"
        TreeNode1.Text = "房间名称"
        Me.TVRoom.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode1})
        Me.TVRoom.Size = New System.Drawing.Size(166, 220)
        Me.TVRoom.TabIndex = 0
        '
        'CBBLevel
        '
        Me.CBBLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBBLevel.FormattingEnabled = True
        Me.CBBLevel.Location = New System.Drawing.Point(45, 19)
        Me.CBBLevel.Name = "CBBLevel"
        Me.CBBLevel.Size = New System.Drawing.Size(121, 20)
        Me.CBBLevel.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "楼层："
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.DGVZs)
        Me.GroupBox2.Location = New System.Drawing.Point(199, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(435, 271)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "问题列表"
        '
        'DGVZs
        '
        Me.DGVZs.AllowUserToAddRows = False
        Me.DGVZs.AllowUserToDeleteRows = False
        Me.DGVZs.AllowUserToResizeColumns = False
        Me.DGVZs.AllowUserToResizeRows = False
        Me.DGVZs.BackgroundColor = System.Drawing.SystemColors.ButtonHighlight
        Me.DGVZs.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGVZs.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2})
        Me.DGVZs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGVZs.Location = New System.Drawing.Point(3, 17)
        Me.DGVZs.MultiSelect = False
        Me.DGVZs.Name = "DGVZs"
        Me.DGVZs.ReadOnly = True
        Me.DGVZs.RowHeadersVisible = False
        Me.DGVZs.RowTemplate.Height = 23
        Me.DGVZs.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGVZs.Size = New System.Drawing.Size(429, 251)
        Me.DGVZs.TabIndex = 0
        '
        'Column1
        '
        Me.Column1.HeaderText = "构件"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column1.Width = 90
        '
        'Column2
        '
        Me.Column2.HeaderText = "问题描述"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column2.Width = 330
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(553, 289)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "关闭"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(19, 299)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(353, 12)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "提示：切换到对应楼层平面，双击问题构件，可定位到相应房间。"
        '
        'ErrorReport
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(640, 320)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ErrorReport"
        Me.Text = "布置结果"
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.DGVZs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TVRoom As System.Windows.Forms.TreeView
    Friend WithEvents CBBLevel As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents DGVZs As System.Windows.Forms.DataGridView
    Friend WithEvents BindingSource1 As System.Windows.Forms.BindingSource
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
