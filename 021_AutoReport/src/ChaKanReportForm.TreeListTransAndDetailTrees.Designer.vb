Partial Class ChaKanReportForm
    Inherits System.Windows.Forms.Form

    Private WithEvents TreeListColumn200 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn201 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn202 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn203 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn204 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn205 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn206 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn209 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents Panel13 As System.Windows.Forms.Panel
    Friend WithEvents Panel_ExpandOrCollapse_auto As System.Windows.Forms.Panel
    Friend WithEvents Panel14 As System.Windows.Forms.Panel
    Friend WithEvents btnExportPdf As System.Windows.Forms.Button
    Friend WithEvents SplitContainer_fbfxqdmx As System.Windows.Forms.SplitContainer
    Friend WithEvents FirstTreeList As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn211 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn212 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn213 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents FirstGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents CollapseFirstButton As System.Windows.Forms.Button
    Friend WithEvents ExpandFirstButton As System.Windows.Forms.Button
    Friend WithEvents SplitContainer_csqdmx As System.Windows.Forms.SplitContainer
    Friend WithEvents SecondGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents btnCollapseCsqdmx As System.Windows.Forms.Button
    Friend WithEvents ExpandSecondButton As System.Windows.Forms.Button
    Friend WithEvents SecondTreeList As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn214 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn215 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn216 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents btnShowDetail As System.Windows.Forms.Button
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents chkShowZero As System.Windows.Forms.CheckBox
    Friend WithEvents btnMultEptExcel As System.Windows.Forms.Button
    Friend WithEvents btnGetPrice As System.Windows.Forms.Button
    Friend WithEvents btnDeletePrice As System.Windows.Forms.Button
    Friend WithEvents cboPriceMonth As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents TreeListColumn217 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn224 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn223 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn222 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn221 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn207 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn164 As DevExpress.XtraTreeList.Columns.TreeListColumn
End Class
