' Derives display values for pipe, duct and fitting properties of a Revit element: material, size
' specification, accessory type, connection method, wall thickness, outer and nominal diameter,
' and width and height. Each value is chosen by the name of the lookup table carried by the passed
' ParamType. Most methods read a Revit parameter or the element's connectors, convert internal
' lengths with _millimeterFactor and round with m_ToFixed. When the project's CalculateParameter
' tables exist they are consulted first, fed by ParamType properties picked with DelegateCache
' predicates. The last members rebuild the level sort dictionary and read the elevation of the
' floor numbered 1.
Imports PeltaTia
Imports Autodesk.Revit.DB
Imports RaldaZa.Az3D.Base
Imports RaldaZa.Az3D.Base.AzData
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.BaseData
Imports RaldaZa.AzCommon3D.AzData
Imports RaldaZa.AzRevitBase.Common
Imports RevitLib

Partial Public Class BaseProperty
    ''' <summary>
    ''' Returns an empty string unless the table name matches one resource entry; otherwise starts
    ''' from the element's parameter text and narrows it to a shorter material name.
    ''' </summary>
    Private Function GetMaterial(ByVal elem As Element, ByVal parType As RaldaZa.Az3D.Base.ParamType) As String
        Dim result As String = "" '材质
        Dim paramName As String = parType.Name '查表名
        Select Case paramName
            Case ResourceStrings.Strings.GetString(410)
                result = GetElemParameterValueString(elem, CType(-1140202, BuiltInParameter))
                Dim materialProperty = parType.ParamPropertyList.FirstOrDefault(AddressOf DelegateCache.Instance.NameIsOptionEm)
                If Not materialProperty Is Nothing AndAlso Not String.IsNullOrEmpty(materialProperty.ListStr) Then
                    ' Candidates come from the comma-separated ListStr, and the first one found as
                    ' a substring wins; for example ListStr "A,B" with parameter text "xBy" yields
                    ' "B". If no candidate matches, the raw parameter text is returned unchanged.
                    For Each materialName As String In materialProperty.ListStr.Split(","c)
                        ' This combined-keyword test runs before each candidate test, so it
                        ' overrides every candidate, but it is only reached when ListStr has at
                        ' least one entry.
                        If result.Contains(ResourceStrings.Strings.GetString(1326)) AndAlso result.Contains(ResourceStrings.Strings.GetString(1334)) Then
                            result = ResourceStrings.Strings.GetString(1340)
                            Exit For
                        End If
                        If result.Contains(materialName) Then
                            result = materialName
                            Exit For
                        End If
                    Next
                End If
        End Select
        Return result
    End Function
    ''' <summary>
    ''' Takes the largest round-connector diameter and converts it to whole millimetres; connectors
    ''' of any other shape are ignored.
    ''' </summary>
    Private Function GetSpecification(ByVal elem As Element, ByVal parType As RaldaZa.Az3D.Base.ParamType) As String
        Dim result As String = "" '规格
        Select Case parType.Name
            Case ResourceStrings.Strings.GetString(152), ResourceStrings.Strings.GetString(1352)
                Dim mConnector = ElementCommon.GetElementAllConnector(elem, Nothing)
                Dim radius As Double = 0
                For Each connector As Connector In mConnector
                    ' The running maximum holds a diameter rather than a radius: a connector with
                    ' Radius 0.25 in internal units contributes 0.5.
                    If connector.Shape = ConnectorProfileType.Round AndAlso connector.Radius * 2.0 > radius Then
                        radius = connector.Radius * 2.0
                    End If
                Next
                ' Zero means no round connector was found, so the result stays an empty string
                ' instead of "0".
                If radius <> 0 Then
                    ' CInt rounds to the nearest integer, so a converted diameter of 152.4 becomes
                    ' 152, which is then turned into a String by the function's return type.
                    result = CInt(radius * _millimeterFactor)
                End If
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Starts from the enum member name for the component type reported by PipeElemCommonClass; a
    ''' zero type leaves the result empty.
    ''' </summary>
    Private Function GetAccessoriesType(elem As Element, ByVal parType As RaldaZa.Az3D.Base.ParamType) As String
        Dim result As String = ""

        '配件类型判断
        Dim componentType = PipeElemCommonClass.IsComponentType(elem)
        If componentType <> 0 Then
            ' Enum.GetName returns Nothing when the value has no matching member of
            ' ComponentTypeEnunm.
            result = [Enum].GetName(GetType(ComponentTypeEnunm), componentType)
        End If

        Select Case parType.Name
            Case ResourceStrings.Strings.GetString(164)
                ' For one table name, elements of one specific category have the name wrapped by a
                ' format resource; other categories keep the plain name.
                If elem.Category.Id.IntegerValue = -2008126 Then
                    result = String.Format(ResourceStrings.Strings.GetString(824), result)
                End If
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Tries the project's conduit connection table with system type, material and size, then falls
    ''' back to keyword matching in SelectConnection; the returned Object is always a String.
    ''' </summary>
    Private Function GetConnectionMethod(elem As Element, parType As RaldaZa.Az3D.Base.ParamType) As Object
        Dim strResult As String = String.Empty '连接方式
        Dim paramName As String = parType.Name '查表名
        Select Case paramName
            Case ResourceStrings.Strings.GetString(410)
                Dim materialProperty = parType.ParamPropertyList.FirstOrDefault(AddressOf DelegateCache.Instance.NameIsOptionEn)
                Dim systemProperty = parType.ParamPropertyList.FirstOrDefault(AddressOf DelegateCache.Instance.MatchesPropertyNameOne)
                Dim sizeProperty = parType.ParamPropertyList.FirstOrDefault(AddressOf DelegateCache.Instance.MatchesPropertyNameTwo)
                Dim systemType As AzSystemType = 0
                ' If the system property is missing or its value does not parse, systemType stays
                ' 0 and the table lookup uses that.
                If Not systemProperty Is Nothing Then [Enum].TryParse(systemProperty.Value, systemType)
                If Not mProjectDocment3D.CalculateParameter.ConduitConnect Is Nothing AndAlso Not materialProperty Is Nothing Then
                    ' CDbl is applied to the size property, so when this branch runs that property
                    ' must exist and hold numeric text.
                    strResult = mProjectDocment3D.CalculateParameter.ConduitConnect.GetConnectType(systemType, materialProperty.Value, CDbl(sizeProperty.Value))
                End If
                ' The fallback also applies when the table returns an empty string, not only when
                ' the table is absent.
                If String.IsNullOrEmpty(strResult) AndAlso Not materialProperty Is Nothing Then
                    strResult = SelectConnection(materialProperty.Value)
                End If
        End Select
        Return strResult
    End Function

    ''' <summary>
    ''' Maps a material string to a connection method by substring match: the first key, in the
    ''' dictionary's enumeration order, that appears inside the material wins. Two pairs of keys
    ''' share one value, and no match returns an empty string.
    ''' </summary>
    Private Function SelectConnection(material As String) As String
        Dim result As String = String.Empty '连接方式
        Dim dic As New Dictionary(Of String, String)
        dic.Add(ResourceStrings.Strings.GetString(1366), ResourceStrings.Strings.GetString(1378))
        dic.Add(ResourceStrings.Strings.GetString(1390), ResourceStrings.Strings.GetString(1400))
        dic.Add(ResourceStrings.Strings.GetString(1340), ResourceStrings.Strings.GetString(1412))
        dic.Add(ResourceStrings.Strings.GetString(1424), ResourceStrings.Strings.GetString(1412))
        dic.Add(ResourceStrings.Strings.GetString(1432), ResourceStrings.Strings.GetString(1442))
        dic.Add(ResourceStrings.Strings.GetString(1454), ResourceStrings.Strings.GetString(1462))
        dic.Add(ResourceStrings.Strings.GetString(1474), ResourceStrings.Strings.GetString(1462))
        For Each item In dic
            If material.Contains(item.Key) Then
                result = item.Value
                Exit For
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Handles two table names: one derives a thickness from a property value and an element
    ''' parameter length, and the other delegates to the project's duct thickness table.
    ''' </summary>
    Private Function GetWallThickness(elem As Element, ByVal parType As RaldaZa.Az3D.Base.ParamType) As Double
        Dim result As Double = 0.0 '壁厚

        Select Case parType.Name
            Case ResourceStrings.Strings.GetString(410)
                ' First, unlike FirstOrDefault, raises InvalidOperationException when no property
                ' matches.
                Dim paramProperty = parType.ParamPropertyList.First(AddressOf DelegateCache.Instance.MatchesPropertyNameThree)
                Dim insulaDepth As Double = 0
                Dim insulaValue = GetElemParameterObject(elem, CType(-1140212, BuiltInParameter))
                Dim flag = Not insulaValue Is Nothing
                If flag Then
                    insulaDepth = Math.Round(insulaValue * _millimeterFactor, m_ToFixed)
                    ' Half the difference between the property value and the converted parameter
                    ' length; for example 60 and 50 give (60 - 50) / 2 = 5. When the parameter is
                    ' absent the result stays 0.
                    result = Math.Round((paramProperty.Value - insulaDepth) / 2, m_ToFixed)

                End If
            Case ResourceStrings.Strings.GetString(482)
                Dim sizeValue As Double = 0
                Dim sectionProperty = parType.ParamPropertyList.FirstOrDefault(AddressOf DelegateCache.Instance.MatchesPropertyNameFour)
                Dim typeProperty = parType.ParamPropertyList.FirstOrDefault(AddressOf DelegateCache.Instance.MatchesPropertyNameFive)
                Dim pressureProperty = parType.ParamPropertyList.FirstOrDefault(AddressOf DelegateCache.Instance.MatchesPropertyNameSix)
                ' A section value equal to one resource string selects a single diameter; any
                ' other section uses the larger of width and height.
                If sectionProperty.Value = ResourceStrings.Strings.GetString(782) Then
                    Dim diameterProperty = parType.ParamPropertyList.FirstOrDefault(AddressOf DelegateCache.Instance.MatchesPropertyNameSeven)
                    Double.TryParse(diameterProperty.Value, sizeValue)
                Else
                    Dim widthProperty = parType.ParamPropertyList.FirstOrDefault(AddressOf DelegateCache.Instance.MatchesPropertyNameEight)
                    Dim heightProperty = parType.ParamPropertyList.FirstOrDefault(AddressOf DelegateCache.Instance.MatchesPropertyNameNine)
                    Dim width As Double = 0
                    Dim height As Double = 0
                    Double.TryParse(widthProperty.Value, width)
                    Double.TryParse(heightProperty.Value, height)
                    ' For example width 500 and height 320 give 500; text that does not parse
                    ' leaves that dimension at 0.
                    sizeValue = CDbl(IIf(width > height, width, height))
                End If
                If Not String.IsNullOrEmpty(pressureProperty.Value) AndAlso Not String.IsNullOrEmpty(sectionProperty.Value) Then
                    ' Enum.Parse raises ArgumentException when the text is neither a member name
                    ' nor a number of the enum.
                    Dim pressureLevel As AirDuctPressureLevel = CType([Enum].Parse(GetType(AirDuctPressureLevel), pressureProperty.Value), AirDuctPressureLevel)
                    Dim sectionType As AirDuctCrossSectionType = CType([Enum].Parse(GetType(AirDuctCrossSectionType), sectionProperty.Value), AirDuctCrossSectionType)
                    ' Without CalculateParameter or its duct thickness table, the result stays 0.
                    If Not mProjectDocment3D.CalculateParameter Is Nothing AndAlso Not mProjectDocment3D.CalculateParameter.AirDuctThickness Is Nothing Then
                        result = mProjectDocment3D.CalculateParameter.AirDuctThickness.GetThickness(typeProperty.Value, pressureLevel, sectionType, sizeValue)
                    End If
                End If
        End Select
        Return result
    End Function
    ''' <summary>
    ''' Tries the conduit diameter mapping with the insulation property and an integer property
    ''' value, then falls back to an element parameter length.
    ''' </summary>
    Private Function GetPipeDE(ByVal elem As Element, ByVal parType As RaldaZa.Az3D.Base.ParamType) As Double
        Dim result As Double = 0
        Select Case parType.Name
            Case ResourceStrings.Strings.GetString(410)
                Dim Param_Insul = parType.ParamPropertyList.FirstOrDefault(AddressOf DelegateCache.Instance.MatchesPropertyNameTen)
                Dim Param_de = parType.ParamPropertyList.First(AddressOf DelegateCache.Instance.MatchesPropertyNameEleven)

                If Not mProjectDocment3D.CalculateParameter.ConduitDiameter Is Nothing AndAlso Not Param_Insul Is Nothing Then
                    result = ComponentMethod.GetPipeDiameterMapping(mProjectDocment3D.CalculateParameter.ConduitDiameter, Param_Insul?.Value, CInt(Param_de.Value), False)
                Else
                    result = 0
                End If
                ' A zero from the mapping, or a skipped mapping, falls back to the parameter
                ' length in millimetres rounded to m_ToFixed decimals.
                If result = 0 Then
                    Dim vDiameter = GetElemParameterObject(elem, CType(-1140238, BuiltInParameter))
                    result = Math.Round(vDiameter * _millimeterFactor, m_ToFixed)
                End If
        End Select
        Return result
    End Function
    ''' <summary>
    ''' Three table names read the value from GetConnectorDN; a fourth inspects one connector and
    ''' branches on the text of its shape.
    ''' </summary>
    Private Function GetPipeDN(ByVal elem As Element, ByVal parType As RaldaZa.Az3D.Base.ParamType) As Double
        Dim result As Double = 0
        Select Case parType.Name
            Case ResourceStrings.Strings.GetString(658), ResourceStrings.Strings.GetString(650), ResourceStrings.Strings.GetString(668)
                result = GetConnectorDN(elem)
            Case ResourceStrings.Strings.GetString(550)
                Dim mConnector = GetConnector(elem)
                If mConnector Is Nothing Then Exit Select
                Select Case mConnector.Shape.ToString
                    Case ResourceStrings.Strings.GetString(848)
                        ' This branch records section, width, height and perimeter in
                        ' mPropertyValueDictionary and leaves the returned value at 0. Add raises
                        ' ArgumentException on an existing key, so these keys must be absent
                        ' beforehand.
                        mPropertyValueDictionary.Add(ResourceStrings.Strings.GetString(762), ResourceStrings.Strings.GetString(774))
                        Dim width As Integer = CInt(mConnector.Width * _millimeterFactor)
                        Dim height As Integer = CInt(mConnector.Height * _millimeterFactor)
                        mPropertyValueDictionary.Add(ResourceStrings.Strings.GetString(218), CStr(width))
                        mPropertyValueDictionary.Add(ResourceStrings.Strings.GetString(226), CStr(height))
                        ' The perimeter uses the already-rounded millimetre values; for example
                        ' 500 and 320 give (500 + 320) * 2 = 1640.
                        Dim perimeter As Integer = (width + height) * 2
                        mPropertyValueDictionary.Add(ResourceStrings.Strings.GetString(274), CStr(perimeter))
                    Case ResourceStrings.Strings.GetString(874)
                        Dim radius As Double = mConnector.Radius
                        ' Converts the radius to a whole-millimetre diameter.
                        result = CInt(radius * _millimeterFactor * 2.0)
                End Select
        End Select

        Return result
    End Function

    ''' <summary>
    ''' Returns a width only for one table name and for the connector shape text matched by the same
    ''' resource string that GetPipeDN uses; otherwise 0.
    ''' </summary>
    Private Function GetElementWidth(elem As Element, ByVal parType As RaldaZa.Az3D.Base.ParamType) As Integer
        Dim result As Integer = 0
        Select Case parType.Name
            Case ResourceStrings.Strings.GetString(550)
                Dim mConnector = GetConnector(elem)
                If mConnector Is Nothing Then Exit Select
                Select Case mConnector.Shape.ToString
                    Case ResourceStrings.Strings.GetString(848)
                        result = CInt(mConnector.Width * _millimeterFactor)
                End Select
        End Select
        Return result
    End Function
    ''' <summary>
    ''' Mirrors GetElementWidth for height, guarding the missing connector with an If instead of
    ''' Exit Select, with the same effect.
    ''' </summary>
    Private Function GetElementHeight(elem As Element, ByVal parType As RaldaZa.Az3D.Base.ParamType) As Integer
        Dim result As Integer = 0
        Select Case parType.Name
            Case ResourceStrings.Strings.GetString(550)
                Dim mConnector = GetConnector(elem)
                If Not mConnector Is Nothing Then
                    Select Case mConnector.Shape.ToString
                        Case ResourceStrings.Strings.GetString(848)
                            result = CInt(mConnector.Height * _millimeterFactor)
                    End Select
                End If
        End Select
        Return result
    End Function
    ''' <summary>
    ''' Empties and drops the cached dictionary before InitAllLevelSortDic rebuilds it from mDoc;
    ''' does nothing when mDoc is Nothing.
    ''' </summary>
    Public Sub AnewInitAllLevelSortDic()
        If Not mDoc Is Nothing Then
            If Not mAllLevelSortDic Is Nothing Then mAllLevelSortDic.Clear()
            mAllLevelSortDic = Nothing
            InitAllLevelSortDic(mDoc)
        End If
    End Sub
    ''' <summary>
    ''' Finds the first floor whose Number is 1, returns its elevation in millimetres rounded to 3
    ''' decimals, and hands the Level back through levelElem.
    ''' </summary>
    Private Function GetTJLevelById(doc As Document, ByRef levelElem As Level) As Double
        Dim revitFloorList = RevitDBOClass.GetRevitFloor(doc)
        Dim eleId As Integer
        Dim result As Double = 0.0
        For Each revitFloor In revitFloorList

            If revitFloor.Number = 1 Then
                eleId = revitFloor.mElementId.IntegerValue
                Exit For
            End If
        Next
        ' If no floor has Number 1, eleId stays 0 and the lookup is made with that id.
        Dim firstEle = doc.GetElement(New ElementId(eleId))
        If Not firstEle Is Nothing Then
            ' The assignment converts the returned Element to Level, and levelElem keeps its prior
            ' value when no element is found.
            levelElem = firstEle
            result = Math.Round(levelElem.Elevation * _millimeterFactor, 3)
        End If
        Return result
    End Function
End Class
