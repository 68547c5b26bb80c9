''' <summary>
''' Holds one occurrence of a Revit element together with its property dictionary and two lists of
''' SingleRealityModel calculation rules, one for bill items and one for quota items. Both
''' constructors only copy their arguments into fields. The newer constructor takes the dictionary
''' and hash id from an IPropertyModel and also keeps that model in PropertyModel. Name, type,
''' profession and floor are looked up in the dictionary on every read rather than stored. PKKey
''' joins element id, property id and unique id into one string key, and uses an SD prefix in place
''' of the property id for hand-added rules.
''' </summary>
Public Class BillQuotaRules
    ''' <summary>
    ''' 构件Id：Revit唯一Id
    ''' </summary>
    ''' <remarks></remarks>
    Friend ReadOnly Property ElemId As Integer
        Get
            Return _elemId
        End Get
    End Property

    ''' <summary>
    ''' 唯一Id：Revit构件唯一发生数字编号id，用于区分一个构件多次发生的规则；
    ''' 手动添加的构件规则，数字编号Id为: SD+常规算量标识符；
    ''' </summary>
    ''' <remarks></remarks>
    Friend ReadOnly Property UniqueId As String
        Get
            Return _uniqueId
        End Get
    End Property

    ''' <summary>
    ''' 独立编号
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property IndividualName As String
        Get
            Return _individualName
        End Get
    End Property

    ''' <summary>
    ''' Revit文档名称
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property RevitDocName As String
        Get
            Return _revitDocName
        End Get
    End Property

    ''' <summary>
    ''' 标识是否是线管模型
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property IsRevitLineDoc As Boolean
        Get
            Return _isRevitLineDoc
        End Get
    End Property

    ''' <summary>
    ''' 构造函数
    ''' </summary>
    ''' <param name="proDic">属性字典</param>
    ''' <param name="qList">清单计算规则数组</param>
    ''' <param name="dList">定额计算规则数组</param>
    ''' <remarks></remarks>
    <Obsolete("V4.6版本")>
    Public Sub New(proDic As Dictionary(Of String, String), proId As Integer, elemId As Integer, unId As String,
                   revitDocName As String, individualName As String, isRevitLineDoc As Boolean,
                   qList As List(Of SingleRealityModel), dList As List(Of SingleRealityModel), isHandAdd As Boolean)
        ' Marked obsolete, and it leaves PropertyModel as Nothing, so code that reads
        ' PropertyModel gets nothing for objects built here.
        _propertyDic = proDic
        _propertyId = proId
        _elemId = elemId
        _uniqueId = unId
        ' The rule lists are stored as the references passed in, so later changes made through the
        ' caller's lists also show up in QdRulesFormulaList and DeRulesFormulaList.
        _QdRulesFormulaList = qList
        _DeRulesFormulaList = dList
        _individualName = individualName
        _revitDocName = revitDocName
        _isRevitLineDoc = isRevitLineDoc
        _isHandAdd = isHandAdd
    End Sub

    ''' <summary>
    ''' 构造函数
    ''' </summary>
    ''' <param name="propModel">属性</param>
    ''' <param name="qList">清单项列表</param>
    ''' <param name="dList">定额项列表</param>
    ''' <param name="elemId">模型id</param>
    ''' <param name="unId">图形id</param>
    ''' <remarks></remarks>
    Public Sub New(propModel As IPropertyModel, elemId As Integer, unId As String,
                   revitDocName As String, individualName As String, isRevitLineDoc As Boolean,
                   qList As List(Of SingleRealityModel), dList As List(Of SingleRealityModel), isHandAdd As Boolean)
        ' The dictionary and the hash id are both taken from the model, so PropertyDic and
        ' PropertyId describe the same property set as PropertyModel.
        _propertyDic = propModel.CptTypePropertyDic
        PropertyModel = propModel
        _propertyId = propModel.PropertyHashId
        _elemId = elemId
        _uniqueId = unId
        _QdRulesFormulaList = qList
        _DeRulesFormulaList = dList
        _individualName = individualName
        _revitDocName = revitDocName
        _isRevitLineDoc = isRevitLineDoc
        _isHandAdd = isHandAdd
    End Sub

    ''' <summary>
    ''' 是否手动添加构件规则Model（默认：False）
    ''' </summary>
    ''' <remarks>
    ''' '手动添加构件规则的特殊处理
    ''' </remarks>
    Public ReadOnly Property IsHandAdd As Boolean
        Get
            Return _isHandAdd
        End Get
    End Property
    ''' <summary>
    ''' 构件名称
    ''' </summary>
    Friend ReadOnly Property CtpName As String
        Get
            Dim result As String = String.Empty
            ' A missing key gives an empty string rather than an exception; CtpType and
            ' ProfessionalTypes follow the same pattern with their own keys.
            If _propertyDic.Count > 0 AndAlso _propertyDic.ContainsKey("构件名称") Then
                result = _propertyDic.Item("构件名称")
            End If
            Return result
        End Get
    End Property

    ''' <summary>
    ''' 构件类型
    ''' </summary>
    Friend ReadOnly Property CtpType As String
        Get
            Dim result As String = String.Empty
            If _propertyDic.Count > 0 AndAlso _propertyDic.ContainsKey("构件类型") Then
                result = _propertyDic.Item("构件类型")
            End If
            Return result
        End Get
    End Property

    ''' <summary>
    ''' 专业类型
    ''' </summary>
    Friend ReadOnly Property ProfessionalTypes As String
        Get
            Dim result As String = String.Empty
            If _propertyDic.Count > 0 AndAlso _propertyDic.ContainsKey("专业类型") Then
                result = _propertyDic.Item("专业类型")
            End If
            Return result
        End Get
    End Property

    ''' <summary>
    ''' 所属楼层
    ''' </summary>
    Friend ReadOnly Property FloorNumber As Integer
        Get
            Dim result As Integer = 0
            If _propertyDic.Count > 0 AndAlso _propertyDic.ContainsKey("所属楼层") Then
                ' Every F is removed before conversion, so "3F" gives 3 and "-1F" gives -1. A
                ' value that is still not numeric after that, such as "B1", makes CInt throw, and
                ' a missing key gives 0.
                result = CInt(_propertyDic.Item("所属楼层").Replace("F", ""))
            End If
            Return result
        End Get
    End Property
    ''' <summary>
    ''' 属性Model
    ''' </summary>
    Public Property PropertyModel As Cpt_PropertyModel

    ''' <summary>
    ''' 清单计算规则集合
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property QdRulesFormulaList As List(Of SingleRealityModel)

    ''' <summary>
    ''' 定额计算规则集合
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property DeRulesFormulaList As List(Of SingleRealityModel)

    ''' <summary>
    ''' The key is built by plain concatenation with no separator: ElemId 101, property id 7 and
    ''' UniqueId "3" give "10173", while a hand-added rule with the same ids gives "SD1013".
    ''' </summary>
    Public ReadOnly Property PKKey As String
        Get
            If _isHandAdd Then
                Return $"SD{ElemId}{UniqueId}"
            End If
            Return $"{ ElemId}{_propertyId}{UniqueId}"
        End Get
    End Property

    Private ReadOnly _isRevitLineDoc As Boolean
    Private ReadOnly _revitDocName As String
    Private ReadOnly _elemId As Integer
    Private ReadOnly _uniqueId As String

    Public ReadOnly Property PropertyId As Integer
        Get
            Return _propertyId
        End Get
    End Property
    ''' <summary>
    ''' Returns the stored dictionary itself, so entries changed by callers also change what
    ''' CtpName, CtpType, ProfessionalTypes and FloorNumber return.
    ''' </summary>
    Public ReadOnly Property PropertyDic As Dictionary(Of String, String)
        Get
            Return _propertyDic
        End Get
    End Property

    Private _isHandAdd As Boolean = False '是否是手动添加的构件规则；'手动添加构件规则的特殊处理
    Private ReadOnly _propertyDic As Dictionary(Of String, String)
    Private ReadOnly _propertyId As Integer
    Private _individualName As String
End Class
