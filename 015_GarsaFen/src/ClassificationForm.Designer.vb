<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ClassificationForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.dgvElemsType = New System.Windows.Forms.DataGridView()
        Me.colElementName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colType = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ElementID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        CType(Me.dgvElemsType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.dgvElemsType)
        Me.GroupBox1.Location = New System.Drawing.Point(2, 12)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(342, 273)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "未构件分类列表"
        '
        'dgvElemsType
        '
        Me.dgvElemsType.AllowUserToAddRows = False
        Me.dgvElemsType.AllowUserToDeleteRows = False
        Me.dgvElemsType.AllowUserToResizeColumns = False
        Me.dgvElemsType.AllowUserToResizeRows = False
        Me.dgvElemsType.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvElemsType.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvElemsType.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colElementName, Me.colType, Me.ElementID})
        Me.dgvElemsType.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvElemsType.Location = New System.Drawing.Point(2, 17)
        Me.dgvElemsType.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.dgvElemsType.Name = "dgvElemsType"
        Me.dgvElemsType.RowHeadersVisible = False
        Me.dgvElemsType.RowTemplate.Height = 23
        Me.dgvElemsType.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvElemsType.Size = New System.Drawing.Size(338, 253)
        Me.dgvElemsType.TabIndex = 0
        '
        'colElementName
        '
        Me.colElementName.HeaderText = "名称"
        Me.colElementName.Name = "colElementName"
        Me.colElementName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colElementName.Width = 170
        '
        'colType
        '
        Me.colType.HeaderText = "分类类型"
        Me.colType.Items.AddRange(New Object() {"", "砌体内墙", "砌体外墙", "砼外墙", "砼内墙", "砖基础", "栏板", "栏杆", "幕墙", "间壁墙", "现浇板"})
        Me.colType.Name = "colType"
        Me.colType.Width = 160
        '
        'ElementID
        '
        Me.ElementID.HeaderText = "ID"
        Me.ElementID.Name = "ElementID"
        Me.ElementID.Visible = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(180, 313)
        Me.Button1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(74, 23)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "类型修改"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(263, 313)
        Me.Button2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(74, 23)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "继续布置"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 288)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(305, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "提示：模型存在未分类构件，影响装饰布置，请先分类。"
        '
        'ClassificationForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(344, 348)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ClassificationForm"
        Me.Text = "快速分类"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.dgvElemsType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents dgvElemsType As System.Windows.Forms.DataGridView
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents colElementName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colType As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ElementID As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
