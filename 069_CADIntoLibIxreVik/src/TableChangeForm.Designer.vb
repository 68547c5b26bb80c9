<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TableChangeForm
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
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.BtnSlip = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.grdSrcData = New System.Windows.Forms.DataGridView()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.grddestData = New System.Windows.Forms.DataGridView()
        Me.btnAreaAdd = New System.Windows.Forms.Button()
        Me.ComboBoxLX = New System.Windows.Forms.ComboBox()
        Me.BindingSource1 = New System.Windows.Forms.BindingSource(Me.components)
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.btnReplace = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnAllClear = New System.Windows.Forms.Button()
        Me.btnChange = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnCopy = New System.Windows.Forms.Button()
        Me.rbVTableCheck = New System.Windows.Forms.RadioButton()
        Me.rbHTableCheck = New System.Windows.Forms.RadioButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.grdSrcData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.grddestData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(4, 32)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.BtnSlip)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.GroupBox1)
        Me.SplitContainer1.Size = New System.Drawing.Size(519, 486)
        Me.SplitContainer1.SplitterDistance = 248
        Me.SplitContainer1.TabIndex = 3
        '
        'BtnSlip
        '
        Me.BtnSlip.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSlip.BackColor = System.Drawing.SystemColors.Control
        Me.BtnSlip.Location = New System.Drawing.Point(0, 230)
        Me.BtnSlip.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BtnSlip.Name = "BtnSlip"
        Me.BtnSlip.Size = New System.Drawing.Size(519, 16)
        Me.BtnSlip.TabIndex = 0
        Me.BtnSlip.Text = "∧"
        Me.BtnSlip.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.grdSrcData)
        Me.GroupBox2.Location = New System.Drawing.Point(0, 3)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox2.Size = New System.Drawing.Size(519, 232)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "提取结果(mm)："
        '
        'grdSrcData
        '
        Me.grdSrcData.AllowUserToDeleteRows = False
        Me.grdSrcData.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grdSrcData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdSrcData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdSrcData.Location = New System.Drawing.Point(2, 17)
        Me.grdSrcData.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.grdSrcData.Name = "grdSrcData"
        Me.grdSrcData.RowHeadersVisible = False
        Me.grdSrcData.RowTemplate.Height = 23
        Me.grdSrcData.Size = New System.Drawing.Size(515, 212)
        Me.grdSrcData.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.grddestData)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(519, 234)
        Me.GroupBox1.TabIndex = 0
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
        Me.grddestData.Size = New System.Drawing.Size(515, 214)
        Me.grddestData.TabIndex = 0
        '
        'btnAreaAdd
        '
        Me.btnAreaAdd.Location = New System.Drawing.Point(8, 4)
        Me.btnAreaAdd.Name = "btnAreaAdd"
        Me.btnAreaAdd.Size = New System.Drawing.Size(112, 23)
        Me.btnAreaAdd.TabIndex = 42
        Me.btnAreaAdd.Text = "框选表格（追加）"
        Me.btnAreaAdd.UseVisualStyleBackColor = True
        '
        'ComboBoxLX
        '
        Me.ComboBoxLX.FormattingEnabled = True
        Me.ComboBoxLX.Items.AddRange(New Object() {"柱表", "梁表", "基础表"})
        Me.ComboBoxLX.Location = New System.Drawing.Point(281, 5)
        Me.ComboBoxLX.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ComboBoxLX.Name = "ComboBoxLX"
        Me.ComboBoxLX.Size = New System.Drawing.Size(94, 20)
        Me.ComboBoxLX.TabIndex = 41
        Me.ComboBoxLX.Visible = False
        '
        'btnReplace
        '
        Me.btnReplace.Location = New System.Drawing.Point(124, 4)
        Me.btnReplace.Name = "btnReplace"
        Me.btnReplace.Size = New System.Drawing.Size(75, 23)
        Me.btnReplace.TabIndex = 5
        Me.btnReplace.Text = "查找替换"
        Me.btnReplace.UseVisualStyleBackColor = True
        Me.btnReplace.Visible = False
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAdd.Location = New System.Drawing.Point(268, 523)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(51, 23)
        Me.btnAdd.TabIndex = 5
        Me.btnAdd.Text = "增加"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Location = New System.Drawing.Point(323, 523)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(56, 23)
        Me.btnDelete.TabIndex = 5
        Me.btnDelete.Text = "删除"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnAllClear
        '
        Me.btnAllClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAllClear.Location = New System.Drawing.Point(383, 523)
        Me.btnAllClear.Name = "btnAllClear"
        Me.btnAllClear.Size = New System.Drawing.Size(75, 23)
        Me.btnAllClear.TabIndex = 5
        Me.btnAllClear.Text = "清空内容"
        Me.btnAllClear.UseVisualStyleBackColor = True
        '
        'btnChange
        '
        Me.btnChange.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnChange.Location = New System.Drawing.Point(462, 523)
        Me.btnChange.Name = "btnChange"
        Me.btnChange.Size = New System.Drawing.Size(56, 23)
        Me.btnChange.TabIndex = 5
        Me.btnChange.Text = "转化"
        Me.btnChange.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(205, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 12)
        Me.Label1.TabIndex = 43
        Me.Label1.Text = "表类型选择："
        Me.Label1.Visible = False
        '
        'btnCopy
        '
        Me.btnCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCopy.Location = New System.Drawing.Point(213, 523)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(51, 23)
        Me.btnCopy.TabIndex = 5
        Me.btnCopy.Text = "复制行"
        Me.btnCopy.UseVisualStyleBackColor = True
        '
        'rbVTableCheck
        '
        Me.rbVTableCheck.AutoSize = True
        Me.rbVTableCheck.Location = New System.Drawing.Point(3, 4)
        Me.rbVTableCheck.Name = "rbVTableCheck"
        Me.rbVTableCheck.Size = New System.Drawing.Size(95, 16)
        Me.rbVTableCheck.TabIndex = 44
        Me.rbVTableCheck.TabStop = True
        Me.rbVTableCheck.Text = "提取纵向表格"
        Me.rbVTableCheck.UseVisualStyleBackColor = True
        '
        'rbHTableCheck
        '
        Me.rbHTableCheck.AutoSize = True
        Me.rbHTableCheck.Location = New System.Drawing.Point(100, 4)
        Me.rbHTableCheck.Name = "rbHTableCheck"
        Me.rbHTableCheck.Size = New System.Drawing.Size(95, 16)
        Me.rbHTableCheck.TabIndex = 44
        Me.rbHTableCheck.TabStop = True
        Me.rbHTableCheck.Text = "提取横向表格"
        Me.rbHTableCheck.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.rbHTableCheck)
        Me.Panel1.Controls.Add(Me.rbVTableCheck)
        Me.Panel1.Location = New System.Drawing.Point(383, 2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(195, 25)
        Me.Panel1.TabIndex = 45
        '
        'TableChangeForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(526, 551)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ComboBoxLX)
        Me.Controls.Add(Me.btnAreaAdd)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnAllClear)
        Me.Controls.Add(Me.btnChange)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnCopy)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.btnReplace)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Name = "TableChangeForm"
        Me.ShowIcon = False
        Me.Text = "表转化"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.grdSrcData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.grddestData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBoxLX As System.Windows.Forms.ComboBox
    Friend WithEvents grdSrcData As System.Windows.Forms.DataGridView
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents grddestData As System.Windows.Forms.DataGridView
    Friend WithEvents BtnSlip As System.Windows.Forms.Button
    Friend WithEvents BindingSource1 As System.Windows.Forms.BindingSource
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents btnReplace As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnAllClear As System.Windows.Forms.Button
    Friend WithEvents btnChange As System.Windows.Forms.Button
    Friend WithEvents btnAreaAdd As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnCopy As System.Windows.Forms.Button
    Friend WithEvents rbVTableCheck As System.Windows.Forms.RadioButton
    Friend WithEvents rbHTableCheck As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

End Class
