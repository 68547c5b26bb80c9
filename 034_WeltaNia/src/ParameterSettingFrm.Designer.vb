<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ParameterSettingFrm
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
        Me.dgvParameterData = New System.Windows.Forms.DataGridView()
        Me.colCharacterName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colParamUnit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colParamSymbol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colParamValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        CType(Me.dgvParameterData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvParameterData
        '
        Me.dgvParameterData.AllowUserToAddRows = False
        Me.dgvParameterData.AllowUserToDeleteRows = False
        Me.dgvParameterData.BackgroundColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvParameterData.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvParameterData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvParameterData.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colCharacterName, Me.colParamUnit, Me.colParamSymbol, Me.colParamValue})
        Me.dgvParameterData.Dock = System.Windows.Forms.DockStyle.Top
        Me.dgvParameterData.Location = New System.Drawing.Point(0, 0)
        Me.dgvParameterData.Name = "dgvParameterData"
        Me.dgvParameterData.RowHeadersVisible = False
        Me.dgvParameterData.RowTemplate.Height = 23
        Me.dgvParameterData.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvParameterData.Size = New System.Drawing.Size(473, 109)
        Me.dgvParameterData.TabIndex = 0
        '
        'colCharacterName
        '
        Me.colCharacterName.HeaderText = "特征"
        Me.colCharacterName.Name = "colCharacterName"
        Me.colCharacterName.ReadOnly = True
        '
        'colParamUnit
        '
        Me.colParamUnit.HeaderText = "单位"
        Me.colParamUnit.Name = "colParamUnit"
        Me.colParamUnit.ReadOnly = True
        '
        'colParamSymbol
        '
        Me.colParamSymbol.HeaderText = "条件"
        Me.colParamSymbol.Name = "colParamSymbol"
        Me.colParamSymbol.ReadOnly = True
        '
        'colParamValue
        '
        Me.colParamValue.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colParamValue.HeaderText = "特征值"
        Me.colParamValue.Name = "colParamValue"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(305, 115)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "确 定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(393, 115)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "取 消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'ParameterSettingFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(473, 142)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.dgvParameterData)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ParameterSettingFrm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "参数设置"
        CType(Me.dgvParameterData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgvParameterData As System.Windows.Forms.DataGridView
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents colCharacterName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colParamUnit As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colParamSymbol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colParamValue As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
