Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.Serialization

Namespace AzData.CalcParameter
    ' The cooling pipe (copper) diameter table of HVAC projects: rows of gas pipe and liquid pipe diameters. The first
    ' commit lacks both classes; they are written from CalculateParameter, HvacKindProject and HvacParameterEdit
    ' (grid columns GasDiameter and FluidDiameter), in the manner of the other calculation parameter models.

    ''' <summary>
    ''' 冷媒管径数据：一组气管、液管管径
    ''' </summary>
    <XmlRoot("Diameter")>
    Public Class AirConditionPipeDataA
        Implements IComparable(Of AirConditionPipeDataA)

        ''' <summary>
        ''' A new row is a 15.88 gas / 9.52 liquid pair.
        ''' </summary>
        Private _gasDiameter As Double = 15.88
        Private _fluidDiameter As Double = 9.52

        <XmlAttribute("GasDiameter")>
        <DisplayName("气管管径(mm)")>
        <Description("冷媒管中气管的管径，必须为大于0的数值")>
        Public Property GasDiameter As Double
            Get
                Return _gasDiameter
            End Get
            Set(value As Double)
                If value > 0 Then _gasDiameter = value
            End Set
        End Property

        <XmlAttribute("FluidDiameter")>
        <DisplayName("液管管径(mm)")>
        <Description("冷媒管中液管的管径，必须为大于0的数值")>
        Public Property FluidDiameter As Double
            Get
                Return _fluidDiameter
            End Get
            Set(value As Double)
                If value > 0 Then _fluidDiameter = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return $"{_gasDiameter}/{_fluidDiameter}"
        End Function

        ''' <summary>
        ''' Orders by gas diameter, then liquid diameter.
        ''' </summary>
        Private Function CompareTo(other As AirConditionPipeDataA) As Integer Implements IComparable(Of AirConditionPipeDataA).CompareTo
            Dim result = _gasDiameter.CompareTo(other._gasDiameter)
            If result <> 0 Then Return result
            Return _fluidDiameter.CompareTo(other._fluidDiameter)
        End Function
    End Class

    ''' <summary>
    ''' 冷媒管径(铜管)计算参数
    ''' </summary>
    <XmlRoot("Parameter")>
    Public Class AirConditionPipeModelA
        Inherits AzProjConfigModel

        Private ReadOnly _dataItems As New List(Of AirConditionPipeDataA)

        Protected Overrides ReadOnly Property Item As IList
            Get
                Return _dataItems
            End Get
        End Property

        Public Overrides ReadOnly Property DataName As String
            Get
                Return "冷媒管径"
            End Get
        End Property

        Protected Overrides ReadOnly Property DataType As Type
            Get
                Return GetType(AirConditionPipeDataA)
            End Get
        End Property

        Public Overrides ReadOnly Property FormatType As String
            Get
                Return "A"
            End Get
        End Property

        ''' <summary>
        ''' 添加一行默认管径，返回排序后该行的位置
        ''' </summary>
        Public Overloads Function Add() As Integer
            Return Add(New AirConditionPipeDataA())
        End Function

        Public Overrides Function InitByXmlNode(nodeXml As XmlElement) As Boolean
            Try
                ReadXmlNode(nodeXml)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Overrides Sub Sort()
            _dataItems.Sort()
        End Sub

        ''' <summary>
        ''' Reads the layout that WriteXmlNode produces; rows are appended.
        ''' </summary>
        Friend Overrides Sub ReadXmlNode(nodeXml As XmlElement)
            CodeName = nodeXml.GetAttribute("CodeName")
            For Each nodeDiameter As XmlElement In nodeXml.ChildNodes
                Dim dataObj As New AirConditionPipeDataA
                Dim value As Double
                If Double.TryParse(nodeDiameter.GetAttribute("GasDiameter"), value) Then dataObj.GasDiameter = value
                If Double.TryParse(nodeDiameter.GetAttribute("FluidDiameter"), value) Then dataObj.FluidDiameter = value
                _dataItems.Add(dataObj)
            Next
        End Sub

        Friend Overrides Sub WriteXmlNode(nodeParent As XmlElement)
            Dim nodeDataType As XmlElement = nodeParent.OwnerDocument.CreateElement("Parameter")
            nodeDataType.SetAttribute("DataName", DataName)
            nodeDataType.SetAttribute("FormatType", FormatType)
            nodeDataType.SetAttribute("CodeName", CodeName)
            For Each dataObj In _dataItems
                Dim nodeDiameter As XmlElement = nodeParent.OwnerDocument.CreateElement("Diameter")
                nodeDiameter.SetAttribute("GasDiameter", dataObj.GasDiameter.ToString)
                nodeDiameter.SetAttribute("FluidDiameter", dataObj.FluidDiameter.ToString)
                nodeDataType.AppendChild(nodeDiameter)
            Next
            nodeParent.AppendChild(nodeDataType)
        End Sub
    End Class
End Namespace
