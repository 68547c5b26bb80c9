Partial Class MatchConditionEditForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents splBillAndQuota As System.Windows.Forms.SplitContainer
    Friend WithEvents tvwComponentList As RaldaZa.NetExtension.ControlEx.TreeViewEx

    Friend WithEvents tacBillQuotaCondition As System.Windows.Forms.TabControl
    Friend WithEvents tapBillCondition As System.Windows.Forms.TabPage
    Friend WithEvents tapQuotaCondition As System.Windows.Forms.TabPage
    Friend WithEvents tacBillQuotaNavigate As System.Windows.Forms.TabControl
    Friend WithEvents tapBillList As System.Windows.Forms.TabPage
    Friend WithEvents billNavigation As AzControl.BillNavigateControl
    Friend WithEvents tapQuotaList As System.Windows.Forms.TabPage
    Friend WithEvents quotaNavigation As AzControl.QuotaNavigateControl

    Friend WithEvents BillSerialNum As System.Windows.Forms.ColumnHeader
    Friend WithEvents BillItemCode As System.Windows.Forms.ColumnHeader
    Friend WithEvents BillItemName As System.Windows.Forms.ColumnHeader
    Friend WithEvents BillItemUnit As System.Windows.Forms.ColumnHeader
    Friend WithEvents QuotaStretch As System.Windows.Forms.ColumnHeader
    Friend WithEvents QuotaSerialNum As System.Windows.Forms.ColumnHeader
    Friend WithEvents QuotaItemCode As System.Windows.Forms.ColumnHeader
    Friend WithEvents QuotaItemName As System.Windows.Forms.ColumnHeader
    Friend WithEvents QuotaItemUnit As System.Windows.Forms.ColumnHeader

    Friend WithEvents gcBillCondition As DevExpress.XtraGrid.GridControl
    Friend WithEvents bvwBillCondition As DevExpress.XtraGrid.Views.BandedGrid.BandedGridView
    Friend WithEvents gdcBillCode As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents gdcBillName As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents gdcBillKeyword As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents gdcBillLeftOperand As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents gdcBillOperator As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents gdcBillRightOperand As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents gdcBillComponentType As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents riCboBillLogicOperator As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents gdcBillDelete As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents riPicDelete As DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
    Friend WithEvents pmCondition As DevExpress.XtraBars.PopupMenu
    Friend WithEvents barBtnAddViewData As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barBtnRefreshCondition As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bmCondition As DevExpress.XtraBars.BarManager
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents gdcBillSerialNum As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents riTxtBillOperand As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents riCboBillRightOperand As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents barBtnPaste As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barBtnPasteSub As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barBtnCopy As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents gcQuotaCondition As DevExpress.XtraGrid.GridControl
End Class
