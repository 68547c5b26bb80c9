<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SuperStructureChangeFrm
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
        Me.cbHollow = New System.Windows.Forms.CheckBox()
        Me.gcParameterrDatas = New DevExpress.XtraGrid.GridControl()
        Me.GridView2 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.类型参数 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.参数 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.值 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.btnOnlineFamily = New System.Windows.Forms.Button()
        Me.btnLoadFamily = New System.Windows.Forms.Button()
        Me.cbeFamilySymbol = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cbeSetionFamily = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btnSelect = New System.Windows.Forms.Button()
        Me.txteName = New DevExpress.XtraEditors.TextEdit()
        Me.lbSelect = New System.Windows.Forms.Label()
        Me.cbCrooked = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnCadData = New System.Windows.Forms.Button()
        Me.btnGenerateModel = New System.Windows.Forms.Button()
        Me.btnBatch = New System.Windows.Forms.Button()
        Me.btnExportData = New System.Windows.Forms.Button()
        Me.btnImportData = New System.Windows.Forms.Button()
        Me.btnDeteleData = New System.Windows.Forms.Button()
        Me.btnAddData = New System.Windows.Forms.Button()
        Me.gcSectionDatas = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.选择 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemCheckEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.序号 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.名称 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.起点桩号 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.起点轮廓 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.终点桩号 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.终点轮廓 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.轮廓偏距 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.注释 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.rbMuchSection = New System.Windows.Forms.RadioButton()
        Me.rbBothSection = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        CType(Me.gcParameterrDatas, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbeFamilySymbol.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbeSetionFamily.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.txteName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gcSectionDatas, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cbHollow)
        Me.GroupBox1.Controls.Add(Me.gcParameterrDatas)
        Me.GroupBox1.Controls.Add(Me.btnOnlineFamily)
        Me.GroupBox1.Controls.Add(Me.btnLoadFamily)
        Me.GroupBox1.Controls.Add(Me.cbeFamilySymbol)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.cbeSetionFamily)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(13, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(230, 491)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "参数配置"
        '
        'cbHollow
        '
        Me.cbHollow.AutoSize = True
        Me.cbHollow.Location = New System.Drawing.Point(9, 94)
        Me.cbHollow.Name = "cbHollow"
        Me.cbHollow.Size = New System.Drawing.Size(108, 16)
        Me.cbHollow.TabIndex = 4
        Me.cbHollow.Text = "是否为空心轮廓"
        Me.cbHollow.UseVisualStyleBackColor = True
        '
        'gcParameterrDatas
        '
        Me.gcParameterrDatas.Location = New System.Drawing.Point(9, 118)
        Me.gcParameterrDatas.MainView = Me.GridView2
        Me.gcParameterrDatas.Name = "gcParameterrDatas"
        Me.gcParameterrDatas.Size = New System.Drawing.Size(215, 319)
        Me.gcParameterrDatas.TabIndex = 3
        Me.gcParameterrDatas.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView2})
        '
        'GridView2
        '
        Me.GridView2.Appearance.HeaderPanel.Options.UseTextOptions = True
        Me.GridView2.Appearance.HeaderPanel.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridView2.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.类型参数, Me.参数, Me.值})
        Me.GridView2.GridControl = Me.gcParameterrDatas
        Me.GridView2.GroupCount = 1
        Me.GridView2.GroupFormat = "[#image]{1} {2}"
        Me.GridView2.Name = "GridView2"
        Me.GridView2.OptionsFilter.AllowFilterEditor = False
        Me.GridView2.OptionsView.ShowGroupPanel = False
        Me.GridView2.OptionsView.ShowIndicator = False
        Me.GridView2.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.类型参数, DevExpress.Data.ColumnSortOrder.Ascending)})
        '
        '类型参数
        '
        Me.类型参数.Caption = " "
        Me.类型参数.FieldName = "ParameterType"
        Me.类型参数.Name = "类型参数"
        Me.类型参数.Visible = True
        Me.类型参数.VisibleIndex = 0
        '
        '参数
        '
        Me.参数.Caption = "参数"
        Me.参数.FieldName = "ParameterName"
        Me.参数.Name = "参数"
        Me.参数.OptionsColumn.AllowEdit = False
        Me.参数.OptionsFilter.AllowFilter = False
        Me.参数.Visible = True
        Me.参数.VisibleIndex = 0
        '
        '值
        '
        Me.值.Caption = "值"
        Me.值.FieldName = "ParameterValue"
        Me.值.Name = "值"
        Me.值.OptionsFilter.AllowFilter = False
        Me.值.Visible = True
        Me.值.VisibleIndex = 1
        '
        'btnOnlineFamily
        '
        Me.btnOnlineFamily.Location = New System.Drawing.Point(120, 452)
        Me.btnOnlineFamily.Name = "btnOnlineFamily"
        Me.btnOnlineFamily.Size = New System.Drawing.Size(75, 23)
        Me.btnOnlineFamily.TabIndex = 2
        Me.btnOnlineFamily.Text = "在线族库"
        Me.btnOnlineFamily.UseVisualStyleBackColor = True
        Me.btnOnlineFamily.Visible = False
        '
        'btnLoadFamily
        '
        Me.btnLoadFamily.Location = New System.Drawing.Point(39, 452)
        Me.btnLoadFamily.Name = "btnLoadFamily"
        Me.btnLoadFamily.Size = New System.Drawing.Size(75, 23)
        Me.btnLoadFamily.TabIndex = 2
        Me.btnLoadFamily.Text = "载入轮廓"
        Me.btnLoadFamily.UseVisualStyleBackColor = True
        '
        'cbeFamilySymbol
        '
        Me.cbeFamilySymbol.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbeFamilySymbol.Location = New System.Drawing.Point(66, 63)
        Me.cbeFamilySymbol.Name = "cbeFamilySymbol"
        Me.cbeFamilySymbol.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbeFamilySymbol.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cbeFamilySymbol.Size = New System.Drawing.Size(158, 20)
        Me.cbeFamilySymbol.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 67)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 12)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "族类型："
        '
        'cbeSetionFamily
        '
        Me.cbeSetionFamily.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbeSetionFamily.Location = New System.Drawing.Point(66, 29)
        Me.cbeSetionFamily.Name = "cbeSetionFamily"
        Me.cbeSetionFamily.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbeSetionFamily.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cbeSetionFamily.Size = New System.Drawing.Size(158, 20)
        Me.cbeSetionFamily.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 33)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 12)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "轮廓族："
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Button1)
        Me.GroupBox2.Controls.Add(Me.btnSelect)
        Me.GroupBox2.Controls.Add(Me.txteName)
        Me.GroupBox2.Controls.Add(Me.lbSelect)
        Me.GroupBox2.Controls.Add(Me.cbCrooked)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.btnCadData)
        Me.GroupBox2.Controls.Add(Me.btnGenerateModel)
        Me.GroupBox2.Controls.Add(Me.btnBatch)
        Me.GroupBox2.Controls.Add(Me.btnExportData)
        Me.GroupBox2.Controls.Add(Me.btnImportData)
        Me.GroupBox2.Controls.Add(Me.btnDeteleData)
        Me.GroupBox2.Controls.Add(Me.btnAddData)
        Me.GroupBox2.Controls.Add(Me.gcSectionDatas)
        Me.GroupBox2.Controls.Add(Me.rbMuchSection)
        Me.GroupBox2.Controls.Add(Me.rbBothSection)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Location = New System.Drawing.Point(249, 13)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(931, 490)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "轮廓放样"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(848, 28)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 8
        Me.Button1.Text = "提取三维线"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'btnSelect
        '
        Me.btnSelect.Location = New System.Drawing.Point(756, 1)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(75, 23)
        Me.btnSelect.TabIndex = 7
        Me.btnSelect.Text = "选择"
        Me.btnSelect.UseVisualStyleBackColor = True
        Me.btnSelect.Visible = False
        '
        'txteName
        '
        Me.txteName.Location = New System.Drawing.Point(742, 30)
        Me.txteName.Name = "txteName"
        Me.txteName.Properties.ReadOnly = True
        Me.txteName.Size = New System.Drawing.Size(100, 20)
        Me.txteName.TabIndex = 6
        '
        'lbSelect
        '
        Me.lbSelect.AutoSize = True
        Me.lbSelect.Location = New System.Drawing.Point(677, 34)
        Me.lbSelect.Name = "lbSelect"
        Me.lbSelect.Size = New System.Drawing.Size(59, 12)
        Me.lbSelect.TabIndex = 5
        Me.lbSelect.Text = "所选路径:"
        '
        'cbCrooked
        '
        Me.cbCrooked.AutoSize = True
        Me.cbCrooked.Location = New System.Drawing.Point(415, 455)
        Me.cbCrooked.Name = "cbCrooked"
        Me.cbCrooked.Size = New System.Drawing.Size(348, 16)
        Me.cbCrooked.TabIndex = 4
        Me.cbCrooked.Text = "主梁为预制梁（腹板保持笔直，调整翼缘板宽度使桥面弯曲）"
        Me.cbCrooked.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(282, 34)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(317, 12)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Tips：轮廓偏距沿着路线前进方向，左偏为负，右偏为正。"
        '
        'btnCadData
        '
        Me.btnCadData.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCadData.Location = New System.Drawing.Point(772, 451)
        Me.btnCadData.Name = "btnCadData"
        Me.btnCadData.Size = New System.Drawing.Size(75, 23)
        Me.btnCadData.TabIndex = 2
        Me.btnCadData.Text = "CAD数据"
        Me.btnCadData.UseVisualStyleBackColor = True
        '
        'btnGenerateModel
        '
        Me.btnGenerateModel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGenerateModel.Location = New System.Drawing.Point(851, 451)
        Me.btnGenerateModel.Name = "btnGenerateModel"
        Me.btnGenerateModel.Size = New System.Drawing.Size(75, 23)
        Me.btnGenerateModel.TabIndex = 2
        Me.btnGenerateModel.Text = "生成模型"
        Me.btnGenerateModel.UseVisualStyleBackColor = True
        '
        'btnBatch
        '
        Me.btnBatch.Location = New System.Drawing.Point(332, 451)
        Me.btnBatch.Name = "btnBatch"
        Me.btnBatch.Size = New System.Drawing.Size(75, 23)
        Me.btnBatch.TabIndex = 2
        Me.btnBatch.Text = "批量修改"
        Me.btnBatch.UseVisualStyleBackColor = True
        '
        'btnExportData
        '
        Me.btnExportData.Location = New System.Drawing.Point(251, 451)
        Me.btnExportData.Name = "btnExportData"
        Me.btnExportData.Size = New System.Drawing.Size(75, 23)
        Me.btnExportData.TabIndex = 2
        Me.btnExportData.Text = "导出数据"
        Me.btnExportData.UseVisualStyleBackColor = True
        '
        'btnImportData
        '
        Me.btnImportData.Location = New System.Drawing.Point(170, 451)
        Me.btnImportData.Name = "btnImportData"
        Me.btnImportData.Size = New System.Drawing.Size(75, 23)
        Me.btnImportData.TabIndex = 2
        Me.btnImportData.Text = "导入数据"
        Me.btnImportData.UseVisualStyleBackColor = True
        '
        'btnDeteleData
        '
        Me.btnDeteleData.Location = New System.Drawing.Point(89, 451)
        Me.btnDeteleData.Name = "btnDeteleData"
        Me.btnDeteleData.Size = New System.Drawing.Size(75, 23)
        Me.btnDeteleData.TabIndex = 2
        Me.btnDeteleData.Text = "删除数据"
        Me.btnDeteleData.UseVisualStyleBackColor = True
        '
        'btnAddData
        '
        Me.btnAddData.Location = New System.Drawing.Point(8, 451)
        Me.btnAddData.Name = "btnAddData"
        Me.btnAddData.Size = New System.Drawing.Size(75, 23)
        Me.btnAddData.TabIndex = 2
        Me.btnAddData.Text = "添加数据"
        Me.btnAddData.UseVisualStyleBackColor = True
        '
        'gcSectionDatas
        '
        Me.gcSectionDatas.Location = New System.Drawing.Point(9, 65)
        Me.gcSectionDatas.MainView = Me.GridView1
        Me.gcSectionDatas.Name = "gcSectionDatas"
        Me.gcSectionDatas.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemCheckEdit1, Me.RepositoryItemTextEdit1})
        Me.gcSectionDatas.Size = New System.Drawing.Size(932, 371)
        Me.gcSectionDatas.TabIndex = 2
        Me.gcSectionDatas.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Appearance.HeaderPanel.Options.UseTextOptions = True
        Me.GridView1.Appearance.HeaderPanel.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.选择, Me.序号, Me.名称, Me.起点桩号, Me.起点轮廓, Me.终点桩号, Me.终点轮廓, Me.轮廓偏距, Me.注释})
        Me.GridView1.GridControl = Me.gcSectionDatas
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsCustomization.AllowSort = False
        Me.GridView1.OptionsFilter.AllowFilterEditor = False
        Me.GridView1.OptionsSelection.MultiSelect = True
        Me.GridView1.OptionsView.ShowGroupPanel = False
        Me.GridView1.OptionsView.ShowIndicator = False
        '
        '选择
        '
        Me.选择.Caption = "选择"
        Me.选择.ColumnEdit = Me.RepositoryItemCheckEdit1
        Me.选择.FieldName = "Selection"
        Me.选择.Name = "选择"
        Me.选择.OptionsFilter.AllowFilter = False
        Me.选择.Width = 44
        '
        'RepositoryItemCheckEdit1
        '
        Me.RepositoryItemCheckEdit1.AutoHeight = False
        Me.RepositoryItemCheckEdit1.DisplayValueChecked = "True"
        Me.RepositoryItemCheckEdit1.DisplayValueGrayed = "False"
        Me.RepositoryItemCheckEdit1.DisplayValueUnchecked = "False"
        Me.RepositoryItemCheckEdit1.Name = "RepositoryItemCheckEdit1"
        Me.RepositoryItemCheckEdit1.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Unchecked
        Me.RepositoryItemCheckEdit1.NullText = "False"
        Me.RepositoryItemCheckEdit1.ValueGrayed = False
        '
        '序号
        '
        Me.序号.Caption = "序号"
        Me.序号.FieldName = "Number"
        Me.序号.Name = "序号"
        Me.序号.OptionsColumn.AllowEdit = False
        Me.序号.OptionsFilter.AllowFilter = False
        Me.序号.Width = 57
        '
        '名称
        '
        Me.名称.Caption = "名称"
        Me.名称.ColumnEdit = Me.RepositoryItemTextEdit1
        Me.名称.FieldName = "Name"
        Me.名称.Name = "名称"
        Me.名称.OptionsFilter.AllowFilter = False
        Me.名称.Width = 124
        '
        'RepositoryItemTextEdit1
        '
        Me.RepositoryItemTextEdit1.AutoHeight = False
        Me.RepositoryItemTextEdit1.Name = "RepositoryItemTextEdit1"
        '
        '起点桩号
        '
        Me.起点桩号.Caption = "起点桩号"
        Me.起点桩号.ColumnEdit = Me.RepositoryItemTextEdit1
        Me.起点桩号.FieldName = "StartStation"
        Me.起点桩号.Name = "起点桩号"
        Me.起点桩号.OptionsFilter.AllowFilter = False
        Me.起点桩号.Width = 107
        '
        '起点轮廓
        '
        Me.起点轮廓.Caption = "起点轮廓"
        Me.起点轮廓.FieldName = "StartSection"
        Me.起点轮廓.Name = "起点轮廓"
        Me.起点轮廓.OptionsColumn.AllowEdit = False
        Me.起点轮廓.OptionsFilter.AllowFilter = False
        Me.起点轮廓.Width = 109
        '
        '终点桩号
        '
        Me.终点桩号.Caption = "终点桩号"
        Me.终点桩号.ColumnEdit = Me.RepositoryItemTextEdit1
        Me.终点桩号.FieldName = "EndStation"
        Me.终点桩号.Name = "终点桩号"
        Me.终点桩号.OptionsFilter.AllowFilter = False
        Me.终点桩号.Width = 114
        '
        '终点轮廓
        '
        Me.终点轮廓.Caption = "终点轮廓"
        Me.终点轮廓.FieldName = "EndSection"
        Me.终点轮廓.Name = "终点轮廓"
        Me.终点轮廓.OptionsColumn.AllowEdit = False
        Me.终点轮廓.OptionsFilter.AllowFilter = False
        Me.终点轮廓.Width = 110
        '
        '轮廓偏距
        '
        Me.轮廓偏距.Caption = "轮廓偏距(m)"
        Me.轮廓偏距.FieldName = "Offset"
        Me.轮廓偏距.Name = "轮廓偏距"
        Me.轮廓偏距.OptionsFilter.AllowFilter = False
        Me.轮廓偏距.Width = 130
        '
        '注释
        '
        Me.注释.Caption = "注释"
        Me.注释.FieldName = "Comment"
        Me.注释.Name = "注释"
        Me.注释.OptionsFilter.AllowFilter = False
        Me.注释.Width = 135
        '
        'rbMuchSection
        '
        Me.rbMuchSection.AutoSize = True
        Me.rbMuchSection.Location = New System.Drawing.Point(183, 33)
        Me.rbMuchSection.Name = "rbMuchSection"
        Me.rbMuchSection.Size = New System.Drawing.Size(83, 16)
        Me.rbMuchSection.TabIndex = 1
        Me.rbMuchSection.TabStop = True
        Me.rbMuchSection.Text = "多截面创建"
        Me.rbMuchSection.UseVisualStyleBackColor = True
        Me.rbMuchSection.Visible = False
        '
        'rbBothSection
        '
        Me.rbBothSection.AutoSize = True
        Me.rbBothSection.Location = New System.Drawing.Point(80, 33)
        Me.rbBothSection.Name = "rbBothSection"
        Me.rbBothSection.Size = New System.Drawing.Size(83, 16)
        Me.rbBothSection.TabIndex = 1
        Me.rbBothSection.TabStop = True
        Me.rbBothSection.Text = "双截面放样"
        Me.rbBothSection.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 34)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "生成方式："
        '
        'SuperStructureChangeFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1192, 508)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SuperStructureChangeFrm"
        Me.Text = "上部结构"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.gcParameterrDatas, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbeFamilySymbol.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbeSetionFamily.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.txteName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gcSectionDatas, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rbMuchSection As System.Windows.Forms.RadioButton
    Friend WithEvents rbBothSection As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents gcSectionDatas As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents cbeSetionFamily As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnOnlineFamily As System.Windows.Forms.Button
    Friend WithEvents btnLoadFamily As System.Windows.Forms.Button
    Friend WithEvents cbeFamilySymbol As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnCadData As System.Windows.Forms.Button
    Friend WithEvents btnGenerateModel As System.Windows.Forms.Button
    Friend WithEvents btnExportData As System.Windows.Forms.Button
    Friend WithEvents btnImportData As System.Windows.Forms.Button
    Friend WithEvents btnDeteleData As System.Windows.Forms.Button
    Friend WithEvents btnAddData As System.Windows.Forms.Button
    Friend WithEvents gcParameterrDatas As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView2 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents 类型参数 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 参数 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 值 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemCheckEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents 选择 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 序号 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 名称 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 起点桩号 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 起点轮廓 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 终点桩号 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 终点轮廓 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 注释 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents 轮廓偏距 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cbCrooked As System.Windows.Forms.CheckBox
    Friend WithEvents btnBatch As System.Windows.Forms.Button
    Friend WithEvents btnSelect As System.Windows.Forms.Button
    Friend WithEvents txteName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lbSelect As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents cbHollow As System.Windows.Forms.CheckBox
End Class
