<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PipePreviewFrm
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.图层名称 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.图层颜色 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.直径 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.系统类型 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemComboBox1 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.管道类型 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemComboBox2 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.水平管偏移值 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.管道数量 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.Id = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.btnAllin = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BtnChange = New System.Windows.Forms.Button()
        Me.BtnBack = New System.Windows.Forms.Button()
        Me.btnBatch = New System.Windows.Forms.Button()
        Me.btnNoAllin = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.GridControl1)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 31)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(708, 212)
        Me.GroupBox1.TabIndex = 26
        Me.GroupBox1.TabStop = False
        '
        'GridControl1
        '
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl1.Location = New System.Drawing.Point(3, 17)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemComboBox1, Me.RepositoryItemComboBox2})
        Me.GridControl1.Size = New System.Drawing.Size(702, 192)
        Me.GridControl1.TabIndex = 0
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.图层名称, Me.图层颜色, Me.直径, Me.系统类型, Me.管道类型, Me.水平管偏移值, Me.管道数量, Me.Id})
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
        Me.图层名称.Width = 88
        '
        '图层颜色
        '
        Me.图层颜色.Caption = "图层颜色"
        Me.图层颜色.FieldName = "LayerColor"
        Me.图层颜色.Name = "图层颜色"
        Me.图层颜色.OptionsColumn.AllowEdit = False
        Me.图层颜色.Visible = True
        Me.图层颜色.VisibleIndex = 1
        Me.图层颜色.Width = 82
        '
        '直径
        '
        Me.直径.Caption = "直径(mm)"
        Me.直径.FieldName = "Diameter"
        Me.直径.Name = "直径"
        Me.直径.Visible = True
        Me.直径.VisibleIndex = 2
        Me.直径.Width = 89
        '
        '系统类型
        '
        Me.系统类型.Caption = "系统类型"
        Me.系统类型.ColumnEdit = Me.RepositoryItemComboBox1
        Me.系统类型.FieldName = "SystemType"
        Me.系统类型.Name = "系统类型"
        Me.系统类型.Visible = True
        Me.系统类型.VisibleIndex = 3
        Me.系统类型.Width = 107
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
        Me.管道类型.VisibleIndex = 4
        Me.管道类型.Width = 110
        '
        'RepositoryItemComboBox2
        '
        Me.RepositoryItemComboBox2.AutoHeight = False
        Me.RepositoryItemComboBox2.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox2.Name = "RepositoryItemComboBox2"
        Me.RepositoryItemComboBox2.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        '水平管偏移值
        '
        Me.水平管偏移值.Caption = "水平管偏移值(mm)"
        Me.水平管偏移值.FieldName = "Offset"
        Me.水平管偏移值.Name = "水平管偏移值"
        Me.水平管偏移值.Visible = True
        Me.水平管偏移值.VisibleIndex = 5
        Me.水平管偏移值.Width = 130
        '
        '管道数量
        '
        Me.管道数量.Caption = "管道数量"
        Me.管道数量.FieldName = "Number"
        Me.管道数量.Name = "管道数量"
        Me.管道数量.OptionsColumn.AllowEdit = False
        Me.管道数量.Visible = True
        Me.管道数量.VisibleIndex = 6
        Me.管道数量.Width = 94
        '
        'Id
        '
        Me.Id.Caption = "Id"
        Me.Id.FieldName = "Id"
        Me.Id.Name = "Id"
        '
        'btnAllin
        '
        Me.btnAllin.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAllin.Location = New System.Drawing.Point(475, 7)
        Me.btnAllin.Name = "btnAllin"
        Me.btnAllin.Size = New System.Drawing.Size(75, 23)
        Me.btnAllin.TabIndex = 24
        Me.btnAllin.Text = "全选"
        Me.btnAllin.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(125, 12)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "成功识别管道系统构件"
        '
        'BtnChange
        '
        Me.BtnChange.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnChange.Location = New System.Drawing.Point(634, 249)
        Me.BtnChange.Name = "BtnChange"
        Me.BtnChange.Size = New System.Drawing.Size(75, 23)
        Me.BtnChange.TabIndex = 22
        Me.BtnChange.Text = "生成构件"
        Me.BtnChange.UseVisualStyleBackColor = True
        '
        'BtnBack
        '
        Me.BtnBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnBack.Location = New System.Drawing.Point(7, 250)
        Me.BtnBack.Name = "BtnBack"
        Me.BtnBack.Size = New System.Drawing.Size(75, 23)
        Me.BtnBack.TabIndex = 21
        Me.BtnBack.Text = "返回上一级"
        Me.BtnBack.UseVisualStyleBackColor = True
        '
        'btnBatch
        '
        Me.btnBatch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBatch.Location = New System.Drawing.Point(634, 7)
        Me.btnBatch.Name = "btnBatch"
        Me.btnBatch.Size = New System.Drawing.Size(75, 23)
        Me.btnBatch.TabIndex = 20
        Me.btnBatch.Text = "批量修改"
        Me.btnBatch.UseVisualStyleBackColor = True
        '
        'btnNoAllin
        '
        Me.btnNoAllin.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNoAllin.Location = New System.Drawing.Point(555, 7)
        Me.btnNoAllin.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btnNoAllin.Name = "btnNoAllin"
        Me.btnNoAllin.Size = New System.Drawing.Size(75, 23)
        Me.btnNoAllin.TabIndex = 25
        Me.btnNoAllin.Text = "全不选"
        Me.btnNoAllin.UseVisualStyleBackColor = True
        '
        'PipePreviewFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(724, 280)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnAllin)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.BtnChange)
        Me.Controls.Add(Me.BtnBack)
        Me.Controls.Add(Me.btnBatch)
        Me.Controls.Add(Me.btnNoAllin)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "PipePreviewFrm"
        Me.Text = "转化预览"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents btnAllin As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BtnChange As System.Windows.Forms.Button
    Friend WithEvents BtnBack As System.Windows.Forms.Button
    Friend WithEvents btnBatch As System.Windows.Forms.Button
    Friend WithEvents btnNoAllin As System.Windows.Forms.Button
    Friend WithEvents 图层名称 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 图层颜色 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 直径 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 系统类型 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 管道类型 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 水平管偏移值 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 管道数量 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Id As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemComboBox1 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents RepositoryItemComboBox2 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
End Class
