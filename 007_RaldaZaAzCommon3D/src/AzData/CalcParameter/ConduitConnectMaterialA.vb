' Describes one pipe material for XML serialization as a "Material" element, with the name as a
' "Name" attribute and its connection types as repeated "ConnectType" child elements. The setters
' normalize text before storing it, and instances sort by material name.
Imports System.ComponentModel
Imports RaldaZa.AzBase3D
Imports RaldaZa.NetExtension

Namespace AzData.CalcParameter
    <Xml.Serialization.XmlRoot("Material")>
    Public Class ConduitConnectMaterialA
        Implements IComparable(Of ConduitConnectMaterialA)


        Private _keyword As String = ""

        ''' <summary>
        ''' 获取或设置管道材质关键字。
        ''' </summary>
        Public Property Keyword As String
            Get
                Return _keyword
            End Get
            Set(value As String)
                ' Only surrounding whitespace is removed; unlike Material, a blank keyword is
                ' stored as an empty string.
                _keyword = value.Trim()
            End Set
        End Property

        ''' <summary>
        ''' This default stays in place when a loaded or assigned name is blank.
        ''' </summary>
        Private _material As String = "PPR"

        ''' <summary>
        ''' 获取或设置当前的管道材质名称。
        ''' </summary>
        <DisplayName("材质")>
        <Description("适用当前连接方式的管道材质")>
        <Xml.Serialization.XmlAttribute("Name")>
        Public Property Material As String
            Get
                Return _material
            End Get
            Set(value As String)
                ' Names are trimmed and upper-cased, so lookups must upper-case too. Blank input
                ' is ignored and keeps the previous name.
                value = value.Trim()
                If String.IsNullOrEmpty(value) Then
                    Return
                End If
                _material = UCase(value)
            End Set
        End Property

        ''' <summary>
        ''' There is no setter, so deserialization adds ConnectType elements to this existing list.
        ''' </summary>
        Private _connectTypeItem As New List(Of ConduitConnectTypeDataA)

        ''' <summary>
        ''' 获取使用当前材质的管道连接方式集
        ''' </summary>
        <DisplayName("连接方式")>
        <Description("使用当前材质的管道连接方式集")>
        <Xml.Serialization.XmlElement("ConnectType")>
        Public ReadOnly Property ConnectTypeItem As List(Of ConduitConnectTypeDataA)
            Get
                Return _connectTypeItem
            End Get
        End Property

        ''' <summary>
        ''' Stored names are already upper-cased, so "pe" and "PE" compare equal, and "PE" sorts
        ''' before "PPR".
        ''' </summary>
        Private Function _
            IComparable_CompareTo(
                ByVal other As ConduitConnectMaterialA) _
            As Integer Implements IComparable(Of ConduitConnectMaterialA).CompareTo

            ' Orders materials by name for sorting.
            Return Me.Material.CompareTo(other.Material)
        End Function
    End Class
End Namespace
