<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DLJCTableChangeFrm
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
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.btnAreaAdd = New System.Windows.Forms.Button
        Me.btnAllClear = New System.Windows.Forms.Button
        Me.btnChange = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnCopy = New System.Windows.Forms.Button
        Me.btnAdd = New System.Windows.Forms.Button
        Me.btnReplace = New System.Windows.Forms.Button
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.rbHTableCheck = New System.Windows.Forms.RadioButton
        Me.rbVTableCheck = New System.Windows.Forms.RadioButton
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.grddestData = New System.Windows.Forms.DataGridView
        Me.btnValueDouble = New System.Windows.Forms.Button
        Me.btnBatchType = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.grddestData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnAreaAdd)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnAllClear)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnChange)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnDelete)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnCopy)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnAdd)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnReplace)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnValueDouble)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnBatchType)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PictureBox1)
        Me.SplitContainer1.Size = New System.Drawing.Size(814, 671)
        Me.SplitContainer1.SplitterDistance = 504
        Me.SplitContainer1.TabIndex = 0
        '
        'btnAreaAdd
        '
        Me.btnAreaAdd.Location = New System.Drawing.Point(98, 9)
        Me.btnAreaAdd.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btnAreaAdd.Name = "btnAreaAdd"
        Me.btnAreaAdd.Size = New System.Drawing.Size(112, 23)
        Me.btnAreaAdd.TabIndex = 52
        Me.btnAreaAdd.Text = "框选表格（追加）"
        Me.btnAreaAdd.UseVisualStyleBackColor = True
        '
        'btnAllClear
        '
        Me.btnAllClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAllClear.Location = New System.Drawing.Point(360, 640)
        Me.btnAllClear.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btnAllClear.Name = "btnAllClear"
        Me.btnAllClear.Size = New System.Drawing.Size(74, 23)
        Me.btnAllClear.TabIndex = 47
        Me.btnAllClear.Text = "清空内容"
        Me.btnAllClear.UseVisualStyleBackColor = True
        '
        'btnChange
        '
        Me.btnChange.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnChange.Location = New System.Drawing.Point(439, 640)
        Me.btnChange.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btnChange.Name = "btnChange"
        Me.btnChange.Size = New System.Drawing.Size(60, 23)
        Me.btnChange.TabIndex = 48
        Me.btnChange.Text = "转化"
        Me.btnChange.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Location = New System.Drawing.Point(295, 640)
        Me.btnDelete.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(60, 23)
        Me.btnDelete.TabIndex = 49
        Me.btnDelete.Text = "删除行"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnCopy
        '
        Me.btnCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCopy.Location = New System.Drawing.Point(101, 640)
        Me.btnCopy.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(60, 23)
        Me.btnCopy.TabIndex = 50
        Me.btnCopy.Text = "复制行"
        Me.btnCopy.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAdd.Location = New System.Drawing.Point(230, 640)
        Me.btnAdd.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(60, 23)
        Me.btnAdd.TabIndex = 51
        Me.btnAdd.Text = "增加行"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnReplace
        '
        Me.btnReplace.Location = New System.Drawing.Point(422, 11)
        Me.btnReplace.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btnReplace.Name = "btnReplace"
        Me.btnReplace.Size = New System.Drawing.Size(74, 23)
        Me.btnReplace.TabIndex = 45
        Me.btnReplace.Text = "查找替换"
        Me.btnReplace.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.rbHTableCheck)
        Me.Panel2.Controls.Add(Me.rbVTableCheck)
        Me.Panel2.Location = New System.Drawing.Point(216, 8)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(202, 25)
        Me.Panel2.TabIndex = 46
        '
        'rbHTableCheck
        '
        Me.rbHTableCheck.AutoSize = True
        Me.rbHTableCheck.Location = New System.Drawing.Point(100, 4)
        Me.rbHTableCheck.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.rbHTableCheck.Name = "rbHTableCheck"
        Me.rbHTableCheck.Size = New System.Drawing.Size(95, 16)
        Me.rbHTableCheck.TabIndex = 44
        Me.rbHTableCheck.TabStop = True
        Me.rbHTableCheck.Text = "提取横向表格"
        Me.rbHTableCheck.UseVisualStyleBackColor = True
        '
        'rbVTableCheck
        '
        Me.rbVTableCheck.AutoSize = True
        Me.rbVTableCheck.Location = New System.Drawing.Point(2, 4)
        Me.rbVTableCheck.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.rbVTableCheck.Name = "rbVTableCheck"
        Me.rbVTableCheck.Size = New System.Drawing.Size(95, 16)
        Me.rbVTableCheck.TabIndex = 44
        Me.rbVTableCheck.TabStop = True
        Me.rbVTableCheck.Text = "提取纵向表格"
        Me.rbVTableCheck.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Location = New System.Drawing.Point(2, 37)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(498, 596)
        Me.Panel1.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.grddestData)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(498, 596)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "识别结果(mm)"
        '
        'grddestData
        '
        Me.grddestData.AllowUserToAddRows = False
        Me.grddestData.AllowUserToResizeRows = False
        Me.grddestData.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grddestData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.grddestData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grddestData.Location = New System.Drawing.Point(2, 17)
        Me.grddestData.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.grddestData.Name = "grddestData"
        Me.grddestData.RowHeadersVisible = False
        Me.grddestData.RowTemplate.Height = 23
        Me.grddestData.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.grddestData.Size = New System.Drawing.Size(494, 576)
        Me.grddestData.TabIndex = 0
        '
        'btnValueDouble
        '
        Me.btnValueDouble.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnValueDouble.Location = New System.Drawing.Point(164, 640)
        Me.btnValueDouble.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btnValueDouble.Name = "btnValueDouble"
        Me.btnValueDouble.Size = New System.Drawing.Size(60, 23)
        Me.btnValueDouble.TabIndex = 0
        Me.btnValueDouble.Text = "数值X2"
        Me.btnValueDouble.UseVisualStyleBackColor = True
        '
        'btnBatchType
        '
        Me.btnBatchType.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnBatchType.Location = New System.Drawing.Point(6, 640)
        Me.btnBatchType.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btnBatchType.Name = "btnBatchType"
        Me.btnBatchType.Size = New System.Drawing.Size(91, 23)
        Me.btnBatchType.TabIndex = 0
        Me.btnBatchType.Text = "批量设置类型"
        Me.btnBatchType.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(6, 9)
        Me.Button1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(90, 23)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "识别基础类型"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Image = My.Resources.Resources.基础注释
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(306, 671)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'DLJCTableChangeFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(814, 671)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Name = "DLJCTableChangeFrm"
        Me.ShowIcon = False
        Me.Text = "独立基础表转化"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.grddestData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents grddestData As System.Windows.Forms.DataGridView
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents rbHTableCheck As System.Windows.Forms.RadioButton
    Friend WithEvents rbVTableCheck As System.Windows.Forms.RadioButton
    Friend WithEvents btnValueDouble As System.Windows.Forms.Button
    Friend WithEvents btnBatchType As System.Windows.Forms.Button
    Friend WithEvents btnReplace As System.Windows.Forms.Button
    Friend WithEvents btnAllClear As System.Windows.Forms.Button
    Friend WithEvents btnChange As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnCopy As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnAreaAdd As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class
