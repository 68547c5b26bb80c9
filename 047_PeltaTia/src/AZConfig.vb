' Describes, as classes for XmlSerializer, the layout of a configuration document whose root
' element is AZConfig. Reading starts at AZConfig and goes down through its five child elements:
' parameter definitions under Root, unit factors, classification keys, specialties and a project
' hierarchy. Each public read/write property maps to an XML attribute or element, and private
' fields stay out of the XML. Lists tagged with XmlElement are written as repeated child elements
' with no wrapping element.
Imports System.Xml.Serialization

<XmlRoot("AZConfig")>
Public Class AZConfig
    ''' <summary>
    ''' These backing fields are created up front, so a new AZConfig already has these three
    ''' sections to fill. SpecialtysPro and SystemHierarchyPro have no initializer and stay Nothing
    ''' unless their elements are read or the properties are set.
    ''' </summary>
    Dim _xmlModel As New XmlModel
    Dim _unitConvert As New UnitConvert
    Dim _classificationKeyConvert As New ClassificationKeyConvert

    ''' <summary>
    ''' The element name Root differs from the property name, so a document carries
    ''' &lt;Root&gt;&lt;Params .../&gt;&lt;/Root&gt; directly under AZConfig.
    ''' </summary>
    <XmlElement(ElementName:="Root")>
    Property XmlModelPro As XmlModel
        Get
            Return _xmlModel
        End Get
        Set(value As XmlModel)
            _xmlModel = value
        End Set
    End Property

    <XmlElement(ElementName:="UnitConvert")>
    Property UnitConvertPro As UnitConvert
        Get
            Return _unitConvert
        End Get
        Set(value As UnitConvert)
            _unitConvert = value
        End Set
    End Property

    <XmlElement(ElementName:="ClassificationKeyConvert")>
    Property ClassificationKeyConvertPro As ClassificationKeyConvert
        Get
            Return _classificationKeyConvert
        End Get
        Set(value As ClassificationKeyConvert)
            _classificationKeyConvert = value
        End Set
    End Property

    <XmlElement(ElementName:="Specialtys")>
    Property SpecialtysPro As Specialtys

    <XmlElement(ElementName:="SystemHierarchy")>
    Property SystemHierarchyPro As SystemHierarchy
End Class

Public Class Specialtys
    ''' <summary>
    ''' Each SpecialtyItem element sits directly inside Specialtys, for example
    ''' &lt;Specialtys&gt;&lt;SpecialtyItem Name="..." OrderId="1"/&gt;&lt;/Specialtys&gt;. With no
    ''' such element, the list stays Nothing.
    ''' </summary>
    <XmlElement(ElementName:="SpecialtyItem")>
    Public Property SpecialtyItemList As List(Of SpecialtyItem)
End Class

Public Class SpecialtyItem
    <XmlAttribute("Name")>
    Public Property Name As String
    <XmlAttribute("OrderId")>
    Public Property OrderId As Integer
    <XmlElement(ElementName:="ClassificationItem")>
    Public Property ClassificationItemList As List(Of ClassificationItem)

End Class
Public Class ClassificationItem
    <XmlAttribute("Name")>
    Public Property Name As String
    <XmlAttribute("GroupName")>
    Public Property GroupName As String
End Class

Public Class ClassificationKeyConvert
    <XmlElement(ElementName:="ClassificationKey")>
    Public Property ClassificationKeyList As List(Of ClassificationKey)
End Class

Public Class ClassificationKey
    <XmlAttribute("Name")>
    Public Property Name As String
    <XmlAttribute("Speciality")>
    Public Property Speciality As String
    <XmlAttribute("GroupName")>
    Public Property GroupName As String
    <XmlAttribute("OrderId")>
    Public Property OrderId As Integer
    <XmlAttribute("KeyWord")>
    Public Property KeyWord As String
End Class


Public Class PropertyCalss
    <Xml.Serialization.XmlAttribute("Name")>
    Public Property Name As String
    <Xml.Serialization.XmlAttribute("Value")>
    Public Property Value As Double = 0
End Class

Public Class UnitConvert
    <XmlElement(ElementName:="Unit")>
    Public Property UnitList As New List(Of Unit)
End Class

Public Class Unit
    <XmlAttribute("Name")>
    Public Property Name As String

    <XmlElement(ElementName:="Factor")>
    Public Property FactorList As New List(Of Factor)
End Class

Public Class Factor
    <XmlAttribute("Name")>
    Public Property Name As String

    <XmlAttribute("Value")>
    Public Property Value As Double = 0
End Class

Public Class XmlModel
    Private _paramTypeList As New List(Of ParamType)
    <XmlElement(ElementName:="Params")>
    Public Property ParamTypeList As List(Of ParamType)
        Get
            Return _paramTypeList
        End Get
        Set(value As List(Of ParamType))
            _paramTypeList = value
        End Set
    End Property
End Class

Public Class ParamType
    <XmlAttribute("Name")>
    Public Property Name As String
    <XmlAttribute("GUID")>
    Public Property GUID As String
    <XmlAttribute("Id")>
    Public Property Id As String
    <XmlAttribute("IsType")>
    Public Property IsType As String = "否"
    <XmlAttribute("Speciality")>
    Public Property Speciality As String

    <XmlElement(ElementName:="Param")>
    Public Property ParamPropertyList As New List(Of ParamProperty)
End Class
Public Class ParamProperty

    <XmlAttribute("Name")>
    Public Property Name As String
    <XmlAttribute("OldName")>
    Public Property OldName As String = ""
    <XmlAttribute("Value")>
    Public Property Value As String = ""
    <XmlAttribute("List")>
    Public Property ListStr As String = Nothing

    Dim _strList As New List(Of String)
    ''' <summary>
    ''' XmlIgnore keeps this value out of the XML, so it exists only in memory.
    ''' </summary>
    <XmlIgnore()>
    Public Property UpdateListStr As String

    ''' <summary>
    ''' Like IsType, each of the flags below defaults to "否" through its backing field, and an
    ''' absent attribute leaves that default in place.
    ''' </summary>
    Dim _isEdit As String = "否"
    <XmlAttribute("IsEdit")>
    Public Property IsEdit As String
        Get
            Return _isEdit
        End Get
        Set(value As String)
            _isEdit = value
        End Set
    End Property

    Dim _isExport As String = "否"
    <XmlAttribute("IsExport")>
    Public Property IsExport As String
        Get
            Return _isExport
        End Get
        Set(value As String)
            _isExport = value
        End Set
    End Property

    Dim _isTZ As String = "否"
    <XmlAttribute("IsTZ")>
    Public Property IsTZ As String
        Get
            Return _isTZ
        End Get
        Set(value As String)
            _isTZ = value
        End Set
    End Property

    Dim _numTag As String = "否"
    <XmlAttribute("NumTag")>
    Public Property NumTag As String
        Get
            Return _numTag
        End Get
        Set(value As String)
            _numTag = value
        End Set
    End Property


End Class

Public Class SystemHierarchy
    ''' <summary>
    ''' Projects are repeated Project elements under SystemHierarchy, each with Name and integer ID
    ''' attributes and its own repeated Speciality children.
    ''' </summary>
    <XmlElement(ElementName:="Project")>
    Public Property ProjectList As List(Of Speci_System_Project)
End Class

Public Class Speci_System_Project
    <XmlAttribute("Name")>
    Public Property Name As String
    <XmlAttribute("ID")>
    Public Property ID As Integer
    <XmlElement(ElementName:="Speciality")>
    Public Property SpecialityList As List(Of Speci_System_Speciality)
End Class
