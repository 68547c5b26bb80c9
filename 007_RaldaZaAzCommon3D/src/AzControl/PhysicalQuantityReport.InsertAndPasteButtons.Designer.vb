Namespace AzControl
Partial Class PhysicalQuantityReport
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents barTxtQuantitySearch As DevExpress.XtraBars.BarEditItem
    Friend WithEvents riTxtQuantitySearchInput As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents barBtnSearchNext As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents pmPhysical As DevExpress.XtraBars.PopupMenu
    Friend WithEvents barBtnClearSelected As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents btsRecursiveSelect As DevExpress.XtraBars.BarToggleSwitchItem
    Friend WithEvents riTxtMultiple As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents riTxtWiringReserve As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents riTxtComponentName As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents riTxtWiringModel As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents barBtnLocateSelectedGraphic As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barBtnInsertCableHeader As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barBtnInsertTerminal As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barBtnInsertWiringPipe As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barBtnInsertGeneralWiring As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barBtnInsertGeneralPipe As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barBtnInsertAirDuct As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barBtnInsertAirPipe As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents riRtxFormula As DevExpress.XtraEditors.Repository.RepositoryItemRichTextEdit
    Friend WithEvents barBtnPasteTo As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents tlcReserveGraphic As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents barBtnInsertPipeValve As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barBtnInsertAirValve As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barBtnInsertVentilationFan As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barBtnInsertAirVent As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barBtnPasteOtherProjectData As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barBtnPasteOtherProjectDataTo As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SplitterEx1 As RaldaZa.NetExtension.ControlEx.SplitterEx
    Friend WithEvents sptProperty As RaldaZa.NetExtension.ControlEx.SplitterEx
    Friend WithEvents sptCheckList As RaldaZa.NetExtension.ControlEx.SplitterEx
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents cmsFormulaEdit As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsrMnuCopyFormula As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsrMnuPasteFormula As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsrMnuFormulaCut As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace
