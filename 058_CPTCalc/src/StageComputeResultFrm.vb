' Declares the designer half of a form class, holding its result-round combo box and label, the
' Revit elements and levels it works on, result Collections each paired with a private ArrayList,
' three report views and Integer- or String-keyed lookup dictionaries for rations and materials.
Imports DevExpress.XtraTreeList.Nodes
Imports TJReportData

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class StageComputeResultFrm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cbBoxResultRound As System.Windows.Forms.ComboBox
    Friend WithEvents lblResultRound As System.Windows.Forms.Label


    ''' <summary>
    ''' Public, so code outside the form can assign these element and level lists directly.
    ''' </summary>
    Public m_listStage As List(Of Autodesk.Revit.DB.Element)
    Public m_listFloor As List(Of Autodesk.Revit.DB.Level)

    Public QDResult As Collection   '强度等级为key，存放QDResult  
    ''' <summary>
    ''' Declared with Dim, so this and the other Dim fields are private to the class, unlike the
    ''' public Collection beside each.
    ''' </summary>
    Dim arrResult As ArrayList     '存放计算结果
    Public ZDYResult As Collection
    Dim ZDYArrResult As ArrayList
    Public ZDYQDResult As Collection
    Dim ZDYQDArrResult As ArrayList

    '--汇总表(2004.08.23)
    '构件名称集合，用于各个构件的基本信息

    Dim mode As Integer


    '合并顶帽柱

    '水工段的各水工基础的防关业

    Dim gjviewObj As TJReportData.StageView
    Dim zdyviewObj As TJReportData.StageView
    Dim zsViewObj As TJReportData.StageView

    Private m_dicRation As Dictionary(Of Integer, Collection)           '计算后配比的定额集合
    Private m_dicRationContent As Dictionary(Of Integer, Collection)    '计算后配比中包含的材料集合
    Private m_dicCLBKeyIsBh As Dictionary(Of String, CLB)              '材料库中材料表记录集合
    ''' <summary>
    ''' Holds the same CLB type as the previous dictionary, but keyed by an Integer rather than a
    ''' String.
    ''' </summary>
    Private m_dicCLBKeyIsID As Dictionary(Of Integer, CLB)
    Private m_dicCLZC As Dictionary(Of Integer, Collection)             '材料汇总集合
    Private m_dicCLLB1 As Dictionary(Of Integer, CLLB)                  '材料所属类别集合
    ''' <summary>
    ''' Shares the Integer-to-CLLB shape of the previous dictionary.
    ''' </summary>
    Private m_dicCLLB2 As Dictionary(Of Integer, CLLB)                   '主材分类集合

End Class
