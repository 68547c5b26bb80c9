<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DuctChangePreviewFrm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.dgvChange = New System.Windows.Forms.DataGridView()
        Me.btnAllin = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BtnChange = New System.Windows.Forms.Button()
        Me.BtnBack = New System.Windows.Forms.Button()
        Me.btnBatch = New System.Windows.Forms.Button()
        Me.btnOnAllin = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.AllIn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.layername = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.layercolor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.systemtype = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.linetype = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.offset = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ductnumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cwidth = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cheight = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ductid = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgvChange, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvChange
        '
        Me.dgvChange.AllowUserToAddRows = False
        Me.dgvChange.AllowUserToResizeColumns = False
        Me.dgvChange.AllowUserToResizeRows = False
        Me.dgvChange.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvChange.BackgroundColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvChange.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvChange.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvChange.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.AllIn, Me.layername, Me.layercolor, Me.systemtype, Me.linetype, Me.offset, Me.ductnumber, Me.cwidth, Me.cheight, Me.ductid})
        Me.dgvChange.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvChange.Location = New System.Drawing.Point(3, 17)
        Me.dgvChange.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.dgvChange.Name = "dgvChange"
        Me.dgvChange.RowHeadersVisible = False
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.dgvChange.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvChange.RowTemplate.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.dgvChange.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightSkyBlue
        Me.dgvChange.RowTemplate.Height = 23
        Me.dgvChange.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvChange.Size = New System.Drawing.Size(702, 192)
        Me.dgvChange.TabIndex = 6
        '
        'btnAllin
        '
        Me.btnAllin.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAllin.Location = New System.Drawing.Point(481, 10)
        Me.btnAllin.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btnAllin.Name = "btnAllin"
        Me.btnAllin.Size = New System.Drawing.Size(74, 23)
        Me.btnAllin.TabIndex = 11
        Me.btnAllin.Text = "全选"
        Me.btnAllin.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 14)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(101, 12)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "成功识别风管构件"
        '
        'BtnChange
        '
        Me.BtnChange.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnChange.Location = New System.Drawing.Point(634, 253)
        Me.BtnChange.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BtnChange.Name = "BtnChange"
        Me.BtnChange.Size = New System.Drawing.Size(74, 23)
        Me.BtnChange.TabIndex = 9
        Me.BtnChange.Text = "生成构件"
        Me.BtnChange.UseVisualStyleBackColor = True
        '
        'BtnBack
        '
        Me.BtnBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnBack.Location = New System.Drawing.Point(11, 253)
        Me.BtnBack.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BtnBack.Name = "BtnBack"
        Me.BtnBack.Size = New System.Drawing.Size(74, 23)
        Me.BtnBack.TabIndex = 8
        Me.BtnBack.Text = "返回上一级"
        Me.BtnBack.UseVisualStyleBackColor = True
        '
        'btnBatch
        '
        Me.btnBatch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBatch.Location = New System.Drawing.Point(638, 10)
        Me.btnBatch.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btnBatch.Name = "btnBatch"
        Me.btnBatch.Size = New System.Drawing.Size(74, 23)
        Me.btnBatch.TabIndex = 7
        Me.btnBatch.Text = "批量修改"
        Me.btnBatch.UseVisualStyleBackColor = True
        '
        'btnOnAllin
        '
        Me.btnOnAllin.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOnAllin.Location = New System.Drawing.Point(559, 10)
        Me.btnOnAllin.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btnOnAllin.Name = "btnOnAllin"
        Me.btnOnAllin.Size = New System.Drawing.Size(75, 23)
        Me.btnOnAllin.TabIndex = 19
        Me.btnOnAllin.Text = "全不选"
        Me.btnOnAllin.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.dgvChange)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 36)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(708, 212)
        Me.GroupBox1.TabIndex = 20
        Me.GroupBox1.TabStop = False
        '
        'AllIn
        '
        Me.AllIn.HeaderText = ""
        Me.AllIn.Name = "AllIn"
        Me.AllIn.Visible = False
        '
        'layername
        '
        Me.layername.FillWeight = 76.14214!
        Me.layername.HeaderText = "图层名称"
        Me.layername.Name = "layername"
        '
        'layercolor
        '
        Me.layercolor.FillWeight = 60.09258!
        Me.layercolor.HeaderText = "图层颜色"
        Me.layercolor.Name = "layercolor"
        '
        'systemtype
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.White
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Black
        Me.systemtype.DefaultCellStyle = DataGridViewCellStyle3
        Me.systemtype.FillWeight = 161.0968!
        Me.systemtype.HeaderText = "风管系统"
        Me.systemtype.Name = "systemtype"
        '
        'linetype
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.Color.White
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.Black
        Me.linetype.DefaultCellStyle = DataGridViewCellStyle4
        Me.linetype.FillWeight = 161.4142!
        Me.linetype.HeaderText = "风管类型"
        Me.linetype.Name = "linetype"
        '
        'offset
        '
        Me.offset.FillWeight = 78.25555!
        Me.offset.HeaderText = "风管偏移值(mm)"
        Me.offset.Name = "offset"
        Me.offset.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ductnumber
        '
        Me.ductnumber.FillWeight = 73.99879!
        Me.ductnumber.HeaderText = "管段数量"
        Me.ductnumber.Name = "ductnumber"
        Me.ductnumber.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'cwidth
        '
        Me.cwidth.HeaderText = "宽度"
        Me.cwidth.Name = "cwidth"
        Me.cwidth.Visible = False
        '
        'cheight
        '
        Me.cheight.HeaderText = "高度"
        Me.cheight.Name = "cheight"
        Me.cheight.Visible = False
        '
        'ductid
        '
        Me.ductid.HeaderText = "ID"
        Me.ductid.Name = "ductid"
        Me.ductid.Visible = False
        '
        'DuctChangePreviewFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(722, 280)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnOnAllin)
        Me.Controls.Add(Me.btnAllin)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.BtnChange)
        Me.Controls.Add(Me.BtnBack)
        Me.Controls.Add(Me.btnBatch)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Name = "DuctChangePreviewFrm"
        Me.ShowIcon = False
        Me.Text = "转化预览"
        CType(Me.dgvChange, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents dgvChange As System.Windows.Forms.DataGridView
    Friend WithEvents btnAllin As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BtnChange As System.Windows.Forms.Button
    Friend WithEvents BtnBack As System.Windows.Forms.Button
    Friend WithEvents btnBatch As System.Windows.Forms.Button
    Friend WithEvents btnOnAllin As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents AllIn As DataGridViewCheckBoxColumn
    Friend WithEvents layername As DataGridViewTextBoxColumn
    Friend WithEvents layercolor As DataGridViewTextBoxColumn
    Friend WithEvents systemtype As DataGridViewComboBoxColumn
    Friend WithEvents linetype As DataGridViewComboBoxColumn
    Friend WithEvents offset As DataGridViewTextBoxColumn
    Friend WithEvents ductnumber As DataGridViewTextBoxColumn
    Friend WithEvents cwidth As DataGridViewTextBoxColumn
    Friend WithEvents cheight As DataGridViewTextBoxColumn
    Friend WithEvents ductid As DataGridViewTextBoxColumn
End Class
