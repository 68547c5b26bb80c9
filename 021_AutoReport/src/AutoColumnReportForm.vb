' Declares the controls and private state of a Windows form built around two DevExpress tree
' lists, each with three columns, alongside panels, split containers, group boxes, buttons and a
' checkbox. The controls are Friend WithEvents fields, so handlers bound with Handles clauses
' follow whichever instance a field currently holds. Beside them sit two integer-keyed
' dictionaries of DataResluts lists, an integer mode, two GjView references, and a
' string-to-integer dictionary with a string list.
Imports ReportCommonLib

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class AutoColumnReportForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Panel13 As Panel
    Friend WithEvents Panel_ExpandOrCollapse_auto As Panel
    Friend WithEvents Panel14 As Panel
    Friend WithEvents btnImportPDF As Button
    Friend WithEvents SplitContainer_fbfxqdmx As SplitContainer
    Friend WithEvents GroupBox2 As GroupBox
    ''' <summary>
    ''' Its three columns are held in TreeListColumn211, TreeListColumn212 and TreeListColumn213.
    ''' </summary>
    Friend WithEvents FloorDetailTreeList As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn211 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn212 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn213 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents btnDetailCollapse As System.Windows.Forms.Button
    Friend WithEvents btnDetailSpread As System.Windows.Forms.Button
    Friend WithEvents BehaviorManager1 As DevExpress.Utils.Behaviors.BehaviorManager
    Friend WithEvents btnShowDetail As Button
    Friend WithEvents chkShowZero As CheckBox
    Friend WithEvents btnOrder As Button
    Friend WithEvents btnColumnSet As Button
    Friend WithEvents btnMultExport As Button
    Friend WithEvents Panel2 As Panel
    Friend WithEvents SplitContainer_csqdmx As SplitContainer
    Friend WithEvents btnCSCollapse As Button
    Friend WithEvents btnCSExpend As Button
    Friend WithEvents GroupBox1 As GroupBox
    ''' <summary>
    ''' Its three columns are held in TreeListColumn1, TreeListColumn2 and TreeListColumn3.
    ''' </summary>
    Friend WithEvents CsDetailTreeList As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn1 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn2 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn3 As DevExpress.XtraTreeList.Columns.TreeListColumn

    ''' <summary>
    ''' Both dictionaries share one shape: an integer key mapped to a list of DataResluts.
    ''' </summary>
    Private m_dicUnMatchedQD As Dictionary(Of Integer, List(Of DataResluts))
    Private m_dicUnMatchedDE As Dictionary(Of Integer, List(Of DataResluts))

    Dim mode As Integer

    '墙、梁的封闭、非封闭的数组

    '柱数组


    '层算清单结果集

    Private gjviewObj As GjView
    Private zdyviewObj As GjView
    Private m_dicCharacter As Dictionary(Of String, Integer)
    Private lisCharacter As List(Of String)


End Class
