' Declares the fields of a Windows Forms form: its controls as Friend WithEvents members, so code
' in the same assembly can reach them and handlers can bind with Handles, plus private
' dictionaries, view objects and flags.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChaKanReportForm
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    Friend WithEvents btnCheckCharacter As System.Windows.Forms.Button
    Friend WithEvents SplitContainer_csgjmx As System.Windows.Forms.SplitContainer
    Friend WithEvents btnCSCharacter As System.Windows.Forms.Button
    Friend WithEvents TreeListColumn3 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn4 As DevExpress.XtraTreeList.Columns.TreeListColumn

    ''' <summary>
    ''' Both dictionaries map an Integer key to a list of ReportCommonLib.DataResluts, and stay
    ''' Nothing until assigned.
    ''' </summary>
    Private m_dicUnMatchedQD As Dictionary(Of Integer, System.Collections.Generic.List(Of ReportCommonLib.DataResluts))
    Private m_dicUnMatchedDE As Dictionary(Of Integer, System.Collections.Generic.List(Of ReportCommonLib.DataResluts))
    ''' <summary>
    ''' An Integer field, so it reads 0 until set.
    ''' </summary>
    Private mode As Integer

    '标志“分部分项清单”是否加载
    '标志“分部分项清单的定额”是否加载
    '标志“分部分项定额附表”是否加载
    '标志“措施项目清单”是否加载
    '标志“措施项目清单的定额”是否加载
    '标志“措施项目定额附表”是否加载
    '标志“分部分项细目算量清单”是否加载
    '标志”分部分项细目算量的子细目清单“是否加载
    '标志“措施项目细目算量清单”是否加载
    '标志“措施项目细目算量的定额例表”是否加载
    '标志“实物工程量计算汇总表”是否加载
    '分部分项工程量计算子目明细表
    '措施项目工程量计算子目明细表

    '展示工程量
    Private gjviewObj As ReportCommonLib.GjView
    ''' <summary>
    ''' Has the same GjView type as gjviewObj, so the form can hold two separate views at once.
    ''' </summary>
    Private zdyviewObj As ReportCommonLib.GjView

    Private m_dicCharacter As Dictionary(Of String, ArrayList)
    Private m_dicCountItem As Dictionary(Of String, ArrayList)
    ''' <summary>
    ''' Starts False, meaning no filter condition, until set.
    ''' </summary>
    Private m_isSelectedFilterCondition As Boolean '是否有筛选条件

    Private singleName As String '单个模式的时候，是谁呼过来的窗体

End Class
