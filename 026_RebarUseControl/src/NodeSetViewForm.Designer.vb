<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NodeSetViewForm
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.VGridControl1 = New DevExpress.XtraVerticalGrid.VGridControl()
        Me.rtbText = New System.Windows.Forms.RichTextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.UnChangedGrv = New System.Windows.Forms.DataGridView()
        Me.NodeName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NodeValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.RecoverPage_Node = New System.Windows.Forms.Button()
        Me.RecoverNode_Node = New System.Windows.Forms.Button()
        Me.RecoverAll_Node = New System.Windows.Forms.Button()
        Me.Pnlshow = New System.Windows.Forms.PictureBox()
        Me.Panel1.SuspendLayout()
        CType(Me.VGridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer4.Panel1.SuspendLayout()
        Me.SplitContainer4.Panel2.SuspendLayout()
        Me.SplitContainer4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.UnChangedGrv, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        CType(Me.Pnlshow, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.VGridControl1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(555, 615)
        Me.Panel1.TabIndex = 0
        '
        'VGridControl1
        '
        Me.VGridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VGridControl1.LayoutStyle = DevExpress.XtraVerticalGrid.LayoutViewStyle.SingleRecordView
        Me.VGridControl1.Location = New System.Drawing.Point(0, 0)
        Me.VGridControl1.Name = "VGridControl1"
        Me.VGridControl1.OptionsMenu.EnableContextMenu = False
        Me.VGridControl1.OptionsView.AutoScaleBands = True
        Me.VGridControl1.OptionsView.LevelIndent = 0
        Me.VGridControl1.OptionsView.ShowRootLevelIndent = False
        Me.VGridControl1.RecordWidth = 30
        Me.VGridControl1.RowHeaderWidth = 170
        Me.VGridControl1.Size = New System.Drawing.Size(555, 615)
        Me.VGridControl1.TabIndex = 0
        '
        'rtbText
        '
        Me.rtbText.BackColor = System.Drawing.Color.White
        Me.rtbText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rtbText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbText.Location = New System.Drawing.Point(3, 17)
        Me.rtbText.Name = "rtbText"
        Me.rtbText.Size = New System.Drawing.Size(312, 136)
        Me.rtbText.TabIndex = 0
        Me.rtbText.Text = ""
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rtbText)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(318, 156)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "说明"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BackColor = System.Drawing.Color.White
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(1079, 615)
        Me.SplitContainer1.SplitterDistance = 555
        Me.SplitContainer1.TabIndex = 4
        '
        'SplitContainer2
        '
        Me.SplitContainer2.BackColor = System.Drawing.Color.White
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.BackColor = System.Drawing.Color.White
        Me.SplitContainer2.Panel1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.SplitContainer2.Panel1.Controls.Add(Me.Pnlshow)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.SplitContainer4)
        Me.SplitContainer2.Size = New System.Drawing.Size(520, 615)
        Me.SplitContainer2.SplitterDistance = 455
        Me.SplitContainer2.TabIndex = 0
        '
        'SplitContainer4
        '
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer4.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer4.Name = "SplitContainer4"
        '
        'SplitContainer4.Panel1
        '
        Me.SplitContainer4.Panel1.Controls.Add(Me.GroupBox1)
        '
        'SplitContainer4.Panel2
        '
        Me.SplitContainer4.Panel2.Controls.Add(Me.GroupBox2)
        Me.SplitContainer4.Size = New System.Drawing.Size(520, 156)
        Me.SplitContainer4.SplitterDistance = 318
        Me.SplitContainer4.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.UnChangedGrv)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(198, 156)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        '
        'UnChangedGrv
        '
        Me.UnChangedGrv.AllowUserToAddRows = False
        Me.UnChangedGrv.AllowUserToResizeColumns = False
        Me.UnChangedGrv.AllowUserToResizeRows = False
        Me.UnChangedGrv.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.UnChangedGrv.BackgroundColor = System.Drawing.Color.White
        Me.UnChangedGrv.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle1.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.UnChangedGrv.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.UnChangedGrv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.UnChangedGrv.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NodeName, Me.NodeValue, Me.ColName})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Menu
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.UnChangedGrv.DefaultCellStyle = DataGridViewCellStyle2
        Me.UnChangedGrv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UnChangedGrv.EnableHeadersVisualStyles = False
        Me.UnChangedGrv.GridColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.UnChangedGrv.Location = New System.Drawing.Point(3, 17)
        Me.UnChangedGrv.MultiSelect = False
        Me.UnChangedGrv.Name = "UnChangedGrv"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.UnChangedGrv.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.UnChangedGrv.RowHeadersVisible = False
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.UnChangedGrv.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.UnChangedGrv.RowTemplate.Height = 23
        Me.UnChangedGrv.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.UnChangedGrv.Size = New System.Drawing.Size(192, 136)
        Me.UnChangedGrv.TabIndex = 1
        '
        'NodeName
        '
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.White
        Me.NodeName.DefaultCellStyle = DataGridViewCellStyle5
        Me.NodeName.HeaderText = "名称"
        Me.NodeName.Name = "NodeName"
        Me.NodeName.ReadOnly = True
        Me.NodeName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'NodeValue
        '
        DataGridViewCellStyle6.BackColor = System.Drawing.Color.White
        Me.NodeValue.DefaultCellStyle = DataGridViewCellStyle6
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
        'SplitContainer3
        '
        Me.SplitContainer3.BackColor = System.Drawing.Color.White
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.SplitContainer1)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.RecoverPage_Node)
        Me.SplitContainer3.Panel2.Controls.Add(Me.RecoverNode_Node)
        Me.SplitContainer3.Panel2.Controls.Add(Me.RecoverAll_Node)
        Me.SplitContainer3.Size = New System.Drawing.Size(1079, 664)
        Me.SplitContainer3.SplitterDistance = 615
        Me.SplitContainer3.TabIndex = 5
        '
        'RecoverPage_Node
        '
        Me.RecoverPage_Node.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RecoverPage_Node.Location = New System.Drawing.Point(959, 10)
        Me.RecoverPage_Node.Name = "RecoverPage_Node"
        Me.RecoverPage_Node.Size = New System.Drawing.Size(110, 23)
        Me.RecoverPage_Node.TabIndex = 2
        Me.RecoverPage_Node.Text = "恢复当前页节点"
        Me.RecoverPage_Node.UseVisualStyleBackColor = True
        '
        'RecoverNode_Node
        '
        Me.RecoverNode_Node.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RecoverNode_Node.Location = New System.Drawing.Point(846, 10)
        Me.RecoverNode_Node.Name = "RecoverNode_Node"
        Me.RecoverNode_Node.Size = New System.Drawing.Size(110, 23)
        Me.RecoverNode_Node.TabIndex = 1
        Me.RecoverNode_Node.Text = "恢复当前节点"
        Me.RecoverNode_Node.UseVisualStyleBackColor = True
        '
        'RecoverAll_Node
        '
        Me.RecoverAll_Node.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RecoverAll_Node.Location = New System.Drawing.Point(730, 9)
        Me.RecoverAll_Node.Name = "RecoverAll_Node"
        Me.RecoverAll_Node.Size = New System.Drawing.Size(110, 23)
        Me.RecoverAll_Node.TabIndex = 0
        Me.RecoverAll_Node.Text = "恢复全部节点"
        Me.RecoverAll_Node.UseVisualStyleBackColor = True
        '
        'Pnlshow
        '
        Me.Pnlshow.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Pnlshow.Location = New System.Drawing.Point(0, 0)
        Me.Pnlshow.Name = "Pnlshow"
        Me.Pnlshow.Size = New System.Drawing.Size(520, 455)
        Me.Pnlshow.TabIndex = 0
        Me.Pnlshow.TabStop = False
        '
        'NodeSetViewForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1079, 664)
        Me.Controls.Add(Me.SplitContainer3)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "NodeSetViewForm"
        Me.ShowIcon = False
        Me.Text = "节点设置"
        Me.Panel1.ResumeLayout(False)
        CType(Me.VGridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.SplitContainer4.Panel1.ResumeLayout(False)
        Me.SplitContainer4.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer4.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.UnChangedGrv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        CType(Me.Pnlshow, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rtbText As System.Windows.Forms.RichTextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents VGridControl1 As DevExpress.XtraVerticalGrid.VGridControl
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents RecoverAll_Node As System.Windows.Forms.Button
    Friend WithEvents SplitContainer4 As System.Windows.Forms.SplitContainer
    Friend WithEvents UnChangedGrv As System.Windows.Forms.DataGridView
    Friend WithEvents NodeName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NodeValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RecoverPage_Node As System.Windows.Forms.Button
    Friend WithEvents RecoverNode_Node As System.Windows.Forms.Button
    Friend WithEvents Pnlshow As System.Windows.Forms.PictureBox
End Class
