<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QuotaImportForm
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
        Me.lblProvince = New System.Windows.Forms.Label()
        Me.lblOpenPath = New System.Windows.Forms.Label()
        Me.lblYear = New System.Windows.Forms.Label()
        Me.btnInput = New System.Windows.Forms.Button()
        Me.btnConcel = New System.Windows.Forms.Button()
        Me.grpNewTableProperty = New System.Windows.Forms.GroupBox()
        Me.cboSort = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.lblSort = New System.Windows.Forms.Label()
        Me.cboYear = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cboProvince = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.beOpenFile = New DevExpress.XtraEditors.ButtonEdit()
        Me.ofdBrwserDBPath = New System.Windows.Forms.OpenFileDialog()
        Me.prgCreatedTable = New DevExpress.XtraEditors.ProgressBarControl()
        Me.lblTips = New System.Windows.Forms.Label()
        Me.bwCreatedTable = New System.ComponentModel.BackgroundWorker()
        Me.grpNewTableProperty.SuspendLayout()
        CType(Me.cboSort.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboYear.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboProvince.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.beOpenFile.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.prgCreatedTable.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblProvince
        '
        Me.lblProvince.AutoSize = True
        Me.lblProvince.Location = New System.Drawing.Point(82, 34)
        Me.lblProvince.Name = "lblProvince"
        Me.lblProvince.Size = New System.Drawing.Size(35, 12)
        Me.lblProvince.TabIndex = 0
        Me.lblProvince.Text = "省份:"
        '
        'lblOpenPath
        '
        Me.lblOpenPath.AutoSize = True
        Me.lblOpenPath.Location = New System.Drawing.Point(37, 34)
        Me.lblOpenPath.Name = "lblOpenPath"
        Me.lblOpenPath.Size = New System.Drawing.Size(119, 12)
        Me.lblOpenPath.TabIndex = 7
        Me.lblOpenPath.Text = "打开导入数据库路径:"
        '
        'lblYear
        '
        Me.lblYear.AutoSize = True
        Me.lblYear.Location = New System.Drawing.Point(82, 67)
        Me.lblYear.Name = "lblYear"
        Me.lblYear.Size = New System.Drawing.Size(35, 12)
        Me.lblYear.TabIndex = 8
        Me.lblYear.Text = "年份:"
        '
        'btnInput
        '
        Me.btnInput.Location = New System.Drawing.Point(89, 246)
        Me.btnInput.Name = "btnInput"
        Me.btnInput.Size = New System.Drawing.Size(79, 23)
        Me.btnInput.TabIndex = 14
        Me.btnInput.Text = "导入"
        Me.btnInput.UseVisualStyleBackColor = True
        '
        'btnConcel
        '
        Me.btnConcel.Location = New System.Drawing.Point(288, 246)
        Me.btnConcel.Name = "btnConcel"
        Me.btnConcel.Size = New System.Drawing.Size(79, 23)
        Me.btnConcel.TabIndex = 15
        Me.btnConcel.Text = "取消"
        Me.btnConcel.UseVisualStyleBackColor = True
        '
        'grpNewTableProperty
        '
        Me.grpNewTableProperty.Controls.Add(Me.cboSort)
        Me.grpNewTableProperty.Controls.Add(Me.lblSort)
        Me.grpNewTableProperty.Controls.Add(Me.cboYear)
        Me.grpNewTableProperty.Controls.Add(Me.cboProvince)
        Me.grpNewTableProperty.Controls.Add(Me.lblYear)
        Me.grpNewTableProperty.Controls.Add(Me.lblProvince)
        Me.grpNewTableProperty.Location = New System.Drawing.Point(39, 89)
        Me.grpNewTableProperty.Name = "grpNewTableProperty"
        Me.grpNewTableProperty.Size = New System.Drawing.Size(378, 138)
        Me.grpNewTableProperty.TabIndex = 16
        Me.grpNewTableProperty.TabStop = False
        Me.grpNewTableProperty.Text = "选择新建数据表属性:"
        '
        'cboSort
        '
        Me.cboSort.Location = New System.Drawing.Point(123, 97)
        Me.cboSort.Name = "cboSort"
        Me.cboSort.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboSort.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        Me.cboSort.Size = New System.Drawing.Size(166, 20)
        Me.cboSort.TabIndex = 10
        '
        'lblSort
        '
        Me.lblSort.AutoSize = True
        Me.lblSort.Location = New System.Drawing.Point(82, 102)
        Me.lblSort.Name = "lblSort"
        Me.lblSort.Size = New System.Drawing.Size(35, 12)
        Me.lblSort.TabIndex = 9
        Me.lblSort.Text = "类型:"
        '
        'cboYear
        '
        Me.cboYear.Location = New System.Drawing.Point(123, 62)
        Me.cboYear.Name = "cboYear"
        Me.cboYear.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboYear.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        Me.cboYear.Size = New System.Drawing.Size(166, 20)
        Me.cboYear.TabIndex = 1
        '
        'cboProvince
        '
        Me.cboProvince.Location = New System.Drawing.Point(123, 29)
        Me.cboProvince.Name = "cboProvince"
        Me.cboProvince.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboProvince.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        Me.cboProvince.Size = New System.Drawing.Size(166, 20)
        Me.cboProvince.TabIndex = 0
        '
        'beOpenFile
        '
        Me.beOpenFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.beOpenFile.EditValue = ""
        Me.beOpenFile.Location = New System.Drawing.Point(162, 29)
        Me.beOpenFile.Name = "beOpenFile"
        Me.beOpenFile.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.beOpenFile.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        Me.beOpenFile.Size = New System.Drawing.Size(253, 20)
        Me.beOpenFile.TabIndex = 30
        '
        'ofdBrwserDBPath
        '
        Me.ofdBrwserDBPath.Filter = "数据库文件(*.db)|*.db"
        Me.ofdBrwserDBPath.FilterIndex = 2
        '
        'prgCreatedTable
        '
        Me.prgCreatedTable.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.prgCreatedTable.Location = New System.Drawing.Point(0, 295)
        Me.prgCreatedTable.Name = "prgCreatedTable"
        Me.prgCreatedTable.Properties.ShowTitle = True
        Me.prgCreatedTable.Size = New System.Drawing.Size(458, 14)
        Me.prgCreatedTable.TabIndex = 31
        '
        'lblTips
        '
        Me.lblTips.AutoSize = True
        Me.lblTips.Location = New System.Drawing.Point(7, 279)
        Me.lblTips.Name = "lblTips"
        Me.lblTips.Size = New System.Drawing.Size(0, 12)
        Me.lblTips.TabIndex = 32
        '
        'bwCreatedTable
        '
        Me.bwCreatedTable.WorkerReportsProgress = True
        Me.bwCreatedTable.WorkerSupportsCancellation = True
        '
        'QuotaImportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(458, 309)
        Me.Controls.Add(Me.lblTips)
        Me.Controls.Add(Me.prgCreatedTable)
        Me.Controls.Add(Me.beOpenFile)
        Me.Controls.Add(Me.btnConcel)
        Me.Controls.Add(Me.btnInput)
        Me.Controls.Add(Me.lblOpenPath)
        Me.Controls.Add(Me.grpNewTableProperty)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "QuotaImportForm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "导入计价定额数据"
        Me.grpNewTableProperty.ResumeLayout(False)
        Me.grpNewTableProperty.PerformLayout()
        CType(Me.cboSort.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboYear.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboProvince.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.beOpenFile.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.prgCreatedTable.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblProvince As Label
    Friend WithEvents lblOpenPath As Label
    Friend WithEvents lblYear As Label
    Friend WithEvents btnInput As Button
    Friend WithEvents btnConcel As Button
    Friend WithEvents grpNewTableProperty As GroupBox
    Friend WithEvents beOpenFile As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents cboProvince As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cboYear As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents ofdBrwserDBPath As OpenFileDialog
    Friend WithEvents cboSort As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblSort As System.Windows.Forms.Label
    Friend WithEvents prgCreatedTable As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents lblTips As Label
    Private WithEvents bwCreatedTable As System.ComponentModel.BackgroundWorker
End Class
