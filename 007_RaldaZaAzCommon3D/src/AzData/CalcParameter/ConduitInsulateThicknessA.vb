' Maps pipe diameter ranges to insulation thickness per system. ConduitInsulateThicknessDataA
' holds one StartSize＜D≤EndSize range and its thickness, ConduitInsulateSystemA groups ranges
' under an AzSystemType, and ConduitInsulateThicknessModelA keeps the list of systems for the
' project configuration base class. The range setters keep StartSize below EndSize, which is why
' every loader assigns EndSize first. ReadXmlNode and WriteXmlNode share one element layout, Add
' appends a range continuing from the current maximum, and GetThickness returns the first
' containing range's thickness, or 0.
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports RaldaZa.AzBase3D

Namespace AzData.CalcParameter
    ''' <summary>
    ''' 管道保温厚度数据结构
    ''' </summary>
    <XmlRoot("Thickness")>
    Public Class ConduitInsulateThicknessDataA
        Implements IComparable(Of ConduitInsulateThicknessDataA)

#Region "数据成员和属性"

        ''' <summary>
        ''' Defaults give a new range 0＜D≤200 with 15 mm thickness; the first range Add creates for
        ''' a new system keeps them.
        ''' </summary>
        Private _startSize As UShort = 0, _endSize As UShort = 200
        Private _thickness As Double = 15

        <XmlAttribute("EndSize")>
        <Browsable(False)>
        Public Property EndSize As UShort
            Get
                Return _endSize
            End Get
            Set(value As UShort)
                ' Values not above the current start are silently ignored, so with start 0 an
                ' EndSize of 0 is dropped.
                If value > _startSize Then
                    _endSize = value
                End If
            End Set
        End Property

        <XmlAttribute("StartSize")>
        <Browsable(False)>
        Public Property StartSize As UShort
            Get
                Return _startSize
            End Get
            Set(value As UShort)
                ' Ignored unless below the current end: with the default end 200, assigning 300
                ' leaves the start at 0, which is why callers set EndSize before StartSize.
                If value < _endSize Then
                    _startSize = value
                End If
            End Set
        End Property

        <XmlIgnore()>
        <DisplayName("管径(mm)")>
        <Description("管道尺寸范围，用于指示一定范围的管径的管道保温厚度取值")>
        Public Property SizeRange As String
            Get
                ' Shown as, for example, 0＜D≤200, with a full-width less-than sign.
                Return CStr(_startSize) & "＜D≤" & CStr(_endSize)
            End Get
            Set(value As String)
                ' Text that does not match AzRegex.RgxIntValueRange is ignored without a message;
                ' on a match, groups A and C are taken as start and end.
                Dim mtchA As Match = AzRegex.RgxIntValueRange.Match(value.Trim)

                If mtchA.Success Then
                    Dim intStart As UShort, intEnd As UShort

                    ' Both fields are written directly, bypassing the property setters, so a range
                    ' can move past its old end in one step. From 0–200, groups 300 and 400 give
                    ' 300–400, whereas setting StartSize to 300 alone would be refused.
                    If UShort.TryParse(mtchA.Groups("A").Value, intStart) AndAlso
                       UShort.TryParse(mtchA.Groups("C").Value, intEnd) Then
                        If intStart < intEnd Then
                            _startSize = intStart
                            _endSize = intEnd
                        Else
                            MessageBox.Show("输入不合法，管径的起始值必须小于终止值。", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        ' Reached whenever either group fails to parse as UShort, which includes
                        ' values above 65535.
                        MessageBox.Show("输入不合法，管径最大值不能超过" & CStr(UShort.MaxValue), "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End Set
        End Property

        <XmlAttribute("Value")>
        <DisplayName("保温厚度(mm)")>
        <Description("管道保温厚度值，该值必须为大于0的数值，单位：mm")>
        Public Property Thickness As Double
            Get
                Return _thickness
            End Get
            Set(value As Double)
                ' Zero, negative values and NaN fail this test and leave the previous thickness.
                If value > 0 Then
                    _thickness = value
                End If
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Orders ranges by StartSize only; List.Sort reaches this private method through the
        ''' interface.
        ''' </summary>
        Private Function CompareTo(other As ConduitInsulateThicknessDataA) As Integer Implements IComparable(Of ConduitInsulateThicknessDataA).CompareTo
            Return _startSize.CompareTo(other._startSize)
        End Function
    End Class

    ''' <summary>
    ''' 管道的保温厚度系统设置
    ''' </summary>
    <XmlRoot("System")>
    Public Class ConduitInsulateSystemA
        Implements IComparable(Of ConduitInsulateSystemA)

#Region "数据成员和属性"

        Private ReadOnly _insulateThicknesses As New List(Of ConduitInsulateThicknessDataA)

        <XmlAttribute("Name")>
        <DisplayName("系统")>
        <Description("适用当前保温厚度取值的管道所属系统")>
        Public Property SystemType As AzSystemType = AzSystemType.未定义

        <XmlElement("Thickness")>
        <Browsable(False)>
        Public ReadOnly Property InsulateThicknessItem As List(Of ConduitInsulateThicknessDataA)
            Get
                Return _insulateThicknesses
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Sorts by the underlying numeric value of AzSystemType.
        ''' </summary>
        Private Function CompareTo(other As ConduitInsulateSystemA) As Integer Implements IComparable(Of ConduitInsulateSystemA).CompareTo
            Return Me.SystemType.CompareTo(other.SystemType)
        End Function
    End Class

    ''' <summary>
    ''' 管道的保温厚度取值参数模型
    ''' </summary>
    <XmlRoot("Parameter")>
    Public Class ConduitInsulateThicknessModelA
        Inherits AzProjConfigModel

#Region "数据成员和属性"

        ' 数据源
        Private ReadOnly _dataItems As New List(Of ConduitInsulateSystemA)

        Protected Overrides ReadOnly Property Item As IList
            Get
                Return _dataItems
            End Get
        End Property

        Public Overrides ReadOnly Property DataName As String
            Get
                Return "管道保温厚度"
            End Get
        End Property

        Protected Overrides ReadOnly Property DataType As Type
            Get
                Return GetType(ConduitInsulateSystemA)
            End Get
        End Property

        Public Overrides ReadOnly Property FormatType As String
            Get
                Return "A"
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Unlike ReadXmlNode, this takes each system type from the child element's tag name, does
        ''' not clear existing items or read CodeName, and returns False on any exception, keeping
        ''' the systems read so far.
        ''' </summary>
        Public Overrides Function InitByXmlNode(nodeXml As XmlElement) As Boolean
            Try
                Dim itemSystem As ConduitInsulateSystemA,
                    itemIT As ConduitInsulateThicknessDataA

                For Each xmlSystem As XmlElement In nodeXml.ChildNodes
                    itemSystem = New ConduitInsulateSystemA
                    System.Enum.TryParse(xmlSystem.Name, itemSystem.SystemType)
                    For Each xmlIT As XmlElement In xmlSystem.ChildNodes
                        itemIT = New ConduitInsulateThicknessDataA
                        itemIT.EndSize = xmlIT.GetAttribute("EndSize")
                        itemIT.StartSize = xmlIT.GetAttribute("StartSize")
                        itemIT.Thickness = xmlIT.GetAttribute("Value")

                        itemSystem.InsulateThicknessItem.Add(itemIT)
                    Next

                    _dataItems.Add(itemSystem)
                Next

                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Adds one range to a system and returns its index. A new system gets the default 0–200 at
        ''' 15 mm. An existing one gets a range 10 wide starting at its largest EndSize, for example
        ''' 200–210, or 0–10 if it has no ranges yet.
        ''' </summary>
        Public Function Add(systemType As AzSystemType) As Integer
            Dim dataThickness As ConduitInsulateThicknessDataA = New ConduitInsulateThicknessDataA
            Dim dataSystem As ConduitInsulateSystemA = GetSystemData(systemType)

            If dataSystem Is Nothing Then
                dataSystem = New ConduitInsulateSystemA
                dataSystem.SystemType = systemType

                _dataItems.Add(dataSystem)
            Else
                Dim dataSize As Integer = 0

                If dataSystem.InsulateThicknessItem.Count > 0 Then
                    dataSize = dataSystem.InsulateThicknessItem.Max(Function(dataObj) dataObj.EndSize)
                End If

                ' EndSize is set first so that StartSize passes its below-end check. If the sum
                ' exceeds 65535, TryParse writes 0 back, which EndSize rejects; StartSize is then
                ' rejected too, and the range stays 0–200.
                UShort.TryParse(dataSize + 10, dataThickness.EndSize)
                dataThickness.StartSize = dataSize

            End If

            dataSystem.InsulateThicknessItem.Add(dataThickness)

            ' The index refers to the list before any Sort call.
            Return dataSystem.InsulateThicknessItem.Count - 1
        End Function

        Public Function GetSystemData(systemType As AzSystemType) As ConduitInsulateSystemA
            For Each dataSystem In _dataItems
                If dataSystem.SystemType = systemType Then
                    Return dataSystem
                End If
            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' Returns 0 when the system is missing or when no range satisfies StartSize &lt; diameter
        ''' ≤ EndSize. With ranges 0–200 and 200–210, a diameter of 200 falls in the first. Ranges
        ''' are checked in list order, so with overlaps the earliest wins.
        ''' </summary>
        Public Function GetThickness(systemType As AzSystemType, diameter As Double) As Double
            Dim systemData As ConduitInsulateSystemA = GetSystemData(systemType)

            If systemData Is Nothing Then
                Return 0
            Else
                For Each dataThickness As ConduitInsulateThicknessDataA In systemData.InsulateThicknessItem
                    If dataThickness.StartSize < diameter AndAlso
                       dataThickness.EndSize >= diameter Then
                        Return dataThickness.Thickness
                    End If
                Next

                Return 0
            End If
        End Function

        ''' <summary>
        ''' Only the systems are reordered; each system's ranges keep their insertion order, which
        ''' is the order GetThickness checks.
        ''' </summary>
        Public Overrides Sub Sort()
            _dataItems.Sort()
        End Sub

        Friend Overrides Sub ReadXmlNode(nodeXml As XmlElement)
            ' Clearing first makes a reload replace the data rather than append to it; exceptions
            ' from casts or conversions are not caught here.
            _dataItems.Clear()

            Me.CodeName = nodeXml.GetAttribute("CodeName")

            Dim itemSystem As ConduitInsulateSystemA,
                itemIT As ConduitInsulateThicknessDataA

            For Each xmlSystem As XmlElement In nodeXml.ChildNodes
                itemSystem = New ConduitInsulateSystemA
                System.Enum.TryParse(xmlSystem.GetAttribute("Name"), itemSystem.SystemType)
                For Each xmlIT As XmlElement In xmlSystem.ChildNodes
                    itemIT = New ConduitInsulateThicknessDataA
                    itemIT.EndSize = xmlIT.GetAttribute("EndSize")
                    itemIT.StartSize = xmlIT.GetAttribute("StartSize")
                    itemIT.Thickness = xmlIT.GetAttribute("Value")

                    itemSystem.InsulateThicknessItem.Add(itemIT)
                Next

                _dataItems.Add(itemSystem)
            Next
        End Sub

        ''' <summary>
        ''' 写入XML节点
        ''' </summary>
        ''' <param name="nodeParent">父节点</param>
        Friend Overrides Sub WriteXmlNode(nodeParent As XmlElement)
            Dim domConfig As XmlDocument = nodeParent.OwnerDocument
            Dim nodeParameter As XmlElement = domConfig.CreateElement("Parameter")

            nodeParameter.SetAttribute("DataName", Me.DataName)
            nodeParameter.SetAttribute("FormatType", Me.FormatType)
            nodeParameter.SetAttribute("CodeName", Me.CodeName)

            Dim nodeSystem As XmlElement,
                nodeThickness As XmlElement

            ' Writes the same System Name and Thickness StartSize, EndSize and Value attributes
            ' that ReadXmlNode reads, so the output loads back into the same structure.
            For Each dataSystem As ConduitInsulateSystemA In _dataItems
                nodeSystem = domConfig.CreateElement("System")
                nodeSystem.SetAttribute("Name", dataSystem.SystemType.ToString)

                For Each dataThickness In dataSystem.InsulateThicknessItem
                    nodeThickness = domConfig.CreateElement("Thickness")
                    nodeThickness.SetAttribute("StartSize", dataThickness.StartSize.ToString)
                    nodeThickness.SetAttribute("EndSize", dataThickness.EndSize.ToString)
                    ' Thickness is formatted by Double.ToString in the current culture.
                    nodeThickness.SetAttribute("Value", dataThickness.Thickness.ToString)

                    nodeSystem.AppendChild(nodeThickness)
                Next

                nodeParameter.AppendChild(nodeSystem)
            Next

            nodeParent.AppendChild(nodeParameter)
        End Sub

    End Class
End Namespace
