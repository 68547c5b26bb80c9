<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GirderNameChangeForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GirderNameChangeForm))
        Me.BtnSure = New System.Windows.Forms.Button()
        Me.BtnClose = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.BtnSB = New System.Windows.Forms.Button()
        Me.BtnDelZF = New System.Windows.Forms.Button()
        Me.ListZF = New System.Windows.Forms.ListBox()
        Me.BtnGetZF = New System.Windows.Forms.Button()
        Me.dgv = New System.Windows.Forms.DataGridView()
        Me.梁名 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.尺寸 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.X = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Y = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BtnDelZlAll = New System.Windows.Forms.Button()
        Me.BtnDelLine = New System.Windows.Forms.Button()
        Me.规则 = New System.Windows.Forms.GroupBox()
        Me.TextCL = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextLL = New System.Windows.Forms.TextBox()
        Me.TextDL = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextKL = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cbShow = New System.Windows.Forms.CheckBox()
        CType(Me.dgv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.规则.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnSure
        '
        Me.BtnSure.Location = New System.Drawing.Point(274, 417)
        Me.BtnSure.Name = "BtnSure"
        Me.BtnSure.Size = New System.Drawing.Size(60, 25)
        Me.BtnSure.TabIndex = 6
        Me.BtnSure.Text = "转化"
        Me.BtnSure.UseVisualStyleBackColor = True
        '
        'BtnClose
        '
        Me.BtnClose.Location = New System.Drawing.Point(350, 417)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(60, 25)
        Me.BtnClose.TabIndex = 7
        Me.BtnClose.Text = "关闭"
        Me.BtnClose.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label9.Location = New System.Drawing.Point(3, 17)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(194, 111)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "1.梁标注提取:任意选择一个梁标注,同图层的标注将隐藏,提取直至标注图层全部隐藏,单击右键,点击取消或按""ESC""键退出提取操作。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2.梁名称转化结果:识别好的梁名称将按" &
    "升序排列在表中," & "可在表中手动修改或添加梁名称和尺寸。"
        '
        'BtnSB
        '
        Me.BtnSB.Location = New System.Drawing.Point(134, 82)
        Me.BtnSB.Name = "BtnSB"
        Me.BtnSB.Size = New System.Drawing.Size(60, 25)
        Me.BtnSB.TabIndex = 5
        Me.BtnSB.Text = "识别"
        Me.BtnSB.UseVisualStyleBackColor = True
        '
        'BtnDelZF
        '
        Me.BtnDelZF.Location = New System.Drawing.Point(134, 51)
        Me.BtnDelZF.Name = "BtnDelZF"
        Me.BtnDelZF.Size = New System.Drawing.Size(60, 25)
        Me.BtnDelZF.TabIndex = 3
        Me.BtnDelZF.Text = "删除"
        Me.BtnDelZF.UseVisualStyleBackColor = True
        '
        'ListZF
        '
        Me.ListZF.FormattingEnabled = True
        Me.ListZF.HorizontalScrollbar = True
        Me.ListZF.ItemHeight = 12
        Me.ListZF.Location = New System.Drawing.Point(6, 20)
        Me.ListZF.Name = "ListZF"
        Me.ListZF.Size = New System.Drawing.Size(122, 88)
        Me.ListZF.TabIndex = 1
        '
        'BtnGetZF
        '
        Me.BtnGetZF.Location = New System.Drawing.Point(134, 20)
        Me.BtnGetZF.Name = "BtnGetZF"
        Me.BtnGetZF.Size = New System.Drawing.Size(60, 25)
        Me.BtnGetZF.TabIndex = 2
        Me.BtnGetZF.Text = "提取"
        Me.BtnGetZF.UseVisualStyleBackColor = True
        '
        'dgv
        '
        Me.dgv.AllowDrop = True
        Me.dgv.AllowUserToAddRows = False
        Me.dgv.AllowUserToOrderColumns = True
        Me.dgv.AllowUserToResizeColumns = False
        Me.dgv.AllowUserToResizeRows = False
        Me.dgv.BackgroundColor = System.Drawing.SystemColors.ButtonHighlight
        Me.dgv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.梁名, Me.尺寸, Me.X, Me.Y})
        Me.dgv.Location = New System.Drawing.Point(6, 20)
        Me.dgv.Name = "dgv"
        Me.dgv.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Sunken
        Me.dgv.RowHeadersVisible = False
        Me.dgv.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        Me.dgv.RowTemplate.Height = 23
        Me.dgv.Size = New System.Drawing.Size(192, 388)
        Me.dgv.TabIndex = 7
        '
        '梁名
        '
        Me.梁名.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.梁名.HeaderText = "梁名"
        Me.梁名.Name = "梁名"
        '
        '尺寸
        '
        Me.尺寸.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.尺寸.HeaderText = "尺寸(b*h)"
        Me.尺寸.Name = "尺寸"
        '
        'X
        '
        Me.X.HeaderText = "Column1"
        Me.X.Name = "X"
        Me.X.Visible = False
        '
        'Y
        '
        Me.Y.HeaderText = "Column1"
        Me.Y.Name = "Y"
        Me.Y.Visible = False
        '
        'BtnDelZlAll
        '
        Me.BtnDelZlAll.Location = New System.Drawing.Point(138, 414)
        Me.BtnDelZlAll.Name = "BtnDelZlAll"
        Me.BtnDelZlAll.Size = New System.Drawing.Size(60, 25)
        Me.BtnDelZlAll.TabIndex = 6
        Me.BtnDelZlAll.Text = "清空"
        Me.BtnDelZlAll.UseVisualStyleBackColor = True
        '
        'BtnDelLine
        '
        Me.BtnDelLine.Location = New System.Drawing.Point(72, 414)
        Me.BtnDelLine.Name = "BtnDelLine"
        Me.BtnDelLine.Size = New System.Drawing.Size(60, 25)
        Me.BtnDelLine.TabIndex = 4
        Me.BtnDelLine.Text = "删除"
        Me.BtnDelLine.UseVisualStyleBackColor = True
        '
        '规则
        '
        Me.规则.Controls.Add(Me.TextCL)
        Me.规则.Controls.Add(Me.Label7)
        Me.规则.Controls.Add(Me.TextLL)
        Me.规则.Controls.Add(Me.TextDL)
        Me.规则.Controls.Add(Me.Label4)
        Me.规则.Controls.Add(Me.Label5)
        Me.规则.Controls.Add(Me.Label6)
        Me.规则.Controls.Add(Me.TextKL)
        Me.规则.Location = New System.Drawing.Point(214, 155)
        Me.规则.Name = "规则"
        Me.规则.Size = New System.Drawing.Size(202, 122)
        Me.规则.TabIndex = 21
        Me.规则.TabStop = False
        Me.规则.Text = "规则"
        '
        'TextCL
        '
        Me.TextCL.Location = New System.Drawing.Point(60, 94)
        Me.TextCL.Name = "TextCL"
        Me.TextCL.Size = New System.Drawing.Size(136, 21)
        Me.TextCL.TabIndex = 33
        Me.TextCL.Text = "L"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(13, 97)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(41, 12)
        Me.Label7.TabIndex = 31
        Me.Label7.Text = "次梁："
        '
        'TextLL
        '
        Me.TextLL.Location = New System.Drawing.Point(60, 67)
        Me.TextLL.Name = "TextLL"
        Me.TextLL.Size = New System.Drawing.Size(136, 21)
        Me.TextLL.TabIndex = 32
        Me.TextLL.Text = "LL"
        '
        'TextDL
        '
        Me.TextDL.Location = New System.Drawing.Point(60, 40)
        Me.TextDL.Name = "TextDL"
        Me.TextDL.Size = New System.Drawing.Size(136, 21)
        Me.TextDL.TabIndex = 29
        Me.TextDL.Text = "DL"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(2, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 12)
        Me.Label4.TabIndex = 26
        Me.Label4.Text = "框架梁："
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(2, 43)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 12)
        Me.Label5.TabIndex = 27
        Me.Label5.Text = "独立梁："
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(13, 70)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(41, 12)
        Me.Label6.TabIndex = 30
        Me.Label6.Text = "连梁："
        '
        'TextKL
        '
        Me.TextKL.Location = New System.Drawing.Point(60, 13)
        Me.TextKL.Name = "TextKL"
        Me.TextKL.Size = New System.Drawing.Size(136, 21)
        Me.TextKL.TabIndex = 28
        Me.TextKL.Text = "KL"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.BtnSB)
        Me.GroupBox2.Controls.Add(Me.ListZF)
        Me.GroupBox2.Controls.Add(Me.BtnGetZF)
        Me.GroupBox2.Controls.Add(Me.BtnDelZF)
        Me.GroupBox2.Location = New System.Drawing.Point(216, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(200, 120)
        Me.GroupBox2.TabIndex = 27
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "提取梁的标注图层"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.btnAdd)
        Me.GroupBox4.Controls.Add(Me.dgv)
        Me.GroupBox4.Controls.Add(Me.BtnDelZlAll)
        Me.GroupBox4.Controls.Add(Me.BtnDelLine)
        Me.GroupBox4.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(207, 445)
        Me.GroupBox4.TabIndex = 28
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "梁名称转化结果"
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(6, 414)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(60, 25)
        Me.btnAdd.TabIndex = 8
        Me.btnAdd.Text = "添加"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Location = New System.Drawing.Point(216, 281)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 131)
        Me.GroupBox1.TabIndex = 36
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "说明"
        '
        'cbShow
        '
        Me.cbShow.AutoSize = True
        Me.cbShow.Checked = True
        Me.cbShow.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbShow.Location = New System.Drawing.Point(221, 131)
        Me.cbShow.Name = "cbShow"
        Me.cbShow.Size = New System.Drawing.Size(120, 16)
        Me.cbShow.TabIndex = 40
        Me.cbShow.Text = "只显示已提取图层"
        Me.cbShow.UseVisualStyleBackColor = True
        '
        'GirderNameChangeForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(424, 450)
        Me.Controls.Add(Me.cbShow)
        Me.Controls.Add(Me.BtnClose)
        Me.Controls.Add(Me.BtnSure)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.规则)
        Me.Controls.Add(Me.GroupBox2)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "GirderNameChangeForm"
        Me.ShowIcon = False
        Me.Text = "梁名称转化"
        CType(Me.dgv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.规则.ResumeLayout(False)
        Me.规则.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BtnSure As System.Windows.Forms.Button
    Friend WithEvents BtnClose As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents 规则 As System.Windows.Forms.GroupBox
    Friend WithEvents TextCL As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TextLL As System.Windows.Forms.TextBox
    Friend WithEvents TextDL As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TextKL As System.Windows.Forms.TextBox
    Friend WithEvents BtnSB As System.Windows.Forms.Button
    Friend WithEvents BtnDelZF As System.Windows.Forms.Button
    Friend WithEvents ListZF As System.Windows.Forms.ListBox
    Friend WithEvents BtnGetZF As System.Windows.Forms.Button
    Friend WithEvents dgv As System.Windows.Forms.DataGridView
    Friend WithEvents BtnDelZlAll As System.Windows.Forms.Button
    Friend WithEvents BtnDelLine As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents 梁名 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 尺寸 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents X As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Y As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cbShow As System.Windows.Forms.CheckBox
End Class
