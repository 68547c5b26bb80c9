<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OutExcelTreeFrm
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
        Me.btnSelectAll = New System.Windows.Forms.Button()
        Me.btnNoSelectAll = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkQuantity = New System.Windows.Forms.CheckBox()
        Me.chkRemittanceAmount = New System.Windows.Forms.CheckBox()
        Me.chkListingQuota = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.chkExportEmptyTable = New System.Windows.Forms.CheckBox()
        Me.btnExpansion = New System.Windows.Forms.Button()
        Me.btnCollapsible = New System.Windows.Forms.Button()
        Me.trvSpecialty = New PeltaTia.TreeViewExtension()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Location = New System.Drawing.Point(22, 287)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(75, 23)
        Me.btnSelectAll.TabIndex = 5
        Me.btnSelectAll.Text = "全选"
        Me.btnSelectAll.UseVisualStyleBackColor = True
        '
        'btnNoSelectAll
        '
        Me.btnNoSelectAll.Location = New System.Drawing.Point(103, 287)
        Me.btnNoSelectAll.Name = "btnNoSelectAll"
        Me.btnNoSelectAll.Size = New System.Drawing.Size(75, 23)
        Me.btnNoSelectAll.TabIndex = 5
        Me.btnNoSelectAll.Text = "全不选"
        Me.btnNoSelectAll.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(192, 287)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 6
        Me.btnOk.Text = "确定"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(273, 287)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.trvSpecialty)
        Me.GroupBox1.Location = New System.Drawing.Point(22, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(156, 269)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "专业"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkListingQuota)
        Me.GroupBox2.Controls.Add(Me.chkRemittanceAmount)
        Me.GroupBox2.Controls.Add(Me.chkQuantity)
        Me.GroupBox2.Location = New System.Drawing.Point(198, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(150, 169)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "表头说明"
        '
        'chkQuantity
        '
        Me.chkQuantity.AutoSize = True
        Me.chkQuantity.Location = New System.Drawing.Point(19, 34)
        Me.chkQuantity.Name = "chkQuantity"
        Me.chkQuantity.Size = New System.Drawing.Size(60, 16)
        Me.chkQuantity.TabIndex = 0
        Me.chkQuantity.Text = "工程量"
        Me.chkQuantity.UseVisualStyleBackColor = True
        '
        'chkRemittanceAmount
        '
        Me.chkRemittanceAmount.AutoSize = True
        Me.chkRemittanceAmount.Location = New System.Drawing.Point(19, 76)
        Me.chkRemittanceAmount.Name = "chkRemittanceAmount"
        Me.chkRemittanceAmount.Size = New System.Drawing.Size(60, 16)
        Me.chkRemittanceAmount.TabIndex = 1
        Me.chkRemittanceAmount.Text = "汇款额"
        Me.chkRemittanceAmount.UseVisualStyleBackColor = True
        '
        'chkListingQuota
        '
        Me.chkListingQuota.AutoSize = True
        Me.chkListingQuota.Location = New System.Drawing.Point(19, 123)
        Me.chkListingQuota.Name = "chkListingQuota"
        Me.chkListingQuota.Size = New System.Drawing.Size(72, 16)
        Me.chkListingQuota.TabIndex = 2
        Me.chkListingQuota.Text = "挂板限额"
        Me.chkListingQuota.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.chkExportEmptyTable)
        Me.GroupBox3.Location = New System.Drawing.Point(198, 197)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(150, 70)
        Me.GroupBox3.TabIndex = 10
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "表格"
        '
        'chkExportEmptyTable
        '
        Me.chkExportEmptyTable.AutoSize = True
        Me.chkExportEmptyTable.Location = New System.Drawing.Point(19, 32)
        Me.chkExportEmptyTable.Name = "chkExportEmptyTable"
        Me.chkExportEmptyTable.Size = New System.Drawing.Size(72, 16)
        Me.chkExportEmptyTable.TabIndex = 0
        Me.chkExportEmptyTable.Text = "清空不打印"
        Me.chkExportEmptyTable.UseVisualStyleBackColor = True
        '
        'btnExpansion
        '
        Me.btnExpansion.Location = New System.Drawing.Point(22, 338)
        Me.btnExpansion.Name = "btnExpansion"
        Me.btnExpansion.Size = New System.Drawing.Size(75, 23)
        Me.btnExpansion.TabIndex = 3
        Me.btnExpansion.Text = "展开"
        Me.btnExpansion.UseVisualStyleBackColor = True
        '
        'btnCollapsible
        '
        Me.btnCollapsible.Location = New System.Drawing.Point(103, 338)
        Me.btnCollapsible.Name = "btnCollapsible"
        Me.btnCollapsible.Size = New System.Drawing.Size(75, 23)
        Me.btnCollapsible.TabIndex = 4
        Me.btnCollapsible.Text = "收起"
        Me.btnCollapsible.UseVisualStyleBackColor = True
        '
        'trvSpecialty
        '
        Me.trvSpecialty.CheckBoxes = True
        Me.trvSpecialty.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvSpecialty.Location = New System.Drawing.Point(3, 17)
        Me.trvSpecialty.Name = "trvSpecialty"
        Me.trvSpecialty.Size = New System.Drawing.Size(150, 249)
        Me.trvSpecialty.TabIndex = 1
        '
        'OutExcelTreeFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(360, 330)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnNoSelectAll)
        Me.Controls.Add(Me.btnSelectAll)
        Me.Controls.Add(Me.btnCollapsible)
        Me.Controls.Add(Me.btnExpansion)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "OutExcelTreeFrm"
        Me.ShowIcon = False
        Me.Text = "专业选择"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents trvSpecialty As PeltaTia.TreeViewExtension
    Friend WithEvents btnSelectAll As System.Windows.Forms.Button
    Friend WithEvents btnNoSelectAll As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkListingQuota As System.Windows.Forms.CheckBox
    Friend WithEvents chkRemittanceAmount As System.Windows.Forms.CheckBox
    Friend WithEvents chkQuantity As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents chkExportEmptyTable As System.Windows.Forms.CheckBox
    Friend WithEvents btnExpansion As System.Windows.Forms.Button
    Friend WithEvents btnCollapsible As System.Windows.Forms.Button
End Class
