' Holds one set of floor-level calculation parameters as public fields with no behavior of its
' own. It has a few numeric measurements that default to zero, and many untyped VB Collections
' plus two generic dictionaries, each created empty as the instance is built so callers can add to
' them without a null check.
Option Explicit On
Imports CptLib


Public Class FloorParamClass
    ''' <summary>
    ''' Unlike the two Double heights below, this height is an Integer, so it cannot hold fractional
    ''' millimetres.
    ''' </summary>
    Public floorHeight As Integer               '这里的单位' mm
    Public swsjdpHeight As Double               '这里的单位' mm
    Public zjdpHeight As Double                 '这里的单位' mm
    Public xs As Double
    Public pj As Double
    Public hntqd As Integer                     '混凝土墙到洞口距离 mm
    ''' <summary>
    ''' Each Collection here is untyped, 1-based and keyed by case-insensitive strings. Adding a key
    ''' that is already present throws, so callers must check Contains first.
    ''' </summary>
    Public paperName As New Collection
    Public layerData As New Collection
    Public ProperData As New Collection
    Public LayProData As New Collection
    Public CptCalCount As New Collection
    Public CptCalRule As New Collection           '新增加的机制：获取每个构件的计算规则
    '每个构件的扣减参数
    Public CptCalCondition As New Collection
    Public CptKJCondition As New Collection
    Public CptCountProper As New Collection

    Public CptCalcDefaultVar As New Collection        '固定数值参数:见软件配置
    Public CptCalcAdjustableVar As New Collection     '可调整数值参数:各星级
    Public item As New Collection
    Public repeatPoint As New Collection

    Public RevitCol As New Collection     '新建一个放Autodesk.Revit.DB.Face的集合
    Public qddeItem As New Collection

    Public modelRuleItem As New Collection
    Public userDefineRuleItem As New Collection         '土建算量时 图元表达式
    Public userDefineRuleItemQD As New Collection         '土建算量时 图元表达式
    Public calcCondition As New Collection
    Public calcConditionQD As New Collection

    Public colCalcMethod As New Collection
    Public colCalcMethodQD As New Collection

    Public calcCount As New Collection
    Public calcCountQD As New Collection

    Public enterpriseCalcCount As New Collection

    '土建算量时所进行的专业内集体工程量相加
    Public QDAddCol As New Collection
    Public ItemAddCol As New Collection
    Public ItemAddColQD As New Collection

    Public enterpriseAddCol As New Collection
    Public calcItem As New Collection
    Public colTQDMSXType As New Collection

    Public colCheckFace As New Collection

    Public colDedectionContent As New Collection

    Public AmountConditions As New Dictionary(Of String, Boolean)
    Public DicCharacteristic As New Dictionary(Of String, List(Of Characteristic))

End Class
