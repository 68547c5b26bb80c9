Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid

Partial Class BillQuotaEditorFrm
    Inherits System.Windows.Forms.Form

    Friend WithEvents gvAccount As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gccId As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gccQd_no As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gccQd_name As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gccQd_dw As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gccCountitem As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gccProperty As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gccAddstr As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gccCalcrule As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gccExpress As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gccFenBuName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents cbxFenBu As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnDeleteQd As System.Windows.Forms.Button
    Friend WithEvents btnAddQd As System.Windows.Forms.Button
    Friend WithEvents gccQingDan As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents cbxCountItem As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents btnDeletQD_XMTZ As Button
    Friend WithEvents btnAddQD_XMTZ As Button
    Friend WithEvents btnMoveDown As Button
    Friend WithEvents btnMoveUp As Button
    Friend WithEvents btnExport As Button
    Friend WithEvents btnImport As Button
    Friend WithEvents gcXmtz As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvXmtz As GridView
    Friend WithEvents gccXmtzOrderId As GridColumn
    Friend WithEvents gccXmtzFxno As GridColumn
    Friend WithEvents gccXmtzName As GridColumn
    Friend WithEvents gccXmtzNr As GridColumn
    Friend WithEvents tvwComponentList As RaldaZa.NetExtension.ControlEx.TreeViewEx
    Friend WithEvents ID As GridColumn
    Friend WithEvents GridColumn4 As GridColumn
    Friend WithEvents gcXmtzId As GridColumn
    Friend WithEvents ribeRule As RepositoryItemButtonEdit
    Friend WithEvents btnImportExcel As Button
    Friend WithEvents GridColumn5 As GridColumn
    Friend WithEvents btnCollapse As Button
    Friend WithEvents btnExpand As Button
    Friend WithEvents btnCalcDescription As Button
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
End Class
