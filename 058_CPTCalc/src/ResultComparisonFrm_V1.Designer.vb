<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ResultComparisonFrm_V1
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

    'NOTE: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Me.chkSWL = New System.Windows.Forms.CheckBox()
		Me.chkQDDE = New System.Windows.Forms.CheckBox()
		Me.cboxSelect = New System.Windows.Forms.ComboBox()
		Me.btnExportExcel = New System.Windows.Forms.Button()
		Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
		Me.btnSelectSecond = New System.Windows.Forms.Button()
		Me.btnSelectFirst = New System.Windows.Forms.Button()
		Me.btn_Check = New System.Windows.Forms.Button()
		Me.GroupBox1 = New System.Windows.Forms.GroupBox()
		Me.btnImport = New System.Windows.Forms.Button()
		Me.btnCopyAll = New System.Windows.Forms.Button()
		Me.lblNote = New System.Windows.Forms.Label()
		Me.txtFormula = New System.Windows.Forms.TextBox()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.btnSeek = New System.Windows.Forms.Button()
		Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
		Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
		Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
		Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
		Me.dgvData = New System.Windows.Forms.DataGridView()
		Me.Btnhf = New System.Windows.Forms.Button()
		Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
		Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
		Me.tvData = New System.Windows.Forms.TreeView()
		Me.GroupBox1.SuspendLayout()
		Me.ContextMenuStrip1.SuspendLayout()
		CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SplitContainer3.Panel1.SuspendLayout()
		Me.SplitContainer3.Panel2.SuspendLayout()
		Me.SplitContainer3.SuspendLayout()
		CType(Me.dgvData, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SplitContainer2.Panel1.SuspendLayout()
		Me.SplitContainer2.Panel2.SuspendLayout()
		Me.SplitContainer2.SuspendLayout()
		CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SplitContainer1.Panel1.SuspendLayout()
		Me.SplitContainer1.Panel2.SuspendLayout()
		Me.SplitContainer1.SuspendLayout()
		Me.SuspendLayout()
		'
		'chkSWL
		'
		Me.chkSWL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
		Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.chkSWL.AutoSize = True
		Me.chkSWL.Checked = True
		Me.chkSWL.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkSWL.Location = New System.Drawing.Point(103, 35)
		Me.chkSWL.Name = "chkSWL"
		Me.chkSWL.Size = New System.Drawing.Size(60, 16)
		Me.chkSWL.TabIndex = 13
		Me.chkSWL.Text = "上方无筋"
		Me.chkSWL.UseVisualStyleBackColor = True
		'
		'chkQDDE
		'
		Me.chkQDDE.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
		Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.chkQDDE.AutoSize = True
		Me.chkQDDE.Location = New System.Drawing.Point(12, 35)
		Me.chkQDDE.Name = "chkQDDE"
		Me.chkQDDE.Size = New System.Drawing.Size(72, 16)
		Me.chkQDDE.TabIndex = 12
		Me.chkQDDE.Text = "全部工程量"
		Me.chkQDDE.UseVisualStyleBackColor = True
		'
		'cboxSelect
		'
		Me.cboxSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.cboxSelect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboxSelect.FormattingEnabled = True
		Me.cboxSelect.Items.AddRange(New Object() {"全部显示", "过滤显示"})
		Me.cboxSelect.Location = New System.Drawing.Point(12, 59)
		Me.cboxSelect.Name = "cboxSelect"
		Me.cboxSelect.Size = New System.Drawing.Size(179, 20)
		Me.cboxSelect.TabIndex = 7
		'
		'btnExportExcel
		'
		Me.btnExportExcel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnExportExcel.Location = New System.Drawing.Point(1103, 54)
		Me.btnExportExcel.Name = "btnExportExcel"
		Me.btnExportExcel.Size = New System.Drawing.Size(75, 23)
		Me.btnExportExcel.TabIndex = 6
		Me.btnExportExcel.Text = "导出Excel"
		Me.btnExportExcel.UseVisualStyleBackColor = True
		'
		'ProgressBar1
		'
		Me.ProgressBar1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.ProgressBar1.Location = New System.Drawing.Point(197, 57)
		Me.ProgressBar1.Maximum = 1000
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(251, 23)
		Me.ProgressBar1.TabIndex = 4
		Me.ProgressBar1.Visible = False
		'
		'btnSelectSecond
		'
		Me.btnSelectSecond.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnSelectSecond.Location = New System.Drawing.Point(687, 56)
		Me.btnSelectSecond.Name = "btnSelectSecond"
		Me.btnSelectSecond.Size = New System.Drawing.Size(154, 23)
		Me.btnSelectSecond.TabIndex = 2
		Me.btnSelectSecond.Text = "选择第二个数据库文件"
		Me.btnSelectSecond.UseVisualStyleBackColor = True
		Me.btnSelectSecond.Visible = False
		'
		'btnSelectFirst
		'
		Me.btnSelectFirst.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnSelectFirst.Location = New System.Drawing.Point(538, 57)
		Me.btnSelectFirst.Name = "btnSelectFirst"
		Me.btnSelectFirst.Size = New System.Drawing.Size(143, 23)
		Me.btnSelectFirst.TabIndex = 1
		Me.btnSelectFirst.Text = "选择第一个数据库文件"
		Me.btnSelectFirst.UseVisualStyleBackColor = True
		Me.btnSelectFirst.Visible = False
		'
		'btn_Check
		'
		Me.btn_Check.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btn_Check.Location = New System.Drawing.Point(454, 56)
		Me.btn_Check.Name = "btn_Check"
		Me.btn_Check.Size = New System.Drawing.Size(78, 23)
		Me.btn_Check.TabIndex = 0
		Me.btn_Check.Text = "执行比对"
		Me.btn_Check.UseVisualStyleBackColor = True
		Me.btn_Check.Visible = False
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.btnImport)
		Me.GroupBox1.Controls.Add(Me.btnCopyAll)
		Me.GroupBox1.Controls.Add(Me.lblNote)
		Me.GroupBox1.Controls.Add(Me.txtFormula)
		Me.GroupBox1.Controls.Add(Me.Label1)
		Me.GroupBox1.Controls.Add(Me.btnSeek)
		Me.GroupBox1.Controls.Add(Me.chkSWL)
		Me.GroupBox1.Controls.Add(Me.chkQDDE)
		Me.GroupBox1.Controls.Add(Me.cboxSelect)
		Me.GroupBox1.Controls.Add(Me.btnExportExcel)
		Me.GroupBox1.Controls.Add(Me.ProgressBar1)
		Me.GroupBox1.Controls.Add(Me.btnSelectSecond)
		Me.GroupBox1.Controls.Add(Me.btnSelectFirst)
		Me.GroupBox1.Controls.Add(Me.btn_Check)
		Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(1179, 87)
		Me.GroupBox1.TabIndex = 1
		Me.GroupBox1.TabStop = False
		'
		'btnImport
		'
		Me.btnImport.Location = New System.Drawing.Point(1025, 54)
		Me.btnImport.Name = "btnImport"
		Me.btnImport.Size = New System.Drawing.Size(75, 23)
		Me.btnImport.TabIndex = 19
		Me.btnImport.Text = "导入Excel"
		Me.btnImport.UseVisualStyleBackColor = True
		'
		'btnCopyAll
		'
		Me.btnCopyAll.Location = New System.Drawing.Point(947, 54)
		Me.btnCopyAll.Name = "btnCopyAll"
		Me.btnCopyAll.Size = New System.Drawing.Size(75, 23)
		Me.btnCopyAll.TabIndex = 18
		Me.btnCopyAll.Text = "一键赋值"
		Me.btnCopyAll.UseVisualStyleBackColor = True
		'
		'lblNote
		'
		Me.lblNote.AutoSize = True
		Me.lblNote.ForeColor = System.Drawing.Color.Red
		Me.lblNote.Location = New System.Drawing.Point(169, 36)
		Me.lblNote.Name = "lblNote"
		Me.lblNote.Size = New System.Drawing.Size(41, 12)
		Me.lblNote.TabIndex = 17
		Me.lblNote.Text = "Label2"
		Me.lblNote.Visible = False
		'
		'txtFormula
		'
		Me.txtFormula.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
		Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtFormula.Location = New System.Drawing.Point(100, 9)
		Me.txtFormula.Name = "txtFormula"
		Me.txtFormula.ReadOnly = True
		Me.txtFormula.Size = New System.Drawing.Size(1069, 21)
		Me.txtFormula.TabIndex = 16
		'
		'Label1
		'
		Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.Label1.AutoSize = True
		Me.Label1.Location = New System.Drawing.Point(10, 12)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(95, 12)
		Me.Label1.TabIndex = 15
		Me.Label1.Text = "工程量计算表达式:"
		'
		'btnSeek
		'
		Me.btnSeek.Location = New System.Drawing.Point(868, 54)
		Me.btnSeek.Name = "btnSeek"
		Me.btnSeek.Size = New System.Drawing.Size(75, 23)
		Me.btnSeek.TabIndex = 14
		Me.btnSeek.Text = "加载数据"
		Me.btnSeek.UseVisualStyleBackColor = True
		'
		'ContextMenuStrip1
		'
		Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem2})
		Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
		Me.ContextMenuStrip1.Size = New System.Drawing.Size(101, 48)
		'
		'ToolStripMenuItem1
		'
		Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
		Me.ToolStripMenuItem1.Size = New System.Drawing.Size(100, 22)
		Me.ToolStripMenuItem1.Text = "复制"
		'
		'ToolStripMenuItem2
		'
		Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
		Me.ToolStripMenuItem2.Size = New System.Drawing.Size(100, 22)
		Me.ToolStripMenuItem2.Text = "粘贴"
		'
		'SplitContainer3
		'
		Me.SplitContainer3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
		Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
		Me.SplitContainer3.Name = "SplitContainer3"
		'
		'SplitContainer3.Panel1
		'
		Me.SplitContainer3.Panel1.Controls.Add(Me.dgvData)
		'
		'SplitContainer3.Panel2
		'
		Me.SplitContainer3.Panel2.Controls.Add(Me.Btnhf)
		Me.SplitContainer3.Panel2Collapsed = True
		Me.SplitContainer3.Size = New System.Drawing.Size(1183, 575)
		Me.SplitContainer3.SplitterDistance = 933
		Me.SplitContainer3.TabIndex = 1
		'
		'dgvData
		'
		Me.dgvData.AllowUserToAddRows = False
		Me.dgvData.BackgroundColor = System.Drawing.Color.White
		Me.dgvData.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
		DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle4.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
		DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
		DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
		DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
		DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.dgvData.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
		Me.dgvData.ColumnHeadersHeight = 28
		Me.dgvData.ContextMenuStrip = Me.ContextMenuStrip1
		Me.dgvData.Dock = System.Windows.Forms.DockStyle.Fill
		Me.dgvData.Location = New System.Drawing.Point(0, 0)
		Me.dgvData.MultiSelect = False
		Me.dgvData.Name = "dgvData"
		DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle5.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
		DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
		DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
		DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
		DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.dgvData.RowHeadersDefaultCellStyle = DataGridViewCellStyle5
		Me.dgvData.RowHeadersVisible = False
		DataGridViewCellStyle6.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
		DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.dgvData.RowsDefaultCellStyle = DataGridViewCellStyle6
		Me.dgvData.RowTemplate.Height = 26
		Me.dgvData.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		Me.dgvData.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
		Me.dgvData.Size = New System.Drawing.Size(1179, 571)
		Me.dgvData.TabIndex = 2
		'
		'Btnhf
		'
		Me.Btnhf.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
		Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Btnhf.Location = New System.Drawing.Point(919, 1382)
		Me.Btnhf.Name = "Btnhf"
		Me.Btnhf.Size = New System.Drawing.Size(260, 23)
		Me.Btnhf.TabIndex = 2
		Me.Btnhf.Text = "底稿输出"
		Me.Btnhf.UseVisualStyleBackColor = True
		'
		'SplitContainer2
		'
		Me.SplitContainer2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
		Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
		Me.SplitContainer2.Name = "SplitContainer2"
		Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
		'
		'SplitContainer2.Panel1
		'
		Me.SplitContainer2.Panel1.Controls.Add(Me.SplitContainer3)
		'
		'SplitContainer2.Panel2
		'
		Me.SplitContainer2.Panel2.Controls.Add(Me.GroupBox1)
		Me.SplitContainer2.Size = New System.Drawing.Size(1183, 670)
		Me.SplitContainer2.SplitterDistance = 575
		Me.SplitContainer2.TabIndex = 4
		'
		'SplitContainer1
		'
		Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
		Me.SplitContainer1.Name = "SplitContainer1"
		'
		'SplitContainer1.Panel1
		'
		Me.SplitContainer1.Panel1.Controls.Add(Me.tvData)
		'
		'SplitContainer1.Panel2
		'
		Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
		Me.SplitContainer1.Size = New System.Drawing.Size(1447, 670)
		Me.SplitContainer1.SplitterDistance = 260
		Me.SplitContainer1.TabIndex = 1
		'
		'tvData
		'
		Me.tvData.Dock = System.Windows.Forms.DockStyle.Fill
		Me.tvData.Location = New System.Drawing.Point(0, 0)
		Me.tvData.Name = "tvData"
		Me.tvData.Size = New System.Drawing.Size(260, 670)
		Me.tvData.TabIndex = 7
		'
		'ResultComparisonFrm_V1
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(1447, 670)
		Me.Controls.Add(Me.SplitContainer1)
		Me.Name = "ResultComparisonFrm_V1"
		Me.ShowIcon = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "居住工程结果比对工具"
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox1.PerformLayout()
		Me.ContextMenuStrip1.ResumeLayout(False)
		Me.SplitContainer3.Panel1.ResumeLayout(False)
		Me.SplitContainer3.Panel2.ResumeLayout(False)
		CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
		Me.SplitContainer3.ResumeLayout(False)
		CType(Me.dgvData, System.ComponentModel.ISupportInitialize).EndInit()
		Me.SplitContainer2.Panel1.ResumeLayout(False)
		Me.SplitContainer2.Panel2.ResumeLayout(False)
		CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
		Me.SplitContainer2.ResumeLayout(False)
		Me.SplitContainer1.Panel1.ResumeLayout(False)
		Me.SplitContainer1.Panel2.ResumeLayout(False)
		CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.SplitContainer1.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents chkSWL As System.Windows.Forms.CheckBox
    Friend WithEvents chkQDDE As System.Windows.Forms.CheckBox
    Friend WithEvents cboxSelect As System.Windows.Forms.ComboBox
    Friend WithEvents btnExportExcel As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents btnSelectSecond As System.Windows.Forms.Button
    Friend WithEvents btnSelectFirst As System.Windows.Forms.Button
    Friend WithEvents btn_Check As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents Btnhf As System.Windows.Forms.Button
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents tvData As System.Windows.Forms.TreeView
    Friend WithEvents btnSeek As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtFormula As System.Windows.Forms.TextBox
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents dgvData As System.Windows.Forms.DataGridView
    Friend WithEvents lblNote As System.Windows.Forms.Label
    Friend WithEvents btnCopyAll As System.Windows.Forms.Button
	Friend WithEvents btnImport As System.Windows.Forms.Button
End Class
