<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CptPropertyVGrid
    Inherits DevExpress.XtraEditors.XtraUserControl

    'UserControl 重写 Dispose，以清理组件列表。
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
        Me.vGridControl1 = New DevExpress.XtraVerticalGrid.VGridControl()
        Me.RepositoryItemPopupContainerEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit()
        Me.riTreeList = New DevExpress.XtraEditors.Repository.RepositoryItemTreeListLookUpEdit()
        Me.RepositoryItemTreeListLookUpEdit1TreeList = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        CType(Me.vGridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemPopupContainerEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.riTreeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTreeListLookUpEdit1TreeList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'vGridControl1
        '
        Me.vGridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.vGridControl1.LayoutStyle = DevExpress.XtraVerticalGrid.LayoutViewStyle.SingleRecordView
        Me.vGridControl1.Location = New System.Drawing.Point(0, 0)
        Me.vGridControl1.Name = "vGridControl1"
        Me.vGridControl1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemPopupContainerEdit1, Me.riTreeList})
        Me.vGridControl1.Size = New System.Drawing.Size(211, 303)
        Me.vGridControl1.TabIndex = 6
        '
        'RepositoryItemPopupContainerEdit1
        '
        Me.RepositoryItemPopupContainerEdit1.AutoHeight = False
        Me.RepositoryItemPopupContainerEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemPopupContainerEdit1.Name = "RepositoryItemPopupContainerEdit1"
        '
        'riTreeList
        '
        Me.riTreeList.AutoHeight = False
        Me.riTreeList.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.riTreeList.DisplayMember = "Name"
        Me.riTreeList.Name = "riTreeList"
        Me.riTreeList.TreeList = Me.RepositoryItemTreeListLookUpEdit1TreeList
        '
        'RepositoryItemTreeListLookUpEdit1TreeList
        '
        Me.RepositoryItemTreeListLookUpEdit1TreeList.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1})
        Me.RepositoryItemTreeListLookUpEdit1TreeList.Location = New System.Drawing.Point(0, 0)
        Me.RepositoryItemTreeListLookUpEdit1TreeList.LookAndFeel.UseDefaultLookAndFeel = False
        Me.RepositoryItemTreeListLookUpEdit1TreeList.LookAndFeel.UseWindowsXPTheme = True
        Me.RepositoryItemTreeListLookUpEdit1TreeList.Name = "RepositoryItemTreeListLookUpEdit1TreeList"
        Me.RepositoryItemTreeListLookUpEdit1TreeList.OptionsBehavior.Editable = False
        Me.RepositoryItemTreeListLookUpEdit1TreeList.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.RepositoryItemTreeListLookUpEdit1TreeList.OptionsView.ShowColumns = False
        Me.RepositoryItemTreeListLookUpEdit1TreeList.OptionsView.ShowHorzLines = False
        Me.RepositoryItemTreeListLookUpEdit1TreeList.OptionsView.ShowIndentAsRowStyle = True
        Me.RepositoryItemTreeListLookUpEdit1TreeList.OptionsView.ShowIndicator = False
        Me.RepositoryItemTreeListLookUpEdit1TreeList.OptionsView.ShowVertLines = False
        Me.RepositoryItemTreeListLookUpEdit1TreeList.Size = New System.Drawing.Size(200, 200)
        Me.RepositoryItemTreeListLookUpEdit1TreeList.TabIndex = 0
        '
        'TreeListColumn1
        '
        Me.TreeListColumn1.FieldName = "Name"
        Me.TreeListColumn1.Name = "TreeListColumn1"
        Me.TreeListColumn1.Visible = True
        Me.TreeListColumn1.VisibleIndex = 0
        '
        'CptPropertyVGrid
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.vGridControl1)
        Me.Name = "CptPropertyVGrid"
        Me.Size = New System.Drawing.Size(211, 303)
        CType(Me.vGridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemPopupContainerEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.riTreeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTreeListLookUpEdit1TreeList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents vGridControl1 As DevExpress.XtraVerticalGrid.VGridControl
    Friend WithEvents RepositoryItemPopupContainerEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit
    Friend WithEvents riTreeList As DevExpress.XtraEditors.Repository.RepositoryItemTreeListLookUpEdit
    Friend WithEvents RepositoryItemTreeListLookUpEdit1TreeList As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn1 As DevExpress.XtraTreeList.Columns.TreeListColumn

End Class
