' Defines the data models that describe calculation parameters, the project, specialty and system
' hierarchy, property-format rules, and calculation-rule sets. The XML attributes map these models
' for XmlSerializer, and the last class is also set up for Newtonsoft JSON. ParamProperty stores
' each yes/no setting as the string "1" or "0" and keeps its value, name and metadata as strings.
' SystemHierarchy nests projects, then specialties, then systems, through list properties that
' appear as repeated elements. ClassProertyFormatConvert holds format groups in the same nested
' way. CompuationRulesDataModel groups bill and quota rule lists and can copy itself list by list.
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.Xml
Imports Ch.Az3D.Cmn
Imports NetExtension.ModelAttribute
Imports Newtonsoft.Json


''' <summary>
''' 仿照构件进行参数定义
''' </summary>
Public Class ParamProperty
    ''' <summary>
    ''' Starts as an empty string, so a new parameter has an empty Value rather than Nothing unless
    ''' a constructor or setter replaces it.
    ''' </summary>
    Private _value As String = ""
    Private _oldName As String = ""
    ''' <summary>
    ''' Starts as Nothing, and XmlSerializer omits null string attributes, so a List attribute is
    ''' written only once something is assigned.
    ''' </summary>
    Private _listStr As String = Nothing
    ''' <summary>
    ''' Has no initializer, so Name stays Nothing after the parameterless or flag-only constructor
    ''' until a value is set.
    ''' </summary>
    Private m_Name As String
    ''' <summary>
    ''' This is the backing store for DefaultValue and starts as Nothing.
    ''' </summary>
    Public _defaultValue As String
    Private _editType As String = "0"
    Private _strList As New List(Of String)
    ''' <summary>
    ''' Flag fields use the strings "1" and "0" instead of Boolean. IsEdit and IsExport default to
    ''' "1" and the others to "0".
    ''' </summary>
    Private _isEdit As String = "1"
    ''' <summary>
    ''' An empty value here means "not set", so the IsHandCalcEdit getter falls back to the IsEdit
    ''' flag.
    ''' </summary>
    Private _isHandCalcEdit As String = ""
    Private _isExport As String = "1"
    Private _isTZ As String = "0"
    Private _numTag As String = "0"
    Private _isShow As String = "0"
    Private _isUnVisible As String = "0"
    Private _valueMode As String = ""
    Private _parameterName As String = ""
    Private _parameterGroup As String = ""
    Private _getElementMode As String = ""
    Private _propertyName As String = ""

    <XmlAttribute("Name")>
    Public Property Name As String
        Get
            Return m_Name
        End Get
        Set(value As String)
            m_Name = value
        End Set
    End Property

    <XmlAttribute("OldName")>
    Public Property OldName As String
        Get
            Return _oldName
        End Get
        Set(value As String)
            _oldName = value
        End Set
    End Property

    <XmlAttribute("Value")>
    Public Property Value As String
        Get
            Return _value
        End Get
        Set(value As String)
            _value = value
        End Set
    End Property

    <XmlAttribute("DefaultValue")>
    Public Property DefaultValue As String
        Get
            Return _defaultValue
        End Get
        Set(value As String)
            _defaultValue = value
        End Set
    End Property

    <XmlAttribute("EditType")>
    Public Property EditType As String
        Get
            Return _editType
        End Get
        Set(value As String)
            _editType = value
        End Set
    End Property

    <XmlAttribute("List")>
    Public Property ListStr As String
        Get
            Return _listStr
        End Get
        Set(value As String)
            _listStr = value
        End Set
    End Property

    <XmlAttribute("IsEdit")>
    Public Property IsEdit As String
        Get
            Return _isEdit
        End Get
        Set(value As String)
            _isEdit = value
        End Set
    End Property

    <XmlAttribute("IsHandCalcEdit")>
    Public Property IsHandCalcEdit As String
        Get
            ' If the field is null or empty, the getter returns the current IsEdit value. For
            ' example, with _isEdit "0" and _isHandCalcEdit "", the getter returns "0". Assigning
            ' "" later restores this fallback.
            If String.IsNullOrEmpty(_isHandCalcEdit) Then
                Return _isEdit
            Else
                Return _isHandCalcEdit
            End If
        End Get
        Set(value As String)
            _isHandCalcEdit = value
        End Set
    End Property

    <XmlAttribute("IsExport")>
    Public Property IsExport As String
        Get
            Return _isExport
        End Get
        Set(value As String)
            _isExport = value
        End Set
    End Property

    <XmlAttribute("IsTZ")>
    Public Property IsTZ As String
        Get
            Return _isTZ
        End Get
        Set(value As String)
            _isTZ = value
        End Set
    End Property

    <XmlAttribute("NumTag")>
    Public Property NumTag As String
        Get
            Return _numTag
        End Get
        Set(value As String)
            _numTag = value
        End Set
    End Property

    <XmlAttribute("IsShow")>
    Public Property IsShow As String
        Get
            Return _isShow
        End Get
        Set(value As String)
            _isShow = value
        End Set
    End Property

    ''' <summary>
    ''' This flag is not written to XML. A deserialized object therefore gets True from this
    ''' initializer, while the constructors set it from their argument.
    ''' </summary>
    <XmlIgnore>
    Public Property IsXmlData As Boolean = True

    <XmlAttribute("IsUnVisible")>
    Public Property IsUnVisible As String
        Get
            Return _isUnVisible
        End Get
        Set(value As String)
            _isUnVisible = value
        End Set
    End Property

    <XmlAttribute("ValueMode")>
    Public Property ValueMode As String
        Get
            Return _valueMode
        End Get
        Set(value As String)
            _valueMode = value
        End Set
    End Property

    ''' <summary>
    ''' 参数名称，非中文，用于匹配
    ''' </summary>
    <XmlAttribute("ParameterName")>
    Public Property ParameterName As String
        Get
            Return _parameterName
        End Get
        Set(value As String)
            _parameterName = value
        End Set
    End Property

    ''' <summary>
    ''' 参数分组
    ''' </summary>
    <XmlAttribute("ParameterGroup")>
    Public Property ParameterGroup As String
        Get
            Return _parameterGroup
        End Get
        Set(value As String)
            _parameterGroup = value
        End Set
    End Property

    ''' <summary>
    ''' 代码赋值方式：用于标记此参数是取值还是插入
    ''' </summary>
    <XmlAttribute("GetElementMode")>
    Public Property GetElementMode As String
        Get
            Return _getElementMode
        End Get
        Set(value As String)
            _getElementMode = value
        End Set
    End Property

    ''' <summary>
    ''' 属性列名
    ''' </summary>
    <XmlAttribute("PropertyName")>
    Public Property PropertyName As String
        Get
            Return _propertyName
        End Get
        Set(value As String)
            _propertyName = value
        End Set
    End Property


    ''' <summary>
    ''' This builds a parameter from Boolean flags, mapping each flag to "1" or "0". Name and Value
    ''' keep their field defaults. NumTag defaults to "0".
    ''' </summary>
    Public Sub New(ByVal isXml As Boolean, ByVal newIsEidt As Boolean, ByVal newIsHandCalcEdit As Boolean,
                   ByVal newIsExport As Boolean, ByVal newIsTZ As Boolean, Optional ByVal newNumTag As String = "0")
        IsXmlData = isXml
        ' IIf returns Object, and the result is converted to String on assignment. Both branches
        ' are constants, so evaluating both has no side effect.
        _isEdit = IIf(newIsEidt, "1", "0")
        _isExport = IIf(newIsExport, "1", "0")
        _isTZ = IIf(newIsTZ, "1", "0")
        _numTag = newNumTag
        _isHandCalcEdit = IIf(newIsHandCalcEdit, "1", "0")
    End Sub

    ''' <summary>
    ''' isXml defaults to False here, unlike the property initializer of True, so parameters built
    ''' in code are marked as not coming from XML unless the caller says otherwise.
    ''' </summary>
    Public Sub New(ByVal newName As String, ByVal newValue As String, Optional ByVal isXml As Boolean = False, Optional ByVal newOldName As String = "")
        IsXmlData = isXml
        m_Name = newName
        _value = newValue
        ' If no old name is given, OldName is set to the new name. For example, New("Width",
        ' "300") gives OldName "Width", so the two start equal.
        If String.IsNullOrEmpty(newOldName) Then
            _oldName = newName
        Else
            _oldName = newOldName
        End If
    End Sub
    ''' <summary>
    ''' XmlSerializer needs a parameterless constructor, and this one leaves every field at its
    ''' initializer value.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' This builds a field-by-field copy through the public properties. The String values are
    ''' immutable, so the copy shares no mutable state with the original.
    ''' </summary>
    Public Function Clone() As ParamProperty
        Dim bakData As New ParamProperty
        bakData.DefaultValue = Me.DefaultValue
        bakData.EditType = Me.EditType
        bakData.IsEdit = Me.IsEdit
        bakData.IsExport = Me.IsExport
        ' This reads through the getter. If the source field was empty, the clone stores the
        ' resolved IsEdit value, such as "1". Later changes to the clone's IsEdit will then no
        ' longer flow into its IsHandCalcEdit.
        bakData.IsHandCalcEdit = Me.IsHandCalcEdit
        bakData.IsShow = Me.IsShow
        bakData.IsTZ = Me.IsTZ
        bakData.IsUnVisible = Me.IsUnVisible
        bakData.IsXmlData = Me.IsXmlData
        bakData.ListStr = Me.ListStr
        bakData.Name = Me.Name
        bakData.NumTag = Me.NumTag
        bakData.OldName = Me.OldName
        bakData.Value = Me.Value
        bakData.ValueMode = Me.ValueMode
        bakData.PropertyName = Me.PropertyName
        bakData.ParameterGroup = Me.ParameterGroup
        bakData.ParameterName = Me.ParameterName
        bakData.GetElementMode = Me.GetElementMode
        Return bakData
    End Function

    ''' <summary>
    ''' The text includes only the naming and grouping properties, so two parameters that differ
    ''' only in their flags print the same.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return $"Name:{Name},Value:{Value},PropertyName:{PropertyName},ParameterGroup:{ParameterGroup},ParameterName:{ParameterName}"
    End Function
End Class


''' <summary>
''' This is the root of the project, specialty and system tree.
''' </summary>
Public Class SystemHierarchy

    ''' <summary>
    ''' 获取或者设置项目信息
    ''' </summary>
    ''' <returns></returns>
    <XmlElement(ElementName:="Project")>
    Public Property ProjectList As List(Of Speci_System_Project)
End Class

Public Class Speci_System_Project

    ''' <summary>
    ''' 项目名称
    ''' </summary>
    ''' <returns></returns>
    <XmlAttribute("Name")>
    Public Property Name As String

    ''' <summary>
    ''' 项目ID
    ''' </summary>
    ''' <returns></returns>
    <XmlAttribute("ID")>
    Public Property ID As Integer


    ''' <summary>
    ''' Specialties appear as repeated Speciality child elements of each Project element.
    ''' </summary>
    <XmlElement(ElementName:="Speciality")>
    Public Property SpecialityList As List(Of Speci_System_Speciality)
End Class

Public Class Speci_System_Speciality
    ''' <summary>
    ''' 专业名称
    ''' </summary>
    ''' <returns></returns>
    <XmlAttribute("Name")>
    Public Property Name As String

    ''' <summary>
    ''' 专业ID
    ''' </summary>
    ''' <returns></returns>
    <XmlAttribute("ID")>
    Public Property ID As Integer


    ''' <summary>
    ''' Systems appear as repeated System child elements of each Speciality element.
    ''' </summary>
    <XmlElement(ElementName:="System")>
    Public Property SystemList As List(Of Speci_System_System)

End Class

''' <summary>
''' This is the leaf of the hierarchy, with attributes only. The system's name is stored in the Type
''' attribute.
''' </summary>
Public Class Speci_System_System
    ''' <summary>
    ''' 系统ID
    ''' </summary>
    ''' <returns></returns>
    <XmlAttribute("ID")>
    Public Property ID As Integer

    ''' <summary>
    ''' 系统名称
    ''' </summary>
    ''' <returns></returns>
    <XmlAttribute("Type")>
    Public Property Type As String

    ''' <summary>
    ''' 系统编码
    ''' </summary>
    ''' <returns></returns>
    <XmlAttribute("Code")>
    Public Property Code As String
End Class

'<summary>
'项目属性输出格式控制
'</summary>
Public Class ClassProertyFormatConvert

    ''' <summary>
    ''' Each entry appears as a repeated ClassProertyFormat element under the root.
    ''' </summary>
    <XmlElement(ElementName:="ClassProertyFormat")>
    Public Property ClassProertyFormatList As List(Of ClassProertyFormat)

End Class

''' <summary>
''' This is one named control group holding the property items it formats.
''' </summary>
Public Class ClassProertyFormat
    <XmlElement(ElementName:="ClassProertyFormatItem")>
    Public Property ClassProertyFormatItemtList As List(Of ClassProertyFormatItem)
    ''''<summary>
    ''''控制类型
    ''''</summary>
    <XmlAttribute("Name")>
    Public Property Name As String
End Class


''' <summary>
''' This maps one property name to a format string, together with the logic entries attached to it.
''' </summary>
Public Class ClassProertyFormatItem
    'sector wall  pipe hvac waterdistribution wire tray cable
    ''''<summary>
    ''''控制属性名
    ''''</summary>
    <XmlAttribute("Name")>
    Public Property Name As String
    ''''<summary>
    ''''控制格式
    ''''</summary>
    <XmlAttribute("Format")>
    Public Property Format As String

    ''' <summary>
    ''' Logic entries appear as repeated ClassProertyFormatItemLogic child elements of the item.
    ''' </summary>
    <XmlElement(ElementName:="ClassProertyFormatItemLogic")>
    Public Property ClassProertyFormatItemLogicItemtList As List(Of ClassProertyFormatItemLogic)

End Class


''' <summary>
''' This is a name and value pair plus a combination mode that belongs to one format item.
''' </summary>
Public Class ClassProertyFormatItemLogic

    ''''<summary>
    ''''添加属性
    ''''</summary>
    <XmlAttribute("Name")>
    Public Property Name As String
    ''''<summary>
    ''''添加属性值
    ''''</summary>
    <XmlAttribute("Value")>
    Public Property Value As String

    ''' <summary>
    ''' 逻辑控制（0并集，1交集，2交集并且大小截面只能有一项）
    ''' </summary>
    <XmlAttribute("Logic")>
    Public Property Logic As Integer = 0
End Class

''' <summary>
''' This holds the rule and parameter lists for one province. Bill and quota settings are kept in
''' parallel pairs of lists.
''' </summary>
Public Class CompuationRulesDataModel


    ''' <summary>
    ''' 省份包含所有专业及个性化规则
    ''' </summary>
    Public Property Province As String

    ''' <summary>
    ''' 全局的工程量计算规则
    ''' </summary>
    Public Property BillRulesData As List(Of CalcuRulesModel)
    ''' <summary>
    ''' 全局的定额计算规则
    ''' </summary>
    Public Property QuotaRulesData As List(Of CalcuRulesModel)

    ''' <summary>
    ''' 工程量+清单，软件参数设置
    ''' </summary>
    Public Property BillCalculationParametersData As List(Of CalculationParametersModel)

    ''' <summary>
    ''' 定额，软件参数设置
    ''' </summary>
    Public Property QuotaCalculationParametersData As List(Of CalculationParametersModel)
    ''' <summary>
    ''' 输出属性配置
    ''' </summary>
    ''' <returns></returns>
    Public Property BillCalculationProjectOutputData As List(Of CalculationProjectOutputModel)
    ''' <summary>
    ''' This is the quota counterpart of BillCalculationProjectOutputData.
    ''' </summary>
    Public Property QuotaCalculationProjectOutputData As List(Of CalculationProjectOutputModel)

    ''' <summary>
    ''' This builds a new model with new list objects, filled by calling each element's own
    ''' CopyModel. Adding to or removing from the copy's lists leaves the source lists unchanged.
    ''' </summary>
    Public Function CopyModel() As CompuationRulesDataModel
        Dim model As New CompuationRulesDataModel
        model.Province = Me.Province

        ' A list that is Nothing stays Nothing in the copy, while an empty list becomes a new
        ' empty list. The copy therefore keeps the difference between "absent" and "empty".
        If (Not BillCalculationParametersData Is Nothing) Then
            model.BillCalculationParametersData = New List(Of CalculationParametersModel)
            For Each par In BillCalculationParametersData
                model.BillCalculationParametersData.Add(par.CopyModel)
            Next
        End If
        If (Not QuotaCalculationParametersData Is Nothing) Then
            model.QuotaCalculationParametersData = New List(Of CalculationParametersModel)
            For Each par In QuotaCalculationParametersData
                model.QuotaCalculationParametersData.Add(par.CopyModel)
            Next
        End If

        If (Not BillRulesData Is Nothing) Then
            model.BillRulesData = New List(Of CalcuRulesModel)
            For Each par In BillRulesData
                model.BillRulesData.Add(par.CopyModel)
            Next
        End If
        If (Not QuotaRulesData Is Nothing) Then
            model.QuotaRulesData = New List(Of CalcuRulesModel)
            For Each par In QuotaRulesData
                model.QuotaRulesData.Add(par.CopyModel)
            Next
        End If

        If (Not BillCalculationProjectOutputData Is Nothing) Then
            model.BillCalculationProjectOutputData = New List(Of CalculationProjectOutputModel)
            For Each par In BillCalculationProjectOutputData
                model.BillCalculationProjectOutputData.Add(par.CopyModel)
            Next
        End If
        If (Not QuotaCalculationProjectOutputData Is Nothing) Then
            model.QuotaCalculationProjectOutputData = New List(Of CalculationProjectOutputModel)
            For Each par In QuotaCalculationProjectOutputData
                model.QuotaCalculationProjectOutputData.Add(par.CopyModel)
            Next
        End If

        Return model
    End Function

    ''' <summary>
    ''' This empties the six lists in place instead of replacing them. Any code holding references
    ''' to these lists sees them become empty, but lists produced earlier by CopyModel are separate
    ''' and stay intact.
    ''' </summary>
    Public Sub Clear()
        Me.Province = String.Empty

        ' Each Clear call requires its list to be non-Nothing. A model whose lists were never
        ' assigned throws a NullReferenceException here.
        Me.BillCalculationParametersData.Clear()
        Me.BillRulesData.Clear()
        Me.BillCalculationProjectOutputData.Clear()

        Me.QuotaCalculationParametersData.Clear()
        Me.QuotaRulesData.Clear()
        Me.QuotaCalculationProjectOutputData.Clear()
    End Sub

    ''' <summary>
    ''' Newtonsoft uses this constructor when deserializing. All lists start as Nothing until the
    ''' JSON supplies them.
    ''' </summary>
    <JsonConstructor>
    Public Sub New()

    End Sub
End Class
