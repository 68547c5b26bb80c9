''' <summary>
''' 构件物理对象模型
''' </summary>
''' <remarks>物理构件可以理解为弯头、三通、管道类等构件、设备对象等</remarks>
Public Class RealityModel
    ''' <summary>
    ''' 清单模式构件公式集合
    ''' </summary>
    ''' <remarks>工程量名称用于绑定清单计算规则，定额模式下用于绑定定额子目</remarks>
    Private ReadOnly _QdRulesFormulaList As New List(Of ComponentsPartsModel)
    ''' <summary>
    ''' 清单模式构件公式数组
    ''' </summary>
    Public ReadOnly Property QdRulesFormulaList As List(Of ComponentsPartsModel)
        Get
            ' Returns the live list, not a copy; callers add and remove formula entries on it
            ' directly, and ReadOnly only stops the list instance being replaced.
            Return _QdRulesFormulaList
        End Get
    End Property
    ''' <summary>
    ''' 定额模式构件公式集合
    ''' </summary>
    ''' <remarks>工程量名称用于绑定清单计算规则，定额模式下用于绑定定额子目</remarks>
    Private ReadOnly _DeRulesFormulaList As New List(Of ComponentsPartsModel)
    ''' <summary>
    ''' 定额模式构件公式数组
    ''' </summary>
    Public ReadOnly Property DeRulesFormulaList As List(Of ComponentsPartsModel)
        Get
            ' Like QdRulesFormulaList, the live list is returned and edited in place.
            Return _DeRulesFormulaList
        End Get
    End Property
    Private ReadOnly _propertyDic As Dictionary(Of String, String)

    Public ReadOnly Property SpecialityType As AzBase3D.AzSpecialityType
        Get
            Dim type As AzBase3D.AzSpecialityType = 0
            ' A missing 专业类型 key, or text that does not parse as an AzSpecialityType name or
            ' number, leaves the result 0.
            If _propertyDic.ContainsKey("专业类型") Then [Enum].TryParse(_propertyDic("专业类型"), type)
            Return type
        End Get
    End Property

    Public ReadOnly Property SystemId As String
        Get
            Dim id As String = String.Empty
            ' Returns the text under 系统ID, or an empty string when the key is absent; unlike
            ' ComponentsPartsModel.SystemId it is a string, not an Integer.
            If _propertyDic.ContainsKey("系统ID") Then id = _propertyDic("系统ID")
            Return id
        End Get
    End Property
    ''' <summary>
    ''' 构件属性ID
    ''' </summary>
    Private ReadOnly _propertyId As Integer
    Public ReadOnly Property PropertyId As Integer
        Get
            Return _propertyId
        End Get
    End Property

    Public ReadOnly Property PropertyDic As Dictionary(Of String, String)
        Get
            Return _propertyDic
        End Get
    End Property

    ''' <summary>
    ''' Friend, so only this assembly creates instances; the dictionary is kept by reference, so
    ''' later edits by its owner show through PropertyDic, SpecialityType and SystemId, and a null
    ''' one makes those two properties throw.
    ''' </summary>
    Friend Sub New(proDic As Dictionary(Of String, String), proId As Integer)
        _propertyDic = proDic
        _propertyId = proId
    End Sub
End Class
