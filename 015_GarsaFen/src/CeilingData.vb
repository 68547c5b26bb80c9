' Holds a Revit element's editable attributes for a property grid, giving each a Chinese display
' name, a category and a PropertyOrder number. Setters change only the backing fields. SetValue
' writes a named parameter onto m_Elem in doc, so both public fields must be assigned before it
' runs. PropertyOrderAttribute just carries its integer. DecorateDataClass is a plain record of id
' and name strings.
Imports System.ComponentModel
Imports RevitLibIxreVik

Public Class CeilingDataClass
    Public m_Elem As Autodesk.Revit.DB.Element
    Public doc As Autodesk.Revit.DB.Document

    Protected _SGDLX As String = ""
    Protected _Number As String = ""
    Protected _BeiZhu As String = ""
    Protected _LouCeng As String = ""
    Protected _YangShi As Color = Color.Black

    ''' <summary>
    ''' PropertyOrder numbers run 1 to 5 over the five properties, so LouCeng takes 2 although it is
    ''' declared fourth.
    ''' </summary>
    <DisplayName("施工段类型")>
    <Category("属性")>
    <PropertyOrder(1)>
    Public Property SGDLX() As String
        Get
            Return _SGDLX
        End Get
        Set(ByVal value As String)
            _SGDLX = value
        End Set
    End Property

    <DisplayName("顺序号")>
    <Category("属性")>
    <PropertyOrder(3)>
    Public Property Number() As String
        Get
            Return _Number
        End Get
        Set(ByVal value As String)
            _Number = value
        End Set
    End Property

    <DisplayName("备注")>
    <Category("属性")>
    <PropertyOrder(4)>
    Public Property BeiZhu() As String
        Get
            Return _BeiZhu
        End Get
        Set(ByVal value As String)
            _BeiZhu = value
        End Set
    End Property

    <DisplayName("楼层选择")>
    <Category("属性")>
    <PropertyOrder(2)>
    Public Property LouCeng() As String
        Get
            Return _LouCeng
        End Get
        Set(ByVal value As String)
            _LouCeng = value
        End Set
    End Property

    <DisplayName("显示样式")>
    <Category("属性")>
    <PropertyOrder(5)>
    Public Property YangShi() As Color
        Get
            Return _YangShi
        End Get
        Set(ByVal value As Color)
            _YangShi = value
        End Set
    End Property
    ''' <summary>
    ''' Revit allows document changes only inside a started transaction, so the parameter write sits
    ''' between Start and Commit.
    ''' </summary>
    Private Sub SetValue(ParamName As String, value As String)
        Dim tran As Autodesk.Revit.DB.Transaction
        tran = New Autodesk.Revit.DB.Transaction(doc, "SetValue")
        tran.Start()
        RevitDBOClass.SetPropertyValue(m_Elem, ParamName, value, doc)
        tran.Commit()
    End Sub
End Class
<AttributeUsage(AttributeTargets.All)>
Public Class PropertyOrderAttribute
    Inherits Attribute
    Private _Oder As Integer
    Public Sub New(ByVal num As Integer)
        _Oder = num
    End Sub
    ''' <summary>
    ''' Returns the number passed to the constructor.
    ''' </summary>
    Public ReadOnly Property oo() As Integer
        Get
            Return _Oder
        End Get
    End Property
End Class
Public Class DecorateDataClass
    Public Property parentId As String
    Public Property Id As String
    Public Property ZsName As String
    Public Property ZsId As String
End Class
