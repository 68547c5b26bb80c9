' Holds the data for one preview entry: a list of CAD elements plus string properties whose labels
' come from Description attributes in System.ComponentModel. Number is computed from the element
' list rather than stored by callers, so it follows additions and removals.
Imports System.ComponentModel

Public Class PreviewTypeDataClass
    ''' <summary>
    ''' Public and created with the object, so callers add elements directly, and Number counts them
    ''' on each read.
    ''' </summary>
    Public CadElems As New List(Of CadElement)
    Private _size As String
    Private _changeType As String
    Private _elmenType As String
    Private _offset As String
    Private _poly As String
    Private _number As String
    Private _name As String

    <Description("名称")>
    Public Property Name As String
        Get
            Return _name
        End Get
        Set(value As String)
            _name = value
        End Set
    End Property

    <Description("墙厚（mm）")>
    Public Property Poly As String
        Get
            Return _poly
        End Get
        Set(value As String)
            _poly = value
        End Set
    End Property
    <Description("墙类型")>
    Public Property ChangeType As String
        Get
            Return _changeType
        End Get
        Set(value As String)
            _changeType = value
        End Set
    End Property
    <Description("族类型")>
    Public Property ElmenType As String
        Get
            Return _elmenType
        End Get
        Set(value As String)
            _elmenType = value
        End Set
    End Property

    ''' <summary>
    ''' Private, so only this class reads it; a null or empty value becomes "50" on read and is
    ''' stored, so later reads return "50" until it is set again.
    ''' </summary>
    <Description("顶部偏移")>
    Private Property Offset As String
        Get
            If String.IsNullOrEmpty(_offset) Then
                _offset = "50"
            End If
            Return _offset
        End Get
        Set(value As String)
            _offset = value
        End Set
    End Property
    ''' <summary>
    ''' Each read rewrites _number from the current count, so three elements give "3" and an empty
    ''' list gives "0".
    ''' </summary>
    <Description("数量")>
    Public ReadOnly Property Number As String
        Get
            _number = CStr(CadElems.Count)
            Return _number
        End Get
    End Property

    Public Sub New()

    End Sub

End Class
