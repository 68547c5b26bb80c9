' Holds the air duct thickness table as a list of materials, each with pressure levels, each with
' size-range rows that give a thickness. The table is filled from either of two XML layouts:
' InitByXmlNode reads one where a row carries a "、"-separated Category list, and ReadXmlNode reads
' the layout that WriteXmlNode produces. Lookups go material → pressure level → first matching
' size row, so row order after Sort decides which thickness wins. The editing methods
' (AddMaterial, Insert, AddThickness, ModifyMaterial, RemoveMaterial) change the shared _dataItems
' list in place. The base class also reads and changes that list through Item.
Imports RaldaZa.AzBase3D
Imports RaldaZa.NetExtension

Namespace AzData.CalcParameter
    <Xml.Serialization.XmlRoot("Parameter")>
    Public Class AirDuctThicknessModelA
        Inherits AzProjConfigModel


        ''' <summary>
        ''' 风管厚度计算参数配置数据项
        ''' </summary>
        Private _dataItems As List(Of AirDuctThicknessMaterialA)


        ''' <summary>
        ''' 初始化 <see cref="AirDuctThicknessModelA" /> 的新实例
        ''' </summary>
        Public Sub New()

            _dataItems = New List(Of AirDuctThicknessMaterialA)()
        End Sub


        ''' <summary>
        ''' Exposes the live _dataItems list to the base class, so Items, Add, Remove, Clear and
        ''' data binding all act on the same list.
        ''' </summary>
        Protected Overrides ReadOnly Property Item As IList
            Get
                Return _dataItems
            End Get
        End Property


        Public Overrides ReadOnly Property DataName As String
            Get
                Return "风管厚度"
            End Get
        End Property


        ''' <summary>
        ''' 获取当前计算参数管理类所配置的数据类型
        ''' </summary>
        Protected Overrides ReadOnly Property DataType As Type
            Get
                Return GetType(AirDuctThicknessMaterialA)
            End Get
        End Property


        Public Overrides ReadOnly Property FormatType As String
            Get
                Return "A"
            End Get
        End Property


        ''' <summary>
        ''' 由XML节点对象初始化当前的数据管理类
        ''' </summary>
        Public Overrides Function InitByXmlNode(nodeXml As Xml.XmlElement) As Boolean

            Try
                ' In this layout the code name comes from the "规范名称" attribute; ReadXmlNode reads
                ' "CodeName" instead.
                CodeName = nodeXml.GetAttribute("规范名称")
                ' Maps each pressure level to its entry for the current material, so rows that
                ' share a level are grouped under one AirDuctThicknessPressureA. The map is
                ' cleared for each material.
                Dim pressureDic As New Dictionary(Of AirDuctPressureLevel, AirDuctThicknessPressureA)
                For Each nodeMaterial As Xml.XmlElement In nodeXml.ChildNodes

                    Dim materialData As New AirDuctThicknessMaterialA
                    ' The element name itself is the material name in this layout.
                    materialData.Material = nodeMaterial.Name
                    pressureDic.Clear()
                    For Each nodeThickness As Xml.XmlElement In nodeMaterial.ChildNodes

                        ' String attributes are converted implicitly; a missing or non-numeric
                        ' value throws, which the Catch turns into False.
                        Dim thicknessData As New AirDuctThicknessDataA With {
                            .EndSize = nodeThickness.GetAttribute("EndSize"),
                            .StartSize = nodeThickness.GetAttribute("StartSize"),
                            .Thickness = nodeThickness.GetAttribute("Value")
                        }
                        If Not String.IsNullOrEmpty(nodeThickness.GetAttribute("CrossSection")) Then
                            Dim crossSectionText = nodeThickness.GetAttribute("CrossSection")
                            ' If the cross-section text does not parse, the row keeps its default
                            ' cross-section.
                            [Enum].TryParse(crossSectionText, thicknessData.CrossSection)
                        End If
                        ' One row can serve several pressure levels. For example, Category="低压、中压"
                        ' adds the same thickness object to both the 低压 and 中压 entries. Text that
                        ' does not parse as a level is skipped.
                        Dim categoryTextArray = nodeThickness.GetAttribute("Category").Split("、")
                        For Each categoryText In categoryTextArray

                            Dim pressureLevel As AirDuctPressureLevel
                            If [Enum].TryParse(categoryText, pressureLevel) = False Then
                                Continue For
                            End If
                            If pressureDic.ContainsKey(pressureLevel) Then
                                pressureDic.Item(pressureLevel).ThicknessItem.Add(thicknessData)
                            Else

                                Dim pressureData As New AirDuctThicknessPressureA()
                                pressureData.PressureLevel = pressureLevel
                                pressureData.ThicknessItem.Add(thicknessData)
                                materialData.PressureItems.Add(pressureData)
                                pressureDic.Add(pressureLevel, pressureData)
                            End If
                        Next
                    Next
                    ' Materials are added without clearing earlier items, so a second call appends
                    ' a second copy of the table.
                    _dataItems.Add(materialData)
                Next
                Return True

            Catch ex As Exception
                ' Materials already added before the failure stay in the list.
                Return False
            End Try
        End Function


        ''' <summary>
        ''' 获取指定名称材质的数据对象
        ''' </summary>
        ''' <param name="material">材质名称</param>
        Public Function GetMaterialData(material As String) As AirDuctThicknessMaterialA

            ' Remembers the first keyword match as a fallback. An exact Material name match
            ' anywhere in the list still wins, even if it comes later.
            Dim result As AirDuctThicknessMaterialA = Nothing
            For Each dataObj As AirDuctThicknessMaterialA In _dataItems

                If dataObj.Material = material Then
                    Return dataObj
                End If
                ' The requested name is tested against the item's Keyword through
                ' StringOperate.IsMatch. Items it rejects are skipped.
                If StringOperate.IsMatch(material, dataObj.Keyword) = False Then
                    Continue For
                End If
                If result Is Nothing Then
                    result = dataObj
                End If
            Next
            Return result
        End Function


        ''' <summary>
        ''' 获取指定名称的风管材料及压力等级的厚度值
        ''' </summary>
        ''' <param name="material">材质名称</param>
        ''' <param name="pressureLevel">风管压力等级</param>
        Public Function GetPressureData(material As String, pressureLevel As AirDuctPressureLevel) As AirDuctThicknessPressureA

            Dim materialObj = GetMaterialData(material)
            If materialObj Is Nothing Then
                Return Nothing
            End If
            ' Returns Nothing when the material is found but has no entry for that pressure level.
            Return materialObj.GetPressureData(pressureLevel)
        End Function


        ''' <summary>
        ''' 添加一个新的材质
        ''' </summary>
        Public Function AddMaterial() As AirDuctThicknessMaterialA

            ' Only names of the exact form 材质<digits> count. For example, 材质1 and 材质3 give 材质4,
            ' and a list with no such names gives 材质1.
            Dim maxValue As Integer
            For Each dataObj In _dataItems
                Dim match = Text.RegularExpressions.Regex.Match(dataObj.Material, "^材质(?<A>\d+)$")
                If match.Success = False Then
                    Continue For
                End If
                maxValue = Math.Max(maxValue, CInt(match.Groups("A").Value))
            Next
            Dim newMaterial As New AirDuctThicknessMaterialA() With {
                .Material = "材质" & (maxValue + 1)
            }
            _dataItems.Add(newMaterial)
            Return newMaterial
        End Function


        ''' <summary>
        ''' 插入一个新的材料到指定的未知
        ''' </summary>
        ''' <param name="oldMaterial">原材料</param>
        ''' <param name="newMaterial">被插入的新材料</param>
        Public Function Insert(oldMaterial As AirDuctThicknessMaterialA, newMaterial As AirDuctThicknessMaterialA) As Boolean

            ' The index is incremented before the compare, so it ends one past the matching item
            ' and the new material goes right after it. If no name matches, the index equals Count
            ' and the material is appended.
            Dim index As Integer = 0
            For Each dataObj In _dataItems

                index += 1
                If dataObj.Material = oldMaterial.Material Then
                    Exit For
                End If
            Next
            _dataItems.Insert(index, newMaterial)
            Return True
        End Function


        ''' <summary>
        ''' 添加一个新的厚度数据
        ''' </summary>
        ''' <param name="material">材质名称</param>
        ''' <param name="pressureLevel">压力等级</param>
        ''' <returns>成功则返回添加后的厚度数据配置参数行，失败则返回-1</returns>
        Public Function AddThickness(material As String, pressureLevel As AirDuctPressureLevel) As Integer

            Dim materialData = GetMaterialData(material)
            If materialData Is Nothing Then
                Return -1
            End If

            Dim thicknessData As New AirDuctThicknessDataA()
            ' A new pressure level gets a row with the default range and thickness of
            ' AirDuctThicknessDataA.
            Dim pressureData = materialData.GetPressureData(pressureLevel)
            If pressureData Is Nothing Then

                pressureData = New AirDuctThicknessPressureA With {
                    .PressureLevel = pressureLevel
                }
                materialData.PressureItems.Add(pressureData)

            Else

                ' The new row continues from the existing rows. For example, with a highest
                ' EndSize of 500 and a highest Thickness of 0.75, the new row covers 500–600 with
                ' a thickness of 1.25.
                Dim maxEndSize As Integer, maxThickness As Double
                If pressureData.ThicknessItem.Count > 0 Then
                    maxEndSize = pressureData.ThicknessItem.Max(Function(dataObj) dataObj.EndSize)
                    maxThickness = pressureData.ThicknessItem.Max(Function(dataObj) dataObj.Thickness)
                End If
                ' If maxEndSize+100 does not fit in a UShort, neither bound is set from
                ' maxEndSize, but the thickness is still raised.
                If UShort.TryParse((maxEndSize + 100).ToString, thicknessData.EndSize) Then
                    thicknessData.StartSize = maxEndSize
                End If
                thicknessData.Thickness = maxThickness + 0.5
            End If
            pressureData.ThicknessItem.Add(thicknessData)
            ' The index is taken before any Sort, so it is the row's position in the list right
            ' after the add.
            Return pressureData.ThicknessItem.Count - 1
        End Function


        ''' <summary>
        ''' 修改材质名称
        ''' </summary>
        ''' <param name="oldMaterialName">原材质名称</param>
        ''' <param name="newMaterialName">新材质名称</param>
        Public Function ModifyMaterial(oldMaterialName As String, newMaterialName As String) As Boolean

            ' The lookup includes keyword matches, so a keyword-matched material can be renamed
            ' even when no material has exactly oldMaterialName.
            Dim materialData = GetMaterialData(oldMaterialName)
            If materialData Is Nothing Then
                Return False
            End If
            materialData.Material = newMaterialName
            Return True
        End Function


        ''' <summary>
        ''' 删除指定名称的风管材质数据
        ''' </summary>
        Public Function RemoveMaterial(material As String) As Boolean

            ' Like ModifyMaterial, this can remove a material found only by keyword.
            Dim materialData = GetMaterialData(material)
            If materialData Is Nothing Then
                Return False
            End If
            Return _dataItems.Remove(materialData)
        End Function


        ''' <summary>
        ''' 获取指定风管材质、承压类型的风管厚度值
        ''' </summary>
        ''' <param name="material">风管材质</param>
        ''' <param name="pressureLevel">承压类型</param>
        ''' <param name="crossSection">截面类型</param>
        ''' <param name="maxSize">最大边长值(mm)</param>
        Public Function GetThickness(material As String, pressureLevel As AirDuctPressureLevel, crossSection As AirDuctCrossSectionType, maxSize As Double) As Double

            Dim pressureData = GetPressureData(material, pressureLevel)
            If pressureData Is Nothing Then
                Return 0
            End If
            ' The first row in list order that passes both filters wins, so overlapping ranges
            ' resolve by row order.
            For Each dataObj In pressureData.ThicknessItem
                ' A row marked 通用 applies to every cross-section; any other row applies only to
                ' its own cross-section.
                If dataObj.CrossSection <> AirDuctCrossSectionType.通用 AndAlso dataObj.CrossSection <> crossSection Then
                    Continue For
                End If
                ' Ranges exclude the start and include the end. For example, with rows 0–320 and
                ' 320–450, a maxSize of 320 matches the first row and 320.5 matches the second. If
                ' no row matches, 0 is returned.
                If dataObj.StartSize >= maxSize OrElse dataObj.EndSize < maxSize Then
                    Continue For
                End If
                Return dataObj.Thickness
            Next
            Return 0
        End Function


        ''' <summary>
        ''' 指定材质名称是否已存在
        ''' </summary>
        ''' <param name="materialName">材质名称</param>
        Public Function IsExitMaterial(materialName As String) As Boolean

            ' Unlike GetMaterialData, only exact name matches count here; keywords are ignored.
            For Each dataObj In _dataItems
                If dataObj.Material = materialName Then Return True
            Next
            Return False
        End Function


        ''' <summary>
        ''' 将数据排序。
        ''' </summary>
        Public Overrides Sub Sort()

            ' Rows are sorted inside each pressure level, then the pressure levels inside each
            ' material, and last the materials themselves. Each step uses that type's own
            ' comparison.
            For Each materialData In _dataItems
                For Each pressureData In materialData.PressureItems
                    pressureData.ThicknessItem.Sort()
                Next
                materialData.PressureItems.Sort()
            Next
            _dataItems.Sort()
        End Sub

        ''' <summary>
        ''' Reads the layout that WriteXmlNode writes: Material elements with Name and Keyword,
        ''' Pressure elements with Name, and Thickness rows. There is no Try, so conversion errors
        ''' propagate, and items are appended to the existing list.
        ''' </summary>
        Friend Overrides Sub ReadXmlNode(nodeXml As Xml.XmlElement)
            CodeName = nodeXml.GetAttribute("CodeName")
            For Each nodeParameter As Xml.XmlElement In nodeXml.ChildNodes
                Dim dataMaterial As New AirDuctThicknessMaterialA
                dataMaterial.Material = nodeParameter.GetAttribute("Name")
                dataMaterial.Keyword = nodeParameter.GetAttribute("Keyword")
                For Each nodePressure As Xml.XmlElement In nodeParameter.ChildNodes
                    Dim dataPressure As New AirDuctThicknessPressureA
                    ' An unparsed pressure name leaves the level at its default value.
                    [Enum].TryParse(nodePressure.GetAttribute("Name"), dataPressure.PressureLevel)
                    For Each nodeThickness As Xml.XmlElement In nodePressure.ChildNodes
                        Dim dataThickness As New AirDuctThicknessDataA With {
                            .EndSize = nodeThickness.GetAttribute("EndSize"),
                            .StartSize = nodeThickness.GetAttribute("StartSize"),
                            .Thickness = nodeThickness.GetAttribute("Value")
                        }
                        Dim crossSectionText = nodeThickness.GetAttribute("CrossSection")
                        [Enum].TryParse(crossSectionText, dataThickness.CrossSection)
                        dataPressure.ThicknessItem.Add(dataThickness)
                    Next
                    dataMaterial.PressureItems.Add(dataPressure)
                Next
                _dataItems.Add(dataMaterial)
            Next
        End Sub
        Friend Overrides Sub WriteXmlNode(nodeParent As Xml.XmlElement)

            ' One Parameter element is built and appended under nodeParent. CopyTo relies on it
            ' being the parent's first child when the parent starts empty.
            Dim nodeDataType As Xml.XmlElement = nodeParent.OwnerDocument.CreateElement("Parameter")
            nodeDataType.SetAttribute("DataName", DataName)
            nodeDataType.SetAttribute("FormatType", FormatType)
            nodeDataType.SetAttribute("CodeName", CodeName)

            For Each dataMaterial In _dataItems
                Dim nodeMaterial As Xml.XmlElement = nodeParent.OwnerDocument.CreateElement("Material")
                nodeMaterial.SetAttribute("Name", dataMaterial.Material)
                nodeMaterial.SetAttribute("Keyword", dataMaterial.Keyword)
                For Each dataPressure In dataMaterial.PressureItems
                    Dim nodePressure As Xml.XmlElement = nodeParent.OwnerDocument.CreateElement("Pressure")
                    nodePressure.SetAttribute("Name", dataPressure.PressureLevel.ToString)
                    For Each dataThickness In dataPressure.ThicknessItem
                        Dim nodeThickness As Xml.XmlElement = nodeParent.OwnerDocument.CreateElement("Thickness")
                        nodeThickness.SetAttribute("CrossSection", dataThickness.CrossSection.ToString)
                        nodeThickness.SetAttribute("StartSize", dataThickness.StartSize.ToString)
                        nodeThickness.SetAttribute("EndSize", dataThickness.EndSize.ToString)
                        nodeThickness.SetAttribute("Value", dataThickness.Thickness.ToString)
                        nodePressure.AppendChild(nodeThickness)
                    Next
                    nodeMaterial.AppendChild(nodePressure)
                Next
                nodeDataType.AppendChild(nodeMaterial)
            Next
            nodeParent.AppendChild(nodeDataType)
        End Sub
    End Class
End Namespace
