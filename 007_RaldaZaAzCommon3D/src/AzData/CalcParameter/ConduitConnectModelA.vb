' Holds pipe connection settings as a three-level tree and keeps it in _dataItems, which the base
' class sees through Item. The tree has systems, each with materials, each with diameter ranges
' that map to a connection type. InitByXmlNode and ReadXmlNode build the tree from child elements
' by position. WriteXmlNode emits Parameter/System/Material/ConnectType elements with the same
' attribute names, so written data reads back into the same shape. AddMaterial and AddConnectType
' create missing levels on demand, lookups uppercase the material name before matching, and
' GetConnectType resolves a diameter to a connection string, or an empty string when nothing fits.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Text.RegularExpressions
Imports RaldaZa.AzBase3D
Imports RaldaZa.NetExtension

Namespace AzData.CalcParameter
    ''' <summary>
    ''' 管道连接数据模型
    ''' </summary>
    <XmlRoot("Parameter")>
    Public Class ConduitConnectModelA
        Inherits AzProjConfigModel

        ''' <summary>
        ''' Root of the tree; every method here reads or appends to this one list, and nothing
        ''' rejects duplicate system types, so lookups use the first match.
        ''' </summary>
        Private _dataItems As List(Of ConduitConnectSystemA) = New List(Of ConduitConnectSystemA)

        Protected Overrides ReadOnly Property Item As IList
            Get
                Return _dataItems
            End Get
        End Property

        Public Overrides ReadOnly Property DataName As String
            Get
                Return "管道连接"
            End Get
        End Property

        Protected Overrides ReadOnly Property DataType As Type
            Get
                Return GetType(ConduitConnectSystemA)
            End Get
        End Property

        Public Overrides ReadOnly Property FormatType As String
            Get
                Return "A"
            End Get
        End Property

        ''' <summary>
        ''' Appends to _dataItems without clearing it. Each child at every level is cast to
        ''' XmlElement, so a comment or text node raises a cast exception. Any exception, such as a
        ''' size attribute that fails to convert, makes the method return False and leaves the items
        ''' parsed so far in the list.
        ''' </summary>
        Public Overrides Function InitByXmlNode(nodeXml As XmlElement) As Boolean
            Try
                Dim itemSystem As ConduitConnectSystemA,
                    itemMaterial As ConduitConnectMaterialA,
                    itemCT As ConduitConnectTypeDataA

                For Each xmlSystem As XmlElement In nodeXml.ChildNodes
                    itemSystem = New ConduitConnectSystemA
                    ' For a name that is not a member of AzSystemType, TryParse yields the enum's
                    ' zero value, which is written back to SystemType.
                    System.Enum.TryParse(xmlSystem.GetAttribute("Name"), itemSystem.SystemType)
                    For Each xmlMaterial As XmlElement In xmlSystem.ChildNodes
                        itemMaterial = New ConduitConnectMaterialA
                        itemMaterial.Material = xmlMaterial.GetAttribute("Name")
                        itemMaterial.Keyword = xmlMaterial.GetAttribute("Keyword")
                        For Each xmlConnectType As XmlElement In xmlMaterial.ChildNodes
                            itemCT = New ConduitConnectTypeDataA
                            itemCT.EndSize = xmlConnectType.GetAttribute("EndSize")
                            itemCT.StartSize = xmlConnectType.GetAttribute("StartSize")
                            itemCT.ConnectType = xmlConnectType.GetAttribute("Value")

                            itemMaterial.ConnectTypeItem.Add(itemCT)
                        Next

                        itemSystem.MaterialItem.Add(itemMaterial)
                    Next

                    _dataItems.Add(itemSystem)
                Next

                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Appends a new material to the given system, creating the system entry if it is absent. A
        ''' new system's first material is named 材质1. Otherwise the name is 材质 plus one more than
        ''' the largest number among existing names of exactly that form: with 材质1, 材质3 and 钢管
        ''' present, the new one is 材质4. A digit run too large for Integer makes CInt throw.
        ''' </summary>
        Public Function AddMaterial(systemType As AzSystemType) As ConduitConnectMaterialA
            Dim systemData As ConduitConnectSystemA = GetSystemData(systemType)
            Dim materialDataA As ConduitConnectMaterialA = New ConduitConnectMaterialA

            materialDataA.Material = "材质1"

            If systemData Is Nothing Then
                systemData = New ConduitConnectSystemA
                systemData.SystemType = systemType
                _dataItems.Add(systemData)
            Else
                Dim intIndex As Integer = 0
                Dim mtMatch As Match

                For Each materialData As ConduitConnectMaterialA In systemData.MaterialItem
                    mtMatch = Regex.Match(materialData.Material, "^材质(?<A>\d+)$")
                    If mtMatch.Success Then
                        intIndex = Math.Max(intIndex, CInt(mtMatch.Groups("A").Value))
                    End If
                Next

                materialDataA.Material = "材质" & CStr(intIndex + 1)
            End If

            systemData.MaterialItem.Add(materialDataA)

            Return materialDataA
        End Function

        ''' <summary>
        ''' Adds a connection range to a material. When the material is missing, it is created
        ''' through AddMaterial (with its system if needed) and then renamed to the uppercased name.
        ''' Returns the new item's index.
        ''' </summary>
        Public Function AddConnectType(systemType As AzSystemType, material As String) As Integer
            material = material.ToUpper

            Dim materialData As ConduitConnectMaterialA = GetMaterialData(systemType, material)

            If materialData Is Nothing Then
                materialData = AddMaterial(systemType)
                materialData.Material = material
            End If

            Dim dataConnect As ConduitConnectTypeDataA = New ConduitConnectTypeDataA

            ' A new range continues from the highest EndSize: with ends 50 and 100 it spans 100 to
            ' 150. A material's first range keeps whatever ConduitConnectTypeDataA starts with.
            If materialData.ConnectTypeItem.Count > 0 Then
                Dim maxSize As Integer = materialData.ConnectTypeItem.Max(Function(connectData) connectData.EndSize)

                ' The Integer sum is converted to text for TryParse; above 65535 the parse fails
                ' and 0 is written back through the EndSize property.
                UShort.TryParse(maxSize + 50, dataConnect.EndSize)
                dataConnect.StartSize = maxSize
            End If

            materialData.ConnectTypeItem.Add(dataConnect)

            ' The index points to the new item only until the list is sorted.
            Return materialData.ConnectTypeItem.Count - 1
        End Function

        ''' <summary>
        ''' oldName is uppercased by GetMaterialData before lookup, and the new name is stored
        ''' uppercased; no check is made against names already in the system.
        ''' </summary>
        Public Function ModifyMaterialName(systemType As AzSystemType, oldName As String, newName As String) As Boolean
            newName = newName.ToUpper

            Dim dataSystem As ConduitConnectMaterialA = GetMaterialData(systemType, oldName)

            If dataSystem IsNot Nothing Then
                dataSystem.Material = newName
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Returns True only when the system and material both exist and the material was removed
        ''' from the system's list.
        ''' </summary>
        Public Function RemoveMaterial(systemType As AzSystemType, material As String) As Boolean
            material = material.ToUpper

            Dim dataSystem As ConduitConnectSystemA = GetSystemData(systemType)

            If dataSystem IsNot Nothing Then
                Dim dataMaterial As ConduitConnectMaterialA = dataSystem.GetMaterialData(material)

                If dataMaterial IsNot Nothing Then
                    Return dataSystem.MaterialItem.Remove(dataMaterial)
                End If
            End If

            Return False
        End Function

        ''' <summary>
        ''' Returns Nothing, not an empty list, when the system or material is absent, so callers
        ''' must check before use.
        ''' </summary>
        Public Function GetConnectTypes(systemType As AzSystemType, material As String) As List(Of ConduitConnectTypeDataA)
            material = material.ToUpper

            Dim dataSystem As ConduitConnectSystemA = GetSystemData(systemType)

            If dataSystem IsNot Nothing Then
                Dim dataMaterial As ConduitConnectMaterialA = dataSystem.GetMaterialData(material)

                If dataMaterial IsNot Nothing Then
                    Return dataMaterial.ConnectTypeItem
                End If
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Linear search; with duplicate system types the first entry in list order wins.
        ''' </summary>
        Public Function GetSystemData(systemType As AzSystemType) As ConduitConnectSystemA
            For Each systemData As ConduitConnectSystemA In _dataItems
                If systemData.SystemType = systemType Then
                    Return systemData
                End If
            Next

            Return Nothing
        End Function

        Public Function GetMaterialData(systemType As AzSystemType, material As String) As ConduitConnectMaterialA
            material = material.ToUpper

            Dim dataSystem As ConduitConnectSystemA = GetSystemData(systemType)

            If dataSystem IsNot Nothing Then
                Return dataSystem.GetMaterialData(material)
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Resolves a diameter in two passes. First it tries the material found by uppercased name,
        ''' taking the first range with StartSize &lt; diameter ≤ EndSize. With ranges 0–50 → A and
        ''' 50–100 → B, a diameter of 50 gives A, 50.5 gives B, and 0 matches neither.
        ''' </summary>
        Public Function GetConnectType(systemType As AzSystemType, material As String, diameter As Double) As String
            material = material.ToUpper

            Dim materialData = GetMaterialData(systemType, material)

            If materialData IsNot Nothing Then
                For Each connectType As ConduitConnectTypeDataA In materialData.ConnectTypeItem
                    If connectType.StartSize < diameter AndAlso
                       connectType.EndSize >= diameter Then
                        Return connectType.ConnectType
                    End If
                Next
            End If

            ' In the second pass only the first entry for the system is searched. Within it, the
            ' first material is chosen whose empty Keyword comes with a name equal to the
            ' uppercased material, or whose Keyword passes StringOperate.IsMatch. The Exit For
            ' statements stop after that one material and that one system even when no range fits.
            For Each systemData As ConduitConnectSystemA In _dataItems
                If systemData.SystemType = systemType Then
                    For Each dataMaterial As ConduitConnectMaterialA In systemData.MaterialItem
                        If String.IsNullOrEmpty(dataMaterial.Keyword) Then
                            If dataMaterial.Material <> material Then Continue For
                        Else
                            If Not StringOperate.IsMatch(material, dataMaterial.Keyword) Then Continue For
                        End If

                        For Each connectTypeData As ConduitConnectTypeDataA In dataMaterial.ConnectTypeItem
                            If connectTypeData.StartSize < diameter AndAlso
                                connectTypeData.EndSize >= diameter Then
                                Return connectTypeData.ConnectType
                            End If
                        Next

                        Exit For
                    Next

                    Exit For
                End If
            Next

            ' 未找到可用的连接方式数据或未匹配尺寸范围的默认为空
            Return ""
        End Function

        ''' <summary>
        ''' Orders each material's ranges, then each system's materials, then the systems, using the
        ''' element types' own comparisons; indexes returned earlier by AddConnectType may then
        ''' refer to other items.
        ''' </summary>
        Public Overrides Sub Sort()
            For Each systemData As ConduitConnectSystemA In _dataItems
                For Each materialData As ConduitConnectMaterialA In systemData.MaterialItem
                    materialData.ConnectTypeItem.Sort()
                Next

                systemData.MaterialItem.Sort()
            Next

            _dataItems.Sort()
        End Sub

        ''' <summary>
        ''' Loads the same structure as InitByXmlNode but also reads CodeName, adds to existing
        ''' items without clearing them, and lets any exception reach the caller.
        ''' </summary>
        Friend Overrides Sub ReadXmlNode(nodeXml As XmlElement)
            Me.CodeName = nodeXml.GetAttribute("CodeName")

            Dim itemSystem As ConduitConnectSystemA,
                itemMaterial As ConduitConnectMaterialA,
                itemCT As ConduitConnectTypeDataA

            For Each xmlSystem As XmlElement In nodeXml.ChildNodes
                itemSystem = New ConduitConnectSystemA
                System.Enum.TryParse(xmlSystem.GetAttribute("Name"), itemSystem.SystemType)
                For Each xmlMaterial As XmlElement In xmlSystem.ChildNodes
                    itemMaterial = New ConduitConnectMaterialA
                    itemMaterial.Material = xmlMaterial.GetAttribute("Name")
                    itemMaterial.Keyword = xmlMaterial.GetAttribute("Keyword")
                    For Each xmlConnectType As XmlElement In xmlMaterial.ChildNodes
                        itemCT = New ConduitConnectTypeDataA
                        itemCT.EndSize = xmlConnectType.GetAttribute("EndSize")
                        itemCT.StartSize = xmlConnectType.GetAttribute("StartSize")
                        itemCT.ConnectType = xmlConnectType.GetAttribute("Value")

                        itemMaterial.ConnectTypeItem.Add(itemCT)
                    Next

                    itemSystem.MaterialItem.Add(itemMaterial)
                Next

                _dataItems.Add(itemSystem)
            Next
        End Sub

        ''' <summary>
        ''' 写入XML节点
        ''' </summary>
        ''' <param name="nodeParent">父节点</param>
        Friend Overrides Sub WriteXmlNode(nodeParent As XmlElement)
            ' Nodes are created from the parent's owning document so they can be appended to it.
            Dim domConfig As XmlDocument = nodeParent.OwnerDocument
            Dim nodeParameter As XmlElement = domConfig.CreateElement("Parameter")

            nodeParameter.SetAttribute("DataName", Me.DataName)
            nodeParameter.SetAttribute("FormatType", Me.FormatType)
            nodeParameter.SetAttribute("CodeName", Me.CodeName)

            Dim nodeSystem As XmlElement,
                nodeMaterial As XmlElement,
                nodeConnectType As XmlElement

            For Each dataSystem As ConduitConnectSystemA In _dataItems
                nodeSystem = domConfig.CreateElement("System")
                nodeSystem.SetAttribute("Name", dataSystem.SystemType.ToString)

                For Each dataMaterial In dataSystem.MaterialItem
                    nodeMaterial = domConfig.CreateElement("Material")
                    nodeMaterial.SetAttribute("Name", dataMaterial.Material)
                    ' An empty Keyword is still written as an empty attribute, and reading it back
                    ' gives an empty string, which GetConnectType treats as a match by exact name.
                    nodeMaterial.SetAttribute("Keyword", dataMaterial.Keyword)

                    For Each dataConnectType In dataMaterial.ConnectTypeItem
                        nodeConnectType = domConfig.CreateElement("ConnectType")
                        nodeConnectType.SetAttribute("StartSize", dataConnectType.StartSize.ToString)
                        nodeConnectType.SetAttribute("EndSize", dataConnectType.EndSize.ToString)
                        nodeConnectType.SetAttribute("Value", dataConnectType.ConnectType)

                        nodeMaterial.AppendChild(nodeConnectType)
                    Next

                    nodeSystem.AppendChild(nodeMaterial)
                Next

                nodeParameter.AppendChild(nodeSystem)
            Next

            nodeParent.AppendChild(nodeParameter)
        End Sub

    End Class
End Namespace
