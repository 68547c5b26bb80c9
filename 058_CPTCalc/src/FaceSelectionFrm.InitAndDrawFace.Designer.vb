Partial Class FaceSelectionFrm
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnCacel As Button
    Friend WithEvents btnApply As Button
    Friend WithEvents dgvInfo As DataGridView
    Friend WithEvents btnSame As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents SplitContainer2 As SplitContainer
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents SplitContainer3 As SplitContainer
    Friend WithEvents SplitContainer4 As SplitContainer
    Friend WithEvents btnCopy As Button
    Friend WithEvents btnNew As Button
    Friend WithEvents btnOK As Button
    Friend WithEvents btnClear As Button
    Friend WithEvents btnDel As Button
    Friend WithEvents SplitContainer5 As SplitContainer
    Friend WithEvents AxEWdraw1 As AxEWDRAWLib.AxEWdraw
    Friend WithEvents btnCenter As Button
    Friend WithEvents btnTranslate As Button
    Friend WithEvents btnRotate As Button
    Friend WithEvents cBoxView As ComboBox
    Friend WithEvents lblView As Label
    Friend WithEvents lklblHelp As LinkLabel
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents cboxElem As ComboBox
    Friend WithEvents btnBxBox As Button
    Friend WithEvents btnIsolate As Button
    Friend WithEvents dgvType As DataGridView
    Friend WithEvents Column3 As DataGridViewTextBoxColumn
    Friend WithEvents btnCancelIsolate As Button
    Friend WithEvents chkTopMost As CheckBox
    Friend WithEvents colCountItem As DataGridViewTextBoxColumn
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents colSelect As DataGridViewButtonColumn
    Friend WithEvents Column1 As DataGridViewButtonColumn
    Friend WithEvents colDelete As DataGridViewButtonColumn
    Friend WithEvents colClassname As DataGridViewTextBoxColumn
    Friend WithEvents cmsType As ContextMenuStrip
    Friend WithEvents 定位ToolStripMenuItem As ToolStripMenuItem
End Class
