' Groups the pipe materials used for one system type when choosing a pipe connection method.
' MaterialItem is the live list that XML serialization reads and fills. Name lookups upper-case
' the search text first, and systems sort by the numeric order of their AzSystemType value.
Imports System.ComponentModel
Imports RaldaZa.AzBase3D
Imports RaldaZa.NetExtension

Namespace AzData.CalcParameter
    ''' <summary>
    ''' 定义管道连接方式按系统类型划分的配置参数类。
    ''' </summary>
    <Xml.Serialization.XmlRoot("System")>
    Public Class ConduitConnectSystemA
        Implements IComparable(Of ConduitConnectSystemA)


        Private _materialItem As New List(Of ConduitConnectMaterialA)()

        ''' <summary>
        ''' 获取当前系统的管道材质数据集
        ''' </summary>
        <Xml.Serialization.XmlElement("Material")>
        <Browsable(False)>
        Public ReadOnly Property MaterialItem As List(Of ConduitConnectMaterialA)
            Get
                Return _materialItem
            End Get
        End Property


        Public Function GetMaterialData(material As String) As ConduitConnectMaterialA

            ' The search text is upper-cased but the stored Material is compared as it is, so only
            ' upper-case stored names can match. A Nothing argument throws.
            material = material.ToUpper()
            For Each dataObj In _materialItem
                If dataObj.Material = material Then
                    Return dataObj
                End If
            Next
            Return Nothing
        End Function


        <Xml.Serialization.XmlAttribute("Name")>
        <DisplayName("系统类型")>
        <Description("适用当前管道连接方式的管道所属系统类型")>
        Public Property SystemType As AzSystemType = AzSystemType.未定义

        Private Function _
            IComparable_CompareTo(
                ByVal other As ConduitConnectSystemA) _
            As Integer Implements IComparable(Of ConduitConnectSystemA).CompareTo

            ' Compares the enum values, so sorting follows the order in which AzSystemType
            ' declares its members.
            Return SystemType.CompareTo(other.SystemType)
        End Function


        ''' <summary>
        ''' 指示指定管道材质名称是否已存在
        ''' </summary>
        ''' <param name="material">管道材质名称</param>
        ''' <returns>存在则返回True，不存在则返回False</returns>
        Public Function IsExitMaterialName(material As String) As Boolean

            ' Uses the same upper-casing rule as GetMaterialData, so the two methods agree on what
            ' counts as an existing name.
            material = material.ToUpper()
            For Each materialObj In MaterialItem

                If materialObj.Material <> material Then
                    Continue For
                End If
                Return True
            Next
            Return False
        End Function
    End Class

End Namespace
