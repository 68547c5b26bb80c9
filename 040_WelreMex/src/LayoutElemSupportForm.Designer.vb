<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LayoutElemSupportForm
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
        Me.dgcSymbolList = New DevExpress.XtraGrid.GridControl()
        Me.gvSymbolList = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gcImageData = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.picImageData = New DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit()
        Me.gcTypeName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gcDisplayName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.imgSymbolImage = New DevExpress.XtraEditors.Repository.RepositoryItemImageEdit()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtOffset = New System.Windows.Forms.TextBox()
        Me.cbxLocationLevel = New System.Windows.Forms.ComboBox()
        Me.cbxDependOn = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.rdoLocationLevel = New System.Windows.Forms.RadioButton()
        Me.rdoDependOn = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.vgcParamSetting = New DevExpress.XtraVerticalGrid.VGridControl()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.ElementHostRvtView = New System.Windows.Forms.Integration.ElementHost()
        Me.btnConfig = New System.Windows.Forms.Button()
        Me.btnMutiLayout = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.GroupBox1.SuspendLayout()
        CType(Me.dgcSymbolList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvSymbolList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picImageData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgSymbolImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.vgcParamSetting, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.dgcSymbolList)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(155, 521)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "支吊架类型"
        '
        'dgcSymbolList
        '
        Me.dgcSymbolList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgcSymbolList.Location = New System.Drawing.Point(3, 17)
        Me.dgcSymbolList.MainView = Me.gvSymbolList
        Me.dgcSymbolList.Name = "dgcSymbolList"
        Me.dgcSymbolList.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.imgSymbolImage, Me.picImageData})
        Me.dgcSymbolList.Size = New System.Drawing.Size(149, 501)
        Me.dgcSymbolList.TabIndex = 0
        Me.dgcSymbolList.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvSymbolList})
        '
        'gvSymbolList
        '
        Me.gvSymbolList.Appearance.FocusedCell.BackColor = System.Drawing.Color.DodgerBlue
        Me.gvSymbolList.Appearance.FocusedCell.Options.UseBackColor = True
        Me.gvSymbolList.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gcImageData, Me.gcTypeName, Me.gcDisplayName})
        Me.gvSymbolList.GridControl = Me.dgcSymbolList
        Me.gvSymbolList.GroupCount = 1
        Me.gvSymbolList.Name = "gvSymbolList"
        Me.gvSymbolList.OptionsCustomization.AllowMergedGrouping = DevExpress.Utils.DefaultBoolean.[True]
        Me.gvSymbolList.OptionsView.ShowColumnHeaders = False
        Me.gvSymbolList.OptionsView.ShowGroupPanel = False
        Me.gvSymbolList.OptionsView.ShowIndicator = False
        Me.gvSymbolList.RowHeight = 100
        Me.gvSymbolList.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.gcTypeName, DevExpress.Data.ColumnSortOrder.Ascending)})
        '
        'gcImageData
        '
        Me.gcImageData.Caption = "预览图"
        Me.gcImageData.ColumnEdit = Me.picImageData
        Me.gcImageData.FieldName = "ImageData"
        Me.gcImageData.Name = "gcImageData"
        Me.gcImageData.OptionsColumn.AllowEdit = False
        Me.gcImageData.Visible = True
        Me.gcImageData.VisibleIndex = 0
        '
        'picImageData
        '
        Me.picImageData.Name = "picImageData"
        Me.picImageData.PictureStoreMode = DevExpress.XtraEditors.Controls.PictureStoreMode.Image
        Me.picImageData.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Zoom
        '
        'gcTypeName
        '
        Me.gcTypeName.Caption = "分类"
        Me.gcTypeName.FieldName = "TypeName"
        Me.gcTypeName.Name = "gcTypeName"
        Me.gcTypeName.OptionsColumn.AllowEdit = False
        Me.gcTypeName.OptionsColumn.AllowMerge = DevExpress.Utils.DefaultBoolean.[True]
        Me.gcTypeName.Visible = True
        Me.gcTypeName.VisibleIndex = 1
        '
        'gcDisplayName
        '
        Me.gcDisplayName.Caption = "名称"
        Me.gcDisplayName.FieldName = "DisplayName"
        Me.gcDisplayName.Name = "gcDisplayName"
        '
        'imgSymbolImage
        '
        Me.imgSymbolImage.AutoHeight = False
        Me.imgSymbolImage.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.imgSymbolImage.Name = "imgSymbolImage"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtOffset)
        Me.GroupBox2.Controls.Add(Me.cbxLocationLevel)
        Me.GroupBox2.Controls.Add(Me.cbxDependOn)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.rdoLocationLevel)
        Me.GroupBox2.Controls.Add(Me.rdoDependOn)
        Me.GroupBox2.Location = New System.Drawing.Point(170, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(234, 114)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "标高设置"
        '
        'txtOffset
        '
        Me.txtOffset.Location = New System.Drawing.Point(99, 84)
        Me.txtOffset.Name = "txtOffset"
        Me.txtOffset.Size = New System.Drawing.Size(94, 21)
        Me.txtOffset.TabIndex = 5
        '
        'cbxLocationLevel
        '
        Me.cbxLocationLevel.FormattingEnabled = True
        Me.cbxLocationLevel.Location = New System.Drawing.Point(99, 58)
        Me.cbxLocationLevel.Name = "cbxLocationLevel"
        Me.cbxLocationLevel.Size = New System.Drawing.Size(94, 20)
        Me.cbxLocationLevel.TabIndex = 4
        '
        'cbxDependOn
        '
        Me.cbxDependOn.FormattingEnabled = True
        Me.cbxDependOn.Location = New System.Drawing.Point(99, 27)
        Me.cbxDependOn.Name = "cbxDependOn"
        Me.cbxDependOn.Size = New System.Drawing.Size(94, 20)
        Me.cbxDependOn.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(35, 87)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "偏移(mm)："
        '
        'rdoLocationLevel
        '
        Me.rdoLocationLevel.AutoSize = True
        Me.rdoLocationLevel.Location = New System.Drawing.Point(19, 59)
        Me.rdoLocationLevel.Name = "rdoLocationLevel"
        Me.rdoLocationLevel.Size = New System.Drawing.Size(83, 16)
        Me.rdoLocationLevel.TabIndex = 1
        Me.rdoLocationLevel.Text = "锚栓标高："
        Me.rdoLocationLevel.UseVisualStyleBackColor = True
        '
        'rdoDependOn
        '
        Me.rdoDependOn.AutoSize = True
        Me.rdoDependOn.Checked = True
        Me.rdoDependOn.Location = New System.Drawing.Point(19, 28)
        Me.rdoDependOn.Name = "rdoDependOn"
        Me.rdoDependOn.Size = New System.Drawing.Size(83, 16)
        Me.rdoDependOn.TabIndex = 0
        Me.rdoDependOn.TabStop = True
        Me.rdoDependOn.Text = "依附面为："
        Me.rdoDependOn.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.vgcParamSetting)
        Me.GroupBox3.Location = New System.Drawing.Point(170, 12)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(237, 521)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "参数设置"
        '
        'vgcParamSetting
        '
        Me.vgcParamSetting.Dock = System.Windows.Forms.DockStyle.Fill
        Me.vgcParamSetting.Location = New System.Drawing.Point(3, 17)
        Me.vgcParamSetting.Name = "vgcParamSetting"
        Me.vgcParamSetting.OptionsFilter.AllowFilter = False
        Me.vgcParamSetting.RowHeaderWidth = 125
        Me.vgcParamSetting.Size = New System.Drawing.Size(231, 501)
        Me.vgcParamSetting.TabIndex = 0
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.ElementHostRvtView)
        Me.GroupBox4.Location = New System.Drawing.Point(413, 12)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(670, 521)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "示意图"
        '
        'ElementHostRvtView
        '
        Me.ElementHostRvtView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ElementHostRvtView.Location = New System.Drawing.Point(3, 17)
        Me.ElementHostRvtView.Name = "ElementHostRvtView"
        Me.ElementHostRvtView.Size = New System.Drawing.Size(664, 501)
        Me.ElementHostRvtView.TabIndex = 0
        Me.ElementHostRvtView.Text = "ElementHost1"
        Me.ElementHostRvtView.Child = Nothing
        '
        'btnConfig
        '
        Me.btnConfig.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnConfig.Location = New System.Drawing.Point(765, 543)
        Me.btnConfig.Name = "btnConfig"
        Me.btnConfig.Size = New System.Drawing.Size(75, 23)
        Me.btnConfig.TabIndex = 4
        Me.btnConfig.Text = "通用设置"
        Me.btnConfig.UseVisualStyleBackColor = True
        '
        'btnMutiLayout
        '
        Me.btnMutiLayout.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMutiLayout.Location = New System.Drawing.Point(846, 543)
        Me.btnMutiLayout.Name = "btnMutiLayout"
        Me.btnMutiLayout.Size = New System.Drawing.Size(75, 23)
        Me.btnMutiLayout.TabIndex = 5
        Me.btnMutiLayout.Text = "批量布置"
        Me.btnMutiLayout.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(927, 543)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 6
        Me.btnOk.Text = "确认"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(1008, 543)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(13, 554)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(149, 12)
        Me.LinkLabel1.TabIndex = 8
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "如何使用支吊架布置功能？"
        '
        'LayoutElemSupportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1095, 578)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnMutiLayout)
        Me.Controls.Add(Me.btnConfig)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "LayoutElemSupportForm"
        Me.ShowIcon = False
        Me.Text = "支吊架布置"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.dgcSymbolList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvSymbolList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picImageData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgSymbolImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.vgcParamSetting, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents btnConfig As Button
    Friend WithEvents btnMutiLayout As Button
    Friend WithEvents btnOk As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents vgcParamSetting As DevExpress.XtraVerticalGrid.VGridControl
    Friend WithEvents LinkLabel1 As LinkLabel
    Friend WithEvents ElementHostRvtView As Integration.ElementHost
    Friend WithEvents dgcSymbolList As DevExpress.XtraGrid.GridControl
    Friend WithEvents imgSymbolImage As DevExpress.XtraEditors.Repository.RepositoryItemImageEdit
    Friend WithEvents gvSymbolList As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gcImageData As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gcTypeName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents picImageData As DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
    Friend WithEvents gcDisplayName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents cbxDependOn As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents rdoLocationLevel As RadioButton
    Friend WithEvents rdoDependOn As RadioButton
    Friend WithEvents cbxLocationLevel As ComboBox
    Friend WithEvents txtOffset As TextBox
End Class
