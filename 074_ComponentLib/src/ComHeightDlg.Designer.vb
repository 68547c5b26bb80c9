<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ComHeightDlg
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

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.grdComHeight = New System.Windows.Forms.DataGridView
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.CheckBoxHeight = New System.Windows.Forms.CheckBox
        Me.gcmbObj = New SolvoTixLib.WGridComboBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        CType(Me.grdComHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OK_Button.Location = New System.Drawing.Point(99, 225)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 21)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "确定"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(182, 225)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 21)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "取消"
        '
        'grdComHeight
        '
        Me.grdComHeight.AllowUserToAddRows = False
        Me.grdComHeight.AllowUserToResizeRows = False
        Me.grdComHeight.BackgroundColor = System.Drawing.SystemColors.Window
        Me.grdComHeight.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdComHeight.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        Me.grdComHeight.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdComHeight.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2})
        Me.grdComHeight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdComHeight.Location = New System.Drawing.Point(3, 17)
        Me.grdComHeight.Name = "grdComHeight"
        Me.grdComHeight.RowHeadersVisible = False
        Me.grdComHeight.RowHeadersWidth = 20
        Me.grdComHeight.RowTemplate.Height = 23
        Me.grdComHeight.Size = New System.Drawing.Size(255, 179)
        Me.grdComHeight.TabIndex = 2
        '
        'Column1
        '
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Silver
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.Silver
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        Me.Column1.DefaultCellStyle = DataGridViewCellStyle1
        Me.Column1.HeaderText = "名称"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 120
        '
        'Column2
        '
        Me.Column2.HeaderText = "值"
        Me.Column2.Name = "Column2"
        Me.Column2.Width = 120
        '
        'CheckBoxHeight
        '
        Me.CheckBoxHeight.AutoSize = True
        Me.CheckBoxHeight.Location = New System.Drawing.Point(12, 205)
        Me.CheckBoxHeight.Name = "CheckBoxHeight"
        Me.CheckBoxHeight.Size = New System.Drawing.Size(84, 16)
        Me.CheckBoxHeight.TabIndex = 4
        Me.CheckBoxHeight.Text = "高度随属性"
        Me.CheckBoxHeight.UseVisualStyleBackColor = True
        '
        'gcmbObj
        '
        Me.gcmbObj.FormattingEnabled = True
        Me.gcmbObj.Location = New System.Drawing.Point(72, 64)
        Me.gcmbObj.Name = "gcmbObj"
        Me.gcmbObj.Size = New System.Drawing.Size(135, 20)
        Me.gcmbObj.TabIndex = 6
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.grdComHeight)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(261, 199)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        '
        'ComHeightDlg
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(261, 258)
        Me.Controls.Add(Me.gcmbObj)
        Me.Controls.Add(Me.CheckBoxHeight)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ComHeightDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "构件高度调整"
        CType(Me.grdComHeight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents grdComHeight As System.Windows.Forms.DataGridView
    Friend WithEvents CheckBoxHeight As System.Windows.Forms.CheckBox
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents gcmbObj As SolvoTixLib.WGridComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
End Class
