<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SprayPreviewFrm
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.喷淋管图层名称 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.图层颜色 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.直径 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.喷淋系统 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.系统类型 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemComboBox1 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.管道类型 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemComboBox2 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.管道数量 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.管道偏移值 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.上喷头类型 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemComboBox3 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.上喷头偏移值 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.下喷头类型 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemComboBox4 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.下喷头偏移值 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.喷头数量 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.btnAllin = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BtnChange = New System.Windows.Forms.Button()
        Me.BtnBack = New System.Windows.Forms.Button()
        Me.btnBatch = New System.Windows.Forms.Button()
        Me.btnOnAllin = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.GridControl1)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 31)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(962, 212)
        Me.GroupBox1.TabIndex = 28
        Me.GroupBox1.TabStop = False
        '
        'GridControl1
        '
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl1.Location = New System.Drawing.Point(3, 17)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemComboBox1, Me.RepositoryItemComboBox2, Me.RepositoryItemComboBox3, Me.RepositoryItemComboBox4})
        Me.GridControl1.Size = New System.Drawing.Size(956, 192)
        Me.GridControl1.TabIndex = 0
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.喷淋管图层名称, Me.图层颜色, Me.直径, Me.喷淋系统, Me.系统类型, Me.管道类型, Me.管道数量, Me.管道偏移值, Me.上喷头类型, Me.上喷头偏移值, Me.下喷头类型, Me.下喷头偏移值, Me.喷头数量})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsSelection.MultiSelect = True
        Me.GridView1.OptionsView.ShowGroupPanel = False
        Me.GridView1.OptionsView.ShowIndicator = False
        '
        '喷淋管图层名称
        '
        Me.喷淋管图层名称.Caption = "喷淋管图层名称"
        Me.喷淋管图层名称.FieldName = "LayerName"
        Me.喷淋管图层名称.Name = "喷淋管图层名称"
        Me.喷淋管图层名称.OptionsColumn.AllowEdit = False
        Me.喷淋管图层名称.Visible = True
        Me.喷淋管图层名称.VisibleIndex = 0
        Me.喷淋管图层名称.Width = 72
        '
        '图层颜色
        '
        Me.图层颜色.Caption = "图层颜色"
        Me.图层颜色.FieldName = "LayerColor"
        Me.图层颜色.Name = "图层颜色"
        Me.图层颜色.OptionsColumn.AllowEdit = False
        Me.图层颜色.Visible = True
        Me.图层颜色.VisibleIndex = 1
        Me.图层颜色.Width = 65
        '
        '直径
        '
        Me.直径.Caption = "直径(mm)"
        Me.直径.FieldName = "Diameter"
        Me.直径.Name = "直径"
        Me.直径.OptionsColumn.AllowEdit = False
        Me.直径.Visible = True
        Me.直径.VisibleIndex = 2
        Me.直径.Width = 66
        '
        '喷淋系统
        '
        Me.喷淋系统.Caption = "喷淋系统"
        Me.喷淋系统.FieldName = "SparySystem"
        Me.喷淋系统.Name = "喷淋系统"
        Me.喷淋系统.OptionsColumn.AllowEdit = False
        Me.喷淋系统.Visible = True
        Me.喷淋系统.VisibleIndex = 3
        Me.喷淋系统.Width = 66
        '
        '系统类型
        '
        Me.系统类型.Caption = "系统类型"
        Me.系统类型.ColumnEdit = Me.RepositoryItemComboBox1
        Me.系统类型.FieldName = "SystemType"
        Me.系统类型.Name = "系统类型"
        Me.系统类型.Visible = True
        Me.系统类型.VisibleIndex = 4
        Me.系统类型.Width = 67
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
        Me.管道类型.Width = 67
        '
        'RepositoryItemComboBox2
        '
        Me.RepositoryItemComboBox2.AutoHeight = False
        Me.RepositoryItemComboBox2.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox2.Name = "RepositoryItemComboBox2"
        Me.RepositoryItemComboBox2.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        '管道数量
        '
        Me.管道数量.Caption = "管道数量"
        Me.管道数量.FieldName = "Number"
        Me.管道数量.Name = "管道数量"
        Me.管道数量.OptionsColumn.AllowEdit = False
        Me.管道数量.Visible = True
        Me.管道数量.VisibleIndex = 6
        Me.管道数量.Width = 62
        '
        '管道偏移值
        '
        Me.管道偏移值.Caption = "管道偏移值(mm)"
        Me.管道偏移值.FieldName = "Offset"
        Me.管道偏移值.Name = "管道偏移值"
        Me.管道偏移值.Visible = True
        Me.管道偏移值.VisibleIndex = 7
        Me.管道偏移值.Width = 73
        '
        '上喷头类型
        '
        Me.上喷头类型.Caption = "上喷头类型"
        Me.上喷头类型.ColumnEdit = Me.RepositoryItemComboBox3
        Me.上喷头类型.FieldName = "UpType"
        Me.上喷头类型.Name = "上喷头类型"
        Me.上喷头类型.Visible = True
        Me.上喷头类型.VisibleIndex = 8
        Me.上喷头类型.Width = 73
        '
        'RepositoryItemComboBox3
        '
        Me.RepositoryItemComboBox3.AutoHeight = False
        Me.RepositoryItemComboBox3.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox3.Name = "RepositoryItemComboBox3"
        Me.RepositoryItemComboBox3.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        '上喷头偏移值
        '
        Me.上喷头偏移值.Caption = "上喷头偏移值(mm)"
        Me.上喷头偏移值.FieldName = "UpOffset"
        Me.上喷头偏移值.Name = "上喷头偏移值"
        Me.上喷头偏移值.Visible = True
        Me.上喷头偏移值.VisibleIndex = 9
        Me.上喷头偏移值.Width = 96
        '
        '下喷头类型
        '
        Me.下喷头类型.Caption = "下喷头类型"
        Me.下喷头类型.ColumnEdit = Me.RepositoryItemComboBox4
        Me.下喷头类型.FieldName = "DownType"
        Me.下喷头类型.Name = "下喷头类型"
        Me.下喷头类型.Visible = True
        Me.下喷头类型.VisibleIndex = 10
        Me.下喷头类型.Width = 76
        '
        'RepositoryItemComboBox4
        '
        Me.RepositoryItemComboBox4.AutoHeight = False
        Me.RepositoryItemComboBox4.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox4.Name = "RepositoryItemComboBox4"
        Me.RepositoryItemComboBox4.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        '下喷头偏移值
        '
        Me.下喷头偏移值.Caption = "下喷头偏移值(mm)"
        Me.下喷头偏移值.FieldName = "DownOffset"
        Me.下喷头偏移值.Name = "下喷头偏移值"
        Me.下喷头偏移值.Visible = True
        Me.下喷头偏移值.VisibleIndex = 11
        Me.下喷头偏移值.Width = 114
        '
        '喷头数量
        '
        Me.喷头数量.Caption = "喷头数量"
        Me.喷头数量.FieldName = "NozzleNumber"
        Me.喷头数量.Name = "喷头数量"
        Me.喷头数量.OptionsColumn.AllowEdit = False
        Me.喷头数量.Visible = True
        Me.喷头数量.VisibleIndex = 12
        Me.喷头数量.Width = 57
        '
        'btnAllin
        '
        Me.btnAllin.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAllin.Location = New System.Drawing.Point(736, 7)
        Me.btnAllin.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btnAllin.Name = "btnAllin"
        Me.btnAllin.Size = New System.Drawing.Size(74, 23)
        Me.btnAllin.TabIndex = 25
        Me.btnAllin.Text = "全选"
        Me.btnAllin.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 11)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 12)
        Me.Label1.TabIndex = 24
        Me.Label1.Text = "成功识别构件"
        '
        'BtnChange
        '
        Me.BtnChange.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnChange.Location = New System.Drawing.Point(896, 251)
        Me.BtnChange.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BtnChange.Name = "BtnChange"
        Me.BtnChange.Size = New System.Drawing.Size(74, 23)
        Me.BtnChange.TabIndex = 23
        Me.BtnChange.Text = "生成构件"
        Me.BtnChange.UseVisualStyleBackColor = True
        '
        'BtnBack
        '
        Me.BtnBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnBack.Location = New System.Drawing.Point(8, 251)
        Me.BtnBack.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BtnBack.Name = "BtnBack"
        Me.BtnBack.Size = New System.Drawing.Size(74, 23)
        Me.BtnBack.TabIndex = 22
        Me.BtnBack.Text = "返回上一级"
        Me.BtnBack.UseVisualStyleBackColor = True
        '
        'btnBatch
        '
        Me.btnBatch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBatch.Location = New System.Drawing.Point(893, 7)
        Me.btnBatch.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btnBatch.Name = "btnBatch"
        Me.btnBatch.Size = New System.Drawing.Size(74, 23)
        Me.btnBatch.TabIndex = 21
        Me.btnBatch.Text = "批量修改"
        Me.btnBatch.UseVisualStyleBackColor = True
        '
        'btnOnAllin
        '
        Me.btnOnAllin.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOnAllin.Location = New System.Drawing.Point(814, 7)
        Me.btnOnAllin.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btnOnAllin.Name = "btnOnAllin"
        Me.btnOnAllin.Size = New System.Drawing.Size(75, 23)
        Me.btnOnAllin.TabIndex = 27
        Me.btnOnAllin.Text = "全不选"
        Me.btnOnAllin.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Enabled = False
        Me.Button1.Location = New System.Drawing.Point(645, 7)
        Me.Button1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(87, 23)
        Me.Button1.TabIndex = 26
        Me.Button1.Text = "管线连接设置"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'SprayPreviewFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(978, 280)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnAllin)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.BtnChange)
        Me.Controls.Add(Me.BtnBack)
        Me.Controls.Add(Me.btnBatch)
        Me.Controls.Add(Me.btnOnAllin)
        Me.Controls.Add(Me.Button1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "SprayPreviewFrm"
        Me.Text = "转化预览"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents btnAllin As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents BtnChange As Button
    Friend WithEvents BtnBack As Button
    Friend WithEvents btnBatch As Button
    Friend WithEvents btnOnAllin As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents 喷淋管图层名称 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 图层颜色 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 直径 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 喷淋系统 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 系统类型 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 管道类型 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 管道数量 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 管道偏移值 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 上喷头类型 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 上喷头偏移值 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 下喷头类型 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 下喷头偏移值 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 喷头数量 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemComboBox1 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents RepositoryItemComboBox2 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents RepositoryItemComboBox3 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents RepositoryItemComboBox4 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
End Class
