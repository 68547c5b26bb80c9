<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TipBoardDlg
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
        Me.RadioBtnxd = New System.Windows.Forms.RadioButton
        Me.RadioBtnjd = New System.Windows.Forms.RadioButton
        Me.grdBG = New System.Windows.Forms.DataGridView
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.BtnOk = New System.Windows.Forms.Button
        Me.Column3 = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        CType(Me.grdBG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RadioBtnxd
        '
        Me.RadioBtnxd.AutoSize = True
        Me.RadioBtnxd.Checked = True
        Me.RadioBtnxd.Location = New System.Drawing.Point(12, 3)
        Me.RadioBtnxd.Name = "RadioBtnxd"
        Me.RadioBtnxd.Size = New System.Drawing.Size(95, 16)
        Me.RadioBtnxd.TabIndex = 8
        Me.RadioBtnxd.TabStop = True
        Me.RadioBtnxd.Text = "相对标高(mm)"
        Me.RadioBtnxd.UseVisualStyleBackColor = True
        '
        'RadioBtnjd
        '
        Me.RadioBtnjd.AutoSize = True
        Me.RadioBtnjd.Location = New System.Drawing.Point(124, 3)
        Me.RadioBtnjd.Name = "RadioBtnjd"
        Me.RadioBtnjd.Size = New System.Drawing.Size(89, 16)
        Me.RadioBtnjd.TabIndex = 8
        Me.RadioBtnjd.Text = "绝对标高(m)"
        Me.RadioBtnjd.UseVisualStyleBackColor = True
        '
        'grdBG
        '
        Me.grdBG.AllowUserToAddRows = False
        Me.grdBG.AllowUserToResizeColumns = False
        Me.grdBG.AllowUserToResizeRows = False
        Me.grdBG.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdBG.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdBG.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column3, Me.Column1, Me.Column2})
        Me.grdBG.Location = New System.Drawing.Point(0, 25)
        Me.grdBG.Name = "grdBG"
        Me.grdBG.RowHeadersVisible = False
        Me.grdBG.RowTemplate.Height = 23
        Me.grdBG.Size = New System.Drawing.Size(264, 170)
        Me.grdBG.TabIndex = 9
        '
        'BtnCancel
        '
        Me.BtnCancel.Location = New System.Drawing.Point(139, 201)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(75, 23)
        Me.BtnCancel.TabIndex = 10
        Me.BtnCancel.Text = "取消"
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'BtnOk
        '
        Me.BtnOk.Location = New System.Drawing.Point(12, 201)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(75, 23)
        Me.BtnOk.TabIndex = 10
        Me.BtnOk.Text = "确定"
        Me.BtnOk.UseVisualStyleBackColor = True
        '
        'Column3
        '
        Me.Column3.HeaderText = ""
        Me.Column3.Name = "Column3"
        Me.Column3.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Column3.Width = 40
        '
        'Column1
        '
        Me.Column1.HeaderText = "序号"
        Me.Column1.Name = "Column1"
        Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column2
        '
        Me.Column2.HeaderText = "高度"
        Me.Column2.Name = "Column2"
        Me.Column2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column2.Width = 120
        '
        'TipBoardDlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(266, 227)
        Me.Controls.Add(Me.BtnOk)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.grdBG)
        Me.Controls.Add(Me.RadioBtnjd)
        Me.Controls.Add(Me.RadioBtnxd)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TipBoardDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "设置斜板"
        Me.TopMost = True
        CType(Me.grdBG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RadioBtnxd As System.Windows.Forms.RadioButton
    Friend WithEvents RadioBtnjd As System.Windows.Forms.RadioButton
    Friend WithEvents grdBG As System.Windows.Forms.DataGridView
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents BtnOk As System.Windows.Forms.Button
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
