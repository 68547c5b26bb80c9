<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class TitleSetFrm
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboSheet = New System.Windows.Forms.ComboBox()
        Me.gridTitle = New System.Windows.Forms.DataGridView()
        Me.colTitle = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colApplyTitle = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.btnReplace = New System.Windows.Forms.Button()
        Me.btnAppend = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        CType(Me.gridTitle, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "工作表："
        '
        'cboSheet
        '
        Me.cboSheet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSheet.Location = New System.Drawing.Point(71, 12)
        Me.cboSheet.Name = "cboSheet"
        Me.cboSheet.Size = New System.Drawing.Size(200, 20)
        Me.cboSheet.TabIndex = 1
        '
        'gridTitle
        '
        Me.gridTitle.AllowUserToAddRows = False
        Me.gridTitle.AllowUserToDeleteRows = False
        Me.gridTitle.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gridTitle.AutoGenerateColumns = False
        Me.gridTitle.BackgroundColor = System.Drawing.Color.White
        Me.gridTitle.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colTitle, Me.colApplyTitle})
        Me.gridTitle.Location = New System.Drawing.Point(12, 42)
        Me.gridTitle.Name = "gridTitle"
        Me.gridTitle.RowHeadersVisible = False
        Me.gridTitle.Size = New System.Drawing.Size(360, 300)
        Me.gridTitle.TabIndex = 2
        '
        'colTitle
        '
        Me.colTitle.DataPropertyName = "TitleName"
        Me.colTitle.HeaderText = "字段"
        Me.colTitle.Name = "colTitle"
        Me.colTitle.ReadOnly = True
        Me.colTitle.Width = 140
        '
        'colApplyTitle
        '
        Me.colApplyTitle.DataPropertyName = "ApplyTitleName"
        Me.colApplyTitle.HeaderText = "Excel列"
        Me.colApplyTitle.Name = "colApplyTitle"
        Me.colApplyTitle.Width = 200
        '
        'btnReplace
        '
        Me.btnReplace.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReplace.Location = New System.Drawing.Point(135, 352)
        Me.btnReplace.Name = "btnReplace"
        Me.btnReplace.Size = New System.Drawing.Size(75, 23)
        Me.btnReplace.TabIndex = 3
        Me.btnReplace.Text = "替换"
        Me.btnReplace.UseVisualStyleBackColor = True
        '
        'btnAppend
        '
        Me.btnAppend.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAppend.Location = New System.Drawing.Point(216, 352)
        Me.btnAppend.Name = "btnAppend"
        Me.btnAppend.Size = New System.Drawing.Size(75, 23)
        Me.btnAppend.TabIndex = 4
        Me.btnAppend.Text = "追加"
        Me.btnAppend.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(297, 352)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'TitleSetFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(384, 387)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cboSheet)
        Me.Controls.Add(Me.gridTitle)
        Me.Controls.Add(Me.btnReplace)
        Me.Controls.Add(Me.btnAppend)
        Me.Controls.Add(Me.btnCancel)
        Me.MinimizeBox = False
        Me.Name = "TitleSetFrm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "导入Excel"
        CType(Me.gridTitle, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboSheet As System.Windows.Forms.ComboBox
    Friend WithEvents gridTitle As System.Windows.Forms.DataGridView
    Friend WithEvents colTitle As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colApplyTitle As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents btnReplace As System.Windows.Forms.Button
    Friend WithEvents btnAppend As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
