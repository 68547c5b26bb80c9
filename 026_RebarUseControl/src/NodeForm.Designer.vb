<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NodeForm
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle22 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle23 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle24 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.NodeStructureEmf = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RtbIntroduce = New System.Windows.Forms.RichTextBox()
        Me.UnChangedGrv = New System.Windows.Forms.DataGridView()
        Me.NodeName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NodeValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OkBtn = New System.Windows.Forms.Button()
        Me.CancleBtn = New System.Windows.Forms.Button()
        Me.RecoverBtn = New System.Windows.Forms.Button()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.NodeStructureEmf, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.UnChangedGrv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        Me.SplitContainer1.Panel1.Controls.Add(Me.NodeStructureEmf)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer3)
        Me.SplitContainer1.Size = New System.Drawing.Size(834, 575)
        Me.SplitContainer1.SplitterDistance = 363
        Me.SplitContainer1.TabIndex = 1
        '
        'NodeStructureEmf
        '
        Me.NodeStructureEmf.AllowUserToAddRows = False
        Me.NodeStructureEmf.AllowUserToDeleteRows = False
        Me.NodeStructureEmf.AllowUserToResizeColumns = False
        Me.NodeStructureEmf.AllowUserToResizeRows = False
        Me.NodeStructureEmf.BackgroundColor = System.Drawing.SystemColors.Control
        Me.NodeStructureEmf.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle13.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle13.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NodeStructureEmf.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle13
        Me.NodeStructureEmf.ColumnHeadersVisible = False
        Me.NodeStructureEmf.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2})
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle14.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle14.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        DataGridViewCellStyle14.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle14.SelectionBackColor = System.Drawing.SystemColors.MenuText
        DataGridViewCellStyle14.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.NodeStructureEmf.DefaultCellStyle = DataGridViewCellStyle14
        Me.NodeStructureEmf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NodeStructureEmf.GridColor = System.Drawing.SystemColors.HighlightText
        Me.NodeStructureEmf.Location = New System.Drawing.Point(0, 0)
        Me.NodeStructureEmf.MinimumSize = New System.Drawing.Size(313, 160)
        Me.NodeStructureEmf.MultiSelect = False
        Me.NodeStructureEmf.Name = "NodeStructureEmf"
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle15.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle15.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        DataGridViewCellStyle15.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.NodeStructureEmf.RowHeadersDefaultCellStyle = DataGridViewCellStyle15
        Me.NodeStructureEmf.RowHeadersVisible = False
        DataGridViewCellStyle16.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        DataGridViewCellStyle16.SelectionBackColor = System.Drawing.SystemColors.MenuText
        Me.NodeStructureEmf.RowsDefaultCellStyle = DataGridViewCellStyle16
        Me.NodeStructureEmf.RowTemplate.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.NodeStructureEmf.RowTemplate.Height = 351
        Me.NodeStructureEmf.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.NodeStructureEmf.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.NodeStructureEmf.ShowCellErrors = False
        Me.NodeStructureEmf.Size = New System.Drawing.Size(834, 363)
        Me.NodeStructureEmf.TabIndex = 0
        '
        'Column1
        '
        Me.Column1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Column1.DefaultCellStyle = DataGridViewCellStyle17
        Me.Column1.HeaderText = "Column1"
        Me.Column1.Name = "Column1"
        Me.Column1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'Column2
        '
        Me.Column2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Column2.DefaultCellStyle = DataGridViewCellStyle18
        Me.Column2.HeaderText = "Column2"
        Me.Column2.Name = "Column2"
        Me.Column2.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.SplitContainer2)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.OkBtn)
        Me.SplitContainer3.Panel2.Controls.Add(Me.CancleBtn)
        Me.SplitContainer3.Panel2.Controls.Add(Me.RecoverBtn)
        Me.SplitContainer3.Size = New System.Drawing.Size(834, 208)
        Me.SplitContainer3.SplitterDistance = 162
        Me.SplitContainer3.TabIndex = 2
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.IsSplitterFixed = True
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.GroupBox1)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.UnChangedGrv)
        Me.SplitContainer2.Panel2.Padding = New System.Windows.Forms.Padding(0, 6, 3, 0)
        Me.SplitContainer2.Size = New System.Drawing.Size(834, 162)
        Me.SplitContainer2.SplitterDistance = 528
        Me.SplitContainer2.TabIndex = 4
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RtbIntroduce)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(528, 162)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "说明"
        '
        'RtbIntroduce
        '
        Me.RtbIntroduce.BackColor = System.Drawing.SystemColors.Menu
        Me.RtbIntroduce.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RtbIntroduce.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RtbIntroduce.Location = New System.Drawing.Point(2, 17)
        Me.RtbIntroduce.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.RtbIntroduce.Name = "RtbIntroduce"
        Me.RtbIntroduce.ReadOnly = True
        Me.RtbIntroduce.Size = New System.Drawing.Size(524, 142)
        Me.RtbIntroduce.TabIndex = 0
        Me.RtbIntroduce.Text = ""
        '
        'UnChangedGrv
        '
        Me.UnChangedGrv.AllowUserToAddRows = False
        Me.UnChangedGrv.AllowUserToResizeColumns = False
        Me.UnChangedGrv.AllowUserToResizeRows = False
        Me.UnChangedGrv.BackgroundColor = System.Drawing.SystemColors.MenuBar
        Me.UnChangedGrv.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle19.BackColor = System.Drawing.SystemColors.Menu
        DataGridViewCellStyle19.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        DataGridViewCellStyle19.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle19.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle19.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.UnChangedGrv.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle19
        Me.UnChangedGrv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.UnChangedGrv.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NodeName, Me.NodeValue, Me.ColName})
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle20.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle20.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        DataGridViewCellStyle20.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle20.SelectionBackColor = System.Drawing.SystemColors.Menu
        DataGridViewCellStyle20.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle20.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.UnChangedGrv.DefaultCellStyle = DataGridViewCellStyle20
        Me.UnChangedGrv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UnChangedGrv.EnableHeadersVisualStyles = False
        Me.UnChangedGrv.GridColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.UnChangedGrv.Location = New System.Drawing.Point(0, 6)
        Me.UnChangedGrv.MultiSelect = False
        Me.UnChangedGrv.Name = "UnChangedGrv"
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle21.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle21.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        DataGridViewCellStyle21.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle21.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle21.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle21.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.UnChangedGrv.RowHeadersDefaultCellStyle = DataGridViewCellStyle21
        Me.UnChangedGrv.RowHeadersVisible = False
        DataGridViewCellStyle22.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.UnChangedGrv.RowsDefaultCellStyle = DataGridViewCellStyle22
        Me.UnChangedGrv.RowTemplate.Height = 23
        Me.UnChangedGrv.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.UnChangedGrv.Size = New System.Drawing.Size(299, 156)
        Me.UnChangedGrv.TabIndex = 0
        '
        'NodeName
        '
        Me.NodeName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle23.BackColor = System.Drawing.SystemColors.Menu
        Me.NodeName.DefaultCellStyle = DataGridViewCellStyle23
        Me.NodeName.HeaderText = "名称"
        Me.NodeName.Name = "NodeName"
        Me.NodeName.ReadOnly = True
        Me.NodeName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'NodeValue
        '
        Me.NodeValue.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle24.BackColor = System.Drawing.SystemColors.Menu
        Me.NodeValue.DefaultCellStyle = DataGridViewCellStyle24
        Me.NodeValue.HeaderText = "值"
        Me.NodeValue.Name = "NodeValue"
        Me.NodeValue.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColName
        '
        Me.ColName.HeaderText = "colname"
        Me.ColName.Name = "ColName"
        Me.ColName.Visible = False
        '
        'OkBtn
        '
        Me.OkBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkBtn.Location = New System.Drawing.Point(672, 7)
        Me.OkBtn.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.OkBtn.Name = "OkBtn"
        Me.OkBtn.Size = New System.Drawing.Size(74, 23)
        Me.OkBtn.TabIndex = 2
        Me.OkBtn.Text = "确定"
        Me.OkBtn.UseVisualStyleBackColor = True
        '
        'CancleBtn
        '
        Me.CancleBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancleBtn.Location = New System.Drawing.Point(753, 7)
        Me.CancleBtn.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.CancleBtn.Name = "CancleBtn"
        Me.CancleBtn.Size = New System.Drawing.Size(74, 23)
        Me.CancleBtn.TabIndex = 0
        Me.CancleBtn.Text = "取消"
        Me.CancleBtn.UseVisualStyleBackColor = True
        '
        'RecoverBtn
        '
        Me.RecoverBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RecoverBtn.Location = New System.Drawing.Point(591, 7)
        Me.RecoverBtn.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.RecoverBtn.Name = "RecoverBtn"
        Me.RecoverBtn.Size = New System.Drawing.Size(74, 23)
        Me.RecoverBtn.TabIndex = 1
        Me.RecoverBtn.Text = "恢复默认值"
        Me.RecoverBtn.UseVisualStyleBackColor = True
        '
        'NodeForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(834, 575)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Name = "NodeForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "选择节点构造图"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.NodeStructureEmf, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.UnChangedGrv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents NodeStructureEmf As System.Windows.Forms.DataGridView
    Friend WithEvents RecoverBtn As System.Windows.Forms.Button
    Friend WithEvents CancleBtn As System.Windows.Forms.Button
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RtbIntroduce As System.Windows.Forms.RichTextBox
    Friend WithEvents UnChangedGrv As System.Windows.Forms.DataGridView
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents OkBtn As System.Windows.Forms.Button
    Friend WithEvents NodeName As DataGridViewTextBoxColumn
    Friend WithEvents NodeValue As DataGridViewTextBoxColumn
    Friend WithEvents ColName As DataGridViewTextBoxColumn
    Friend WithEvents Column1 As DataGridViewImageColumn
    Friend WithEvents Column2 As DataGridViewImageColumn
End Class
