<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EquipmentChangePreviewFrm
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
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.dgvChange = New System.Windows.Forms.DataGridView()
        Me.layername = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.number = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.quantity = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.id = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnSelect = New System.Windows.Forms.Button()
        Me.btnNonSelect = New System.Windows.Forms.Button()
        Me.btnChangeText = New System.Windows.Forms.Button()
        Me.btnReplace = New System.Windows.Forms.Button()
        Me.btnBlack = New System.Windows.Forms.Button()
        Me.btnChange = New System.Windows.Forms.Button()
        Me.GroupBox2.SuspendLayout()
        CType(Me.dgvChange, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.dgvChange)
        Me.GroupBox2.Location = New System.Drawing.Point(2, 44)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(325, 174)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        '
        'dgvChange
        '
        Me.dgvChange.AllowUserToAddRows = False
        Me.dgvChange.AllowUserToResizeColumns = False
        Me.dgvChange.AllowUserToResizeRows = False
        Me.dgvChange.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvChange.BackgroundColor = System.Drawing.Color.White
        Me.dgvChange.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvChange.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.layername, Me.number, Me.quantity, Me.id})
        Me.dgvChange.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvChange.Location = New System.Drawing.Point(3, 17)
        Me.dgvChange.Name = "dgvChange"
        Me.dgvChange.RowHeadersVisible = False
        Me.dgvChange.RowTemplate.Height = 23
        Me.dgvChange.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dgvChange.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvChange.Size = New System.Drawing.Size(319, 154)
        Me.dgvChange.TabIndex = 0
        '
        'layername
        '
        Me.layername.HeaderText = "图块名称"
        Me.layername.Name = "layername"
        Me.layername.ReadOnly = True
        '
        'number
        '
        Me.number.HeaderText = "设备编号"
        Me.number.Name = "number"
        '
        'quantity
        '
        Me.quantity.HeaderText = "数量(个)"
        Me.quantity.Name = "quantity"
        Me.quantity.ReadOnly = True
        '
        'id
        '
        Me.id.HeaderText = "ID"
        Me.id.Name = "id"
        Me.id.Visible = False
        '
        'btnSelect
        '
        Me.btnSelect.Location = New System.Drawing.Point(54, 12)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(54, 23)
        Me.btnSelect.TabIndex = 2
        Me.btnSelect.Text = "全选"
        Me.btnSelect.UseVisualStyleBackColor = True
        '
        'btnNonSelect
        '
        Me.btnNonSelect.Location = New System.Drawing.Point(113, 11)
        Me.btnNonSelect.Name = "btnNonSelect"
        Me.btnNonSelect.Size = New System.Drawing.Size(54, 23)
        Me.btnNonSelect.TabIndex = 2
        Me.btnNonSelect.Text = "全不选"
        Me.btnNonSelect.UseVisualStyleBackColor = True
        '
        'btnChangeText
        '
        Me.btnChangeText.Location = New System.Drawing.Point(172, 12)
        Me.btnChangeText.Name = "btnChangeText"
        Me.btnChangeText.Size = New System.Drawing.Size(75, 23)
        Me.btnChangeText.TabIndex = 2
        Me.btnChangeText.Text = "编号修改"
        Me.btnChangeText.UseVisualStyleBackColor = True
        '
        'btnReplace
        '
        Me.btnReplace.Location = New System.Drawing.Point(252, 11)
        Me.btnReplace.Name = "btnReplace"
        Me.btnReplace.Size = New System.Drawing.Size(75, 23)
        Me.btnReplace.TabIndex = 2
        Me.btnReplace.Text = "文本替换"
        Me.btnReplace.UseVisualStyleBackColor = True
        '
        'btnBlack
        '
        Me.btnBlack.Location = New System.Drawing.Point(13, 230)
        Me.btnBlack.Name = "btnBlack"
        Me.btnBlack.Size = New System.Drawing.Size(75, 23)
        Me.btnBlack.TabIndex = 3
        Me.btnBlack.Text = "返回上一级"
        Me.btnBlack.UseVisualStyleBackColor = True
        '
        'btnChange
        '
        Me.btnChange.Location = New System.Drawing.Point(252, 230)
        Me.btnChange.Name = "btnChange"
        Me.btnChange.Size = New System.Drawing.Size(75, 23)
        Me.btnChange.TabIndex = 3
        Me.btnChange.Text = "生成构件"
        Me.btnChange.UseVisualStyleBackColor = True
        '
        'EquipmentChangePreviewFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(337, 260)
        Me.Controls.Add(Me.btnChange)
        Me.Controls.Add(Me.btnBlack)
        Me.Controls.Add(Me.btnReplace)
        Me.Controls.Add(Me.btnChangeText)
        Me.Controls.Add(Me.btnNonSelect)
        Me.Controls.Add(Me.btnSelect)
        Me.Controls.Add(Me.GroupBox2)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EquipmentChangePreviewFrm"
        Me.Text = "转化预览"
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.dgvChange, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents dgvChange As System.Windows.Forms.DataGridView
    Friend WithEvents btnSelect As System.Windows.Forms.Button
    Friend WithEvents btnNonSelect As System.Windows.Forms.Button
    Friend WithEvents btnChangeText As System.Windows.Forms.Button
    Friend WithEvents btnReplace As System.Windows.Forms.Button
    Friend WithEvents btnBlack As System.Windows.Forms.Button
    Friend WithEvents btnChange As System.Windows.Forms.Button
    Friend WithEvents layername As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents number As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents quantity As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents id As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
