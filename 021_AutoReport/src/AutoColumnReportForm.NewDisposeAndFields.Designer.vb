Partial Class AutoColumnReportForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents BtnClose As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ColumnHeader63 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader64 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader65 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader66 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader67 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BtnFirst As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader86 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader87 As System.Windows.Forms.ColumnHeader
    Friend WithEvents BtnSetFloor As System.Windows.Forms.Button
    Private WithEvents TreeList1 As DevExpress.XtraTreeList.TreeList
    Friend WithEvents BtnGroupSettings As System.Windows.Forms.Button
    Friend WithEvents BtnSecondary As System.Windows.Forms.Button
    Friend WithEvents BtnGroupSettingsExtra As System.Windows.Forms.Button
    Friend WithEvents cmUnion As ContextMenuStrip
    Friend WithEvents 合并计算式ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 删除计算式ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 修改计算式ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents btnDisplaySetting As Button
    Friend WithEvents SplitContainer_auto_all As SplitContainer
    Friend WithEvents GroupBox_FBName_auto As GroupBox
    Friend WithEvents GroupBox_FBFXQD_auto As GroupBox
    Friend WithEvents tvFBName_auto As TreeView
    Friend WithEvents btnColapseAll_auto As Button
    Friend WithEvents btnExpandAll_auto As Button
    Friend WithEvents btnApplyRule_auto As Button
    Friend WithEvents btnSetRule_auto As Button
    Friend WithEvents btnCheck_auto As Button
    Friend WithEvents btnExportExcel_auto As Button
    Friend WithEvents btnReportPreview_auto As Button
    Friend WithEvents btnShowSetting_auto As Button
    Friend WithEvents btnCollapse_auto As Button
    Friend WithEvents btnExpand_auto As Button
    Friend WithEvents tabControlFBFXQD_auto As TabControl
    Friend WithEvents tabFBFXQD_auto As TabPage
    Friend WithEvents ssFBFXQD_auto As StatusStrip
    Friend WithEvents tlstatusFBFXQD_auto As ToolStripStatusLabel
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents StatusStrip2 As StatusStrip
End Class
