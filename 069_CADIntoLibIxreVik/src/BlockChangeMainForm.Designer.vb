<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BlockChangeMainForm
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
        Me.txbOffset = New System.Windows.Forms.TextBox()
        Me.dgvHistory = New System.Windows.Forms.DataGridView()
        Me.number = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.layername = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.count = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.id = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnHistory = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnTiqu = New System.Windows.Forms.Button()
        Me.SplitZong = New System.Windows.Forms.SplitContainer()
        Me.txtBZ = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.chb_cloud = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btnTiQuBZ = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmbType = New System.Windows.Forms.ComboBox()
        Me.cmbDependOn = New System.Windows.Forms.ComboBox()
        Me.cbtFamily = New RebarChange.ComBoxTree()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        CType(Me.dgvHistory, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.SplitZong, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitZong.Panel1.SuspendLayout()
        Me.SplitZong.Panel2.SuspendLayout()
        Me.SplitZong.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'txbOffset
        '
        Me.txbOffset.Location = New System.Drawing.Point(91, 89)
        Me.txbOffset.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.txbOffset.Name = "txbOffset"
        Me.txbOffset.Size = New System.Drawing.Size(174, 21)
        Me.txbOffset.TabIndex = 40
        '
        'dgvHistory
        '
        Me.dgvHistory.AllowUserToAddRows = False
        Me.dgvHistory.AllowUserToResizeColumns = False
        Me.dgvHistory.AllowUserToResizeRows = False
        Me.dgvHistory.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvHistory.BackgroundColor = System.Drawing.Color.White
        Me.dgvHistory.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvHistory.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.number, Me.layername, Me.count, Me.id})
        Me.dgvHistory.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvHistory.Location = New System.Drawing.Point(2, 17)
        Me.dgvHistory.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.dgvHistory.Name = "dgvHistory"
        Me.dgvHistory.RowHeadersVisible = False
        Me.dgvHistory.RowTemplate.Height = 23
        Me.dgvHistory.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dgvHistory.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvHistory.Size = New System.Drawing.Size(260, 95)
        Me.dgvHistory.TabIndex = 0
        '
        'number
        '
        Me.number.HeaderText = "序号"
        Me.number.Name = "number"
        Me.number.ReadOnly = True
        '
        'layername
        '
        Me.layername.HeaderText = "图块名称"
        Me.layername.Name = "layername"
        Me.layername.ReadOnly = True
        '
        'count
        '
        Me.count.HeaderText = "数量(个)"
        Me.count.Name = "count"
        Me.count.ReadOnly = True
        '
        'id
        '
        Me.id.HeaderText = "ID"
        Me.id.Name = "id"
        Me.id.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.Red
        Me.Label5.Location = New System.Drawing.Point(5, 5)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(215, 24)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "注意:双击图块名称可以定位到图中具体" & Global.Microsoft.VisualBasic.ChrW(10) & "位置。" & Global.Microsoft.VisualBasic.ChrW(10)
        Me.Label5.Visible = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Location = New System.Drawing.Point(6, 124)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(275, 37)
        Me.Panel1.TabIndex = 1
        Me.Panel1.Visible = False
        '
        'btnHistory
        '
        Me.btnHistory.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnHistory.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnHistory.Location = New System.Drawing.Point(12, 157)
        Me.btnHistory.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btnHistory.Name = "btnHistory"
        Me.btnHistory.Size = New System.Drawing.Size(62, 25)
        Me.btnHistory.TabIndex = 35
        Me.btnHistory.Text = "历史记录"
        Me.btnHistory.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnHistory.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.dgvHistory)
        Me.GroupBox2.Location = New System.Drawing.Point(10, 9)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox2.Size = New System.Drawing.Size(264, 115)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "历史记录"
        '
        'btnTiqu
        '
        Me.btnTiqu.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnTiqu.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnTiqu.Location = New System.Drawing.Point(213, 157)
        Me.btnTiqu.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btnTiqu.Name = "btnTiqu"
        Me.btnTiqu.Size = New System.Drawing.Size(62, 25)
        Me.btnTiqu.TabIndex = 35
        Me.btnTiqu.Text = "提取图块"
        Me.btnTiqu.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnTiqu.UseVisualStyleBackColor = False
        '
        'SplitZong
        '
        Me.SplitZong.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitZong.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitZong.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitZong.IsSplitterFixed = True
        Me.SplitZong.Location = New System.Drawing.Point(0, 0)
        Me.SplitZong.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SplitZong.Name = "SplitZong"
        Me.SplitZong.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitZong.Panel1
        '
        Me.SplitZong.Panel1.Controls.Add(Me.txtBZ)
        Me.SplitZong.Panel1.Controls.Add(Me.Label6)
        Me.SplitZong.Panel1.Controls.Add(Me.chb_cloud)
        Me.SplitZong.Panel1.Controls.Add(Me.Label7)
        Me.SplitZong.Panel1.Controls.Add(Me.btnTiQuBZ)
        Me.SplitZong.Panel1.Controls.Add(Me.btnHistory)
        Me.SplitZong.Panel1.Controls.Add(Me.GroupBox1)
        Me.SplitZong.Panel1.Controls.Add(Me.btnTiqu)
        '
        'SplitZong.Panel2
        '
        Me.SplitZong.Panel2.Controls.Add(Me.Panel2)
        Me.SplitZong.Size = New System.Drawing.Size(288, 325)
        Me.SplitZong.SplitterDistance = 192
        Me.SplitZong.TabIndex = 13
        '
        'txtBZ
        '
        Me.txtBZ.Location = New System.Drawing.Point(97, 125)
        Me.txtBZ.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.txtBZ.Name = "txtBZ"
        Me.txtBZ.Size = New System.Drawing.Size(125, 21)
        Me.txtBZ.TabIndex = 44
        Me.txtBZ.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(18, 131)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 12)
        Me.Label6.TabIndex = 43
        Me.Label6.Text = "标注图层："
        Me.Label6.Visible = False
        '
        'chb_cloud
        '
        Me.chb_cloud.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.chb_cloud.AutoSize = True
        Me.chb_cloud.Location = New System.Drawing.Point(77, 164)
        Me.chb_cloud.Name = "chb_cloud"
        Me.chb_cloud.Size = New System.Drawing.Size(132, 16)
        Me.chb_cloud.TabIndex = 46
        Me.chb_cloud.Text = "未识别图块云线圈出"
        Me.chb_cloud.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Label7.AutoSize = True
        Me.Label7.ForeColor = System.Drawing.Color.Red
        Me.Label7.Location = New System.Drawing.Point(18, 135)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(197, 12)
        Me.Label7.TabIndex = 40
        Me.Label7.Text = "注意：偏移值相对于当前楼层平面。"
        '
        'btnTiQuBZ
        '
        Me.btnTiQuBZ.Location = New System.Drawing.Point(230, 125)
        Me.btnTiQuBZ.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btnTiQuBZ.Name = "btnTiQuBZ"
        Me.btnTiQuBZ.Size = New System.Drawing.Size(43, 23)
        Me.btnTiQuBZ.TabIndex = 45
        Me.btnTiQuBZ.Text = "提取"
        Me.btnTiQuBZ.UseVisualStyleBackColor = True
        Me.btnTiQuBZ.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmbType)
        Me.GroupBox1.Controls.Add(Me.cmbDependOn)
        Me.GroupBox1.Controls.Add(Me.txbOffset)
        Me.GroupBox1.Controls.Add(Me.cbtFamily)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 8)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(271, 121)
        Me.GroupBox1.TabIndex = 38
        Me.GroupBox1.TabStop = False
        '
        'cmbType
        '
        Me.cmbType.FormattingEnabled = True
        Me.cmbType.Location = New System.Drawing.Point(91, 39)
        Me.cmbType.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cmbType.Name = "cmbType"
        Me.cmbType.Size = New System.Drawing.Size(174, 20)
        Me.cmbType.TabIndex = 41
        '
        'cmbDependOn
        '
        Me.cmbDependOn.FormattingEnabled = True
        Me.cmbDependOn.Location = New System.Drawing.Point(91, 64)
        Me.cmbDependOn.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cmbDependOn.Name = "cmbDependOn"
        Me.cmbDependOn.Size = New System.Drawing.Size(174, 20)
        Me.cmbDependOn.TabIndex = 41
        '
        'cbtFamily
        '
        Me.cbtFamily.FormattingEnabled = True
        Me.cbtFamily.Location = New System.Drawing.Point(91, 13)
        Me.cbtFamily.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cbtFamily.Name = "cbtFamily"
        Me.cbtFamily.Size = New System.Drawing.Size(174, 20)
        Me.cbtFamily.TabIndex = 38
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 45)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 12)
        Me.Label2.TabIndex = 36
        Me.Label2.Text = "族类型："
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 19)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 12)
        Me.Label1.TabIndex = 36
        Me.Label1.Text = "族："
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 71)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(41, 12)
        Me.Label3.TabIndex = 36
        Me.Label3.Text = "依附："
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 97)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(77, 12)
        Me.Label4.TabIndex = 36
        Me.Label4.Text = "偏移值(mm)："
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Panel1)
        Me.Panel2.Controls.Add(Me.GroupBox2)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(284, 125)
        Me.Panel2.TabIndex = 6
        '
        'BlockChangeMainForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(288, 325)
        Me.Controls.Add(Me.SplitZong)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BlockChangeMainForm"
        Me.Text = "图块转化"
        CType(Me.dgvHistory, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.SplitZong.Panel1.ResumeLayout(False)
        Me.SplitZong.Panel1.PerformLayout()
        Me.SplitZong.Panel2.ResumeLayout(False)
        CType(Me.SplitZong, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitZong.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txbOffset As System.Windows.Forms.TextBox
    Friend WithEvents cbtFamily As RebarChange.ComBoxTree
    Friend WithEvents dgvHistory As System.Windows.Forms.DataGridView
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnHistory As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnTiqu As System.Windows.Forms.Button
    Friend WithEvents SplitZong As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents cmbDependOn As System.Windows.Forms.ComboBox
    Friend WithEvents cmbType As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents number As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents layername As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents count As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents id As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnTiQuBZ As System.Windows.Forms.Button
    Friend WithEvents txtBZ As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chb_cloud As System.Windows.Forms.CheckBox
End Class
