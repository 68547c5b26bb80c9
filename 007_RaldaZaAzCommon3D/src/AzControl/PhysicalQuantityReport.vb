Namespace AzControl

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class PhysicalQuantityReport
    Inherits System.Windows.Forms.UserControl

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tsrMnuFormulaUndo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsrMnuFormulaSelectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tlcFormula As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents barBtnCalcFill As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barBtnCut As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents tlcWiringCount As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents tlcComputeItemName As DevExpress.XtraTreeList.Columns.TreeListColumn

#Region "字段"
    '=========================================================================================================
    ' 字段
    '=========================================================================================================
    '是否递归选择节点
    Private isOnSelectChild As Boolean
    Private isOnRecoverExpandState As Boolean '正在恢复展开状态
    '设置标记
    ''' <summary>
    ''' This list has no initializer, so it stays Nothing until it is assigned. Code that reads it
    ''' must check for Nothing before enumerating it or reading Count.
    ''' </summary>
    Private lisFilterDataObj As List(Of DevExpress.XtraTreeList.Nodes.TreeListNode)
#End Region

#Region "参数"

    ''' <summary>
    ''' This field is Nothing until it is assigned, like the list above. Any member access on it
    ''' before then throws NullReferenceException.
    ''' </summary>
    Private _physicalQuantityItem As AzData.PhysicalQuantityItem

#End Region

#Region "事件处理"
#End Region

End Class

End Namespace
