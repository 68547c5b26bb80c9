' Declares the state of the ChaKanForm window, along with its construction and disposal. The state
' covers per-instance dictionaries, load and first-time flags, and result lists and collections,
' plus Shared settings and registries that every instance of the form sees. The flags come in two
' families with opposite defaults: the load flags start False and the first-time flags start True.
' A fresh form therefore reports nothing loaded and every first-time path still pending. The
' constructor builds the designer controls after all field initializers have run, and Dispose
' releases the designer components before handing off to the base form.
Imports WeltaNia.ConfigDefine
Imports AzFramework
Imports AzSqlSugar.Entitys
Imports AZTools
Imports AzWYL.Tools
Imports DevExpress.XtraTreeList.Nodes
Imports ReportCommonLib
Imports SqlDbOperating
Imports AzSqlSugar

Partial Public Class ChaKanForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These three string-keyed dictionaries start empty for each form instance. Dictionary.Add
    ''' throws on a duplicate key, so filling code must use the indexer or check ContainsKey when
    ''' the same name may recur.
    ''' </summary>
    Private m_dicNotShowResultClassname As New Dictionary(Of String, String)
    Private m_dicNotShowReusltType As New Dictionary(Of String, String)
    Private m_dicShowReusltType As New Dictionary(Of String, String)

    Private IsNode As String = "有子节点"
    ''' <summary>
    ''' Each of these flags belongs to one instance and starts False, so a newly opened form begins
    ''' with none of these parts marked loaded. A second instance does not inherit the first one's
    ''' flags.
    ''' </summary>
    Private FbQdIsLoad As Boolean = False
    Private FbQdDeIsload As Boolean = False
    Private fbDeJJIsload As Boolean = False
    Private CsQdIsload As Boolean = False
    Private CsQdDeIsload As Boolean = False
    Private CsDeJJIsload As Boolean = False
    Private DORLETOR_FBQDIsLoad As Boolean = False
    Private DORLETOR_FBQdDeIsLoad As Boolean = False
    Private DORLETOR_CSQDIsload As Boolean = False
    Private DORLETOR_CSQdDeIsload As Boolean = False
    Private DORLETOR_FBDeIsload As Boolean = False
    Private DORLETOR_CSDeIsload As Boolean = False
    Private SWLGCL_FBQDIsLoad As Boolean = False
    ''' <summary>
    ''' These flags start True, the reverse of the load flags above, so a check on them reads as
    ''' "not yet done" until code on this instance sets them to False.
    ''' </summary>
    Private isGjFirst As Boolean = True
    Private isFbQdFirst As Boolean = True
    Private isFbQdDEFirst As Boolean = True
    Private isFbDeFirst As Boolean = True
    Private isCSQdFirst As Boolean = True
    Private isCSQdDEFirst As Boolean = True
    Private isCSDeFirst As Boolean = True
    Private isZsFirst As Boolean = True
    Private isMCDFirst As Boolean = True
    Private zbFirst As Boolean = True
    Private isswlGJFirst As Boolean = True
    Private IsswlDORLETORFirst As Boolean = True
    Private zs_load As Boolean = False
    Private Mcd_load As Boolean = False
    ''' <summary>
    ''' VB array bounds are upper bounds, so itemIdx(5) holds six Integers, indexes 0 to 5, all
    ''' starting at 0.
    ''' </summary>
    Private itemIdx(5) As Integer

#Region "入口"

    ''' <summary>
    ''' Shared members belong to the class, not the instance. One value is seen by every ChaKanForm
    ''' and lives for the whole process, so closing a form does not reset it.
    ''' </summary>
    Public Shared isShow As Boolean = True  '判断窗体是否打开
    ' 已显示的窗体名称
    Public Shared showFrmNameList As New List(Of String)
    ''' <summary>
    ''' floorCol is a VB Collection, with 1-based indexes and string keys compared without regard to
    ''' case. gjNameCol is a Dictionary whose keys are case-sensitive under the default comparer.
    ''' Both throw when Add gets a key already present.
    ''' </summary>
    Public Shared floorCol As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection '楼层集合
    Public Shared gjNameCol As Dictionary(Of String, String) = New Dictionary(Of String, String)   '柱墙梁板构件名称集合

#End Region

    ' 单位设置
    Public Shared s_colCategory As New Collection
    ''' <summary>
    ''' Being Shared, these unit and display settings apply to every instance at once, so changing
    ''' one from any form changes it for all of them.
    ''' </summary>
    Public Shared s_colUnit As New Collection
    Public Shared s_isUnitTransform As Boolean = True
    Public Shared s_isShowCharacter As Boolean = True '是否显示字符
    Public Shared s_isShowNegative As Boolean = False '是否显示负数
    Public Shared s_isShowZero As Boolean = False '是否显示0
    Public Shared s_isUnionGirderFormula As Boolean = False '是否合并梁计算式
    Public Shared s_isTopmost As Boolean = False '是否置顶
    Public Shared s_isAfterArrangement As Boolean = True '按梁的走向排序

#Region "楼层集合"
    '楼层节点树
    Public gjQdDeList As New ArrayList 'list里面编号对应门窗编号字符串，itemOption是觉定点击那个按钮
    ''' <summary>
    ''' Each list and collection here is created per instance and starts empty, so a new form holds
    ''' no floor or component data until its own code fills it.
    ''' </summary>
    Public gjqddeCol As New Collection 'key门窗编号+柱名称，itemOption
    Public gjswlCol As New Collection
    Public gjDeList As New ArrayList 'list里面编号对应门窗编号字符串，itemOption是觉定点击那个按钮
    Public gjdeCol As New Collection 'key门窗编号+柱名称，itemOption

    Public fbQdList As New ArrayList 'list里面编号对应构件编号字符串，itemOption是觉定点击那个按钮
    Public fbQdDeList As New ArrayList 'list里面编号对应构件编号字符串，itemOption是觉定点击那个按钮
    Public fbDeList As New ArrayList 'list里面编号对应构件编号字符串，itemOption是觉定点击那个按钮

    Public csQdList As New ArrayList 'list里面编号对应构件编号字符串，itemOption是觉定点击那个按钮
    Public csQdDelist As New ArrayList 'list里面编号对应构件编号字符串，itemOption是觉定点击那个按钮
    Public csDeList As New ArrayList 'list里面编号对应构件编号字符串，itemOption是觉定点击那个按钮

    Public zslist As New ArrayList  'list里面编号对应构件编号字符串，itemOption是觉定点击那个按钮
    Public zscol As New Collection 'key墙柱编号，itemOption
    Public zsswlCol As New Collection
    Public zsfjidCol As New Collection
    Public mcdList As New ArrayList
    '楼层算量结果集合
    Public qdkResultCol As New Microsoft.VisualBasic.Collection '钢筋去顶率抽查结果集合
    ''' <summary>
    ''' The result collections come in sets of four, one per result kind, for each mode: plain,
    ''' hand-edited, union, the three auto-merge variants, and the two custom variants. They are
    ''' separate objects, so filling one leaves the others unchanged.
    ''' </summary>
    Public DekResultCol As New Microsoft.VisualBasic.Collection '钢筋底率抽查结果集合
    Public CsqdResultcol As New Microsoft.VisualBasic.Collection '砼去顶率抽查结果集合
    Public CsdeResultCol As New Microsoft.VisualBasic.Collection '砼底率抽查结果集合
    '手改审批结果集合
    Public sgqdkResultCol As New Microsoft.VisualBasic.Collection '手改钢筋去顶率抽查结果集合
    Public sgDekResultCol As New Microsoft.VisualBasic.Collection '手改钢筋底率抽查结果集合
    Public sgCsqdResultcol As New Microsoft.VisualBasic.Collection '手改砼去顶率抽查结果集合
    Public sgCsdeResultCol As New Microsoft.VisualBasic.Collection '手改砼底率抽查结果集合
    '合并结果
    Public unionqdkResultCol As New Microsoft.VisualBasic.Collection '联合钢筋去顶率抽查结果集合
    Public unionDekResultCol As New Microsoft.VisualBasic.Collection '联合钢筋底率抽查结果集合
    Public unionCsqdResultcol As New Microsoft.VisualBasic.Collection '联合砼去顶率抽查结果集合
    Public unionCsdeResultCol As New Microsoft.VisualBasic.Collection '联合砼底率抽查结果集合

    '自动合并结果
    Public autoQdkResultCol As New Microsoft.VisualBasic.Collection '自动合并钢筋去顶率抽查结果集合
    Public autoDekResultCol As New Microsoft.VisualBasic.Collection '自动合并钢筋底率抽查结果集合
    Public autoCsqdResultcol As New Microsoft.VisualBasic.Collection '自动合并砼去顶率抽查结果集合
    Public autoCsdeResultCol As New Microsoft.VisualBasic.Collection '自动合并砼底率抽查结果集合
    Public autoSgqdkResultCol As New Microsoft.VisualBasic.Collection '手改自动合并钢筋去顶率抽查结果集合
    Public autoSgDekResultCol As New Microsoft.VisualBasic.Collection '手改自动合并钢筋底率抽查结果集合
    Public autoSgCsqdResultcol As New Microsoft.VisualBasic.Collection '手改自动合并砼去顶率抽查结果集合
    Public autoSgCsdeResultCol As New Microsoft.VisualBasic.Collection '手改自动合并砼底率抽查结果集合
    Public autoUnionqdkResultCol As New Microsoft.VisualBasic.Collection '自动合并-联合钢筋去顶率抽查结果集合
    Public autoUnionDekResultCol As New Microsoft.VisualBasic.Collection '自动合并-联合钢筋底率抽查结果集合
    Public autoUnionCsqdResultcol As New Microsoft.VisualBasic.Collection '自动合并-联合砼去顶率抽查结果集合
    Public autoUnionCsdeResultCol As New Microsoft.VisualBasic.Collection '自动合并-联合砼底率抽查结果集合

    '自定义合并结果
    Public zdyUnionqdkResultCol As New Microsoft.VisualBasic.Collection '自定义-联合钢筋去顶率抽查结果集合
    Public zdyUnionDekResultCol As New Microsoft.VisualBasic.Collection '自定义-联合钢筋底率抽查结果集合
    Public zdyUnionCsqdResultcol As New Microsoft.VisualBasic.Collection '自定义-联合砼去顶率抽查结果集合
    Public zdyUnionCsdeResultCol As New Microsoft.VisualBasic.Collection '自定义-联合砼底率抽查结果集合


    Public swlResultCol As New Microsoft.VisualBasic.Collection '梁

    '自定义抽查钢筋去顶率结果集合(审核审批)
    Public zdyQDUnionqdkResultCol As New Microsoft.VisualBasic.Collection '自定义-联合钢筋去顶率抽查结果集合
    '自定义抽查钢筋底率结果集合(审核审批)
    Public zdyQDUnionDekResultCol As New Microsoft.VisualBasic.Collection '自定义-联合钢筋底率抽查结果集合
    '自定义抽查砼去顶率结果集合(审核审批)
    Public zdyQDUnionCsqdResultcol As New Microsoft.VisualBasic.Collection '自定义-联合砼去顶率抽查结果集合
    '自定义抽查砼底率结果集合(审核审批)
    Public zdyQDUnionCsdeResultCol As New Microsoft.VisualBasic.Collection '自定义-联合砼底率抽查结果集合

    ' 梁
    Public swlQDResultCol As New Microsoft.VisualBasic.Collection '梁

#End Region

#Region "模块全局变量"
    ''' <summary>
    ''' Fields declared with Dim at class level are Private, so these are reachable only inside
    ''' ChaKanForm and its partial parts.
    ''' </summary>
    Dim colQDDEDJ As New Microsoft.VisualBasic.Collection '区分底筋搭接和顶筋标准搭接
    ''' <summary>
    ''' The ZdyhzView is created along with the form, before the constructor body runs, so it exists
    ''' even if it is never shown.
    ''' </summary>
    Dim zdyhzbView As ZdyhzView = New ZdyhzView '自定义汇总表
    ''' <summary>
    ''' The three rule switches start True, so all three count as enabled until code turns one off.
    ''' </summary>
    Dim m_isQDMxRule As Boolean = True
    Dim m_isQDHzRule As Boolean = True
    Dim m_isQDUserdefinedRule As Boolean = True

    Dim m_firstLoad As Boolean = True

    '自动打印相关,合并梁配筋标注信息
    Dim m_isAutoMatched As Boolean = False

    '自定义抽查数据
    Dim m_Zdy_Qd_DtData As New DataTable
    ''' <summary>
    ''' Both custom-check tables start with no columns and no rows, so readers cannot rely on any
    ''' schema until one is added.
    ''' </summary>
    Dim m_Zdy_De_DtData As New DataTable


    '20241101 检查出来的未定义的报表项目，比如有对于列长度为0，定义col.width=是-1，必须隐藏
    Friend m_UnSpecShowReusltModelList As New List(Of AzSpecShowReusltModel)

#End Region


    '==============相关代码已写在ReportCommonLib.dll===============
    ' 自定义钢筋计算规则 AzCGJRuleSetDlg 钢筋计算规则设置窗口
    Dim ruleData As New Collection        '[in,out]自定义计算规则
    ''' <summary>
    ''' Both collections start empty per instance. As VB Collections, a lookup by a missing key
    ''' throws rather than returning Nothing.
    ''' </summary>
    Dim floorSWLData As New Collection    'key=构件名称+构件编号 value=钢筋数量


    ''' <summary>
    ''' Fixed text held per instance; any comparison against it must match this string exactly.
    ''' </summary>
    Dim m_unionFloor As String = "自定义计算"

    ''' <summary>
    ''' In VB, field initializers run after the base Form constructor and before this body, so every
    ''' collection above already exists when InitializeComponent builds the controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base Form is disposed even if releasing the components
        ' throws.
        Try
            ' When disposing is False the call comes from finalization, so managed components are
            ' left alone. components is Nothing when the designer created none.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的

End Class
