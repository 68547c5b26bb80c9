<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class LayoutCheckReportForm
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.treeLayoutInfo = New DevExpress.XtraTreeList.TreeList()
        Me.tlcText = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.MenuRightClick = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.清空配线ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.gdcLayoutInfo = New DevExpress.XtraGrid.GridControl()
        Me.gvLayoutInfo = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gcName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gcLineCount = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.cbxLineCount = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.gcLinesLength = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.btnLinesLength = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
        Me.gcScale = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.cbxScale = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.gcWeakStrongElec = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.cbxWeakStrongElec = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.gcClassType = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.cbxClassType = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.gcSectionArea = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemCheckedComboBoxEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckedComboBoxEdit()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.btnMultiEdit = New System.Windows.Forms.Button()
        Me.btnDeleteLayout = New System.Windows.Forms.Button()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.txtSearchKey = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnResetSearch = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.treeLayoutInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuRightClick.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.gdcLayoutInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvLayoutInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbxLineCount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnLinesLength, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbxScale, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbxWeakStrongElec, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbxClassType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckedComboBoxEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.treeLayoutInfo)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(209, 431)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "构件列表"
        '
        'treeLayoutInfo
        '
        Me.treeLayoutInfo.Appearance.FocusedCell.BackColor = System.Drawing.Color.DodgerBlue
        Me.treeLayoutInfo.Appearance.FocusedCell.Options.UseBackColor = True
        Me.treeLayoutInfo.Appearance.HideSelectionRow.BackColor = System.Drawing.Color.DodgerBlue
        Me.treeLayoutInfo.Appearance.HideSelectionRow.Options.UseBackColor = True
        Me.treeLayoutInfo.Appearance.SelectedRow.BackColor = System.Drawing.Color.DodgerBlue
        Me.treeLayoutInfo.Appearance.SelectedRow.Options.UseBackColor = True
        Me.treeLayoutInfo.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.tlcText})
        Me.treeLayoutInfo.ContextMenuStrip = Me.MenuRightClick
        Me.treeLayoutInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeLayoutInfo.Location = New System.Drawing.Point(3, 17)
        Me.treeLayoutInfo.Name = "treeLayoutInfo"
        Me.treeLayoutInfo.OptionsSelection.MultiSelect = True
        Me.treeLayoutInfo.OptionsView.ShowColumns = False
        Me.treeLayoutInfo.OptionsView.ShowHorzLines = False
        Me.treeLayoutInfo.OptionsView.ShowIndicator = False
        Me.treeLayoutInfo.OptionsView.ShowTreeLines = DevExpress.Utils.DefaultBoolean.[True]
        Me.treeLayoutInfo.OptionsView.ShowVertLines = False
        Me.treeLayoutInfo.Size = New System.Drawing.Size(203, 411)
        Me.treeLayoutInfo.TabIndex = 0
        '
        'tlcText
        '
        Me.tlcText.Caption = "名称"
        Me.tlcText.FieldName = "Text"
        Me.tlcText.MinWidth = 75
        Me.tlcText.Name = "tlcText"
        Me.tlcText.OptionsColumn.AllowEdit = False
        Me.tlcText.OptionsColumn.ReadOnly = True
        Me.tlcText.Visible = True
        Me.tlcText.VisibleIndex = 0
        '
        'MenuRightClick
        '
        Me.MenuRightClick.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.清空配线ToolStripMenuItem})
        Me.MenuRightClick.Name = "MenuRightClick"
        Me.MenuRightClick.Size = New System.Drawing.Size(125, 26)
        '
        '清空配线ToolStripMenuItem
        '
        Me.清空配线ToolStripMenuItem.Name = "清空配线ToolStripMenuItem"
        Me.清空配线ToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.清空配线ToolStripMenuItem.Text = "清空配线"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.gdcLayoutInfo)
        Me.GroupBox2.Location = New System.Drawing.Point(224, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(677, 431)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "配线信息"
        '
        'gdcLayoutInfo
        '
        Me.gdcLayoutInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gdcLayoutInfo.Location = New System.Drawing.Point(3, 17)
        Me.gdcLayoutInfo.MainView = Me.gvLayoutInfo
        Me.gdcLayoutInfo.Name = "gdcLayoutInfo"
        Me.gdcLayoutInfo.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.cbxLineCount, Me.cbxScale, Me.RepositoryItemCheckedComboBoxEdit1, Me.cbxWeakStrongElec, Me.btnLinesLength, Me.cbxClassType})
        Me.gdcLayoutInfo.Size = New System.Drawing.Size(671, 411)
        Me.gdcLayoutInfo.TabIndex = 0
        Me.gdcLayoutInfo.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvLayoutInfo})
        '
        'gvLayoutInfo
        '
        Me.gvLayoutInfo.Appearance.FocusedRow.BackColor = System.Drawing.Color.DodgerBlue
        Me.gvLayoutInfo.Appearance.FocusedRow.Options.UseBackColor = True
        Me.gvLayoutInfo.Appearance.SelectedRow.BackColor = System.Drawing.Color.DodgerBlue
        Me.gvLayoutInfo.Appearance.SelectedRow.Options.UseBackColor = True
        Me.gvLayoutInfo.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gcName, Me.gcLineCount, Me.gcLinesLength, Me.gcScale, Me.gcWeakStrongElec, Me.gcClassType, Me.gcSectionArea})
        Me.gvLayoutInfo.GridControl = Me.gdcLayoutInfo
        Me.gvLayoutInfo.Name = "gvLayoutInfo"
        Me.gvLayoutInfo.OptionsSelection.MultiSelect = True
        Me.gvLayoutInfo.OptionsView.ShowGroupPanel = False
        Me.gvLayoutInfo.OptionsView.ShowIndicator = False
        '
        'gcName
        '
        Me.gcName.Caption = "配线规格"
        Me.gcName.FieldName = "Name"
        Me.gcName.Name = "gcName"
        Me.gcName.OptionsColumn.AllowEdit = False
        Me.gcName.OptionsColumn.ReadOnly = True
        Me.gcName.Visible = True
        Me.gcName.VisibleIndex = 0
        Me.gcName.Width = 167
        '
        'gcLineCount
        '
        Me.gcLineCount.Caption = "根数"
        Me.gcLineCount.ColumnEdit = Me.cbxLineCount
        Me.gcLineCount.FieldName = "LineCount"
        Me.gcLineCount.Name = "gcLineCount"
        Me.gcLineCount.Visible = True
        Me.gcLineCount.VisibleIndex = 1
        Me.gcLineCount.Width = 70
        '
        'cbxLineCount
        '
        Me.cbxLineCount.AutoHeight = False
        Me.cbxLineCount.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbxLineCount.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10"})
        Me.cbxLineCount.Name = "cbxLineCount"
        '
        'gcLinesLength
        '
        Me.gcLinesLength.Caption = "长度"
        Me.gcLinesLength.ColumnEdit = Me.btnLinesLength
        Me.gcLinesLength.FieldName = "LinesLength"
        Me.gcLinesLength.Name = "gcLinesLength"
        Me.gcLinesLength.Visible = True
        Me.gcLinesLength.VisibleIndex = 2
        Me.gcLinesLength.Width = 106
        '
        'btnLinesLength
        '
        Me.btnLinesLength.AutoHeight = False
        Me.btnLinesLength.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.btnLinesLength.Name = "btnLinesLength"
        Me.btnLinesLength.ReadOnly = True
        Me.btnLinesLength.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        '
        'gcScale
        '
        Me.gcScale.Caption = "松弛系数"
        Me.gcScale.ColumnEdit = Me.cbxScale
        Me.gcScale.FieldName = "Scale"
        Me.gcScale.Name = "gcScale"
        Me.gcScale.Visible = True
        Me.gcScale.VisibleIndex = 3
        Me.gcScale.Width = 67
        '
        'cbxScale
        '
        Me.cbxScale.AutoHeight = False
        Me.cbxScale.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbxScale.Items.AddRange(New Object() {"1.025"})
        Me.cbxScale.Name = "cbxScale"
        '
        'gcWeakStrongElec
        '
        Me.gcWeakStrongElec.Caption = "专业"
        Me.gcWeakStrongElec.ColumnEdit = Me.cbxWeakStrongElec
        Me.gcWeakStrongElec.FieldName = "WeakStrongElec"
        Me.gcWeakStrongElec.Name = "gcWeakStrongElec"
        Me.gcWeakStrongElec.Visible = True
        Me.gcWeakStrongElec.VisibleIndex = 4
        Me.gcWeakStrongElec.Width = 86
        '
        'cbxWeakStrongElec
        '
        Me.cbxWeakStrongElec.AutoHeight = False
        Me.cbxWeakStrongElec.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbxWeakStrongElec.Items.AddRange(New Object() {"自动匹配", "强电", "弱电"})
        Me.cbxWeakStrongElec.Name = "cbxWeakStrongElec"
        Me.cbxWeakStrongElec.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        '
        'gcClassType
        '
        Me.gcClassType.Caption = "类别"
        Me.gcClassType.ColumnEdit = Me.cbxClassType
        Me.gcClassType.FieldName = "ClassType"
        Me.gcClassType.Name = "gcClassType"
        Me.gcClassType.Visible = True
        Me.gcClassType.VisibleIndex = 5
        Me.gcClassType.Width = 88
        '
        'cbxClassType
        '
        Me.cbxClassType.AutoHeight = False
        Me.cbxClassType.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbxClassType.Items.AddRange(New Object() {"电力电缆", "控制电缆", "配线", "光缆", "双绞线缆"})
        Me.cbxClassType.Name = "cbxClassType"
        '
        'gcSectionArea
        '
        Me.gcSectionArea.Caption = "电缆截面"
        Me.gcSectionArea.FieldName = "SectionArea"
        Me.gcSectionArea.Name = "gcSectionArea"
        Me.gcSectionArea.Visible = True
        Me.gcSectionArea.VisibleIndex = 6
        Me.gcSectionArea.Width = 85
        '
        'RepositoryItemCheckedComboBoxEdit1
        '
        Me.RepositoryItemCheckedComboBoxEdit1.AutoHeight = False
        Me.RepositoryItemCheckedComboBoxEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemCheckedComboBoxEdit1.Name = "RepositoryItemCheckedComboBoxEdit1"
        '
        'btnSearch
        '
        Me.btnSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSearch.Location = New System.Drawing.Point(121, 451)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(45, 23)
        Me.btnSearch.TabIndex = 3
        Me.btnSearch.Text = "搜索"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'btnMultiEdit
        '
        Me.btnMultiEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMultiEdit.Location = New System.Drawing.Point(664, 451)
        Me.btnMultiEdit.Name = "btnMultiEdit"
        Me.btnMultiEdit.Size = New System.Drawing.Size(75, 23)
        Me.btnMultiEdit.TabIndex = 4
        Me.btnMultiEdit.Text = "批量修改"
        Me.btnMultiEdit.UseVisualStyleBackColor = True
        '
        'btnDeleteLayout
        '
        Me.btnDeleteLayout.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDeleteLayout.Location = New System.Drawing.Point(745, 451)
        Me.btnDeleteLayout.Name = "btnDeleteLayout"
        Me.btnDeleteLayout.Size = New System.Drawing.Size(75, 23)
        Me.btnDeleteLayout.TabIndex = 5
        Me.btnDeleteLayout.Text = "删除配线"
        Me.btnDeleteLayout.UseVisualStyleBackColor = True
        '
        'btnUpdate
        '
        Me.btnUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUpdate.Location = New System.Drawing.Point(826, 451)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(75, 23)
        Me.btnUpdate.TabIndex = 6
        Me.btnUpdate.Text = "刷新"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'txtSearchKey
        '
        Me.txtSearchKey.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtSearchKey.Location = New System.Drawing.Point(15, 451)
        Me.txtSearchKey.Name = "txtSearchKey"
        Me.txtSearchKey.Size = New System.Drawing.Size(100, 21)
        Me.txtSearchKey.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(227, 456)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(353, 12)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "(修改根数、松弛系数，删除配线或点击刷新会自动退出框选命令)"
        '
        'btnResetSearch
        '
        Me.btnResetSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnResetSearch.Location = New System.Drawing.Point(176, 451)
        Me.btnResetSearch.Name = "btnResetSearch"
        Me.btnResetSearch.Size = New System.Drawing.Size(45, 23)
        Me.btnResetSearch.TabIndex = 9
        Me.btnResetSearch.Text = "还原"
        Me.btnResetSearch.UseVisualStyleBackColor = True
        '
        'LayoutCheckReportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(913, 486)
        Me.Controls.Add(Me.btnResetSearch)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtSearchKey)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.btnDeleteLayout)
        Me.Controls.Add(Me.btnMultiEdit)
        Me.Controls.Add(Me.btnSearch)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(855, 500)
        Me.Name = "LayoutCheckReportForm"
        Me.ShowIcon = False
        Me.Text = "核查列表"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.treeLayoutInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuRightClick.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.gdcLayoutInfo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvLayoutInfo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbxLineCount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnLinesLength, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbxScale, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbxWeakStrongElec, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbxClassType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckedComboBoxEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents btnSearch As Button
    Friend WithEvents btnMultiEdit As Button
    Friend WithEvents btnDeleteLayout As Button
    Friend WithEvents btnUpdate As Button
    Friend WithEvents treeLayoutInfo As DevExpress.XtraTreeList.TreeList
    Friend WithEvents gdcLayoutInfo As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvLayoutInfo As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents tlcText As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents gcName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gcLineCount As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gcScale As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents txtSearchKey As TextBox
    Friend WithEvents cbxLineCount As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents cbxScale As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents btnResetSearch As Button
    Friend WithEvents gcWeakStrongElec As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents cbxWeakStrongElec As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents RepositoryItemCheckedComboBoxEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemCheckedComboBoxEdit
    Friend WithEvents gcLinesLength As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents btnLinesLength As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
    Friend WithEvents MenuRightClick As ContextMenuStrip
    Friend WithEvents 清空配线ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents gcClassType As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gcSectionArea As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents cbxClassType As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
End Class
