Partial Class StageComputeResultFrm
    Inherits System.Windows.Forms.Form

    Private WithEvents tlQddeHz As DevExpress.XtraTreeList.TreeList
    Private WithEvents TreeListColumn34 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn35 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn36 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn114 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn37 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn38 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn99 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn100 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents rbtnBmcph As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnBmcpq As System.Windows.Forms.RadioButton
    Friend WithEvents chkGirderCombine As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnExportExcel As System.Windows.Forms.Button
    Friend WithEvents btnCollapseAll As System.Windows.Forms.Button
    Friend WithEvents btnNodeExpend As System.Windows.Forms.Button
    Friend WithEvents btnError As System.Windows.Forms.Button
    Friend WithEvents btnExpendAll As System.Windows.Forms.Button
    Friend WithEvents btnNodeCollapse As System.Windows.Forms.Button
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TabQDItem As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents tvQDDE As System.Windows.Forms.TreeView
    Friend WithEvents tlQddeMx As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn7 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn9 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn10 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn11 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn15 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn6 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn12 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents tvSwl As System.Windows.Forms.TreeView
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Private WithEvents tlSwlHz As DevExpress.XtraTreeList.TreeList
    Private WithEvents TreeListColumn118 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn119 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn120 As DevExpress.XtraTreeList.Columns.TreeListColumn
End Class
