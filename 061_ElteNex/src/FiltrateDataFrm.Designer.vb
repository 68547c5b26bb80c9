<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FiltrateDataFrm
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
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.sbtnCptNameClear = New DevExpress.XtraEditors.SimpleButton()
        Me.sbtnCptNameSelectAll = New DevExpress.XtraEditors.SimpleButton()
        Me.sbtnCptTypeClear = New DevExpress.XtraEditors.SimpleButton()
        Me.sbtnCptTypeSelectAll = New DevExpress.XtraEditors.SimpleButton()
        Me.sbtnLevelClear = New DevExpress.XtraEditors.SimpleButton()
        Me.sbtnLevelSelectAll = New DevExpress.XtraEditors.SimpleButton()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.sbtnSearch = New DevExpress.XtraEditors.SimpleButton()
        Me.txtSearch = New DevExpress.XtraEditors.TextEdit()
        Me.treeCptName = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn4 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.treeCptType = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn3 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.treeLevel = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn2 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.treeSpeciality = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.sbtnSpecialityClear = New DevExpress.XtraEditors.SimpleButton()
        Me.sbtnSpecialitySelectAll = New DevExpress.XtraEditors.SimpleButton()
        Me.sbtnCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.sbtnOk = New DevExpress.XtraEditors.SimpleButton()
        Me.TextEdit1 = New DevExpress.XtraEditors.TextEdit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.txtSearch.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.treeCptName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        CType(Me.treeCptType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        CType(Me.treeLevel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.treeSpeciality, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(858, 453)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "筛选数据"
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.sbtnCptNameClear)
        Me.GroupBox3.Controls.Add(Me.sbtnCptNameSelectAll)
        Me.GroupBox3.Controls.Add(Me.sbtnCptTypeClear)
        Me.GroupBox3.Controls.Add(Me.sbtnCptTypeSelectAll)
        Me.GroupBox3.Controls.Add(Me.sbtnLevelClear)
        Me.GroupBox3.Controls.Add(Me.sbtnLevelSelectAll)
        Me.GroupBox3.Controls.Add(Me.GroupBox6)
        Me.GroupBox3.Controls.Add(Me.GroupBox5)
        Me.GroupBox3.Controls.Add(Me.GroupBox4)
        Me.GroupBox3.Location = New System.Drawing.Point(209, 20)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(643, 427)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "构件"
        '
        'sbtnCptNameClear
        '
        Me.sbtnCptNameClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.sbtnCptNameClear.Location = New System.Drawing.Point(538, 393)
        Me.sbtnCptNameClear.Name = "sbtnCptNameClear"
        Me.sbtnCptNameClear.Size = New System.Drawing.Size(75, 23)
        Me.sbtnCptNameClear.TabIndex = 8
        Me.sbtnCptNameClear.Text = "全部清除"
        '
        'sbtnCptNameSelectAll
        '
        Me.sbtnCptNameSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.sbtnCptNameSelectAll.Location = New System.Drawing.Point(441, 393)
        Me.sbtnCptNameSelectAll.Name = "sbtnCptNameSelectAll"
        Me.sbtnCptNameSelectAll.Size = New System.Drawing.Size(75, 23)
        Me.sbtnCptNameSelectAll.TabIndex = 7
        Me.sbtnCptNameSelectAll.Text = "全部选中"
        '
        'sbtnCptTypeClear
        '
        Me.sbtnCptTypeClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.sbtnCptTypeClear.Location = New System.Drawing.Point(324, 393)
        Me.sbtnCptTypeClear.Name = "sbtnCptTypeClear"
        Me.sbtnCptTypeClear.Size = New System.Drawing.Size(75, 23)
        Me.sbtnCptTypeClear.TabIndex = 6
        Me.sbtnCptTypeClear.Text = "全部清除"
        '
        'sbtnCptTypeSelectAll
        '
        Me.sbtnCptTypeSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.sbtnCptTypeSelectAll.Location = New System.Drawing.Point(230, 393)
        Me.sbtnCptTypeSelectAll.Name = "sbtnCptTypeSelectAll"
        Me.sbtnCptTypeSelectAll.Size = New System.Drawing.Size(75, 23)
        Me.sbtnCptTypeSelectAll.TabIndex = 5
        Me.sbtnCptTypeSelectAll.Text = "全部选中"
        '
        'sbtnLevelClear
        '
        Me.sbtnLevelClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.sbtnLevelClear.Location = New System.Drawing.Point(116, 393)
        Me.sbtnLevelClear.Name = "sbtnLevelClear"
        Me.sbtnLevelClear.Size = New System.Drawing.Size(75, 23)
        Me.sbtnLevelClear.TabIndex = 4
        Me.sbtnLevelClear.Text = "全部清除"
        '
        'sbtnLevelSelectAll
        '
        Me.sbtnLevelSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.sbtnLevelSelectAll.Location = New System.Drawing.Point(23, 393)
        Me.sbtnLevelSelectAll.Name = "sbtnLevelSelectAll"
        Me.sbtnLevelSelectAll.Size = New System.Drawing.Size(75, 23)
        Me.sbtnLevelSelectAll.TabIndex = 3
        Me.sbtnLevelSelectAll.Text = "全部选中"
        '
        'GroupBox6
        '
        Me.GroupBox6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox6.Controls.Add(Me.sbtnSearch)
        Me.GroupBox6.Controls.Add(Me.txtSearch)
        Me.GroupBox6.Controls.Add(Me.treeCptName)
        Me.GroupBox6.Location = New System.Drawing.Point(418, 20)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(219, 367)
        Me.GroupBox6.TabIndex = 2
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "构件名称　"
        '
        'sbtnSearch
        '
        Me.sbtnSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sbtnSearch.Location = New System.Drawing.Point(146, 337)
        Me.sbtnSearch.Name = "sbtnSearch"
        Me.sbtnSearch.Size = New System.Drawing.Size(60, 23)
        Me.sbtnSearch.TabIndex = 3
        Me.sbtnSearch.Text = "查询"
        '
        'txtSearch
        '
        Me.txtSearch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearch.Location = New System.Drawing.Point(8, 338)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(132, 20)
        Me.txtSearch.TabIndex = 2
        '
        'treeCptName
        '
        Me.treeCptName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.treeCptName.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn4})
        Me.treeCptName.Location = New System.Drawing.Point(3, 17)
        Me.treeCptName.LookAndFeel.UseDefaultLookAndFeel = False
        Me.treeCptName.LookAndFeel.UseWindowsXPTheme = True
        Me.treeCptName.Name = "treeCptName"
        Me.treeCptName.OptionsBehavior.AllowRecursiveNodeChecking = True
        Me.treeCptName.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.treeCptName.OptionsSelection.MultiSelect = True
        Me.treeCptName.OptionsSelection.UseIndicatorForSelection = True
        Me.treeCptName.OptionsView.AllowBandColumnsMultiRow = True
        Me.treeCptName.OptionsView.ShowCheckBoxes = True
        Me.treeCptName.OptionsView.ShowColumns = False
        Me.treeCptName.OptionsView.ShowHorzLines = False
        Me.treeCptName.OptionsView.ShowIndicator = False
        Me.treeCptName.Size = New System.Drawing.Size(213, 315)
        Me.treeCptName.TabIndex = 1
        '
        'TreeListColumn4
        '
        Me.TreeListColumn4.Caption = "TreeListColumn1"
        Me.TreeListColumn4.FieldName = "Name"
        Me.TreeListColumn4.Name = "TreeListColumn4"
        Me.TreeListColumn4.ShowUnboundExpressionMenu = True
        Me.TreeListColumn4.Visible = True
        Me.TreeListColumn4.VisibleIndex = 0
        '
        'GroupBox5
        '
        Me.GroupBox5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox5.Controls.Add(Me.treeCptType)
        Me.GroupBox5.Location = New System.Drawing.Point(212, 20)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(200, 367)
        Me.GroupBox5.TabIndex = 1
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "构件类型"
        '
        'treeCptType
        '
        Me.treeCptType.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn3})
        Me.treeCptType.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeCptType.Location = New System.Drawing.Point(3, 17)
        Me.treeCptType.LookAndFeel.UseDefaultLookAndFeel = False
        Me.treeCptType.LookAndFeel.UseWindowsXPTheme = True
        Me.treeCptType.Name = "treeCptType"
        Me.treeCptType.OptionsBehavior.AllowRecursiveNodeChecking = True
        Me.treeCptType.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.treeCptType.OptionsSelection.MultiSelect = True
        Me.treeCptType.OptionsSelection.UseIndicatorForSelection = True
        Me.treeCptType.OptionsView.AllowBandColumnsMultiRow = True
        Me.treeCptType.OptionsView.ShowCheckBoxes = True
        Me.treeCptType.OptionsView.ShowColumns = False
        Me.treeCptType.OptionsView.ShowHorzLines = False
        Me.treeCptType.OptionsView.ShowIndicator = False
        Me.treeCptType.Size = New System.Drawing.Size(194, 347)
        Me.treeCptType.TabIndex = 0
        '
        'TreeListColumn3
        '
        Me.TreeListColumn3.Caption = "TreeListColumn1"
        Me.TreeListColumn3.FieldName = "Name"
        Me.TreeListColumn3.Name = "TreeListColumn3"
        Me.TreeListColumn3.ShowUnboundExpressionMenu = True
        Me.TreeListColumn3.Visible = True
        Me.TreeListColumn3.VisibleIndex = 0
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.treeLevel)
        Me.GroupBox4.Location = New System.Drawing.Point(6, 20)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(200, 367)
        Me.GroupBox4.TabIndex = 0
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "楼层"
        '
        'treeLevel
        '
        Me.treeLevel.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn2})
        Me.treeLevel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeLevel.Location = New System.Drawing.Point(3, 17)
        Me.treeLevel.LookAndFeel.UseDefaultLookAndFeel = False
        Me.treeLevel.LookAndFeel.UseWindowsXPTheme = True
        Me.treeLevel.Name = "treeLevel"
        Me.treeLevel.OptionsBehavior.AllowRecursiveNodeChecking = True
        Me.treeLevel.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.treeLevel.OptionsSelection.MultiSelect = True
        Me.treeLevel.OptionsSelection.UseIndicatorForSelection = True
        Me.treeLevel.OptionsView.AllowBandColumnsMultiRow = True
        Me.treeLevel.OptionsView.ShowCheckBoxes = True
        Me.treeLevel.OptionsView.ShowColumns = False
        Me.treeLevel.OptionsView.ShowHorzLines = False
        Me.treeLevel.OptionsView.ShowIndicator = False
        Me.treeLevel.Size = New System.Drawing.Size(194, 347)
        Me.treeLevel.TabIndex = 0
        '
        'TreeListColumn2
        '
        Me.TreeListColumn2.Caption = "TreeListColumn2"
        Me.TreeListColumn2.FieldName = "Name"
        Me.TreeListColumn2.Name = "TreeListColumn2"
        Me.TreeListColumn2.Visible = True
        Me.TreeListColumn2.VisibleIndex = 0
        Me.TreeListColumn2.Width = 38
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.treeSpeciality)
        Me.GroupBox2.Controls.Add(Me.sbtnSpecialityClear)
        Me.GroupBox2.Controls.Add(Me.sbtnSpecialitySelectAll)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 20)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(197, 427)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "专业"
        '
        'treeSpeciality
        '
        Me.treeSpeciality.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.treeSpeciality.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1})
        Me.treeSpeciality.Location = New System.Drawing.Point(6, 14)
        Me.treeSpeciality.LookAndFeel.UseDefaultLookAndFeel = False
        Me.treeSpeciality.LookAndFeel.UseWindowsXPTheme = True
        Me.treeSpeciality.Name = "treeSpeciality"
        Me.treeSpeciality.OptionsBehavior.AllowRecursiveNodeChecking = True
        Me.treeSpeciality.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.treeSpeciality.OptionsSelection.MultiSelect = True
        Me.treeSpeciality.OptionsSelection.UseIndicatorForSelection = True
        Me.treeSpeciality.OptionsView.AllowBandColumnsMultiRow = True
        Me.treeSpeciality.OptionsView.ShowCheckBoxes = True
        Me.treeSpeciality.OptionsView.ShowColumns = False
        Me.treeSpeciality.OptionsView.ShowHorzLines = False
        Me.treeSpeciality.OptionsView.ShowIndicator = False
        Me.treeSpeciality.Size = New System.Drawing.Size(185, 373)
        Me.treeSpeciality.TabIndex = 0
        '
        'TreeListColumn1
        '
        Me.TreeListColumn1.Caption = "TreeListColumn1"
        Me.TreeListColumn1.FieldName = "Name"
        Me.TreeListColumn1.Name = "TreeListColumn1"
        Me.TreeListColumn1.ShowUnboundExpressionMenu = True
        Me.TreeListColumn1.Visible = True
        Me.TreeListColumn1.VisibleIndex = 0
        '
        'sbtnSpecialityClear
        '
        Me.sbtnSpecialityClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.sbtnSpecialityClear.Location = New System.Drawing.Point(107, 393)
        Me.sbtnSpecialityClear.Name = "sbtnSpecialityClear"
        Me.sbtnSpecialityClear.Size = New System.Drawing.Size(75, 23)
        Me.sbtnSpecialityClear.TabIndex = 2
        Me.sbtnSpecialityClear.Text = "全部清除"
        '
        'sbtnSpecialitySelectAll
        '
        Me.sbtnSpecialitySelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.sbtnSpecialitySelectAll.Location = New System.Drawing.Point(16, 393)
        Me.sbtnSpecialitySelectAll.Name = "sbtnSpecialitySelectAll"
        Me.sbtnSpecialitySelectAll.Size = New System.Drawing.Size(75, 23)
        Me.sbtnSpecialitySelectAll.TabIndex = 1
        Me.sbtnSpecialitySelectAll.Text = "全部选中"
        '
        'sbtnCancel
        '
        Me.sbtnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sbtnCancel.Location = New System.Drawing.Point(795, 484)
        Me.sbtnCancel.Name = "sbtnCancel"
        Me.sbtnCancel.Size = New System.Drawing.Size(75, 23)
        Me.sbtnCancel.TabIndex = 1
        Me.sbtnCancel.Text = "取消"
        '
        'sbtnOk
        '
        Me.sbtnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sbtnOk.Location = New System.Drawing.Point(702, 484)
        Me.sbtnOk.Name = "sbtnOk"
        Me.sbtnOk.Size = New System.Drawing.Size(75, 23)
        Me.sbtnOk.TabIndex = 2
        Me.sbtnOk.Text = "确定"
        '
        'TextEdit1
        '
        Me.TextEdit1.Location = New System.Drawing.Point(263, 484)
        Me.TextEdit1.Name = "TextEdit1"
        Me.TextEdit1.Size = New System.Drawing.Size(100, 20)
        Me.TextEdit1.TabIndex = 3
        Me.TextEdit1.Visible = False
        '
        'FiltrateDataFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(882, 519)
        Me.Controls.Add(Me.TextEdit1)
        Me.Controls.Add(Me.sbtnOk)
        Me.Controls.Add(Me.sbtnCancel)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "FiltrateDataFrm"
        Me.ShowIcon = False
        Me.Text = "筛选数据"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        CType(Me.txtSearch.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.treeCptName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        CType(Me.treeCptType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.treeLevel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.treeSpeciality, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents sbtnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbtnOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents treeSpeciality As DevExpress.XtraTreeList.TreeList
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents sbtnSpecialityClear As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbtnSpecialitySelectAll As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents TreeListColumn1 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents sbtnCptNameClear As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbtnCptNameSelectAll As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbtnCptTypeClear As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbtnCptTypeSelectAll As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbtnLevelClear As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbtnLevelSelectAll As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents treeCptName As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn4 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents treeCptType As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn3 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents treeLevel As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn2 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents sbtnSearch As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents txtSearch As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TextEdit1 As DevExpress.XtraEditors.TextEdit
End Class
