' Holds two kinds of lookup tables: pipe diameters keyed by pipe material, wire cross-section area
' and a range of wire counts, and sprinkler pipe diameters keyed by risk level and a range of
' sprinkler-head counts. Each row class keeps a start/end count pair whose setters refuse to let
' the bounds cross, shows that pair as editable text, and sorts through IComparable. Each model
' keeps its rows in a private list that it hands to AzProjConfigModel through Item. It fills the
' list from one of two XML layouts (InitByXmlNode, or ReadXmlNode for what WriteXmlNode writes)
' and answers lookups by scanning the list in its current order.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports RaldaZa.AzBase3D
Imports RaldaZa.NetExtension

Namespace AzData.CalcParameter

#Region "管径参数"
    ''' <summary>
    ''' 配管配线施工情况下，配管管径数据信息
    ''' </summary>
    <XmlRoot("Diameter")>
    Public Class PipeDiameterDataA
        Implements IComparable(Of PipeDiameterDataA)

        ''' <summary>
        ''' A new row starts as material SC, area 2.5, diameter 15 and wire count 1～4; AddByMaterial
        ''' keeps this 1～4 range when the material has no rows yet.
        ''' </summary>
        Private _wiringArea As Double = 2.5
        Private _pipeDiameter As Double = 15
        Private _pipeMaterial As String = "SC"
        Private _startWiringCount As Byte = 1
        Private _endWiringCount As Byte = 4

        ''' <summary>
        ''' 指示配管的材质信息
        ''' </summary>
        <XmlAttribute("Material")>
        <DisplayName("材质")>
        <Description("指示配管的材质信息")>
        Public Property PipeMaterial As String
            Get
                Return _pipeMaterial
            End Get
            Set(value As String)
                ' Material is stored trimmed and upper-cased, so " sc " becomes "SC". An empty
                ' result shows a message and keeps the previous material instead of throwing.
                value = UCase(value.Trim)
                If value.Length = 0 Then
                    MessageBox.Show("配管材质不能为空", "提示")
                    Return
                End If

                If (value = _pipeMaterial) Then Exit Property
                _pipeMaterial = value
            End Set
        End Property
        ''' <summary>
        ''' 指示当前配管管径对应的配线根数起始值
        ''' </summary>
        <XmlIgnore(), Browsable(False)>
        Public Property StartWiringCount As Byte
            Get
                Return _startWiringCount
            End Get
            Set(value As Byte)
                ' A start above the current end is ignored silently, so a range is raised by
                ' setting EndWiringCount first: from 1～4, Start=6 alone is dropped, but End=8 then
                ' Start=6 gives 6～8.
                If value <= _endWiringCount Then _startWiringCount = value
            End Set
        End Property
        ''' <summary>
        ''' 指示当前配管管径对应的配线根数终止值
        ''' </summary>
        <XmlIgnore(), Browsable(False)>
        Public Property EndWiringCount As Byte
            Get
                Return _endWiringCount
            End Get
            Set(value As Byte)
                ' Mirror guard: an end below the current start is ignored silently.
                If value >= _startWiringCount Then _endWiringCount = value
            End Set
        End Property
        ''' <summary>
        ''' 指示当前配管管径对应的配线根数范围，格式为1或1～5
        ''' </summary>
        <XmlAttribute("WiringCount")>
        <DisplayName("配线根数")>
        <Browsable(True)>
        <Description("指示当前配管管径对应的配线根数范围，格式为1或1～5")>
        Public Property WiringCount As String
            Get
                ' A single count prints as "3" and a range as "2～4"; the setter parses this text
                ' back because any one non-digit may separate the bounds.
                If _startWiringCount = _endWiringCount Then
                    Return _startWiringCount.ToString
                Else
                    Return $"{_startWiringCount}～{_endWiringCount}"
                End If
            End Get
            Set(value As String)
                value = value.Trim
                '配线数只有一个值
                If Text.RegularExpressions.Regex.IsMatch(value, "^\d+$") Then
                    ' A bare number sets both bounds, so "3" gives 3～3. Zero and values above 255
                    ' only show a message and leave the range unchanged.
                    If CInt(value) < 1 Then
                        MessageBox.Show("配线根数必须是大于等于1的整数", "提示")
                        Exit Property
                    End If
                    Dim by As Byte
                    If Byte.TryParse(value, by) Then
                        _startWiringCount = by
                        _endWiringCount = by
                    Else
                        MessageBox.Show("配线根数最大值不能超过255", "提示")
                        Exit Property
                    End If
                Else
                    ' Needs two numbers without leading zeros and exactly one non-digit between
                    ' them, e.g. "2～4" or "2-4"; "2 ～ 4" does not match, and the setter then
                    ' returns with no message. The fields are written directly, bypassing the
                    ' Start/End guards, so a valid range may move anywhere in one step.
                    Dim matchRange = Text.RegularExpressions.Regex.Match(value, "^(?<A>[1-9]\d*)\D(?<B>[1-9]\d*)$")
                    '配线数为一个范围值，如2～4
                    If matchRange.Success Then
                        Dim by1, by2 As Byte
                        If Byte.TryParse(matchRange.Groups!A.Value, by1) AndAlso Byte.TryParse(matchRange.Groups!B.Value, by2) Then
                            If by1 > by2 Then
                                MessageBox.Show("配线根数起始值不能大于终止值。", "提示")
                            Else
                                _startWiringCount = by1
                                _endWiringCount = by2
                            End If
                        Else
                            MessageBox.Show("配线根数最大值不能超过255。", "提示")
                        End If
                    End If
                End If
            End Set
        End Property
        ''' <summary>
        ''' 指示当前配管管径对应的配线截面面积值，单位：mm² 
        ''' </summary>
        <XmlAttribute("WiringArea")>
        <DisplayName("配线面积")>
        <Description("指示当前配管管径对应的配线截面面积值，单位：mm² ")>
        Public Property WiringArea As Double
            Get
                Return _wiringArea
            End Get
            Set(value As Double)
                ' Negative areas throw rather than show a message, so a negative area in XML makes
                ' InitByXmlNode return False.
                If value = _wiringArea Then Return
                If value < 0 Then
                    Throw New Exception("配线截面面积值不能小于0！")
                Else
                    _wiringArea = value
                End If
            End Set
        End Property
        ''' <summary>
        ''' 指示在当前配管材质、配线根数、配线规格组合下的配管管径取值
        ''' </summary>
        <XmlAttribute("Value")>
        <DisplayName("管径")>
        <Description("指示在当前配管材质、配线根数、配线规格组合下的配管管径取值")>
        Public Property PipeDiameter As Double
            Get
                Return _pipeDiameter
            End Get
            Set(value As Double)
                ' Zero or negative diameters only show a message and keep the previous value,
                ' which is 15 on a new row.
                If value <= 0 Then
                    MessageBox.Show("配管管径值必须大于0", "提示")
                Else
                    _pipeDiameter = value
                End If

            End Set
        End Property

        Public Overrides Function ToString() As String
            ' Gives e.g. "SC:1～4,2.5"; the diameter is not included.
            Return $"{_pipeMaterial}:{WiringCount},{_wiringArea.ToString}"
        End Function

        ''' <summary>
        ''' Orders by material, then area, then diameter, then start count, so after sorting each
        ''' material's rows sit together, grouped by area. End counts are not compared.
        ''' </summary>
        Private Function IComparable_CompareTo(other As PipeDiameterDataA) As Integer Implements IComparable(Of PipeDiameterDataA).CompareTo
            Dim resultTmp As Integer = _pipeMaterial.CompareTo(other._pipeMaterial)
            If resultTmp <> 0 Then Return resultTmp

            resultTmp = _wiringArea.CompareTo(other._wiringArea)
            If resultTmp <> 0 Then Return resultTmp

            resultTmp = _pipeDiameter.CompareTo(other._pipeDiameter)
            If resultTmp <> 0 Then Return resultTmp

            resultTmp = _startWiringCount.CompareTo(other._startWiringCount)
            Return resultTmp
        End Function
    End Class
    ''' <summary>
    ''' 配管配线施工方式，采用“钢管”施工时的管径参数信息
    ''' </summary>
    <XmlRoot("Parameter")>
    Partial Public Class PipeDiameterModelA
        Inherits AzProjConfigModel

        ''' <summary>
        ''' The base class reaches this list through Item; its order is the search order of
        ''' GetPipeDiameter.
        ''' </summary>
        Private _dataItems As New List(Of PipeDiameterDataA)

        Protected Overrides ReadOnly Property Item As System.Collections.IList
            Get
                Return _dataItems
            End Get
        End Property

        Public Overrides ReadOnly Property DataName As String
            Get
                Return "配管管径"
            End Get
        End Property

        Protected Overrides ReadOnly Property DataType As Type
            Get
                Return GetType(PipeDiameterDataA)
            End Get
        End Property

        <XmlAttribute("参数类型")>
        Public Overrides ReadOnly Property FormatType As String
            Get
                Return "A"
            End Get
        End Property

        ''' <summary>
        ''' Reads the layout whose code name is in a 规范名称 attribute and appends each child as a row
        ''' to any rows already present. A missing or non-numeric WiringArea or Value fails implicit
        ''' conversion and the method returns False, keeping the rows added before it.
        ''' </summary>
        Public Overrides Function InitByXmlNode(nodeXml As XmlElement) As Boolean
            Try
                Me.CodeName = nodeXml.GetAttribute("规范名称")
                For Each nodeI As XmlElement In nodeXml.ChildNodes
                    Dim item As New PipeDiameterDataA
                    item.PipeMaterial = nodeI.GetAttribute("Material")
                    item.WiringArea = nodeI.GetAttribute("WiringArea")
                    item.WiringCount = nodeI.GetAttribute("WiringCount")
                    item.PipeDiameter = nodeI.GetAttribute("Value")
                    _dataItems.Add(item)
                Next
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' 向管径体系中添加一组新的配线根数起始值与终止值的数据
        ''' </summary>
        ''' <param name="pipeMaterial">配管材质</param>
        ''' <returns>新添加的项目索引值</returns>
        Public Function AddByMaterial(pipeMaterial As String) As Integer
            '获取指定材质、指定配线根数起止值的最大的配线根数
            Dim wiringCountMax As Integer =
                (From dataObj As PipeDiameterDataA In _dataItems
                 Where dataObj.PipeMaterial = UCase(pipeMaterial.Trim)
                 Select dataObj.EndWiringCount).DefaultIfEmpty().Max
            '新建一个配管管径数据对象
            Dim newItem As New PipeDiameterDataA
            newItem.PipeMaterial = pipeMaterial
            ' wiringCountMax is the highest end count for this material in upper case. It is 0
            ' when no item has that material.
            If wiringCountMax > 0 Then
                ' End is set before Start so the start guard accepts the new value: with a highest
                ' end of 4, by is 5, End goes 4→5, then Start 1→5, giving a row "5".
                Dim by As Byte = Byte.MaxValue
                Byte.TryParse((wiringCountMax + 1).ToString, by)
                newItem.EndWiringCount = by
                newItem.StartWiringCount = by
            End If
            _dataItems.Add(newItem)
            ' After sorting, IndexOf finds this same object, since the row class does not override
            ' Equals, and returns its new position.
            _dataItems.Sort()
            Return _dataItems.IndexOf(newItem)
        End Function

        ''' <summary>
        ''' 查询指定配管材质、配线根数、配线截面面积方式组合下的配管管径值
        ''' </summary>
        Public Function GetPipeDiameter(pipeMaterial As String, wiringArea As Double, wiringCount As Byte) As Double
            ' Returns the diameter of the first row in list order whose inclusive count range
            ' holds wiringCount, whose area is within 0.1 of wiringArea and whose material equals
            ' pipeMaterial exactly, case included. Example: rows SC 2.5 1～4 and SC 2.5 5～6; asking
            ' SC, 2.55, 5 skips the first on count and returns the second's diameter. Returns -1
            ' if nothing matches.
            For Each item As PipeDiameterDataA In _dataItems
                If wiringCount < item.StartWiringCount OrElse wiringCount > item.EndWiringCount Then Continue For
                If Math.Abs(item.WiringArea - wiringArea) < 0.1 AndAlso item.PipeMaterial = pipeMaterial Then
                    Return item.PipeDiameter
                End If
            Next
            Return -1
        End Function

        Public Overrides Sub Sort()
            _dataItems.Sort()
        End Sub

        ''' <summary>
        ''' Reads the layout WriteXmlNode writes, with the code name in CodeName. Rows are appended,
        ''' and conversion errors reach the caller since nothing is caught here.
        ''' </summary>
        Friend Overrides Sub ReadXmlNode(nodeXml As XmlElement)
            Me.CodeName = nodeXml.GetAttribute("CodeName")
            For Each nodeI As XmlElement In nodeXml.ChildNodes
                Dim item As New PipeDiameterDataA
                item.PipeMaterial = nodeI.GetAttribute("Material")
                item.WiringCount = nodeI.GetAttribute("WiringCount")
                item.WiringArea = nodeI.GetAttribute("WiringArea")
                item.PipeDiameter = nodeI.GetAttribute("Value")
                _dataItems.Add(item)
            Next
        End Sub
        Friend Overrides Sub WriteXmlNode(nodeParent As XmlElement)
            ' WiringCount goes out in its text form, e.g. "2～4", which the WiringCount setter
            ' parses back on read.
            Dim cModel = nodeParent.OwnerDocument.CreateElement("Parameter")
            cModel.SetAttribute("DataName", Me.DataName)
            cModel.SetAttribute("FormatType", Me.FormatType)
            cModel.SetAttribute("CodeName", Me.CodeName)
            For Each item As PipeDiameterDataA In _dataItems
                Dim itemXml = nodeParent.OwnerDocument.CreateElement("Diameter")
                itemXml.SetAttribute("Material", item.PipeMaterial)
                itemXml.SetAttribute("WiringCount", item.WiringCount)
                itemXml.SetAttribute("WiringArea", item.WiringArea.ToString)
                itemXml.SetAttribute("Value", item.PipeDiameter.ToString)
                cModel.AppendChild(itemXml)
            Next
            nodeParent.AppendChild(cModel)
        End Sub

    End Class
#End Region

#Region "喷淋管管径"
    ''' <summary>
    ''' 喷淋管管径参数信息
    ''' </summary>
    <XmlRoot("Diameter")>
    Public Class SprayConduitDiameterDataA
        Implements IComparable(Of SprayConduitDiameterDataA)

        ''' <summary>
        ''' A new row covers 0～1 with diameter 25; Nothing gives 0 for the UInt16 start and the zero
        ''' value for RiskLevel.
        ''' </summary>
        Private _diameter As Double = 25
        Private _startSprinklerCount As UInt16 = Nothing
        Private _endSprinklerCount As UInt16 = 1

        ''' <summary>
        ''' 指示该条数据所属的管径体系，是中危、严重、轻危
        ''' </summary>
        <XmlAttribute("RiskLevel")>
        <DisplayName("危险等级")>
        <Description("喷淋系统所属的危险等级")>
        Public Property RiskLevel As SprayRiskLevel = Nothing

        ''' <summary>
        ''' 指示当前管径支管最小喷淋头个数
        ''' </summary>
        <XmlAttribute("StartCount")>
        <Browsable(False)>
        Public Property StartSprinklerCount As UInt16
            Get
                Return _startSprinklerCount
            End Get
            Set(value As UInt16)
                ' Same guards as the pipe rows: a start above the end, or an end below the start,
                ' is ignored silently.
                If value <= _endSprinklerCount Then _startSprinklerCount = value
            End Set
        End Property

        ''' <summary>
        ''' 指示当前管径支管最大喷淋头个数
        ''' </summary>
        <XmlAttribute("EndCount")>
        <Browsable(False)>
        Public Property EndSprinklerCount As UInt16
            Get
                Return _endSprinklerCount
            End Get
            Set(value As UInt16)
                If value >= _startSprinklerCount Then _endSprinklerCount = value
            End Set
        End Property

        ''' <summary>
        ''' 指示当前管径支管所包含的喷淋头数目
        ''' </summary>
        <XmlIgnore()>
        <DisplayName("喷淋头个数")>
        <Description("当前管径的喷淋管管径所适用的喷淋头个数范围")>
        Public Property CountRange As String
            Get
                ' A range prints with the start exclusive and the end inclusive, e.g. "0＜个数≤3".
                If _startSprinklerCount = _endSprinklerCount Then
                    Return _startSprinklerCount.ToString
                Else
                    Return $"{_startSprinklerCount}＜个数≤{_endSprinklerCount}"
                End If
            End Get
            Set(value As String)
                ' A bare number sets both bounds; other text must match AzRegex.RgxValueRange,
                ' whose groups A and C become start and end. This setter throws on bad text or
                ' start above end, and both branches bypass the guards.
                If Text.RegularExpressions.Regex.IsMatch(value, "^\d+$") Then
                    _startSprinklerCount = value
                    _endSprinklerCount = value
                Else
                    Dim result = AzRegex.RgxValueRange.Match(value.Trim)
                    If result.Success Then
                        If CUShort(result.Groups!A.Value) > CUShort(result.Groups!C.Value) Then
                            Throw New Exception("喷淋头终止个数须大于等于起始个数！")
                        Else
                            _startSprinklerCount = CUShort(result.Groups!A.Value)
                            _endSprinklerCount = CUShort(result.Groups!C.Value)
                        End If
                    Else
                        Throw New Exception("喷淋头个数输入格式不正确，格式如：0＜个数≤3！")
                    End If
                End If
            End Set
        End Property
        ''' <summary>
        ''' 指示当前管径支管包含的喷淋头个数所确定的喷淋管管径值
        ''' </summary>
        <XmlAttribute("Value")>
        <DisplayName("管径(mm)")>
        <Description("当前喷淋头个数范围所确定的喷淋管管径值")>
        Public Property Diameter As Double
            Get
                Return _diameter
            End Get
            Set(value As Double)
                ' Zero or negative diameters are ignored silently.
                If value > 0 Then
                    _diameter = value
                End If
            End Set
        End Property

        Private Function IComparable_CompareTo(other As SprayConduitDiameterDataA) As Integer Implements IComparable(Of SprayConduitDiameterDataA).CompareTo
            ' Only start counts are compared, so sorting orders rows of all risk levels together.
            Return _startSprinklerCount.CompareTo(other._startSprinklerCount)
        End Function
    End Class
    ''' <summary>
    ''' 喷淋管管径参数
    ''' </summary>
    <XmlRoot("Parameter")>
    Partial Public Class SprayConduitDiameterModelA
        Inherits AzProjConfigModel

        Private _dataItems As New List(Of SprayConduitDiameterDataA)

        Protected Overrides ReadOnly Property Item As System.Collections.IList
            Get
                Return _dataItems
            End Get
        End Property
        Public Overrides ReadOnly Property DataName As String
            Get
                Return "喷淋管径"
            End Get
        End Property

        Protected Overrides ReadOnly Property DataType As Type
            Get
                Return GetType(SprayConduitDiameterDataA)
            End Get
        End Property

        Public Overrides ReadOnly Property FormatType As String
            Get
                Return "A"
            End Get
        End Property


        Public Function CopyFrom(sourceModel As SprayConduitDiameterModelA) As Boolean
            If sourceModel.Equals(Me) Then Return True
            Return sourceModel.CopyTo(Me)
        End Function
        Public Function DeepClone() As SprayConduitDiameterModelA
            Dim destModel As New SprayConduitDiameterModelA
            Me.CopyTo(CType(destModel, AzProjConfigModel))
            Return destModel
        End Function
        ''' <summary>
        ''' 获取指定危险等级的喷淋管径对应关系
        ''' </summary>
        Public Function GetDiameterMapping(riskLevel As SprayRiskLevel) As Dictionary(Of Integer, Double)
            ' Expands each row of the requested level into one entry per count from start to end,
            ' both included. A count covered by two rows keeps the diameter of the row earlier in
            ' the list. Example: rows 0～1→25 and 1～3→32 give 0→25, 1→25, 2→32, 3→32.
            Dim mapping As New Dictionary(Of Integer, Double)
            For Each item As SprayConduitDiameterDataA In _dataItems
                If item.RiskLevel = riskLevel Then
                    Dim startCount = item.StartSprinklerCount
                    Dim endCount = item.EndSprinklerCount
                    For i As UInt16 = startCount To endCount
                        If mapping.ContainsKey(i) Then Continue For
                        mapping.Add(i, item.Diameter)
                    Next
                End If
            Next
            Return mapping
        End Function

        ''' <summary>
        ''' Reads a nested layout: each child's element name must be an exact SprayRiskLevel member
        ''' name, and its children are rows of that level. An unknown name or a bad number returns
        ''' False, and rows already added stay in the list.
        ''' </summary>
        Public Overrides Function InitByXmlNode(nodeXml As XmlElement) As Boolean
            Try
                Me.CodeName = nodeXml.GetAttribute("规范名称")
                For Each nodeI As XmlElement In nodeXml.ChildNodes
                    Dim xRiskLevel = CType([Enum].Parse(GetType(SprayRiskLevel), nodeI.Name), SprayRiskLevel)
                    For Each nodeJ As XmlElement In nodeI.ChildNodes
                        Dim tmpItem As New SprayConduitDiameterDataA
                        With tmpItem
                            .RiskLevel = xRiskLevel
                            ' End is set first so that any ordered pair is accepted: a new row is
                            ' 0～1, so End=3 then Start=2 gives 2～3, whereas Start=2 first would be
                            ' dropped. If start is above end, start stays 0.
                            .EndSprinklerCount = CUShort(nodeJ.GetAttribute("EndCount"))
                            .StartSprinklerCount = CUShort(nodeJ.GetAttribute("StartCount"))
                            .Diameter = CDbl(nodeJ.GetAttribute("Value"))
                        End With
                        _dataItems.Add(tmpItem)
                    Next
                Next
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Overrides Sub Sort()
            _dataItems.Sort()
        End Sub

        Friend Overrides Sub ReadXmlNode(nodeXml As XmlElement)
            ' This reader clears the list first, so reading replaces all rows.
            _dataItems.Clear()
            Me.CodeName = nodeXml.GetAttribute("CodeName")
            Dim strHasEnt As String
            For Each nodeJ As XmlElement In nodeXml.ChildNodes
                Dim tmpItem As New SprayConduitDiameterDataA
                With tmpItem
                    strHasEnt = nodeJ.GetAttribute("RiskLevel")
                    ' If the text cannot be parsed, RiskLevel gets the enum's zero value and
                    ' nothing is raised.
                    [Enum].TryParse(strHasEnt, .RiskLevel)
                    .EndSprinklerCount = CUShort(nodeJ.GetAttribute("EndCount"))
                    .StartSprinklerCount = CUShort(nodeJ.GetAttribute("StartCount"))
                    .Diameter = CDbl(nodeJ.GetAttribute("Value"))
                End With
                _dataItems.Add(tmpItem)
            Next
        End Sub

        Friend Overrides Sub WriteXmlNode(nodeParent As XmlElement)
            ' Writes a flat layout with one Diameter child per row carrying its RiskLevel name;
            ' ReadXmlNode reads this layout, not InitByXmlNode.
            Dim cModel = nodeParent.OwnerDocument.CreateElement("Parameter")
            cModel.SetAttribute("DataName", Me.DataName)
            cModel.SetAttribute("FormatType", Me.FormatType)
            cModel.SetAttribute("CodeName", Me.CodeName)
            For Each item As SprayConduitDiameterDataA In _dataItems
                Dim itemXml = nodeParent.OwnerDocument.CreateElement("Diameter")
                itemXml.SetAttribute("RiskLevel", item.RiskLevel.ToString)
                itemXml.SetAttribute("StartCount", item.StartSprinklerCount.ToString)
                itemXml.SetAttribute("EndCount", item.EndSprinklerCount.ToString)
                itemXml.SetAttribute("Value", item.Diameter.ToString)
                cModel.AppendChild(itemXml)
            Next
            nodeParent.AppendChild(cModel)
        End Sub
    End Class
#End Region
End Namespace
