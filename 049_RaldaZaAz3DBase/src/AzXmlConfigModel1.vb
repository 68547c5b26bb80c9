' Maps an XML configuration document rooted at AZConfig onto a tree of classes for XmlSerializer.
' The root holds subject-type parameter groups, unit conversion factors, merge keys, specialties
' and a hierarchy section. Each list property is marked XmlElement, so its items appear as
' repeated child elements directly under the parent, with no wrapping element. ParamType carries
' the only behaviour: it flattens its Param children into a name-to-value dictionary and copies
' itself together with its Params.
Imports System.Xml.Serialization

''' <summary>
''' AZ配置模型
''' </summary>
<XmlRoot("AZConfig")>
Public Class AzXmlConfigModel1
    '版本号
    <XmlAttribute(AttributeName:="Version")>
    Public Property Version As String = "1.0"

    '科目分类
    <XmlElement(ElementName:="Root")>
    Public Property CPTTypeModelPro As CptTypeModel = New CptTypeModel

    '属性格式转换
    <XmlElement(ElementName:="ClassProertyFormatConvert")>
    Public Property ClassProertyFormatConvert As ClassProertyFormatConvert

    '单位转换
    <XmlElement(ElementName:="UnitConvert")>
    Public Property UnitConvertPro As UnitConvert = New UnitConvert

    '归并项
    <XmlElement(ElementName:="ClassificationKeyConvert")>
    Public Property ClassificationKeyConvertPro As ClassificationKeyConvert = New ClassificationKeyConvert

    '专业
    <XmlElement(ElementName:="Specialtys")>
    Public Property SpecialtysPro As Specialtys


    '层级关系
    <XmlElement(ElementName:="SystemHierarchy")>
    Public Property SystemHierarchyPro As SystemHierarchy


End Class

#Region "专业设置"
''' <summary>
'''专业
''' </summary>
Public Class Specialtys
    ''' <summary>
    ''' Each SpecialtyItem child element of Specialtys is read straight into this list.
    ''' </summary>
    <XmlElement(ElementName:="SpecialtyItem")>
    Public Property SpecialtyItemList As List(Of SpecialtyItem)
End Class

Public Class SpecialtyItem

    <XmlAttribute(AttributeName:="Name")>
    Public Property Name As String
    ''' <summary>
    ''' When the OrderId attribute is omitted, the default of 0 stays in place.
    ''' </summary>
    <XmlAttribute(AttributeName:="OrderId")>
    Public Property OrderId As Integer = 0
    <XmlElement(ElementName:="ClassificationItem")>
    Public Property ClassificationItemList As List(Of ClassificationItem)

    ''' <summary>
    ''' Gives Name as the text form of the item, for example when it is shown in a list.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class

Public Class ClassificationItem

    ''' <summary>
    ''' This public property has no Xml attribute, so XmlSerializer writes and reads it as an Id
    ''' child element rather than as an attribute.
    ''' </summary>
    Public Property Id As Integer
    <XmlAttribute(AttributeName:="Name")>
    Public Property Name As String
    <XmlAttribute(AttributeName:="GroupName")>
    Public Property GroupName As String
    <XmlAttribute(AttributeName:="RuleId")>
    Public Property RuleId As String


    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class

#End Region

#Region "归并转换"
''' <summary>
'''归并项
''' </summary>
Public Class ClassificationKeyConvert
    <XmlElement(ElementName:="ClassificationKey")>
    Public Property ClassificationKeyList As List(Of ClassificationKey)
End Class

Public Class ClassificationKey

    <XmlAttribute(AttributeName:="Name")>
    Public Property Name As String
    <XmlAttribute(AttributeName:="Speciality")>
    Public Property Speciality As String
    <XmlAttribute(AttributeName:="GroupName")>
    Public Property GroupName As String

    ''' <summary>
    ''' The attribute text must parse as an integer, or deserialization fails.
    ''' </summary>
    <XmlAttribute(AttributeName:="OrderId")>
    Public Property OrderId As Integer

    <XmlAttribute(AttributeName:="KeyWord")>
    Public Property KeyWord As String


End Class

''' <summary>
'''归并转换项
''' </summary>
Public Class PropertyCalss
    <XmlAttribute(AttributeName:="Name")>
    Public Property Name As String
    ''' <summary>
    ''' Value stays 0 when the attribute is missing. Otherwise its text must parse as a Double.
    ''' </summary>
    <XmlAttribute(AttributeName:="Value")>
    Public Property Value As Double = 0
End Class

#End Region

#Region "单位转换"
''' <summary>
'''单位转换
''' </summary>
Public Class UnitConvert

    ''' <summary>
    '''单位列表
    ''' </summary>
    <XmlElement(ElementName:="Unit")>
    Public Property UnitList As New List(Of Unit)
End Class

''' <summary>
'''单位
''' </summary>
Public Class Unit
    <XmlAttribute(AttributeName:="Name")>
    Public Property Name As String
    ''' <summary>
    '''转换因子
    ''' </summary>
    <XmlElement(ElementName:="Factor")>
    Public Property FactorList As New List(Of Factor)
End Class

''' <summary>
'''转换因子
''' </summary>
Public Class Factor
    <XmlAttribute(AttributeName:="Name")>
    Public Property Name As String
    ''' <summary>
    ''' The factor's numeric value, read from the attribute as a Double. It is 0 when the attribute
    ''' is absent.
    ''' </summary>
    <XmlAttribute(AttributeName:="Value")>
    Public Property Value As Double = 0

End Class

#End Region

#Region "Cpt配置"
''' <summary>
'''CPT类型
''' </summary>
Public Class CptTypeModel
    ''' <summary>
    ''' Each Params element under Root becomes one ParamType in this list, in document order.
    ''' </summary>
    <XmlElement(ElementName:="Params")>
    Public Property ParamTypeList As New List(Of ParamType)
End Class

Public Class ParamType
    <XmlAttribute(AttributeName:="Name")>
    Public Property Name As String
    <XmlAttribute(AttributeName:="GUID")>
    Public Property GUID As String
    ''' <summary>
    ''' The Integer value is stored in the String field m_Id and converted on each get and set.
    ''' </summary>
    <XmlAttribute(AttributeName:="Id")>
    Public Property Id As Integer
        Get
            Return Me.m_Id
        End Get
        Set(ByVal value As Integer)
            Me.m_Id = value
        End Set
    End Property

    Private m_Id As String
    ''' <summary>
    ''' Kept as text, and defaults to "1" when the attribute is absent.
    ''' </summary>
    <XmlAttribute(AttributeName:="IsType")>
    Public Property IsType As String = "1"


    <XmlAttribute(AttributeName:="OrderId")>
    Public Property OrderId As Integer = 0

    <XmlAttribute(AttributeName:="Speciality")>
    Public Property Speciality As String
    <XmlAttribute(AttributeName:="Unit")>
    Public Property Unit As String

    <XmlAttribute(AttributeName:="NewGuid")>
    Public Property NewGuid As String


    ''' <summary>
    ''' Created by the initializer, so Clone and ParamPropertyToDictionary can loop over it without
    ''' a Nothing check.
    ''' </summary>
    <XmlElement(ElementName:="Param")>
    Public Property ParamPropertyList As New List(Of ParamProperty)

    ''' <summary>
    ''' Builds a lookup keyed by Param name. When names repeat, the first one wins: Params A=1 then
    ''' A=2 give A mapped to 1.
    ''' </summary>
    Public Function ParamPropertyToDictionary() As Dictionary(Of String, String)
        Dim pDicData As New Dictionary(Of String, String)

        For Each proty As ParamProperty In Me.ParamPropertyList

            ' Without this check, Dictionary.Add would throw on the second Param with the same
            ' name.
            If Not pDicData.ContainsKey(proty.Name) Then
                pDicData.Add(proty.Name, proty.Value)
            End If
        Next
        Return pDicData
    End Function
    ''' <summary>
    ''' Copies each attribute value into a new ParamType, then adds p.Clone results rather than the
    ''' original Param objects.
    ''' </summary>
    Public Function Clone() As ParamType
        Dim n As New ParamType
        n.GUID = Me.GUID
        n.Id = Me.Id
        n.IsType = Me.IsType

        n.Name = Me.Name
        n.NewGuid = Me.NewGuid
        n.OrderId = Me.OrderId
        n.Speciality = Me.Speciality
        n.Unit = Me.Unit
        ' The new list starts empty from its initializer, so it ends with one clone per source
        ' Param, in the same order.
        For Each p As ParamProperty In Me.ParamPropertyList
            n.ParamPropertyList.Add(p.Clone)
        Next

        Return n
    End Function


End Class


#End Region
