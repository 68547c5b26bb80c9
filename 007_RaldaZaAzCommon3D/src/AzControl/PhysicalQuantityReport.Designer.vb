Namespace AzControl
Partial Class PhysicalQuantityReport
    Inherits System.Windows.Forms.UserControl

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem2 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem3 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem4 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip4 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipItem4 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem5 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem5 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip5 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipItem5 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem6 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem6 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip6 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipItem6 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem7 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip7 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem8 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip8 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem9 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip9 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem10 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip10 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem11 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip11 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipItem7 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem8 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem12 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip12 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipItem8 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem9 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem13 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip13 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipItem9 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem10 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem14 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip14 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem15 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem10 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim tnFilter As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("报表反查(双击核查数据)")
        Dim tnUserDefineData As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("用户自定义数据")
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PhysicalQuantityReport))
        Me.StandaloneBarDockControl1 = New DevExpress.XtraBars.StandaloneBarDockControl()
        Me.bmPhysical = New DevExpress.XtraBars.BarManager(Me.components)
        Me.Bar1 = New DevExpress.XtraBars.Bar()
        Me.barBtnInsert = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnDelete = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnPaste = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnMultipleFill = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnReserveFill = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnFactorFill = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnCalcFill = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnExpandChild = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnCollapseChild = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnExpandAll = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnCollapseAll = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnSumSelected = New DevExpress.XtraBars.BarButtonItem()
        Me.barTxtQuantitySearch = New DevExpress.XtraBars.BarEditItem()
        Me.riTxtQuantitySearchInput = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.barBtnSearchNext = New DevExpress.XtraBars.BarButtonItem()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.barBtnCopy = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnClearSelected = New DevExpress.XtraBars.BarButtonItem()
        Me.btsRecursiveSelect = New DevExpress.XtraBars.BarToggleSwitchItem()
        Me.barBtnLocateSelectedGraphic = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnInsertCableHeader = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnInsertTerminal = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnInsertWiringPipe = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnInsertGeneralWiring = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnInsertGeneralPipe = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnInsertAirDuct = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnInsertAirPipe = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnPasteTo = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnInsertPipeValve = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnInsertAirValve = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnInsertVentilationFan = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnInsertAirVent = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnPasteOtherProjectData = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnPasteOtherProjectDataTo = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnCut = New DevExpress.XtraBars.BarButtonItem()
        Me.tlPhysicalQuantity = New DevExpress.XtraTreeList.TreeList()
        Me.tlcComponentName = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.riTxtComponentName = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.tlcWiringModel = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.riTxtWiringModel = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.tlcComputeItemName = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tlcRtfFormula = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.riRtxFormula = New DevExpress.XtraEditors.Repository.RepositoryItemRichTextEdit()
        Me.cmsFormulaEdit = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsrMnuFormulaUndo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsrMnuCopyFormula = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsrMnuFormulaCut = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsrMnuPasteFormula = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsrMnuFormulaSelectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.tlcFormula = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tlcSubtotal = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tlcMultiple = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.riTxtMultiple = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.tlcTotal = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tlcReserveGraphic = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tlcReserveUser = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.riTxtWiringReserve = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.tlcFactor = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.ricboFactor = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.tlcWiringQuantity = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tlcUnit = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tlcRemark = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.prgComponent = New DevExpress.XtraVerticalGrid.PropertyGridControl()
        Me.tvwCheckList = New RaldaZa.NetExtension.ControlEx.TreeViewEx()
        Me.tlReportList = New DevExpress.XtraTreeList.TreeList()
        Me.tlcReportListName = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tsrReportCptList = New System.Windows.Forms.ToolStrip()
        Me.tsrBtnLoadCptListBySystem = New System.Windows.Forms.ToolStripButton()
        Me.tsrBtnLoadCptListByName = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.lblCptListSearch = New System.Windows.Forms.ToolStripLabel()
        Me.tsrTxtReportCptListSearch = New System.Windows.Forms.ToolStripTextBox()
        Me.tsrBtnSearchNextNode = New System.Windows.Forms.ToolStripButton()
        Me.gdcPropertyName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcPropertyValue = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.rteMultiple = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.pmPhysical = New DevExpress.XtraBars.PopupMenu(Me.components)
        Me.pnlLeft = New System.Windows.Forms.Panel()
        Me.sptCheckList = New RaldaZa.NetExtension.ControlEx.SplitterEx()
        Me.sptProperty = New RaldaZa.NetExtension.ControlEx.SplitterEx()
        Me.SplitterEx1 = New RaldaZa.NetExtension.ControlEx.SplitterEx()
        Me.tlcWiringCount = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        CType(Me.bmPhysical, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.riTxtQuantitySearchInput, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tlPhysicalQuantity, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.riTxtComponentName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.riTxtWiringModel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.riRtxFormula, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsFormulaEdit.SuspendLayout()
        CType(Me.riTxtMultiple, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.riTxtWiringReserve, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ricboFactor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.prgComponent, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tlReportList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tsrReportCptList.SuspendLayout()
        CType(Me.rteMultiple, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pmPhysical, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLeft.SuspendLayout()
        Me.SuspendLayout()
        '
        'StandaloneBarDockControl1
        '
        Me.StandaloneBarDockControl1.AutoSize = True
        Me.StandaloneBarDockControl1.CausesValidation = False
        Me.StandaloneBarDockControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.StandaloneBarDockControl1.Location = New System.Drawing.Point(241, 0)
        Me.StandaloneBarDockControl1.Manager = Me.bmPhysical
        Me.StandaloneBarDockControl1.Margin = New System.Windows.Forms.Padding(2)
        Me.StandaloneBarDockControl1.Name = "StandaloneBarDockControl1"
        Me.StandaloneBarDockControl1.Size = New System.Drawing.Size(1054, 31)
        Me.StandaloneBarDockControl1.Text = "StandaloneBarDockControl1"
        '
        'bmPhysical
        '
        Me.bmPhysical.AllowQuickCustomization = False
        Me.bmPhysical.AllowShowToolbarsPopup = False
        Me.bmPhysical.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.Bar1})
        Me.bmPhysical.DockControls.Add(Me.barDockControlTop)
        Me.bmPhysical.DockControls.Add(Me.barDockControlBottom)
        Me.bmPhysical.DockControls.Add(Me.barDockControlLeft)
        Me.bmPhysical.DockControls.Add(Me.barDockControlRight)
        Me.bmPhysical.DockControls.Add(Me.StandaloneBarDockControl1)
        Me.bmPhysical.Form = Me
        Me.bmPhysical.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.barBtnInsert, Me.barBtnDelete, Me.barBtnCopy, Me.barBtnPaste, Me.barBtnMultipleFill, Me.barBtnReserveFill, Me.barBtnFactorFill, Me.barBtnExpandChild, Me.barBtnCollapseChild, Me.barBtnExpandAll, Me.barBtnCollapseAll, Me.barBtnSumSelected, Me.barTxtQuantitySearch, Me.barBtnSearchNext, Me.barBtnClearSelected, Me.btsRecursiveSelect, Me.barBtnLocateSelectedGraphic, Me.barBtnInsertCableHeader, Me.barBtnInsertTerminal, Me.barBtnInsertWiringPipe, Me.barBtnInsertGeneralWiring, Me.barBtnInsertGeneralPipe, Me.barBtnInsertAirDuct, Me.barBtnInsertAirPipe, Me.barBtnPasteTo, Me.barBtnInsertPipeValve, Me.barBtnInsertAirValve, Me.barBtnInsertVentilationFan, Me.barBtnInsertAirVent, Me.barBtnPasteOtherProjectData, Me.barBtnPasteOtherProjectDataTo, Me.barBtnCalcFill, Me.barBtnCut})
        Me.bmPhysical.MaxItemId = 51
        Me.bmPhysical.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.riTxtQuantitySearchInput})
        '
        'Bar1
        '
        Me.Bar1.BarName = "Custom 2"
        Me.Bar1.DockCol = 0
        Me.Bar1.DockRow = 0
        Me.Bar1.DockStyle = DevExpress.XtraBars.BarDockStyle.Standalone
        Me.Bar1.FloatLocation = New System.Drawing.Point(328, 200)
        Me.Bar1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.None, False, Me.barBtnInsert, False), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.None, False, Me.barBtnDelete, False), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.None, False, Me.barBtnPaste, False), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.None, False, Me.barBtnMultipleFill, True), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.None, False, Me.barBtnReserveFill, False), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.None, False, Me.barBtnFactorFill, False), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.None, False, Me.barBtnCalcFill, False), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnExpandChild, True), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnCollapseChild), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnExpandAll), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnCollapseAll), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.None, False, Me.barBtnSumSelected, True), New DevExpress.XtraBars.LinkPersistInfo(Me.barTxtQuantitySearch, True), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnSearchNext)})
        Me.Bar1.OptionsBar.AllowQuickCustomization = False
        Me.Bar1.OptionsBar.DrawDragBorder = False
        Me.Bar1.OptionsBar.MultiLine = True
        Me.Bar1.OptionsBar.UseWholeRow = True
        Me.Bar1.StandaloneBarDockControl = Me.StandaloneBarDockControl1
        Me.Bar1.Text = "Custom 2"
        '
        'barBtnInsert
        '
        Me.barBtnInsert.Caption = "插入"
        Me.barBtnInsert.Id = 0
        Me.barBtnInsert.Name = "barBtnInsert"
        Me.barBtnInsert.ShortcutKeyDisplayString = "Ctrl+I"
        SuperToolTip1.AllowHtmlText = DevExpress.Utils.DefaultBoolean.[True]
        ToolTipItem1.Text = "在当前位置插入新的自定义" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "实物量报表数据行。(Ctrl+I)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        ToolTipTitleItem2.Text = "<href=f3f30d27_e1c61131_0.html>说明</href>"
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.barBtnInsert.SuperTip = SuperToolTip1
        '
        'barBtnDelete
        '
        Me.barBtnDelete.Caption = "删除"
        Me.barBtnDelete.Id = 1
        Me.barBtnDelete.Name = "barBtnDelete"
        Me.barBtnDelete.ShortcutKeyDisplayString = "Delete"
        SuperToolTip2.AllowHtmlText = DevExpress.Utils.DefaultBoolean.[True]
        ToolTipItem2.Text = "删除选中的实物量报表数据行。(Delete)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        ToolTipTitleItem3.Text = "<href=f3f30d27_e1c61131_0.html>说明</href>"
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        Me.barBtnDelete.SuperTip = SuperToolTip2
        '
        'barBtnPaste
        '
        Me.barBtnPaste.Caption = "粘贴"
        Me.barBtnPaste.Id = 3
        Me.barBtnPaste.Name = "barBtnPaste"
        Me.barBtnPaste.ShortcutKeyDisplayString = "Ctrl+V"
        SuperToolTip3.AllowHtmlText = DevExpress.Utils.DefaultBoolean.[True]
        ToolTipItem3.Text = "粘贴已复制的实物量报表数据行" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "到当前位置。(Ctrl+V)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        ToolTipTitleItem4.Text = "<href=f4040d28_e48111a3_0.html>说明</href>"
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip3.Items.Add(ToolTipTitleItem4)
        Me.barBtnPaste.SuperTip = SuperToolTip3
        '
        'barBtnMultipleFill
        '
        Me.barBtnMultipleFill.Caption = "套数填充"
        Me.barBtnMultipleFill.Id = 4
        Me.barBtnMultipleFill.Name = "barBtnMultipleFill"
        SuperToolTip4.AllowHtmlText = DevExpress.Utils.DefaultBoolean.[True]
        ToolTipItem4.Text = "对选中的实物量报表数据行" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "进行套数填充。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        ToolTipTitleItem5.Text = "<href=f4150d29_e823119f_0.html>说明</href>"
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip4.Items.Add(ToolTipTitleItem5)
        Me.barBtnMultipleFill.SuperTip = SuperToolTip4
        '
        'barBtnReserveFill
        '
        Me.barBtnReserveFill.Caption = "预留填充"
        Me.barBtnReserveFill.Id = 5
        Me.barBtnReserveFill.Name = "barBtnReserveFill"
        SuperToolTip5.AllowHtmlText = DevExpress.Utils.DefaultBoolean.[True]
        ToolTipItem5.Text = "对选中的实物量报表数据行" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "进行预留填充。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        ToolTipTitleItem6.Text = "<href=f4150d29_e823119f_0.html>说明</href>"
        SuperToolTip5.Items.Add(ToolTipItem5)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem6)
        SuperToolTip5.Items.Add(ToolTipTitleItem6)
        Me.barBtnReserveFill.SuperTip = SuperToolTip5
        '
        'barBtnFactorFill
        '
        Me.barBtnFactorFill.Caption = "系数填充"
        Me.barBtnFactorFill.Id = 6
        Me.barBtnFactorFill.Name = "barBtnFactorFill"
        SuperToolTip6.AllowHtmlText = DevExpress.Utils.DefaultBoolean.[True]
        ToolTipItem6.Text = "对选中的实物量报表数据行" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "进行系数填充。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        ToolTipTitleItem7.Text = "<href=f4150d29_e823119f_0.html>说明</href>"
        SuperToolTip6.Items.Add(ToolTipItem6)
        SuperToolTip6.Items.Add(ToolTipSeparatorItem7)
        SuperToolTip6.Items.Add(ToolTipTitleItem7)
        Me.barBtnFactorFill.SuperTip = SuperToolTip6
        '
        'barBtnCalcFill
        '
        Me.barBtnCalcFill.Caption = "计算式填充"
        Me.barBtnCalcFill.Id = 48
        Me.barBtnCalcFill.Name = "barBtnCalcFill"
        '
        'barBtnExpandChild
        '
        Me.barBtnExpandChild.Caption = "展开子级"
        Me.barBtnExpandChild.Id = 7
        Me.barBtnExpandChild.Name = "barBtnExpandChild"
        Me.barBtnExpandChild.ShortcutKeyDisplayString = "Alt+1"
        ToolTipTitleItem8.Text = "Alt+1"
        SuperToolTip7.Items.Add(ToolTipTitleItem8)
        Me.barBtnExpandChild.SuperTip = SuperToolTip7
        '
        'barBtnCollapseChild
        '
        Me.barBtnCollapseChild.Caption = "收缩子级"
        Me.barBtnCollapseChild.Id = 8
        Me.barBtnCollapseChild.Name = "barBtnCollapseChild"
        Me.barBtnCollapseChild.ShortcutKeyDisplayString = "Alt+2"
        ToolTipTitleItem9.Text = "Alt+2"
        SuperToolTip8.Items.Add(ToolTipTitleItem9)
        Me.barBtnCollapseChild.SuperTip = SuperToolTip8
        '
        'barBtnExpandAll
        '
        Me.barBtnExpandAll.Caption = "展开所有"
        Me.barBtnExpandAll.Id = 9
        Me.barBtnExpandAll.Name = "barBtnExpandAll"
        Me.barBtnExpandAll.ShortcutKeyDisplayString = "Alt+3"
        ToolTipTitleItem10.Text = "Alt+3"
        SuperToolTip9.Items.Add(ToolTipTitleItem10)
        Me.barBtnExpandAll.SuperTip = SuperToolTip9
        '
        'barBtnCollapseAll
        '
        Me.barBtnCollapseAll.Caption = "收缩所有"
        Me.barBtnCollapseAll.Id = 10
        Me.barBtnCollapseAll.Name = "barBtnCollapseAll"
        Me.barBtnCollapseAll.ShortcutKeyDisplayString = "Alt+4"
        ToolTipTitleItem11.Text = "Alt+4"
        SuperToolTip10.Items.Add(ToolTipTitleItem11)
        Me.barBtnCollapseAll.SuperTip = SuperToolTip10
        '
        'barBtnSumSelected
        '
        Me.barBtnSumSelected.Caption = "汇总选中"
        Me.barBtnSumSelected.Id = 11
        Me.barBtnSumSelected.Name = "barBtnSumSelected"
        Me.barBtnSumSelected.ShortcutKeyDisplayString = "F7"
        SuperToolTip11.AllowHtmlText = DevExpress.Utils.DefaultBoolean.[True]
        ToolTipItem7.Text = "汇总当前选中的实物量数据行" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "的工程量到汇总量报表。(F7)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        ToolTipTitleItem12.Text = "<href=page_4.html>说明</href>"
        SuperToolTip11.Items.Add(ToolTipItem7)
        SuperToolTip11.Items.Add(ToolTipSeparatorItem8)
        SuperToolTip11.Items.Add(ToolTipTitleItem12)
        Me.barBtnSumSelected.SuperTip = SuperToolTip11
        '
        'barTxtQuantitySearch
        '
        Me.barTxtQuantitySearch.Edit = Me.riTxtQuantitySearchInput
        Me.barTxtQuantitySearch.EditWidth = 85
        Me.barTxtQuantitySearch.Id = 28
        Me.barTxtQuantitySearch.Name = "barTxtQuantitySearch"
        '
        'riTxtQuantitySearchInput
        '
        Me.riTxtQuantitySearchInput.AutoHeight = False
        Me.riTxtQuantitySearchInput.Name = "riTxtQuantitySearchInput"
        '
        'barBtnSearchNext
        '
        Me.barBtnSearchNext.Caption = "查找下一个"
        Me.barBtnSearchNext.Id = 29
        Me.barBtnSearchNext.Name = "barBtnSearchNext"
        SuperToolTip12.AllowHtmlText = DevExpress.Utils.DefaultBoolean.[True]
        ToolTipItem8.Text = "根据关键字对实物量报表进行" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "查找并定位到匹配行。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        ToolTipTitleItem13.Text = "<href=f4260d2a_4096092c_0.html>说明</href>"
        SuperToolTip12.Items.Add(ToolTipItem8)
        SuperToolTip12.Items.Add(ToolTipSeparatorItem9)
        SuperToolTip12.Items.Add(ToolTipTitleItem13)
        Me.barBtnSearchNext.SuperTip = SuperToolTip12
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Manager = Me.bmPhysical
        Me.barDockControlTop.Margin = New System.Windows.Forms.Padding(2)
        Me.barDockControlTop.Size = New System.Drawing.Size(1295, 0)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 736)
        Me.barDockControlBottom.Manager = Me.bmPhysical
        Me.barDockControlBottom.Margin = New System.Windows.Forms.Padding(2)
        Me.barDockControlBottom.Size = New System.Drawing.Size(1295, 0)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlLeft.Manager = Me.bmPhysical
        Me.barDockControlLeft.Margin = New System.Windows.Forms.Padding(2)
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 736)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(1295, 0)
        Me.barDockControlRight.Manager = Me.bmPhysical
        Me.barDockControlRight.Margin = New System.Windows.Forms.Padding(2)
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 736)
        '
        'barBtnCopy
        '
        Me.barBtnCopy.Caption = "复制"
        Me.barBtnCopy.Id = 2
        Me.barBtnCopy.Name = "barBtnCopy"
        Me.barBtnCopy.ShortcutKeyDisplayString = "Ctrl+C"
        SuperToolTip13.AllowHtmlText = DevExpress.Utils.DefaultBoolean.[True]
        ToolTipItem9.Text = "复制选中的实物量报表数据行。(Ctrl+C)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        ToolTipTitleItem14.Text = "<href=f4040d28_e48111a3_0.html>说明</href>"
        SuperToolTip13.Items.Add(ToolTipItem9)
        SuperToolTip13.Items.Add(ToolTipSeparatorItem10)
        SuperToolTip13.Items.Add(ToolTipTitleItem14)
        Me.barBtnCopy.SuperTip = SuperToolTip13
        '
        'barBtnClearSelected
        '
        Me.barBtnClearSelected.Caption = "取消选择"
        Me.barBtnClearSelected.Id = 30
        Me.barBtnClearSelected.Name = "barBtnClearSelected"
        Me.barBtnClearSelected.ShortcutKeyDisplayString = "ESC"
        '
        'btsRecursiveSelect
        '
        Me.btsRecursiveSelect.Caption = "递归选择"
        Me.btsRecursiveSelect.Id = 32
        Me.btsRecursiveSelect.Name = "btsRecursiveSelect"
        ToolTipTitleItem15.Text = "递归选择"
        ToolTipItem10.LeftIndent = 6
        ToolTipItem10.Text = "设置是否将选中节点的子节点也设置为选中状态。"
        SuperToolTip14.Items.Add(ToolTipTitleItem15)
        SuperToolTip14.Items.Add(ToolTipItem10)
        Me.btsRecursiveSelect.SuperTip = SuperToolTip14
        '
        'barBtnLocateSelectedGraphic
        '
        Me.barBtnLocateSelectedGraphic.Caption = "反查图形"
        Me.barBtnLocateSelectedGraphic.Id = 33
        Me.barBtnLocateSelectedGraphic.Name = "barBtnLocateSelectedGraphic"
        Me.barBtnLocateSelectedGraphic.ShortcutKeyDisplayString = "F6"
        '
        'barBtnInsertCableHeader
        '
        Me.barBtnInsertCableHeader.Caption = "插入电缆头"
        Me.barBtnInsertCableHeader.Id = 34
        Me.barBtnInsertCableHeader.Name = "barBtnInsertCableHeader"
        Me.barBtnInsertCableHeader.ShortcutKeyDisplayString = "Ctrl+T"
        '
        'barBtnInsertTerminal
        '
        Me.barBtnInsertTerminal.Caption = "插入端子"
        Me.barBtnInsertTerminal.Id = 35
        Me.barBtnInsertTerminal.Name = "barBtnInsertTerminal"
        Me.barBtnInsertTerminal.ShortcutKeyDisplayString = "Ctrl+D"
        '
        'barBtnInsertWiringPipe
        '
        Me.barBtnInsertWiringPipe.Caption = "插入配线配管"
        Me.barBtnInsertWiringPipe.Id = 36
        Me.barBtnInsertWiringPipe.Name = "barBtnInsertWiringPipe"
        Me.barBtnInsertWiringPipe.ShortcutKeyDisplayString = "Ctrl+G"
        '
        'barBtnInsertGeneralWiring
        '
        Me.barBtnInsertGeneralWiring.Caption = "插入桥架配线"
        Me.barBtnInsertGeneralWiring.Id = 37
        Me.barBtnInsertGeneralWiring.Name = "barBtnInsertGeneralWiring"
        Me.barBtnInsertGeneralWiring.ShortcutKeyDisplayString = "Ctrl+Q"
        '
        'barBtnInsertGeneralPipe
        '
        Me.barBtnInsertGeneralPipe.Caption = "插入管道"
        Me.barBtnInsertGeneralPipe.Id = 38
        Me.barBtnInsertGeneralPipe.Name = "barBtnInsertGeneralPipe"
        '
        'barBtnInsertAirDuct
        '
        Me.barBtnInsertAirDuct.Caption = "插入风管"
        Me.barBtnInsertAirDuct.Id = 39
        Me.barBtnInsertAirDuct.Name = "barBtnInsertAirDuct"
        '
        'barBtnInsertAirPipe
        '
        Me.barBtnInsertAirPipe.Caption = "插入冷媒管"
        Me.barBtnInsertAirPipe.Id = 40
        Me.barBtnInsertAirPipe.Name = "barBtnInsertAirPipe"
        '
        'barBtnPasteTo
        '
        Me.barBtnPasteTo.Caption = "粘贴至"
        Me.barBtnPasteTo.Id = 41
        Me.barBtnPasteTo.Name = "barBtnPasteTo"
        Me.barBtnPasteTo.ShortcutKeyDisplayString = "Shift+V"
        '
        'barBtnInsertPipeValve
        '
        Me.barBtnInsertPipeValve.Caption = "插入管道阀门"
        Me.barBtnInsertPipeValve.Id = 42
        Me.barBtnInsertPipeValve.Name = "barBtnInsertPipeValve"
        '
        'barBtnInsertAirValve
        '
        Me.barBtnInsertAirValve.Caption = "插入风管阀门"
        Me.barBtnInsertAirValve.Id = 43
        Me.barBtnInsertAirValve.Name = "barBtnInsertAirValve"
        '
        'barBtnInsertVentilationFan
        '
        Me.barBtnInsertVentilationFan.Caption = "插入风机"
        Me.barBtnInsertVentilationFan.Id = 44
        Me.barBtnInsertVentilationFan.Name = "barBtnInsertVentilationFan"
        '
        'barBtnInsertAirVent
        '
        Me.barBtnInsertAirVent.Caption = "插入风口"
        Me.barBtnInsertAirVent.Id = 45
        Me.barBtnInsertAirVent.Name = "barBtnInsertAirVent"
        '
        'barBtnPasteOtherProjectData
        '
        Me.barBtnPasteOtherProjectData.Caption = "跨工程粘贴"
        Me.barBtnPasteOtherProjectData.Id = 46
        Me.barBtnPasteOtherProjectData.Name = "barBtnPasteOtherProjectData"
        '
        'barBtnPasteOtherProjectDataTo
        '
        Me.barBtnPasteOtherProjectDataTo.Caption = "跨工程粘贴至"
        Me.barBtnPasteOtherProjectDataTo.Id = 47
        Me.barBtnPasteOtherProjectDataTo.Name = "barBtnPasteOtherProjectDataTo"
        '
        'barBtnCut
        '
        Me.barBtnCut.Caption = "剪切"
        Me.barBtnCut.Id = 49
        Me.barBtnCut.Name = "barBtnCut"
        Me.barBtnCut.ShortcutKeyDisplayString = "Ctrl+X"
        '
        'tlPhysicalQuantity
        '
        Me.tlPhysicalQuantity.Appearance.HideSelectionRow.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(120, Byte), Integer), CType(CType(215, Byte), Integer))
        Me.tlPhysicalQuantity.Appearance.HideSelectionRow.Options.UseBackColor = True
        Me.tlPhysicalQuantity.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.tlcComponentName, Me.tlcWiringModel, Me.tlcComputeItemName, Me.tlcRtfFormula, Me.tlcFormula, Me.tlcSubtotal, Me.tlcMultiple, Me.tlcTotal, Me.tlcReserveGraphic, Me.tlcReserveUser, Me.tlcFactor, Me.tlcWiringQuantity, Me.tlcUnit, Me.tlcRemark})
        Me.tlPhysicalQuantity.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlPhysicalQuantity.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlPhysicalQuantity.Location = New System.Drawing.Point(241, 31)
        Me.tlPhysicalQuantity.LookAndFeel.UseDefaultLookAndFeel = False
        Me.tlPhysicalQuantity.LookAndFeel.UseWindowsXPTheme = True
        Me.tlPhysicalQuantity.Name = "tlPhysicalQuantity"
        Me.tlPhysicalQuantity.OptionsBehavior.EditorShowMode = DevExpress.XtraTreeList.TreeListEditorShowMode.DoubleClick
        Me.tlPhysicalQuantity.OptionsClipboard.AllowCopy = DevExpress.Utils.DefaultBoolean.[False]
        Me.tlPhysicalQuantity.OptionsCustomization.AllowFilter = False
        Me.tlPhysicalQuantity.OptionsSelection.MultiSelect = True
        Me.tlPhysicalQuantity.OptionsSelection.SelectNodesOnRightClick = True
        Me.tlPhysicalQuantity.OptionsView.AutoWidth = False
        Me.tlPhysicalQuantity.OptionsView.ShowIndicator = False
        Me.tlPhysicalQuantity.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.ricboFactor, Me.riTxtMultiple, Me.riTxtWiringReserve, Me.riTxtComponentName, Me.riTxtWiringModel, Me.riRtxFormula})
        Me.tlPhysicalQuantity.Size = New System.Drawing.Size(1054, 705)
        Me.tlPhysicalQuantity.TabIndex = 3
        '
        'tlcComponentName
        '
        Me.tlcComponentName.AppearanceHeader.Options.UseTextOptions = True
        Me.tlcComponentName.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tlcComponentName.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.tlcComponentName.Caption = "构件名称"
        Me.tlcComponentName.ColumnEdit = Me.riTxtComponentName
        Me.tlcComponentName.FieldName = "Name"
        Me.tlcComponentName.MinWidth = 16
        Me.tlcComponentName.Name = "tlcComponentName"
        Me.tlcComponentName.OptionsColumn.AllowSort = False
        Me.tlcComponentName.Visible = True
        Me.tlcComponentName.VisibleIndex = 0
        Me.tlcComponentName.Width = 150
        '
        'riTxtComponentName
        '
        Me.riTxtComponentName.AutoHeight = False
        Me.riTxtComponentName.Name = "riTxtComponentName"
        '
        'tlcWiringModel
        '
        Me.tlcWiringModel.AppearanceHeader.Options.UseTextOptions = True
        Me.tlcWiringModel.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tlcWiringModel.Caption = "线规格"
        Me.tlcWiringModel.ColumnEdit = Me.riTxtWiringModel
        Me.tlcWiringModel.FieldName = "WiringModel"
        Me.tlcWiringModel.MinWidth = 16
        Me.tlcWiringModel.Name = "tlcWiringModel"
        Me.tlcWiringModel.OptionsColumn.AllowSort = False
        Me.tlcWiringModel.Visible = True
        Me.tlcWiringModel.VisibleIndex = 1
        Me.tlcWiringModel.Width = 70
        '
        'riTxtWiringModel
        '
        Me.riTxtWiringModel.AutoHeight = False
        Me.riTxtWiringModel.Name = "riTxtWiringModel"
        '
        'tlcComputeItemName
        '
        Me.tlcComputeItemName.Caption = "计算项目"
        Me.tlcComputeItemName.FieldName = "ComputeItemName"
        Me.tlcComputeItemName.Name = "tlcComputeItemName"
        Me.tlcComputeItemName.Visible = True
        Me.tlcComputeItemName.VisibleIndex = 2
        '
        'tlcRtfFormula
        '
        Me.tlcRtfFormula.AppearanceHeader.Options.UseTextOptions = True
        Me.tlcRtfFormula.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tlcRtfFormula.Caption = "计算式"
        Me.tlcRtfFormula.ColumnEdit = Me.riRtxFormula
        Me.tlcRtfFormula.FieldName = "RtfFormula"
        Me.tlcRtfFormula.FilterMode = DevExpress.XtraGrid.ColumnFilterMode.DisplayText
        Me.tlcRtfFormula.MinWidth = 16
        Me.tlcRtfFormula.Name = "tlcRtfFormula"
        Me.tlcRtfFormula.OptionsColumn.AllowSort = False
        Me.tlcRtfFormula.Visible = True
        Me.tlcRtfFormula.VisibleIndex = 3
        Me.tlcRtfFormula.Width = 300
        '
        'riRtxFormula
        '
        Me.riRtxFormula.ContextMenuStrip = Me.cmsFormulaEdit
        Me.riRtxFormula.Name = "riRtxFormula"
        Me.riRtxFormula.OptionsBehavior.ShowPopupMenu = DevExpress.XtraRichEdit.DocumentCapability.Disabled
        Me.riRtxFormula.ShowCaretInReadOnly = False
        '
        'cmsFormulaEdit
        '
        Me.cmsFormulaEdit.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsrMnuFormulaUndo, Me.ToolStripSeparator1, Me.tsrMnuCopyFormula, Me.tsrMnuFormulaCut, Me.tsrMnuPasteFormula, Me.tsrMnuFormulaSelectAll})
        Me.cmsFormulaEdit.Name = "cmsFormula"
        Me.cmsFormulaEdit.Size = New System.Drawing.Size(101, 120)
        '
        'tsrMnuFormulaUndo
        '
        Me.tsrMnuFormulaUndo.Name = "tsrMnuFormulaUndo"
        Me.tsrMnuFormulaUndo.Size = New System.Drawing.Size(100, 22)
        Me.tsrMnuFormulaUndo.Text = "撤销"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(97, 6)
        '
        'tsrMnuCopyFormula
        '
        Me.tsrMnuCopyFormula.Name = "tsrMnuCopyFormula"
        Me.tsrMnuCopyFormula.Size = New System.Drawing.Size(100, 22)
        Me.tsrMnuCopyFormula.Text = "复制"
        '
        'tsrMnuFormulaCut
        '
        Me.tsrMnuFormulaCut.Name = "tsrMnuFormulaCut"
        Me.tsrMnuFormulaCut.Size = New System.Drawing.Size(100, 22)
        Me.tsrMnuFormulaCut.Text = "剪切"
        '
        'tsrMnuPasteFormula
        '
        Me.tsrMnuPasteFormula.Name = "tsrMnuPasteFormula"
        Me.tsrMnuPasteFormula.Size = New System.Drawing.Size(100, 22)
        Me.tsrMnuPasteFormula.Text = "粘贴"
        '
        'tsrMnuFormulaSelectAll
        '
        Me.tsrMnuFormulaSelectAll.Name = "tsrMnuFormulaSelectAll"
        Me.tsrMnuFormulaSelectAll.Size = New System.Drawing.Size(100, 22)
        Me.tsrMnuFormulaSelectAll.Text = "全选"
        '
        'tlcFormula
        '
        Me.tlcFormula.Caption = "计算式"
        Me.tlcFormula.FieldName = "Formula"
        Me.tlcFormula.Name = "tlcFormula"
        Me.tlcFormula.Width = 20
        '
        'tlcSubtotal
        '
        Me.tlcSubtotal.AppearanceHeader.Options.UseTextOptions = True
        Me.tlcSubtotal.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tlcSubtotal.Caption = "小计"
        Me.tlcSubtotal.FieldName = "Subtotal"
        Me.tlcSubtotal.MinWidth = 16
        Me.tlcSubtotal.Name = "tlcSubtotal"
        Me.tlcSubtotal.OptionsColumn.AllowEdit = False
        Me.tlcSubtotal.OptionsColumn.AllowSort = False
        Me.tlcSubtotal.Width = 50
        '
        'tlcMultiple
        '
        Me.tlcMultiple.AppearanceHeader.Options.UseTextOptions = True
        Me.tlcMultiple.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tlcMultiple.Caption = "套数"
        Me.tlcMultiple.ColumnEdit = Me.riTxtMultiple
        Me.tlcMultiple.FieldName = "Multiple"
        Me.tlcMultiple.MinWidth = 16
        Me.tlcMultiple.Name = "tlcMultiple"
        Me.tlcMultiple.OptionsColumn.AllowSort = False
        Me.tlcMultiple.Width = 40
        '
        'riTxtMultiple
        '
        Me.riTxtMultiple.AutoHeight = False
        Me.riTxtMultiple.Name = "riTxtMultiple"
        '
        'tlcTotal
        '
        Me.tlcTotal.AppearanceHeader.Options.UseTextOptions = True
        Me.tlcTotal.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tlcTotal.Caption = "合计"
        Me.tlcTotal.FieldName = "Total"
        Me.tlcTotal.MinWidth = 16
        Me.tlcTotal.Name = "tlcTotal"
        Me.tlcTotal.OptionsColumn.AllowEdit = False
        Me.tlcTotal.OptionsColumn.AllowSort = False
        Me.tlcTotal.Visible = True
        Me.tlcTotal.VisibleIndex = 4
        Me.tlcTotal.Width = 50
        '
        'tlcReserveGraphic
        '
        Me.tlcReserveGraphic.AppearanceCell.ForeColor = System.Drawing.Color.Gray
        Me.tlcReserveGraphic.AppearanceCell.Options.UseForeColor = True
        Me.tlcReserveGraphic.Caption = "预留(自动)"
        Me.tlcReserveGraphic.FieldName = "ReserveGraphic"
        Me.tlcReserveGraphic.MinWidth = 16
        Me.tlcReserveGraphic.Name = "tlcReserveGraphic"
        Me.tlcReserveGraphic.OptionsColumn.AllowSort = False
        '
        'tlcReserveUser
        '
        Me.tlcReserveUser.AppearanceCell.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tlcReserveUser.AppearanceCell.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.tlcReserveUser.AppearanceCell.Options.UseFont = True
        Me.tlcReserveUser.AppearanceCell.Options.UseForeColor = True
        Me.tlcReserveUser.AppearanceHeader.Options.UseTextOptions = True
        Me.tlcReserveUser.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tlcReserveUser.Caption = "预留(手工)"
        Me.tlcReserveUser.ColumnEdit = Me.riTxtWiringReserve
        Me.tlcReserveUser.FieldName = "ReserveUser"
        Me.tlcReserveUser.MinWidth = 16
        Me.tlcReserveUser.Name = "tlcReserveUser"
        Me.tlcReserveUser.OptionsColumn.AllowSort = False
        '
        'riTxtWiringReserve
        '
        Me.riTxtWiringReserve.AutoHeight = False
        Me.riTxtWiringReserve.Name = "riTxtWiringReserve"
        '
        'tlcFactor
        '
        Me.tlcFactor.AppearanceHeader.Options.UseTextOptions = True
        Me.tlcFactor.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tlcFactor.Caption = "系数"
        Me.tlcFactor.ColumnEdit = Me.ricboFactor
        Me.tlcFactor.FieldName = "Factor"
        Me.tlcFactor.MinWidth = 16
        Me.tlcFactor.Name = "tlcFactor"
        Me.tlcFactor.OptionsColumn.AllowSort = False
        Me.tlcFactor.Width = 94
        '
        'ricboFactor
        '
        Me.ricboFactor.AutoComplete = False
        Me.ricboFactor.AutoHeight = False
        Me.ricboFactor.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ricboFactor.Items.AddRange(New Object() {"1.025", "1.039"})
        Me.ricboFactor.Name = "ricboFactor"
        '
        'tlcWiringQuantity
        '
        Me.tlcWiringQuantity.AppearanceHeader.Options.UseTextOptions = True
        Me.tlcWiringQuantity.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tlcWiringQuantity.Caption = "配线"
        Me.tlcWiringQuantity.FieldName = "WiringQuantity"
        Me.tlcWiringQuantity.MinWidth = 16
        Me.tlcWiringQuantity.Name = "tlcWiringQuantity"
        Me.tlcWiringQuantity.OptionsColumn.AllowEdit = False
        Me.tlcWiringQuantity.OptionsColumn.AllowSort = False
        Me.tlcWiringQuantity.Visible = True
        Me.tlcWiringQuantity.VisibleIndex = 5
        Me.tlcWiringQuantity.Width = 94
        '
        'tlcUnit
        '
        Me.tlcUnit.AppearanceCell.Options.UseTextOptions = True
        Me.tlcUnit.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tlcUnit.AppearanceHeader.Options.UseTextOptions = True
        Me.tlcUnit.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tlcUnit.Caption = "单位"
        Me.tlcUnit.FieldName = "Unit"
        Me.tlcUnit.MinWidth = 16
        Me.tlcUnit.Name = "tlcUnit"
        Me.tlcUnit.OptionsColumn.AllowSort = False
        Me.tlcUnit.Visible = True
        Me.tlcUnit.VisibleIndex = 6
        Me.tlcUnit.Width = 84
        '
        'tlcRemark
        '
        Me.tlcRemark.AppearanceHeader.Options.UseTextOptions = True
        Me.tlcRemark.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tlcRemark.Caption = "备注"
        Me.tlcRemark.FieldName = "Remark"
        Me.tlcRemark.MinWidth = 16
        Me.tlcRemark.Name = "tlcRemark"
        Me.tlcRemark.OptionsColumn.AllowSort = False
        Me.tlcRemark.Width = 103
        '
        'prgComponent
        '
        Me.prgComponent.Cursor = System.Windows.Forms.Cursors.Hand
        Me.prgComponent.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.prgComponent.Location = New System.Drawing.Point(0, 387)
        Me.prgComponent.Margin = New System.Windows.Forms.Padding(0)
        Me.prgComponent.Name = "prgComponent"
        Me.prgComponent.OptionsBehavior.PropertySort = DevExpress.XtraVerticalGrid.PropertySort.NoSort
        Me.prgComponent.OptionsBehavior.ResizeRowHeaders = False
        Me.prgComponent.OptionsCollectionEditor.AllowMultiSelect = False
        Me.prgComponent.OptionsMenu.EnableContextMenu = False
        Me.prgComponent.OptionsView.ShowRootLevelIndent = False
        Me.prgComponent.Size = New System.Drawing.Size(233, 349)
        Me.prgComponent.TabIndex = 37
        '
        'tvwCheckList
        '
        Me.tvwCheckList.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tvwCheckList.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawText
        Me.tvwCheckList.HideSelection = False
        Me.tvwCheckList.IsRaiseDoubleClick = False
        Me.tvwCheckList.Location = New System.Drawing.Point(0, 193)
        Me.tvwCheckList.Margin = New System.Windows.Forms.Padding(0)
        Me.tvwCheckList.Name = "tvwCheckList"
        tnFilter.Name = ""
        tnFilter.Text = "报表反查(双击核查数据)"
        tnUserDefineData.Name = ""
        tnUserDefineData.Text = "用户自定义数据"
        Me.tvwCheckList.Nodes.AddRange(New System.Windows.Forms.TreeNode() {tnFilter, tnUserDefineData})
        Me.tvwCheckList.Size = New System.Drawing.Size(233, 186)
        Me.tvwCheckList.TabIndex = 38
        '
        'tlReportList
        '
        Me.tlReportList.Appearance.FocusedCell.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.tlReportList.Appearance.FocusedCell.Options.UseFont = True
        Me.tlReportList.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.tlcReportListName})
        Me.tlReportList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlReportList.Location = New System.Drawing.Point(0, 25)
        Me.tlReportList.LookAndFeel.UseDefaultLookAndFeel = False
        Me.tlReportList.LookAndFeel.UseWindowsXPTheme = True
        Me.tlReportList.Margin = New System.Windows.Forms.Padding(0)
        Me.tlReportList.Name = "tlReportList"
        Me.tlReportList.OptionsView.ShowColumns = False
        Me.tlReportList.OptionsView.ShowHorzLines = False
        Me.tlReportList.OptionsView.ShowIndicator = False
        Me.tlReportList.OptionsView.ShowVertLines = False
        Me.tlReportList.Size = New System.Drawing.Size(233, 160)
        Me.tlReportList.TabIndex = 39
        '
        'tlcReportListName
        '
        Me.tlcReportListName.Caption = "TreeListColumn1"
        Me.tlcReportListName.FieldName = "Name"
        Me.tlcReportListName.Name = "tlcReportListName"
        Me.tlcReportListName.OptionsColumn.AllowEdit = False
        Me.tlcReportListName.OptionsColumn.AllowMove = False
        Me.tlcReportListName.OptionsColumn.AllowSort = False
        Me.tlcReportListName.OptionsColumn.ReadOnly = True
        Me.tlcReportListName.Visible = True
        Me.tlcReportListName.VisibleIndex = 0
        '
        'tsrReportCptList
        '
        Me.tsrReportCptList.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsrReportCptList.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.tsrReportCptList.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsrBtnLoadCptListBySystem, Me.tsrBtnLoadCptListByName, Me.ToolStripSeparator3, Me.lblCptListSearch, Me.tsrTxtReportCptListSearch, Me.tsrBtnSearchNextNode})
        Me.tsrReportCptList.Location = New System.Drawing.Point(0, 0)
        Me.tsrReportCptList.Name = "tsrReportCptList"
        Me.tsrReportCptList.Padding = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.tsrReportCptList.Size = New System.Drawing.Size(233, 25)
        Me.tsrReportCptList.TabIndex = 27
        Me.tsrReportCptList.Text = "ToolStrip4"
        '
        'tsrBtnLoadCptListBySystem
        '
        Me.tsrBtnLoadCptListBySystem.AutoSize = False
        Me.tsrBtnLoadCptListBySystem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsrBtnLoadCptListBySystem.Image = CType(resources.GetObject("tsrBtnLoadCptListBySystem.Image"), System.Drawing.Image)
        Me.tsrBtnLoadCptListBySystem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsrBtnLoadCptListBySystem.Name = "tsrBtnLoadCptListBySystem"
        Me.tsrBtnLoadCptListBySystem.Size = New System.Drawing.Size(22, 22)
        Me.tsrBtnLoadCptListBySystem.Text = "系统"
        Me.tsrBtnLoadCptListBySystem.ToolTipText = "按系统刷新目录"
        '
        'tsrBtnLoadCptListByName
        '
        Me.tsrBtnLoadCptListByName.AutoSize = False
        Me.tsrBtnLoadCptListByName.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsrBtnLoadCptListByName.Image = CType(resources.GetObject("tsrBtnLoadCptListByName.Image"), System.Drawing.Image)
        Me.tsrBtnLoadCptListByName.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsrBtnLoadCptListByName.Name = "tsrBtnLoadCptListByName"
        Me.tsrBtnLoadCptListByName.Size = New System.Drawing.Size(22, 22)
        Me.tsrBtnLoadCptListByName.Text = "构件"
        Me.tsrBtnLoadCptListByName.ToolTipText = "按构件名称刷新目录"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'lblCptListSearch
        '
        Me.lblCptListSearch.Name = "lblCptListSearch"
        Me.lblCptListSearch.Size = New System.Drawing.Size(32, 22)
        Me.lblCptListSearch.Text = "查找"
        '
        'tsrTxtReportCptListSearch
        '
        Me.tsrTxtReportCptListSearch.AutoSize = False
        Me.tsrTxtReportCptListSearch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tsrTxtReportCptListSearch.Font = New System.Drawing.Font("Microsoft YaHei UI", 9.0!)
        Me.tsrTxtReportCptListSearch.Name = "tsrTxtReportCptListSearch"
        Me.tsrTxtReportCptListSearch.Size = New System.Drawing.Size(64, 23)
        '
        'tsrBtnSearchNextNode
        '
        Me.tsrBtnSearchNextNode.AutoSize = False
        Me.tsrBtnSearchNextNode.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsrBtnSearchNextNode.Image = CType(resources.GetObject("tsrBtnSearchNextNode.Image"), System.Drawing.Image)
        Me.tsrBtnSearchNextNode.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsrBtnSearchNextNode.Name = "tsrBtnSearchNextNode"
        Me.tsrBtnSearchNextNode.Size = New System.Drawing.Size(22, 22)
        Me.tsrBtnSearchNextNode.Text = "下一个"
        '
        'gdcPropertyName
        '
        Me.gdcPropertyName.Caption = "属性名"
        Me.gdcPropertyName.FieldName = "Key"
        Me.gdcPropertyName.Name = "gdcPropertyName"
        Me.gdcPropertyName.OptionsColumn.AllowEdit = False
        Me.gdcPropertyName.OptionsColumn.ReadOnly = True
        Me.gdcPropertyName.Visible = True
        Me.gdcPropertyName.VisibleIndex = 0
        '
        'gdcPropertyValue
        '
        Me.gdcPropertyValue.Caption = "属性值"
        Me.gdcPropertyValue.FieldName = "Value"
        Me.gdcPropertyValue.Name = "gdcPropertyValue"
        Me.gdcPropertyValue.OptionsColumn.AllowEdit = False
        Me.gdcPropertyValue.Visible = True
        Me.gdcPropertyValue.VisibleIndex = 1
        '
        'rteMultiple
        '
        Me.rteMultiple.Name = "rteMultiple"
        '
        'pmPhysical
        '
        Me.pmPhysical.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnClearSelected), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnLocateSelectedGraphic), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnSumSelected), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnInsert, True), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnInsertTerminal), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnInsertCableHeader), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnInsertWiringPipe), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnInsertGeneralWiring), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnInsertAirDuct), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnInsertGeneralPipe), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnInsertAirPipe), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnInsertVentilationFan), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnInsertAirVent), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnInsertAirValve), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnInsertPipeValve), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnDelete, True), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnCopy), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnCut), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnPaste), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnPasteTo), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnPasteOtherProjectData), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnPasteOtherProjectDataTo), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnMultipleFill, True), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnReserveFill), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnFactorFill), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnCalcFill), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnExpandChild, True), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnCollapseChild), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnExpandAll), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnCollapseAll), New DevExpress.XtraBars.LinkPersistInfo(Me.btsRecursiveSelect, True)})
        Me.pmPhysical.Manager = Me.bmPhysical
        Me.pmPhysical.Name = "pmPhysical"
        '
        'pnlLeft
        '
        Me.pnlLeft.Controls.Add(Me.tlReportList)
        Me.pnlLeft.Controls.Add(Me.sptCheckList)
        Me.pnlLeft.Controls.Add(Me.tvwCheckList)
        Me.pnlLeft.Controls.Add(Me.sptProperty)
        Me.pnlLeft.Controls.Add(Me.prgComponent)
        Me.pnlLeft.Controls.Add(Me.tsrReportCptList)
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(233, 736)
        Me.pnlLeft.TabIndex = 5
        Me.pnlLeft.Visible = False
        '
        'sptCheckList
        '
        Me.sptCheckList.AssociatedControl = Nothing
        Me.sptCheckList.Cursor = System.Windows.Forms.Cursors.Default
        Me.sptCheckList.DefaultMinSize = New System.Drawing.Size(0, 0)
        Me.sptCheckList.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.sptCheckList.HotZoneStyle = RaldaZa.NetExtension.ControlEx.CxSplitterHotZoneStyle.MediaPlayer8
        Me.sptCheckList.Location = New System.Drawing.Point(0, 185)
        Me.sptCheckList.MinSize = 0
        Me.sptCheckList.Name = "sptCheckList"
        Me.sptCheckList.Size = New System.Drawing.Size(233, 8)
        Me.sptCheckList.SizePercent = 100
        Me.sptCheckList.TabIndex = 41
        Me.sptCheckList.TabStop = False
        '
        'sptProperty
        '
        Me.sptProperty.AssociatedControl = Nothing
        Me.sptProperty.Cursor = System.Windows.Forms.Cursors.Default
        Me.sptProperty.DefaultMinSize = New System.Drawing.Size(0, 0)
        Me.sptProperty.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.sptProperty.HotZoneStyle = RaldaZa.NetExtension.ControlEx.CxSplitterHotZoneStyle.MediaPlayer8
        Me.sptProperty.Location = New System.Drawing.Point(0, 379)
        Me.sptProperty.MinSize = 0
        Me.sptProperty.Name = "sptProperty"
        Me.sptProperty.Size = New System.Drawing.Size(233, 8)
        Me.sptProperty.SizePercent = 100
        Me.sptProperty.TabIndex = 42
        Me.sptProperty.TabStop = False
        '
        'SplitterEx1
        '
        Me.SplitterEx1.AssociatedControl = Nothing
        Me.SplitterEx1.Cursor = System.Windows.Forms.Cursors.Default
        Me.SplitterEx1.DefaultMinSize = New System.Drawing.Size(0, 0)
        Me.SplitterEx1.HotZoneStyle = RaldaZa.NetExtension.ControlEx.CxSplitterHotZoneStyle.MediaPlayer8
        Me.SplitterEx1.Location = New System.Drawing.Point(233, 0)
        Me.SplitterEx1.MinSize = 0
        Me.SplitterEx1.Name = "SplitterEx1"
        Me.SplitterEx1.Size = New System.Drawing.Size(8, 736)
        Me.SplitterEx1.SizePercent = 100
        Me.SplitterEx1.TabIndex = 33
        Me.SplitterEx1.TabStop = False
        Me.SplitterEx1.Visible = False
        '
        'tlcWiringCount
        '
        Me.tlcWiringCount.AppearanceCell.Options.UseTextOptions = True
        Me.tlcWiringCount.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tlcWiringCount.AppearanceHeader.Options.UseTextOptions = True
        Me.tlcWiringCount.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tlcWiringCount.Caption = "线根数"
        Me.tlcWiringCount.FieldName = "WiringCount"
        Me.tlcWiringCount.MinWidth = 16
        Me.tlcWiringCount.Name = "tlcWiringCount"
        Me.tlcWiringCount.OptionsColumn.AllowSort = False
        Me.tlcWiringCount.Visible = True
        Me.tlcWiringCount.VisibleIndex = 2
        Me.tlcWiringCount.Width = 40
        '
        'PhysicalQuantityReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tlPhysicalQuantity)
        Me.Controls.Add(Me.StandaloneBarDockControl1)
        Me.Controls.Add(Me.SplitterEx1)
        Me.Controls.Add(Me.pnlLeft)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Name = "PhysicalQuantityReport"
        Me.Size = New System.Drawing.Size(1295, 736)
        CType(Me.bmPhysical, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.riTxtQuantitySearchInput, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tlPhysicalQuantity, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.riTxtComponentName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.riTxtWiringModel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.riRtxFormula, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsFormulaEdit.ResumeLayout(False)
        CType(Me.riTxtMultiple, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.riTxtWiringReserve, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ricboFactor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.prgComponent, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tlReportList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tsrReportCptList.ResumeLayout(False)
        Me.tsrReportCptList.PerformLayout()
        CType(Me.rteMultiple, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pmPhysical, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLeft.ResumeLayout(False)
        Me.pnlLeft.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
