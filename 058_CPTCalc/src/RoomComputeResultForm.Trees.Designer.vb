Partial Class RoomComputeResultForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents rbtnBmcph As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnBmcpq As System.Windows.Forms.RadioButton
    Friend WithEvents chkGirderCombine As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnReportView As System.Windows.Forms.Button
    Friend WithEvents btnCollapseAll As System.Windows.Forms.Button
    Friend WithEvents btnNodeExpend As System.Windows.Forms.Button
    Friend WithEvents btnError As System.Windows.Forms.Button
    Friend WithEvents btnExpendAll As System.Windows.Forms.Button
    Friend WithEvents btnNodeCollapse As System.Windows.Forms.Button
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents rbtnQDRule As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnDERule As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TabQDItem As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents TreeGouJian As System.Windows.Forms.TreeView
    Friend WithEvents TreeGJFormula As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn7 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn8 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn9 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn10 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn11 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn15 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn6 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn12 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Private WithEvents TreeQdDeResult As DevExpress.XtraTreeList.TreeList
    Private WithEvents TreeListColumn34 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn35 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn36 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn114 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn37 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn38 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn99 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn100 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents Treezdy As System.Windows.Forms.TreeView
    Friend WithEvents TreezdyFormula As DevExpress.XtraTreeList.TreeList
End Class
