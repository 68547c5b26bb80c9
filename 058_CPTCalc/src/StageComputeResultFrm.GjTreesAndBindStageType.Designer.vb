Partial Class StageComputeResultFrm
    Inherits System.Windows.Forms.Form

    Friend WithEvents tlColFormula As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tlColParentId As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents ContextMenuStrip_dgvDEName As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 删除ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tlSwlRationHZ As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn2 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn8 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn17 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn18 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn20 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents tsStatusReplace As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tlQDDERationHZ As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn19 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn21 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn22 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn23 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn24 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents colRatinId As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colRationCatalogId As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colRationName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colRationUnit As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMatNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Panel_SwlRationHZ As System.Windows.Forms.Panel
    Friend WithEvents btnSwlRationFilter As System.Windows.Forms.Button
    Friend WithEvents rbtnSwlRaionBCP As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnSwlRaionSPT As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnSwlRaionMaterial As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnSwlRaionAll As System.Windows.Forms.RadioButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents btnQDDERationFilter As System.Windows.Forms.Button
    Friend WithEvents rbtnQDDERaionBCP As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnQDDERaionSPT As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnQDDERaionMaterial As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnQDDERaionAll As System.Windows.Forms.RadioButton
End Class
