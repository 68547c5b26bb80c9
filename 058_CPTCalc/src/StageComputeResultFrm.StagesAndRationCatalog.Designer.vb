Partial Class StageComputeResultFrm
    Inherits System.Windows.Forms.Form

    Private WithEvents TreeListColumn121 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn122 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn123 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn124 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn125 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents tlSwlMx As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn1 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn3 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn4 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn5 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn16 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn13 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn14 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents btnResultFilter As System.Windows.Forms.Button
    Friend WithEvents chkFilter As System.Windows.Forms.CheckBox
    Friend WithEvents rbtnQDRule As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnDERule As System.Windows.Forms.RadioButton
    Friend WithEvents chkComBoxStage As DevExpress.XtraEditors.CheckedComboBoxEdit
    Friend WithEvents SplitContainer4 As System.Windows.Forms.SplitContainer
    Friend WithEvents tvStageTypeName As System.Windows.Forms.TreeView
    Friend WithEvents SplitContainer_RationHZ As System.Windows.Forms.SplitContainer
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents SplitContainer6 As System.Windows.Forms.SplitContainer
    Friend WithEvents dgvDEMatName As System.Windows.Forms.DataGridView
    Friend WithEvents tbCatalog As System.Windows.Forms.TabControl
    Friend WithEvents TabPage7 As System.Windows.Forms.TabPage
    Friend WithEvents tlRation As DevExpress.XtraTreeList.TreeList
    Friend WithEvents tlColId As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents tlColMatId As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents tlColMatBh As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents tlColMatName As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents tlMatGG As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents tlMatSH As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents tlMatDw As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents tlMatCount As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TabPage8 As System.Windows.Forms.TabPage
    Friend WithEvents dgvRation As System.Windows.Forms.DataGridView
    Friend WithEvents SplitContainer_Navigation As System.Windows.Forms.SplitContainer
    Friend WithEvents tvCatalog As System.Windows.Forms.TreeView
    Friend WithEvents tlColNo As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents tlColSum As DevExpress.XtraTreeList.Columns.TreeListColumn
End Class
