' Declares the fields of a designer-generated partial form: a component container, a mode value,
' two report views, string-keyed dictionaries of result lists and array lists, and a filter flag.
Imports RaldaZa.Az3D.Base.AzData
Imports RaldaZa.Az3D.Base.AzEnumType
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChaKanForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Container the Windows Forms designer pattern uses for the form's non-visual components.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    Private mode As Integer






    Dim gjviewObj As ReportCommonLib.GjView
    Dim zdyviewObj As ReportCommonLib.GjView
    ''' <summary>
    ''' Each string key maps to a list of result rows, so one key can hold several entries.
    ''' </summary>
    Dim m_dicUnMatchedQD As Dictionary(Of String, List(Of ReportCommonLib.DataResluts))
    Dim m_dicUnMatchedDE As Dictionary(Of String, List(Of ReportCommonLib.DataResluts))
    Dim m_dicCharacter As Dictionary(Of String, ArrayList)
    Dim m_dicCountItem As Dictionary(Of String, ArrayList)
    Dim m_isSelectedFilterCondition As Boolean

    '构件3D属性
    '构件管理
    '是否显示自定义汇总表


End Class
