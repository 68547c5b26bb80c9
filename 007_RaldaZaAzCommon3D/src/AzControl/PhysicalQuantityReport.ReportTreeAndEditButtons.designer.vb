Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraVerticalGrid
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraEditors
Imports RaldaZa.NetExtension.ControlEx
Imports DevExpress.XtraBars
Namespace AzControl
Partial Public Class PhysicalQuantityReport
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents prgComponent As PropertyGridControl
    Friend WithEvents gdcPropertyName As GridColumn
    Friend WithEvents gdcPropertyValue As GridColumn
    Friend WithEvents tsrReportCptList As System.Windows.Forms.ToolStrip
    Friend WithEvents tsrBtnLoadCptListBySystem As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsrBtnLoadCptListByName As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lblCptListSearch As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tsrTxtReportCptListSearch As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents tsrBtnSearchNextNode As System.Windows.Forms.ToolStripButton
    Friend WithEvents tvwCheckList As TreeViewEx
    Friend WithEvents rteMultiple As RepositoryItemTextEdit
    Friend WithEvents tlPhysicalQuantity As TreeList
    Friend WithEvents tlcComponentName As TreeListColumn
    Friend WithEvents tlcWiringModel As TreeListColumn
    Friend WithEvents tlcRtfFormula As TreeListColumn
    Friend WithEvents tlcSubtotal As TreeListColumn
    Friend WithEvents tlcMultiple As TreeListColumn
    Friend WithEvents tlcTotal As TreeListColumn
    Friend WithEvents tlcReserveUser As TreeListColumn
    Friend WithEvents tlcFactor As TreeListColumn
    Friend WithEvents tlcWiringQuantity As TreeListColumn
    Friend WithEvents tlcUnit As TreeListColumn
    Friend WithEvents tlcRemark As TreeListColumn
    Friend WithEvents ricboFactor As RepositoryItemComboBox
    Friend WithEvents tlReportList As TreeList
    Friend WithEvents tlcReportListName As TreeListColumn
    Friend WithEvents StandaloneBarDockControl1 As StandaloneBarDockControl
    Friend WithEvents bmPhysical As BarManager
    Friend WithEvents Bar1 As Bar
    Friend WithEvents barBtnInsert As BarButtonItem
    Friend WithEvents barBtnDelete As BarButtonItem
    Friend WithEvents barBtnCopy As BarButtonItem
    Friend WithEvents barBtnPaste As BarButtonItem
    Friend WithEvents barBtnMultipleFill As BarButtonItem
    Friend WithEvents barBtnReserveFill As BarButtonItem
    Friend WithEvents barBtnFactorFill As BarButtonItem
    Friend WithEvents barBtnExpandChild As BarButtonItem
    Friend WithEvents barBtnCollapseChild As BarButtonItem
    Friend WithEvents barBtnExpandAll As BarButtonItem
    Friend WithEvents barBtnCollapseAll As BarButtonItem
    Friend WithEvents barBtnSumSelected As BarButtonItem
End Class
End Namespace
