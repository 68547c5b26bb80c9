Partial Class ChaKanReportForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents BtnReadreport As System.Windows.Forms.Button
    Friend WithEvents BtnExpand As System.Windows.Forms.Button
    Friend WithEvents BtnColse As System.Windows.Forms.Button
    Friend WithEvents BtnClose As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ColumnHeader63 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader64 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader65 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader66 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader67 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader86 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader87 As System.Windows.Forms.ColumnHeader
    Friend WithEvents BtnSetFloor As System.Windows.Forms.Button

    Private WithEvents TreeList1 As DevExpress.XtraTreeList.TreeList
    Friend WithEvents Btnsg17 As System.Windows.Forms.Button
    Friend WithEvents btnDisplaySetting As System.Windows.Forms.Button
    Friend WithEvents btnNodeCollapse As System.Windows.Forms.Button
    Friend WithEvents btnNodeExpand As System.Windows.Forms.Button
    Friend WithEvents btnBatchExport As System.Windows.Forms.Button
    Friend WithEvents SplitContainer_auto_all As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupBox_FBName_auto As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox_FBFXQD_auto As System.Windows.Forms.GroupBox
    Friend WithEvents tvFBName_auto As System.Windows.Forms.TreeView
    Friend WithEvents btnColapseAll_auto As System.Windows.Forms.Button
    Friend WithEvents btnExpandAll_auto As System.Windows.Forms.Button
    Friend WithEvents btnApplyRule_auto As System.Windows.Forms.Button
    Friend WithEvents btnSetRule_auto As System.Windows.Forms.Button
    Friend WithEvents btnCheck_auto As System.Windows.Forms.Button
    Friend WithEvents btnExportExcel_auto As System.Windows.Forms.Button
    Friend WithEvents btnReportPreview_auto As System.Windows.Forms.Button
    Friend WithEvents btnShowSetting_auto As System.Windows.Forms.Button
    Friend WithEvents btnCollapse_auto As System.Windows.Forms.Button
    Friend WithEvents btnExpand_auto As System.Windows.Forms.Button
    Friend WithEvents tabControlFBFXQD_auto As System.Windows.Forms.TabControl
    Friend WithEvents tabFBFXQD_auto As System.Windows.Forms.TabPage
    Friend WithEvents ssFBFXQD_auto As System.Windows.Forms.StatusStrip
    Friend WithEvents tlstatusFBFXQD_auto As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents StatusStrip2 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel

    Private WithEvents TreeList3 As DevExpress.XtraTreeList.TreeList
End Class
