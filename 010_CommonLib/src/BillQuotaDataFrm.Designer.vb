<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class BillQuotaDataFrm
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
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.tvwBillList_qd = New System.Windows.Forms.TreeView()
        Me.gridBill = New System.Windows.Forms.DataGridView()
        Me.colCheck = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDw = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnReplace = New System.Windows.Forms.Button()
        Me.btnAppend = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.gridBill, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Panel1.Controls.Add(Me.tvwBillList_qd)
        Me.SplitContainer1.Panel2.Controls.Add(Me.gridBill)
        Me.SplitContainer1.Size = New System.Drawing.Size(684, 420)
        Me.SplitContainer1.SplitterDistance = 240
        Me.SplitContainer1.TabIndex = 0
        '
        'tvwBillList_qd
        '
        Me.tvwBillList_qd.CheckBoxes = True
        Me.tvwBillList_qd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwBillList_qd.HideSelection = False
        Me.tvwBillList_qd.Location = New System.Drawing.Point(0, 0)
        Me.tvwBillList_qd.Name = "tvwBillList_qd"
        Me.tvwBillList_qd.Size = New System.Drawing.Size(240, 420)
        Me.tvwBillList_qd.TabIndex = 0
        '
        'gridBill
        '
        Me.gridBill.AllowUserToAddRows = False
        Me.gridBill.AllowUserToDeleteRows = False
        Me.gridBill.AutoGenerateColumns = False
        Me.gridBill.BackgroundColor = System.Drawing.Color.White
        Me.gridBill.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colCheck, Me.colNo, Me.colName, Me.colDw})
        Me.gridBill.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridBill.Location = New System.Drawing.Point(0, 0)
        Me.gridBill.Name = "gridBill"
        Me.gridBill.RowHeadersVisible = False
        Me.gridBill.Size = New System.Drawing.Size(440, 420)
        Me.gridBill.TabIndex = 0
        '
        'colCheck
        '
        Me.colCheck.DataPropertyName = "IsCheck"
        Me.colCheck.HeaderText = "选择"
        Me.colCheck.Name = "colCheck"
        Me.colCheck.Width = 40
        '
        'colNo
        '
        Me.colNo.DataPropertyName = "Qd_no"
        Me.colNo.HeaderText = "编码"
        Me.colNo.Name = "colNo"
        Me.colNo.ReadOnly = True
        '
        'colName
        '
        Me.colName.DataPropertyName = "Qd_na"
        Me.colName.HeaderText = "名称"
        Me.colName.Name = "colName"
        Me.colName.ReadOnly = True
        Me.colName.Width = 220
        '
        'colDw
        '
        Me.colDw.DataPropertyName = "Qd_dw"
        Me.colDw.HeaderText = "单位"
        Me.colDw.Name = "colDw"
        Me.colDw.ReadOnly = True
        Me.colDw.Width = 60
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnReplace)
        Me.Panel1.Controls.Add(Me.btnAppend)
        Me.Panel1.Controls.Add(Me.btnCancel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 420)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(684, 41)
        Me.Panel1.TabIndex = 1
        '
        'btnReplace
        '
        Me.btnReplace.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReplace.Location = New System.Drawing.Point(435, 9)
        Me.btnReplace.Name = "btnReplace"
        Me.btnReplace.Size = New System.Drawing.Size(75, 23)
        Me.btnReplace.TabIndex = 0
        Me.btnReplace.Text = "替换"
        Me.btnReplace.UseVisualStyleBackColor = True
        '
        'btnAppend
        '
        Me.btnAppend.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAppend.Location = New System.Drawing.Point(516, 9)
        Me.btnAppend.Name = "btnAppend"
        Me.btnAppend.Size = New System.Drawing.Size(75, 23)
        Me.btnAppend.TabIndex = 1
        Me.btnAppend.Text = "追加"
        Me.btnAppend.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(597, 9)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'BillQuotaDataFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(684, 461)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.Panel1)
        Me.MinimizeBox = False
        Me.Name = "BillQuotaDataFrm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "选择清单"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.gridBill, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents tvwBillList_qd As System.Windows.Forms.TreeView
    Friend WithEvents gridBill As System.Windows.Forms.DataGridView
    Friend WithEvents colCheck As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDw As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnReplace As System.Windows.Forms.Button
    Friend WithEvents btnAppend As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
