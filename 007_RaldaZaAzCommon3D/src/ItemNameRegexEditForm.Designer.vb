<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ItemNameRegexEditForm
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
        Me.components = New System.ComponentModel.Container()
        Me.gcRegexEditItem = New DevExpress.XtraGrid.GridControl()
        Me.gvwRegexEdit = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gdcRegexEditItemCode = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcRegexEditItemName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcRegexEditItemExpression = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.riCboRegexItem = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.gdcRegexEditItemAttribute = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.riCboReplaceAttribute = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.gdcRegexEditItemResult = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.lblRepositoryItemHypertext = New DevExpress.XtraEditors.Repository.RepositoryItemHypertextLabel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblSearch = New System.Windows.Forms.Label()
        Me.tvwRegexEditList = New RaldaZa.NetExtension.ControlEx.TreeViewEx()
        Me.panelMenu = New System.Windows.Forms.Panel()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barRegexEdit = New DevExpress.XtraBars.BarManager(Me.components)
        Me.barMenu = New DevExpress.XtraBars.Bar()
        Me.barCheckNotEmptyValue = New DevExpress.XtraBars.BarCheckItem()
        Me.barBtnQuicklyFill = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnSelectedFill = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnSearchReplace = New DevExpress.XtraBars.BarButtonItem()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.RepositoryItemComboBox1 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.RepositoryItemComboBox2 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.txtSearch = New DevExpress.XtraEditors.TextEdit()
        Me.Bar1 = New DevExpress.XtraBars.Bar()
        Me.pmCondition = New DevExpress.XtraBars.PopupMenu(Me.components)
        CType(Me.gcRegexEditItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvwRegexEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.riCboRegexItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.riCboReplaceAttribute, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblRepositoryItemHypertext, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.panelMenu.SuspendLayout()
        CType(Me.barRegexEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSearch.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pmCondition, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gcRegexEditItem
        '
        Me.gcRegexEditItem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcRegexEditItem.Location = New System.Drawing.Point(202, 31)
        Me.gcRegexEditItem.MainView = Me.gvwRegexEdit
        Me.gcRegexEditItem.Name = "gcRegexEditItem"
        Me.gcRegexEditItem.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.lblRepositoryItemHypertext, Me.riCboRegexItem, Me.riCboReplaceAttribute})
        Me.TableLayoutPanel1.SetRowSpan(Me.gcRegexEditItem, 2)
        Me.gcRegexEditItem.Size = New System.Drawing.Size(724, 411)
        Me.gcRegexEditItem.TabIndex = 0
        Me.gcRegexEditItem.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvwRegexEdit})
        '
        'gvwRegexEdit
        '
        Me.gvwRegexEdit.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gdcRegexEditItemCode, Me.gdcRegexEditItemName, Me.gdcRegexEditItemExpression, Me.gdcRegexEditItemAttribute, Me.gdcRegexEditItemResult})
        Me.gvwRegexEdit.GridControl = Me.gcRegexEditItem
        Me.gvwRegexEdit.IndicatorWidth = 30
        Me.gvwRegexEdit.Name = "gvwRegexEdit"
        Me.gvwRegexEdit.OptionsCustomization.AllowFilter = False
        Me.gvwRegexEdit.OptionsSelection.MultiSelect = True
        Me.gvwRegexEdit.OptionsView.ShowGroupPanel = False
        '
        'gdcRegexEditItemCode
        '
        Me.gdcRegexEditItemCode.Caption = "编号"
        Me.gdcRegexEditItemCode.FieldName = "ItemCode"
        Me.gdcRegexEditItemCode.Name = "gdcRegexEditItemCode"
        Me.gdcRegexEditItemCode.OptionsColumn.AllowEdit = False
        Me.gdcRegexEditItemCode.OptionsColumn.AllowFocus = False
        Me.gdcRegexEditItemCode.OptionsColumn.ReadOnly = True
        Me.gdcRegexEditItemCode.Visible = True
        Me.gdcRegexEditItemCode.VisibleIndex = 0
        '
        'gdcRegexEditItemName
        '
        Me.gdcRegexEditItemName.Caption = "名称"
        Me.gdcRegexEditItemName.FieldName = "ItemName"
        Me.gdcRegexEditItemName.Name = "gdcRegexEditItemName"
        Me.gdcRegexEditItemName.OptionsColumn.AllowEdit = False
        Me.gdcRegexEditItemName.OptionsColumn.AllowFocus = False
        Me.gdcRegexEditItemName.OptionsColumn.ReadOnly = True
        Me.gdcRegexEditItemName.Visible = True
        Me.gdcRegexEditItemName.VisibleIndex = 1
        '
        'gdcRegexEditItemExpression
        '
        Me.gdcRegexEditItemExpression.Caption = "正则表达式"
        Me.gdcRegexEditItemExpression.ColumnEdit = Me.riCboRegexItem
        Me.gdcRegexEditItemExpression.FieldName = "RegexItemName"
        Me.gdcRegexEditItemExpression.Name = "gdcRegexEditItemExpression"
        Me.gdcRegexEditItemExpression.Visible = True
        Me.gdcRegexEditItemExpression.VisibleIndex = 2
        '
        'riCboRegexItem
        '
        Me.riCboRegexItem.AutoComplete = False
        Me.riCboRegexItem.AutoHeight = False
        Me.riCboRegexItem.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.riCboRegexItem.Items.AddRange(New Object() {"\(\S+( \S+)*", "\(设备重量\d\.\dt以内\)", "\(公称直径≤\d+mm\)", "\(\S+桥架\s?宽\+高≤\d+mm\)", "\S+灯具安装\(\S+(\s+)?\S+(\s+)?\S+\)"})
        Me.riCboRegexItem.Name = "riCboRegexItem"
        '
        'gdcRegexEditItemAttribute
        '
        Me.gdcRegexEditItemAttribute.Caption = "替换格式"
        Me.gdcRegexEditItemAttribute.ColumnEdit = Me.riCboReplaceAttribute
        Me.gdcRegexEditItemAttribute.FieldName = "ReplaceFormat"
        Me.gdcRegexEditItemAttribute.Name = "gdcRegexEditItemAttribute"
        Me.gdcRegexEditItemAttribute.Visible = True
        Me.gdcRegexEditItemAttribute.VisibleIndex = 3
        '
        'riCboReplaceAttribute
        '
        Me.riCboReplaceAttribute.AutoComplete = False
        Me.riCboReplaceAttribute.AutoHeight = False
        Me.riCboReplaceAttribute.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.riCboReplaceAttribute.Items.AddRange(New Object() {"[构件名称]", "[公称直径(mm)]", "([构件名称])", "[构件名称] ([连接方式])", "[材质]([连接方式]) DN[公称直径(mm)]", "[材质]([连接方式]) De[公称外径(mm)]", "DN[公称直径(mm)]"})
        Me.riCboReplaceAttribute.Name = "riCboReplaceAttribute"
        '
        'gdcRegexEditItemResult
        '
        Me.gdcRegexEditItemResult.Caption = "验证结果"
        Me.gdcRegexEditItemResult.ColumnEdit = Me.lblRepositoryItemHypertext
        Me.gdcRegexEditItemResult.FieldName = "FormattedItemName"
        Me.gdcRegexEditItemResult.Name = "gdcRegexEditItemResult"
        Me.gdcRegexEditItemResult.Visible = True
        Me.gdcRegexEditItemResult.VisibleIndex = 4
        '
        'lblRepositoryItemHypertext
        '
        Me.lblRepositoryItemHypertext.Name = "lblRepositoryItemHypertext"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 42.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 157.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.lblSearch, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.gcRegexEditItem, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.tvwRegexEditList, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.panelMenu, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.txtSearch, 1, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(929, 445)
        Me.TableLayoutPanel1.TabIndex = 4
        '
        'lblSearch
        '
        Me.lblSearch.AutoSize = True
        Me.lblSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSearch.Location = New System.Drawing.Point(3, 417)
        Me.lblSearch.Name = "lblSearch"
        Me.lblSearch.Size = New System.Drawing.Size(36, 28)
        Me.lblSearch.TabIndex = 2
        Me.lblSearch.Text = "查找:"
        Me.lblSearch.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tvwRegexEditList
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.tvwRegexEditList, 2)
        Me.tvwRegexEditList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwRegexEditList.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawText
        Me.tvwRegexEditList.HideSelection = False
        Me.tvwRegexEditList.Location = New System.Drawing.Point(3, 3)
        Me.tvwRegexEditList.Name = "tvwRegexEditList"
        Me.TableLayoutPanel1.SetRowSpan(Me.tvwRegexEditList, 2)
        Me.tvwRegexEditList.Size = New System.Drawing.Size(193, 411)
        Me.tvwRegexEditList.TabIndex = 1
        '
        'panelMenu
        '
        Me.panelMenu.Controls.Add(Me.barDockControlLeft)
        Me.panelMenu.Controls.Add(Me.barDockControlRight)
        Me.panelMenu.Controls.Add(Me.barDockControlBottom)
        Me.panelMenu.Controls.Add(Me.barDockControlTop)
        Me.panelMenu.Location = New System.Drawing.Point(199, 0)
        Me.panelMenu.Margin = New System.Windows.Forms.Padding(0)
        Me.panelMenu.Name = "panelMenu"
        Me.panelMenu.Size = New System.Drawing.Size(730, 28)
        Me.panelMenu.TabIndex = 6
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 24)
        Me.barDockControlLeft.Manager = Me.barRegexEdit
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 4)
        '
        'barRegexEdit
        '
        Me.barRegexEdit.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.barMenu})
        Me.barRegexEdit.DockControls.Add(Me.barDockControlTop)
        Me.barRegexEdit.DockControls.Add(Me.barDockControlBottom)
        Me.barRegexEdit.DockControls.Add(Me.barDockControlLeft)
        Me.barRegexEdit.DockControls.Add(Me.barDockControlRight)
        Me.barRegexEdit.Form = Me.panelMenu
        Me.barRegexEdit.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.barCheckNotEmptyValue, Me.barBtnSearchReplace, Me.barBtnQuicklyFill, Me.barBtnSelectedFill})
        Me.barRegexEdit.MainMenu = Me.barMenu
        Me.barRegexEdit.MaxItemId = 16
        Me.barRegexEdit.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemComboBox1, Me.RepositoryItemComboBox2})
        '
        'barMenu
        '
        Me.barMenu.BarName = "Main menu"
        Me.barMenu.DockCol = 0
        Me.barMenu.DockRow = 0
        Me.barMenu.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.barMenu.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.barCheckNotEmptyValue), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnQuicklyFill), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnSelectedFill), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnSearchReplace)})
        Me.barMenu.OptionsBar.AllowQuickCustomization = False
        Me.barMenu.OptionsBar.DrawDragBorder = False
        Me.barMenu.OptionsBar.MultiLine = True
        Me.barMenu.OptionsBar.UseWholeRow = True
        Me.barMenu.Text = "Main menu"
        '
        'barCheckNotEmptyValue
        '
        Me.barCheckNotEmptyValue.Caption = "已填充值"
        Me.barCheckNotEmptyValue.CheckBoxVisibility = DevExpress.XtraBars.CheckBoxVisibility.BeforeText
        Me.barCheckNotEmptyValue.Id = 1
        Me.barCheckNotEmptyValue.Name = "barCheckNotEmptyValue"
        '
        'barBtnQuicklyFill
        '
        Me.barBtnQuicklyFill.Caption = "快速填充"
        Me.barBtnQuicklyFill.Id = 6
        Me.barBtnQuicklyFill.ItemShortcut = New DevExpress.XtraBars.BarShortcut((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D))
        Me.barBtnQuicklyFill.Name = "barBtnQuicklyFill"
        '
        'barBtnSelectedFill
        '
        Me.barBtnSelectedFill.Caption = "选中填充"
        Me.barBtnSelectedFill.Id = 8
        Me.barBtnSelectedFill.ItemShortcut = New DevExpress.XtraBars.BarShortcut((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R))
        Me.barBtnSelectedFill.Name = "barBtnSelectedFill"
        '
        'barBtnSearchReplace
        '
        Me.barBtnSearchReplace.Caption = "查找替换"
        Me.barBtnSearchReplace.Id = 4
        Me.barBtnSearchReplace.ItemShortcut = New DevExpress.XtraBars.BarShortcut((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E))
        Me.barBtnSearchReplace.Name = "barBtnSearchReplace"
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Manager = Me.barRegexEdit
        Me.barDockControlTop.Size = New System.Drawing.Size(730, 24)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 28)
        Me.barDockControlBottom.Manager = Me.barRegexEdit
        Me.barDockControlBottom.Size = New System.Drawing.Size(730, 0)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(730, 24)
        Me.barDockControlRight.Manager = Me.barRegexEdit
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 4)
        '
        'RepositoryItemComboBox1
        '
        Me.RepositoryItemComboBox1.AutoHeight = False
        Me.RepositoryItemComboBox1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox1.Name = "RepositoryItemComboBox1"
        '
        'RepositoryItemComboBox2
        '
        Me.RepositoryItemComboBox2.AutoHeight = False
        Me.RepositoryItemComboBox2.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox2.Name = "RepositoryItemComboBox2"
        '
        'txtSearch
        '
        Me.txtSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSearch.Location = New System.Drawing.Point(45, 420)
        Me.txtSearch.MenuManager = Me.barRegexEdit
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Properties.NullValuePrompt = "请输入要查找的关键字"
        Me.txtSearch.Properties.NullValuePromptShowForEmptyValue = True
        Me.txtSearch.Size = New System.Drawing.Size(151, 20)
        Me.txtSearch.TabIndex = 7
        '
        'Bar1
        '
        Me.Bar1.DockCol = 0
        '
        'pmCondition
        '
        Me.pmCondition.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnQuicklyFill), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnSelectedFill), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnSearchReplace, True)})
        Me.pmCondition.Manager = Me.barRegexEdit
        Me.pmCondition.Name = "pmCondition"
        '
        'ItemNameRegexEditForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(929, 445)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "ItemNameRegexEditForm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "项目名称正则编辑"
        CType(Me.gcRegexEditItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvwRegexEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.riCboRegexItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.riCboReplaceAttribute, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblRepositoryItemHypertext, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.panelMenu.ResumeLayout(False)
        Me.panelMenu.PerformLayout()
        CType(Me.barRegexEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSearch.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pmCondition, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents gcRegexEditItem As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvwRegexEdit As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gdcRegexEditItemCode As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcRegexEditItemName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcRegexEditItemAttribute As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcRegexEditItemExpression As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcRegexEditItemResult As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tvwRegexEditList As RaldaZa.NetExtension.ControlEx.TreeViewEx
    Friend WithEvents lblSearch As Label
    Friend WithEvents lblRepositoryItemHypertext As DevExpress.XtraEditors.Repository.RepositoryItemHypertextLabel
    Friend WithEvents panelMenu As Panel
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barRegexEdit As DevExpress.XtraBars.BarManager
    Friend WithEvents barMenu As DevExpress.XtraBars.Bar
    Friend WithEvents barCheckNotEmptyValue As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents riCboRegexItem As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents riCboReplaceAttribute As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents barBtnSearchReplace As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barBtnQuicklyFill As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Bar1 As DevExpress.XtraBars.Bar
    Friend WithEvents pmCondition As DevExpress.XtraBars.PopupMenu
    Friend WithEvents txtSearch As DevExpress.XtraEditors.TextEdit
    Friend WithEvents barBtnSelectedFill As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RepositoryItemComboBox1 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents RepositoryItemComboBox2 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
End Class
