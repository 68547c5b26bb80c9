<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VerticalPipePreviewFrm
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
        Me.gb_preview = New System.Windows.Forms.GroupBox()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.图层名称 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.图层颜色 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.管道编号 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.直径 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.系统类型 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemComboBox1 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.管道类型 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemComboBox2 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.数量 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.管顶标高 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemComboBox3 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.管顶偏移 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.管底标高 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemComboBox4 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.管底偏移 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.btnAllin = New System.Windows.Forms.Button()
        Me.btnBatCh = New System.Windows.Forms.Button()
        Me.btnChangeText = New System.Windows.Forms.Button()
        Me.btnNoAllin = New System.Windows.Forms.Button()
        Me.BtnChange = New System.Windows.Forms.Button()
        Me.BtnBack = New System.Windows.Forms.Button()
        Me.btnReplace = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gb_preview.SuspendLayout()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gb_preview
        '
        Me.gb_preview.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.gb_preview.Controls.Add(Me.GridControl1)
        Me.gb_preview.Location = New System.Drawing.Point(3, 33)
        Me.gb_preview.Name = "gb_preview"
        Me.gb_preview.Size = New System.Drawing.Size(836, 212)
        Me.gb_preview.TabIndex = 30
        Me.gb_preview.TabStop = False
        '
        'GridControl1
        '
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl1.Location = New System.Drawing.Point(3, 17)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemComboBox1, Me.RepositoryItemComboBox2, Me.RepositoryItemComboBox3, Me.RepositoryItemComboBox4})
        Me.GridControl1.Size = New System.Drawing.Size(830, 192)
        Me.GridControl1.TabIndex = 0
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.图层名称, Me.图层颜色, Me.管道编号, Me.直径, Me.系统类型, Me.管道类型, Me.数量, Me.管顶标高, Me.管顶偏移, Me.管底标高, Me.管底偏移})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsSelection.MultiSelect = True
        Me.GridView1.OptionsView.ShowGroupPanel = False
        Me.GridView1.OptionsView.ShowIndicator = False
        '
        '图层名称
        '
        Me.图层名称.Caption = "图层名称"
        Me.图层名称.FieldName = "LayerName"
        Me.图层名称.Name = "图层名称"
        Me.图层名称.OptionsColumn.AllowEdit = False
        Me.图层名称.Visible = True
        Me.图层名称.VisibleIndex = 0
        Me.图层名称.Width = 73
        '
        '图层颜色
        '
        Me.图层颜色.Caption = "图层颜色"
        Me.图层颜色.FieldName = "LayerColor"
        Me.图层颜色.Name = "图层颜色"
        Me.图层颜色.OptionsColumn.AllowEdit = False
        Me.图层颜色.Visible = True
        Me.图层颜色.VisibleIndex = 1
        Me.图层颜色.Width = 73
        '
        '管道编号
        '
        Me.管道编号.Caption = "管道编号"
        Me.管道编号.FieldName = "SerialNumber"
        Me.管道编号.Name = "管道编号"
        Me.管道编号.Visible = True
        Me.管道编号.VisibleIndex = 2
        Me.管道编号.Width = 64
        '
        '直径
        '
        Me.直径.Caption = "直径(mm)"
        Me.直径.FieldName = "Diameter"
        Me.直径.Name = "直径"
        Me.直径.Visible = True
        Me.直径.VisibleIndex = 3
        Me.直径.Width = 74
        '
        '系统类型
        '
        Me.系统类型.Caption = "系统类型"
        Me.系统类型.ColumnEdit = Me.RepositoryItemComboBox1
        Me.系统类型.FieldName = "SystemType"
        Me.系统类型.Name = "系统类型"
        Me.系统类型.Visible = True
        Me.系统类型.VisibleIndex = 4
        Me.系统类型.Width = 76
        '
        'RepositoryItemComboBox1
        '
        Me.RepositoryItemComboBox1.AutoHeight = False
        Me.RepositoryItemComboBox1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox1.Name = "RepositoryItemComboBox1"
        Me.RepositoryItemComboBox1.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        '管道类型
        '
        Me.管道类型.Caption = "管道类型"
        Me.管道类型.ColumnEdit = Me.RepositoryItemComboBox2
        Me.管道类型.FieldName = "PipeType"
        Me.管道类型.Name = "管道类型"
        Me.管道类型.Visible = True
        Me.管道类型.VisibleIndex = 5
        Me.管道类型.Width = 66
        '
        'RepositoryItemComboBox2
        '
        Me.RepositoryItemComboBox2.AutoHeight = False
        Me.RepositoryItemComboBox2.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox2.Name = "RepositoryItemComboBox2"
        Me.RepositoryItemComboBox2.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        '数量
        '
        Me.数量.Caption = "数量"
        Me.数量.FieldName = "Number"
        Me.数量.Name = "数量"
        Me.数量.OptionsColumn.AllowEdit = False
        Me.数量.Visible = True
        Me.数量.VisibleIndex = 6
        Me.数量.Width = 54
        '
        '管顶标高
        '
        Me.管顶标高.Caption = "管顶标高(m)"
        Me.管顶标高.ColumnEdit = Me.RepositoryItemComboBox3
        Me.管顶标高.FieldName = "UpLevel"
        Me.管顶标高.Name = "管顶标高"
        Me.管顶标高.Visible = True
        Me.管顶标高.VisibleIndex = 7
        Me.管顶标高.Width = 82
        '
        'RepositoryItemComboBox3
        '
        Me.RepositoryItemComboBox3.AutoHeight = False
        Me.RepositoryItemComboBox3.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox3.Name = "RepositoryItemComboBox3"
        Me.RepositoryItemComboBox3.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        '管顶偏移
        '
        Me.管顶偏移.Caption = "管顶偏移(mm)"
        Me.管顶偏移.FieldName = "UpOffset"
        Me.管顶偏移.Name = "管顶偏移"
        Me.管顶偏移.Visible = True
        Me.管顶偏移.VisibleIndex = 8
        Me.管顶偏移.Width = 95
        '
        '管底标高
        '
        Me.管底标高.Caption = "管底标高(m)"
        Me.管底标高.ColumnEdit = Me.RepositoryItemComboBox4
        Me.管底标高.FieldName = "DownLevel"
        Me.管底标高.Name = "管底标高"
        Me.管底标高.Visible = True
        Me.管底标高.VisibleIndex = 9
        Me.管底标高.Width = 81
        '
        'RepositoryItemComboBox4
        '
        Me.RepositoryItemComboBox4.AutoHeight = False
        Me.RepositoryItemComboBox4.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox4.Name = "RepositoryItemComboBox4"
        Me.RepositoryItemComboBox4.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        '管底偏移
        '
        Me.管底偏移.Caption = "管底偏移(mm)"
        Me.管底偏移.FieldName = "DownOffset"
        Me.管底偏移.Name = "管底偏移"
        Me.管底偏移.Visible = True
        Me.管底偏移.VisibleIndex = 10
        Me.管底偏移.Width = 90
        '
        'btnAllin
        '
        Me.btnAllin.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAllin.Location = New System.Drawing.Point(437, 7)
        Me.btnAllin.Name = "btnAllin"
        Me.btnAllin.Size = New System.Drawing.Size(75, 23)
        Me.btnAllin.TabIndex = 22
        Me.btnAllin.Text = "全选"
        Me.btnAllin.UseVisualStyleBackColor = True
        '
        'btnBatCh
        '
        Me.btnBatCh.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBatCh.Location = New System.Drawing.Point(597, 7)
        Me.btnBatCh.Name = "btnBatCh"
        Me.btnBatCh.Size = New System.Drawing.Size(75, 23)
        Me.btnBatCh.TabIndex = 23
        Me.btnBatCh.Text = "批量修改"
        Me.btnBatCh.UseVisualStyleBackColor = True
        '
        'btnChangeText
        '
        Me.btnChangeText.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnChangeText.Location = New System.Drawing.Point(678, 7)
        Me.btnChangeText.Name = "btnChangeText"
        Me.btnChangeText.Size = New System.Drawing.Size(75, 23)
        Me.btnChangeText.TabIndex = 24
        Me.btnChangeText.Text = "编号修改"
        Me.btnChangeText.UseVisualStyleBackColor = True
        '
        'btnNoAllin
        '
        Me.btnNoAllin.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNoAllin.Location = New System.Drawing.Point(517, 7)
        Me.btnNoAllin.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btnNoAllin.Name = "btnNoAllin"
        Me.btnNoAllin.Size = New System.Drawing.Size(75, 23)
        Me.btnNoAllin.TabIndex = 29
        Me.btnNoAllin.Text = "全不选"
        Me.btnNoAllin.UseVisualStyleBackColor = True
        '
        'BtnChange
        '
        Me.BtnChange.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnChange.Location = New System.Drawing.Point(759, 250)
        Me.BtnChange.Name = "BtnChange"
        Me.BtnChange.Size = New System.Drawing.Size(75, 23)
        Me.BtnChange.TabIndex = 27
        Me.BtnChange.Text = "生成构件"
        Me.BtnChange.UseVisualStyleBackColor = True
        '
        'BtnBack
        '
        Me.BtnBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnBack.Location = New System.Drawing.Point(14, 250)
        Me.BtnBack.Name = "BtnBack"
        Me.BtnBack.Size = New System.Drawing.Size(75, 23)
        Me.BtnBack.TabIndex = 26
        Me.BtnBack.Text = "返回上一级"
        Me.BtnBack.UseVisualStyleBackColor = True
        '
        'btnReplace
        '
        Me.btnReplace.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReplace.Location = New System.Drawing.Point(759, 7)
        Me.btnReplace.Name = "btnReplace"
        Me.btnReplace.Size = New System.Drawing.Size(75, 23)
        Me.btnReplace.TabIndex = 25
        Me.btnReplace.Text = "文本替换"
        Me.btnReplace.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 12)
        Me.Label1.TabIndex = 28
        Me.Label1.Text = "成功识别立管"
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "官底标高(m)"
        Me.GridColumn1.ColumnEdit = Me.RepositoryItemComboBox4
        Me.GridColumn1.FieldName = "DownLevel"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 9
        Me.GridColumn1.Width = 81
        '
        'VerticalPipePreviewFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(843, 280)
        Me.Controls.Add(Me.gb_preview)
        Me.Controls.Add(Me.btnAllin)
        Me.Controls.Add(Me.btnBatCh)
        Me.Controls.Add(Me.btnChangeText)
        Me.Controls.Add(Me.btnNoAllin)
        Me.Controls.Add(Me.BtnChange)
        Me.Controls.Add(Me.BtnBack)
        Me.Controls.Add(Me.btnReplace)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "VerticalPipePreviewFrm"
        Me.Text = "转化预览"
        Me.gb_preview.ResumeLayout(False)
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gb_preview As System.Windows.Forms.GroupBox
    Friend WithEvents btnAllin As System.Windows.Forms.Button
    Friend WithEvents btnBatCh As System.Windows.Forms.Button
    Friend WithEvents btnChangeText As System.Windows.Forms.Button
    Friend WithEvents btnNoAllin As System.Windows.Forms.Button
    Friend WithEvents BtnChange As System.Windows.Forms.Button
    Friend WithEvents BtnBack As System.Windows.Forms.Button
    Friend WithEvents btnReplace As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents 图层名称 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 图层颜色 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 管道编号 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 直径 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 系统类型 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemComboBox1 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents 管道类型 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemComboBox2 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents 数量 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 管顶标高 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemComboBox3 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents 管顶偏移 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 管底标高 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 管底偏移 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemComboBox4 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
End Class
