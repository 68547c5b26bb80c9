Imports AdWindows
Imports devSmartSelect.WF
Imports devSmartSelect.WF.AbstractClass
Imports System.Windows.Forms.TreeListView
Imports devSmartSelect.WF.ControlCore
Imports DevExpress.XtraTreeList.Nodes
Imports NPOI.HSSF.UserModel
Imports SqlDB
Imports ReportCommonLib

Partial Public Class AutoColumnReportForm
    Inherits System.Windows.Forms.Form

    Private m_dicNotShowResultClassname As New Dictionary(Of String, String)
    Private m_dicNotShowResultType As New Dictionary(Of String, String)


    ''' <summary>
    ''' One value is held for all instances of this window, not one per window.
    ''' </summary>
    Public Shared isShow As Boolean = True

    Public Sub New()
        AllRuleText = ""
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base Dispose run even when disposing the components throws.
        Try
            ' Components are released only on explicit disposal, not during finalization, when
            ' they may already have been collected.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer


    ''' <summary>
    ''' Shared like the options below, so entries added here stay for every window until they are
    ''' removed. As a VB Collection, its positions start at 1 and its string keys match regardless
    ''' of case.
    ''' </summary>
    Public Shared floorCol As New Collection

    ''' <summary>
    ''' The default comparer is case-sensitive, so names that differ only in case are separate keys.
    ''' Add throws on a key that is already present, so use the indexer or check first when a name
    ''' may repeat.
    ''' </summary>
    Public Shared gjNameCol As New Dictionary(Of String, String)       '存储构件名称 键为build.name,值为build.chname
    Public Shared s_colCategory As New Collection
    Public Shared s_colUnit As New Collection
    ''' <summary>
    ''' These display options are Shared, so a change made in one window carries over to every later
    ''' window in the same process. The defaults shown apply only when the type is first loaded.
    ''' </summary>
    Public Shared s_isUnitTransform As Boolean = True                  '是否进行单位的转换 默认为进行转换
    Public Shared s_isShowCharacter As Boolean = True                  '是否显示特征 默认显示
    Public Shared s_isShowNegative As Boolean = False                  '是否显示负筋 默认不显示
    Public Shared s_isShowZero As Boolean = False                      '是否显示零项值  默认不显示
    Public Shared s_isUnionGirderFormula As Boolean = False            '是否集中标注次梁、轴号 默认不集中
    Public Shared s_isTopmost As Boolean = False                       '是否将表最前显示
    Public Shared s_isAfterArrangement As Boolean = True


    Private DORLETOR_FBQDIsLoad As Boolean = False
    Private DORLETOR_CSQDIsload As Boolean = False
    ''' <summary>
    ''' The upper bound is 5, so this holds six slots, indices 0 to 5.
    ''' </summary>
    Private itemIdx(5) As Integer
    '钢筋部件
    Public gjFbfxCol As New Collection            '柱子 角筋 梁筋  板筋钢筋
    Public gjCsqdCol As New Collection            '初始钢筋
    Public gjQdDeList As New ArrayList            '钢筋的 样式为 柱子 角筋 梁筋  板筋 初始钢筋 钢筋 全部
    Public gjqddeCol As New Collection            ' 钢筋的初设
    Public gjswlCol As New Collection             ' 钢筋的施筋量
    Public gjDeList As New ArrayList              ' 钢筋的 样式为 钢筋 全部
    Public gjdeCol As New Collection              '钢筋的最终钢筋


    '辅助设施
    Public fbQdList As New ArrayList              '辅助的 样式为  辅助  全部
    Public fbQdDeList As New ArrayList            '辅助钢筋的 样式为  辅助  全部 初始辅助钢筋
    Public fbDeList As New ArrayList             '辅助的 样式为  辅助  全部
    Public csQdList As New ArrayList              '措施的 样式为  措施  全部
    Public csQdDelist As New ArrayList            '措施的 样式为  措施 措施钢筋 全部 初始措施钢筋
    Public csDeList As New ArrayList              '措施的 样式为  措施  全部

    '钢筋出量结果
    '租赁部件
    Public zslist As New ArrayList                '租赁的 样式为  租赁  全部
    Public zscol As New Collection               '租赁的 所有数据
    Public zsswlCol As New Collection       '租赁的施筋量
    Public zsfjidCol As New Collection    ' 租赁的辅助id
    Public mcdList As New ArrayList              '名称 多边形 顶点

    '构件结果Col
    '柱子
    Public qdkResultCol As New Collection
    Public DekResultCol As New Collection
    Public CsqdResultcol As New Collection
    Public CsdeResultCol As New Collection
    '剪力墙
    Public sgqdkResultCol As New Collection
    Public sgDekResultCol As New Collection
    Public sgCsqdResultcol As New Collection
    Public sgCsdeResultCol As New Collection

    '联合
    Public unionqdkResultCol As New Collection
    Public unionDekResultCol As New Collection
    Public unionCsqdResultcol As New Collection
    Public unionCsdeResultCol As New Collection

    ''自动-柱墙 表格 ********* 0517
    '柱子
    Public autoQdkResultCol As New Collection
    Public autoDekResultCol As New Collection
    Public autoCsqdResultcol As New Collection
    Public autoCsdeResultCol As New Collection
    '剪力墙
    Public autoSgqdkResultCol As New Collection
    Public autoSgDekResultCol As New Collection
    Public autoSgCsqdResultcol As New Collection
    Public autoSgCsdeResultCol As New Collection

    '联合
    Public autoUnionqdkResultCol As New Collection
    Public autoUnionDekResultCol As New Collection
    Public autoUnionCsqdResultcol As New Collection
    Public autoUnionCsdeResultCol As New Collection

    Public zdyUnionqdkResultCol As New Collection
    Public zdyUnionDekResultCol As New Collection
    Public zdyUnionCsqdResultcol As New Collection
    Public zdyUnionCsdeResultCol As New Collection

    Public swlResultCol As New Collection    '施筋量

    ''自动砼体积表***************************  20200725
    Public zdyQDUnionqdkResultCol As New Collection
    Public zdyQDUnionDekResultCol As New Collection
    Public zdyQDUnionCsqdResultcol As New Collection
    Public zdyQDUnionCsdeResultCol As New Collection
    '自动施筋量表
    Public swlQDResultCol As New Collection    '施筋量


    Private colQDDEDJ As New Collection
    Private m_firstLoad As Boolean = True

    Private lisStaticColumn As New List(Of String)

    Private m_dicFbfxmxDataResultKeyIsFBNameAndXmbh As New Dictionary(Of String, ArrayList)   '辅助分析明细数据
    Private m_dicCsmxDataResultKeyIsFBNameAndXmbh As New Dictionary(Of String, ArrayList)   '措施分析明细数据

    Private m_FbNamePrintText As Object = ("合计")  '辅助名称打印文本

    Private m_isRuleFrmShow As Boolean = False

    Private m_isCheckFrmShow As Boolean = False  '查量窗体显示

End Class
