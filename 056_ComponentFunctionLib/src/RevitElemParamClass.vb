' Reads and writes heights, elevations, thicknesses, levels and grade properties of Revit
' elements, converting Revit's internal feet to millimetres by multiplying by 304.8 and rounding
' through ChangeType. Each getter picks built-in parameters by element kind, first by .NET type
' and then by category, and falls back to geometry or helper-class results where no parameter
' fits. SetElemHeightValue reads the current value through the getter matching the requested name
' and shifts one offset parameter by the difference, so getters and setter must stay in the same
' units and reference. Grade values come from the element itself or, when marked 随工程, from
' properties on the floor level that GetElemLevel and GetElemFloorLevel locate.
Imports System.Linq
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports ElevationLib
Imports RevitGeometryLib
Imports RevitLibIxreVik

Partial Public Class RevitElemParamClass

    ''' <summary>
    ''' Returns GetTopLevel's result unchanged: the non-zero test and the fallback of 0 give the
    ''' same number in every case, so in SetElemHeightValue the 顶高度 names and the 顶标高 names start
    ''' from the same current top value.
    ''' </summary>
    Public Shared Function GetTopHeight(doc As Document, elem As Element) As Double
        Dim top = GetTopLevel(doc, elem)
        If top <> 0 Then
            Return top
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Returns GetBotLevel's result unchanged, as GetTopHeight does for the top, so the 底高度 and 底标高
    ''' names in SetElemHeightValue start from the same current bottom value.
    ''' </summary>
    Public Shared Function GetBotHeight(doc As Document, elem As Element) As Double
        Dim bottom = GetBotLevel(doc, elem)
        If bottom <> 0 Then
            Return bottom
        End If
        Return 0
    End Function


    ''' <summary>
    ''' Gives an element's bottom elevation in millimetres, rounded by ChangeType. Most kinds name a
    ''' level parameter and an offset parameter, and the result is level elevation plus offset.
    ''' Beams, generic models and floor-like elements return a geometry-based value at once.
    ''' Anything left without a usable level parameter takes its value from
    ''' MemoryProperDataClass.GetComponentElevation instead.
    ''' </summary>
    Public Shared Function GetBotLevel(doc As Document, elem As Element) As Double
        Dim levelDown As Parameter = Nothing
        Dim offSetDown As Parameter = Nothing

        ' Exceptions while picking parameters, such as an element with no category, are swallowed;
        ' whatever parameters were found before the failure are kept, and the level check below
        ' then decides which path gives the result.
        Try
            If TypeOf elem Is FamilyInstance Then
                Select Case elem.Category.Id.IntegerValue
                    Case BuiltInCategory.OST_Columns, BuiltInCategory.OST_StructuralColumns
                        levelDown = elem.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM)
                        offSetDown = elem.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM)
                    Case BuiltInCategory.OST_StructuralFoundation
                        offSetDown = RevitVersionClass.GetElemParameter(elem, "底部高程")
                    Case BuiltInCategory.OST_StructuralFraming
                        ' The bottom of a beam is the lowest Z of its geometry, as in 024's
                        ' UpDownHeightClass.GetBotLevel.
                        Return FuncIxreVik.UpDownHeightClass.GetBotLevel(doc, elem)
                    Case BuiltInCategory.OST_Doors, BuiltInCategory.OST_Windows
                        levelDown = elem.Parameter(BuiltInParameter.FAMILY_LEVEL_PARAM)
                        offSetDown = elem.Parameter(BuiltInParameter.INSTANCE_SILL_HEIGHT_PARAM)
                    Case BuiltInCategory.OST_GenericModel
                        ' Takes the first face that GeometryClass.GetDFaceFromInstance returns for
                        ' the instance, evaluates it at surface parameters (0.5, 0.5) and converts
                        ' that point's Z from feet to millimetres. If that call fails, the Try
                        ' swallows the exception and the fallback below supplies the value.
                        Return ChangeType(GeometryClass.GetDFaceFromInstance(doc, doc.Application, elem)(0).Evaluate(New UV(0.5, 0.5)).Z * 304.8)
                End Select
            ElseIf TypeOf elem Is Wall Then
                levelDown = elem.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT)
                offSetDown = elem.Parameter(BuiltInParameter.WALL_BASE_OFFSET)
            ElseIf TypeOf elem Is Floor OrElse TypeOf elem Is Ceiling OrElse TypeOf elem Is FootPrintRoof Then
                ' Floors, ceilings and footprint roofs use the lowest edge point of their
                ' geometry, as GetFloorBotLevel finds it, instead of level plus offset.
                Return GetFloorBotLevel(doc, elem)
            ElseIf TypeOf elem Is Architecture.Railing Then
                levelDown = elem.Parameter(BuiltInParameter.STAIRS_RAILING_BASE_LEVEL_PARAM)
                offSetDown = elem.Parameter(BuiltInParameter.STAIRS_RAILING_BASE_OFFSET_PARAM)
            ElseIf TypeOf elem Is Group Then
                levelDown = elem.Parameter(BuiltInParameter.GROUP_LEVEL)
                offSetDown = elem.Parameter(BuiltInParameter.GROUP_OFFSET_FROM_LEVEL)
            ElseIf TypeOf elem Is WallSweep Then
                levelDown = elem.Parameter(BuiltInParameter.HOST_BASE_LEVEL_PARAM)
                offSetDown = elem.Parameter(BuiltInParameter.HOST_BASE_OFFSET_PARAM)
            ElseIf RevitVersionClass.IsWallFoundation(elem) Then
                offSetDown = RevitVersionClass.GetElemParameter(elem, "底部高程")
            ElseIf elem.Category.Id.IntegerValue = BuiltInCategory.OST_Ramps OrElse elem.Category.Id.IntegerValue = BuiltInCategory.OST_Stairs Then
                ' Ramps and stairs are matched by category rather than by type; an element with no
                ' category throws at the test above and the exception is caught.
                levelDown = elem.Parameter(BuiltInParameter.STAIRS_BASE_LEVEL_PARAM)
                offSetDown = elem.Parameter(BuiltInParameter.STAIRS_BASE_OFFSET)
            End If
        Catch ex As Exception

        End Try

        Dim bottomLevel As Double = 0
        ' Level plus offset is used only when a level parameter was found and its id resolves to
        ' an element in the document. Otherwise, as for the foundation branches that set no level
        ' parameter, the second value GetComponentElevation fills is returned directly, with no
        ' ×304.8 or ChangeType applied here.
        If Not levelDown Is Nothing AndAlso Not doc.GetElement(levelDown.AsElementId) Is Nothing Then
            bottomLevel = TryCast(doc.GetElement(levelDown.AsElementId), Level).Elevation
        Else
            Dim z0 As Double = 0
            Dim z1 As Double = 0
            MemoryProperDataClass.GetComponentElevation(doc, elem, z0, z1)
            Return z1
        End If

        Dim bottomoffSet As Double = 0
        If Not offSetDown Is Nothing Then
            bottomoffSet = offSetDown.AsDouble()
        End If

        ' Both parts are in feet, so they are summed before conversion: a level at 10 ft with a
        ' 0.5 ft offset gives 10.5 × 304.8 = 3200.4 mm. A missing offset parameter counts as 0.
        Dim bottomSet As Double = ChangeType((bottomLevel + bottomoffSet) * 304.8)

        Return bottomSet
    End Function

    ''' <summary>
    ''' Reports the Z of both ends of the beam's location curve in millimetres, end 0 into levelUp0
    ''' and end 1 into levelUp1, each rounded by ChangeType; the values come from the curve
    ''' geometry, not from the end-elevation parameters.
    ''' </summary>
    Public Shared Sub GetBeamTopLevel(doc As Document, beam As Element, ByRef levelUp0 As Double, ByRef levelUp1 As Double)
        Dim beamCurve = GeometryGraphy.GetLocationCurve(beam)
        levelUp0 = ChangeType(beamCurve.GetEndPoint(0).Z * 304.8)
        levelUp1 = ChangeType(beamCurve.GetEndPoint(1).Z * 304.8)
    End Sub

    ''' <summary>
    ''' Returns wall thickness in millimetres, or 0 for any element that is not a Wall. With bSt set
    ''' it reports only the first layer in the wall type's compound structure whose function is
    ''' Structure; for example, layers of 20, 200 and 20 mm with the middle one structural give 200.
    ''' A type with no compound structure or no structural layer gives 0. Otherwise it returns the
    ''' full wall width. Unlike most getters here, the result is not passed through ChangeType.
    ''' </summary>
    Public Shared Function GetWallWidth(doc As Document, elem As Element, bSt As Boolean) As Double
        If Not TryCast(elem, Wall) Is Nothing Then
            If bSt Then
                Dim wallType = TryCast(doc.GetElement(elem.GetTypeId()), WallType)
                Dim compoundStructure = wallType.GetCompoundStructure()
                If compoundStructure Is Nothing Then Return 0
                Dim layers = compoundStructure.GetLayers()
                For Each item In layers
                    If item.Function = MaterialFunctionAssignment.Structure Then
                        Return item.Width * 304.8
                    End If
                Next
                Return 0
            Else
                Return TryCast(elem, Wall).Width * 304.8
            End If
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Scans the edges GeometryClass.GetPmEdgeArrFromInstance returns with argument 1 and keeps the
    ''' highest Z among all edge end points, in feet, then converts to millimetres and rounds. The
    ''' running maximum starts at -9999 ft, so an empty edge array yields -9999 × 304.8 = -3047695.2
    ''' mm rather than an error.
    ''' </summary>
    Public Shared Function GetFloorTopLevel(doc As Document, floor As Element) As Double
        Dim pmEdgeArr As EdgeArray = GeometryClass.GetPmEdgeArrFromInstance(doc, doc.Application, floor, 1)
        Dim topLevel As Double = -9999
        For Each pmEdge As Edge In pmEdgeArr
            topLevel = Math.Max(pmEdge.AsCurve.GetEndPoint(0).Z, topLevel)
            topLevel = Math.Max(pmEdge.AsCurve.GetEndPoint(1).Z, topLevel)
        Next
        topLevel = ChangeType(topLevel * 304.8)
        Return topLevel
    End Function

    ''' <summary>
    ''' Mirror of GetFloorTopLevel: it takes the edges for argument -1 and keeps the lowest
    ''' end-point Z, starting from 9999 ft, so an empty edge array gives 3047695.2 mm. GetBotLevel
    ''' relies on this for floors, ceilings and footprint roofs.
    ''' </summary>
    Public Shared Function GetFloorBotLevel(doc As Document, floor As Element) As Double
        Dim pmEdgeArr As EdgeArray = GeometryClass.GetPmEdgeArrFromInstance(doc, doc.Application, floor, -1)
        Dim botLevel As Double = 9999
        For Each pmEDge As Edge In pmEdgeArr
            botLevel = Math.Min(pmEDge.AsCurve.GetEndPoint(0).Z, botLevel)
            botLevel = Math.Min(pmEDge.AsCurve.GetEndPoint(1).Z, botLevel)
        Next
        botLevel = ChangeType(botLevel * 304.8)
        Return botLevel
    End Function

    ''' <summary>
    ''' Turns the absolute top elevation into a height above a reference level, in millimetres. The
    ''' reference starts from the element's own level (ROOF_BASE_LEVEL_PARAM for footprint roofs,
    ''' LEVEL_PARAM otherwise) mapped through RevitFloorClass.GetFloorLevel. For elements whose 构件类型
    ''' is 现浇板, it is then replaced by RevitFloorClass.GetLastFloorLevel's result. Example: a top at
    ''' 3100 mm over a level at 9.8425 ft gives 3100 − 3000 = 100 mm.
    ''' </summary>
    Public Shared Function GetFloorTopHeight(doc As Document, floor As Element) As Double
        Dim str As String = RevitDBOClass.GetPropertyValue(floor, "构件类型", doc)
        Dim floorTop As Double = GetFloorTopLevel(doc, floor)
        Dim levelTop As Level = Nothing
        If TypeOf (floor) Is FootPrintRoof Then
            levelTop = doc.GetElement(floor.Parameter(BuiltInParameter.ROOF_BASE_LEVEL_PARAM).AsElementId())
        Else
            levelTop = doc.GetElement(floor.Parameter(BuiltInParameter.LEVEL_PARAM).AsElementId)
        End If
        Dim floorLevel As Level = RevitFloorClass.GetFloorLevel(doc, levelTop)
        ' Without a reference level, the absolute elevation from GetFloorTopLevel is returned in
        ' place of a relative height.
        If floorLevel Is Nothing Then
            Return floorTop
        End If

        If str = "现浇板" Then
            floorLevel = RevitFloorClass.GetLastFloorLevel(doc, floorLevel)
            If floorLevel Is Nothing Then
                Return floorTop
            End If
        End If

        ' floorTop is already in millimetres while Elevation is in feet, so only the level
        ' elevation is converted here.
        Dim top As Double = floorTop - floorLevel.Elevation * 304.8
        top = ChangeType(top)
        Return top
    End Function

    ''' <summary>
    ''' Follows the same reference-level rules as GetFloorTopHeight, applied to the lowest edge
    ''' point from GetFloorBotLevel; without a reference level the absolute bottom elevation is
    ''' returned.
    ''' </summary>
    Public Shared Function GetFloorBotHeight(doc As Document, floor As Element) As Double
        Dim str As String = RevitDBOClass.GetPropertyValue(floor, "构件类型", doc)
        Dim floorBot As Double = GetFloorBotLevel(doc, floor)
        Dim levelTop As Level = Nothing
        If TypeOf (floor) Is FootPrintRoof Then
            levelTop = doc.GetElement(floor.Parameter(BuiltInParameter.ROOF_BASE_LEVEL_PARAM).AsElementId())
        Else
            levelTop = doc.GetElement(floor.Parameter(BuiltInParameter.LEVEL_PARAM).AsElementId)
        End If
        Dim floorLevel As Level = RevitFloorClass.GetFloorLevel(doc, levelTop)
        If floorLevel Is Nothing Then
            Return floorBot
        End If

        If str = "现浇板" Then
            floorLevel = RevitFloorClass.GetLastFloorLevel(doc, floorLevel)
            If floorLevel Is Nothing Then
                Return floorBot
            End If
        End If

        Dim bottom As Double = floorBot - floorLevel.Elevation * 304.8
        bottom = ChangeType(bottom)
        Return bottom
    End Function

    ''' <summary>
    ''' Dispatches to the height getter for the element kind: columns, doors and windows by
    ''' category, walls by type. Every other element, including family instances of other
    ''' categories, gets 0.
    ''' </summary>
    Public Shared Function GetElemHeight(doc As Document, elem As Element) As Double
        Dim height As Double = 0
        If TypeOf elem Is FamilyInstance Then
            Dim fi As FamilyInstance = TryCast(elem, FamilyInstance)
            Select Case elem.Category.Id.IntegerValue
                Case BuiltInCategory.OST_Columns, BuiltInCategory.OST_StructuralColumns
                    height = GetColumHeight(doc, elem)
                Case BuiltInCategory.OST_Doors, BuiltInCategory.OST_Windows
                    height = getDoorWinHeight(doc, elem)
            End Select
        ElseIf TypeOf elem Is Wall Then
            height = GetWallHeight(doc, elem)
        End If
        Return height
    End Function

    ''' <summary>
    ''' Column height in millimetres is (top level elevation + top offset) − (base level elevation +
    ''' base offset), with all four read in feet; here offSetUp holds the top level's elevation and
    ''' levelDown the base level's. Example: a top level at 10 ft with 0 offset and a base level at
    ''' 0 ft with a 0.5 ft offset give 9.5 × 304.8 = 2895.6 mm. Both level parameters must resolve
    ''' to Level elements and both offsets must exist.
    ''' </summary>
    Public Shared Function GetColumHeight(doc As Document, elem As Element) As Double
        Dim height As Double = 0

        Dim levelDown As Double = 0
        Dim offSetUp As Double = 0

        Dim uplevelPara = elem.Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_PARAM)
        Dim uplevelId = uplevelPara.AsElementId
        Dim uplevel = TryCast(doc.GetElement(uplevelId), Level)
        offSetUp = uplevel.Elevation

        Dim uppara = elem.Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM)
        Dim up = uppara.AsDouble()

        Dim downlevelPara = elem.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM)
        Dim downlevelId = downlevelPara.AsElementId
        Dim downlevel = TryCast(doc.GetElement(downlevelId), Level)
        levelDown = downlevel.Elevation

        Dim downoffsetpara = elem.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM)
        Dim down = downoffsetpara.AsDouble()

        height = (offSetUp + up - (levelDown + down)) * 304.8
        height = ChangeType(height)

        Return height
    End Function

    ''' <summary>
    ''' Reads only the wall's unconnected-height parameter and converts it to millimetres; base and
    ''' top offsets do not enter the result.
    ''' </summary>
    Public Shared Function GetWallHeight(doc As Document, elem As Element) As Double
        Dim height As Double = 0

        Dim uppara = elem.Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM)
        Dim up = uppara.AsDouble()

        height = up * 304.8

        height = ChangeType(height)

        Return height
    End Function

    ''' <summary>
    ''' Gives instance thickness in millimetres: floors and structural foundations read
    ''' FLOOR_ATTR_THICKNESS_PARAM, and roofs read ROOF_ATTR_THICKNESS_PARAM. Other categories, or
    ''' an element lacking the parameter, give 0.
    ''' </summary>
    Public Shared Function GetFloorH(doc As Document, elem As Element) As Double
        Dim h As Parameter = Nothing
        If elem.Category.Id.IntegerValue = BuiltInCategory.OST_Floors OrElse
            elem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFoundation Then
            h = elem.Parameter(BuiltInParameter.FLOOR_ATTR_THICKNESS_PARAM)
        ElseIf elem.Category.Id.IntegerValue = BuiltInCategory.OST_Roofs Then
            h = elem.Parameter(BuiltInParameter.ROOF_ATTR_THICKNESS_PARAM)
        End If
        Dim dh As Double = 0
        If h IsNot Nothing Then
            dh = ChangeType(h.AsDouble() * 304.8)
        End If
        Return dh
    End Function

    ''' <summary>
    ''' Works like GetFloorH but reads the default thickness from the element's type, so it reports
    ''' the type's value wherever an instance differs. The type is looked up only for the two
    ''' matching category groups.
    ''' </summary>
    Public Shared Function GetFloorTypeH(doc As Document, elem As Element) As Double
        Dim h As Parameter = Nothing
        If elem.Category.Id.IntegerValue = BuiltInCategory.OST_Floors OrElse
            elem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFoundation Then
            h = doc.GetElement(elem.GetTypeId()).Parameter(BuiltInParameter.FLOOR_ATTR_DEFAULT_THICKNESS_PARAM)
        ElseIf elem.Category.Id.IntegerValue = BuiltInCategory.OST_Roofs Then
            h = doc.GetElement(elem.GetTypeId()).Parameter(BuiltInParameter.ROOF_ATTR_DEFAULT_THICKNESS_PARAM)
        End If
        Dim dh As Double = 0
        If h IsNot Nothing Then
            dh = ChangeType(h.AsDouble() * 304.8)
        End If
        Return dh
    End Function
    ''' <summary>
    ''' Opening height in millimetres is head height minus sill height, both read in feet from the
    ''' instance: a head at 7 ft and a sill at 3 ft give 4 × 304.8 = 1219.2 mm.
    ''' </summary>
    Public Shared Function getDoorWinHeight(doc As Document, elem As Element) As Double
        Dim top As Parameter = elem.Parameter(BuiltInParameter.INSTANCE_HEAD_HEIGHT_PARAM)
        Dim zTop As Double = top.AsDouble()

        Dim botPar As Parameter = elem.Parameter(BuiltInParameter.INSTANCE_SILL_HEIGHT_PARAM)
        Dim zBot As Double = botPar.AsDouble()

        Dim zDetail As Double = ChangeType((zTop - zBot) * 304.8)


        Return zDetail
    End Function
    ''' <summary>
    ''' Rounds a millimetre value to two decimals after snapping near-integers. The fractional part
    ''' d − Int(d) is turned into text and, when that text is longer than five characters, compared
    ''' with the thresholds. Above 0.99999 the value goes up to the next whole number; below 0.00001
    ''' it goes down to the whole number. Example: 2999.9999996 has fraction 0.9999996 and becomes
    ''' 3000; 12.5 has the short text 0.5, so only Math.Round applies. Int floors, so for -2.3 the
    ''' fraction is 0.7.
    ''' </summary>
    Public Shared Function ChangeType(ByVal d As Double) As Double
        ' CStr and CDbl both follow the current culture, so the text round trip reads back the
        ' number it wrote.
        If Len(CStr(d - Int(d))) > 5 Then
            If CDbl(CStr(d - Int(d))) > 0.99999 Then
                d = Int(d) + 1
            ElseIf CDbl(CStr(d - Int(d))) < 0.00001 Then
                d = Int(d)
            End If
        End If
        ' Math.Round without a mode rounds a midpoint to the even neighbour, so 0.125 becomes
        ' 0.12.
        d = CDbl(Math.Round(d, 2))
        Return d
    End Function
    ''' <summary>
    ''' Returns the display text of the type's FUNCTION_PARAM. The type is taken as a FamilySymbol
    ''' for family instances and as an ElementType otherwise; a type without the parameter gives an
    ''' empty string.
    ''' </summary>
    Public Shared Function Getfunction(doc As Document, elem As Element) As String
        Dim qt As Parameter = Nothing
        If TypeOf (elem) Is FamilyInstance Then
            Dim symbol As FamilySymbol = TryCast(doc.GetElement(elem.GetTypeId()), FamilySymbol)
            qt = symbol.Parameter(BuiltInParameter.FUNCTION_PARAM)
        Else
            Dim symbol As ElementType = TryCast(doc.GetElement(elem.GetTypeId()), ElementType)
            qt = symbol.Parameter(BuiltInParameter.FUNCTION_PARAM)
        End If
        If qt Is Nothing Then Return ""
        Return qt.AsValueString()
    End Function
    ''' <summary>
    ''' Reads the type's ALL_MODEL_DESCRIPTION as raw text, finding the type the same way as
    ''' Getfunction; a type without the parameter gives an empty string.
    ''' </summary>
    Public Shared Function GetExplain(doc As Document, elem As Element) As String
        Dim qt As Parameter = Nothing
        If TypeOf (elem) Is FamilyInstance Then
            Dim symbol As FamilySymbol = TryCast(doc.GetElement(elem.GetTypeId()), FamilySymbol)
            qt = symbol.Parameter(BuiltInParameter.ALL_MODEL_DESCRIPTION)
        Else
            Dim symbol As ElementType = TryCast(doc.GetElement(elem.GetTypeId()), ElementType)
            qt = symbol.Parameter(BuiltInParameter.ALL_MODEL_DESCRIPTION)
        End If
        If qt Is Nothing Then Return ""
        Return qt.AsString()
    End Function
    ''' <summary>
    ''' Reads the type comments (ALL_MODEL_TYPE_COMMENTS) of the element's type, found as in
    ''' Getfunction, and returns an empty string when the type has no such parameter.
    ''' </summary>
    Public Shared Function GetTypeNote(doc As Document, elem As Element) As String
        Dim qt As Parameter = Nothing
        If TypeOf (elem) Is FamilyInstance Then
            Dim symbol As FamilySymbol = TryCast(doc.GetElement(elem.GetTypeId()), FamilySymbol)
            qt = symbol.Parameter(BuiltInParameter.ALL_MODEL_TYPE_COMMENTS)
        Else
            Dim symbol As ElementType = TryCast(doc.GetElement(elem.GetTypeId()), ElementType)
            qt = symbol.Parameter(BuiltInParameter.ALL_MODEL_TYPE_COMMENTS)
        End If
        If qt Is Nothing Then Return ""
        Return qt.AsString()
    End Function
    ''' <summary>
    ''' Returns the name of the structural material. Family instances carry
    ''' STRUCTURAL_MATERIAL_PARAM on the instance, and other elements on their type. A missing
    ''' parameter, or an id that resolves to no element, gives an empty string.
    ''' </summary>
    Public Shared Function GetMaterial(doc As Document, elem As Element) As String
        Dim qt As Parameter = Nothing
        If TypeOf (elem) Is FamilyInstance Then
            qt = elem.Parameter(BuiltInParameter.STRUCTURAL_MATERIAL_PARAM)
        Else
            Dim symbol As ElementType = TryCast(doc.GetElement(elem.GetTypeId()), ElementType)
            qt = symbol.Parameter(BuiltInParameter.STRUCTURAL_MATERIAL_PARAM)
        End If
        Dim qts As Element = Nothing
        Dim str As String = Nothing
        If Not qt Is Nothing Then
            qts = doc.GetElement(qt.AsElementId)
            If Not qts Is Nothing Then
                Return qts.Name
            End If
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Returns the structural usage as display text, only for walls and structural framing
    ''' instances. Every other element, or one lacking the parameter, returns Nothing rather than an
    ''' empty string, so callers must handle Nothing.
    ''' </summary>
    Public Shared Function GetUserWay(doc As Document, elem As Element) As String
        Dim qt As Parameter = Nothing
        If TypeOf elem Is Wall Then
            qt = elem.Parameter(BuiltInParameter.WALL_STRUCTURAL_USAGE_PARAM)
        ElseIf TypeOf elem Is FamilyInstance Then
            If elem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming Then
                qt = elem.Parameter(BuiltInParameter.INSTANCE_STRUCT_USAGE_PARAM)
            End If
        End If
        If Not qt Is Nothing Then
            Return qt.AsValueString()
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Gets the family name: family instances go through their FamilySymbol's Family, and other
    ''' elements read SYMBOL_FAMILY_NAME_PARAM from their type. Nothing becomes an empty string.
    ''' </summary>
    Public Shared Function GetFamily(doc As Document, elem As Element) As String
        Dim qt As String = Nothing
        If TypeOf (elem) Is FamilyInstance Then
            Dim symbol As FamilySymbol = TryCast(doc.GetElement(elem.GetTypeId()), FamilySymbol)
            qt = symbol.Family.Name
        Else
            Dim symbol As ElementType = TryCast(doc.GetElement(elem.GetTypeId()), ElementType)
            qt = symbol.Parameter(BuiltInParameter.SYMBOL_FAMILY_NAME_PARAM).AsString()
        End If
        If qt Is Nothing Then Return ""
        Return qt
    End Function

    ''' <summary>
    ''' An explicit 楼层位置 property wins. Otherwise the element's level comes from LevelId or, failing
    ''' that, from INSTANCE_REFERENCE_LEVEL_PARAM, and its place in RevitFloorClass.GetFloorLevels
    ''' decides the label. A one-entry list gives 独立一层, the first entry 底层 and the last 顶层; any
    ''' other level, including one not in the list, gives 中间层.
    ''' </summary>
    Public Shared Function GetFloorLocation(doc As Document, elem As Element) As String
        Dim fl As String = RevitDBOClass.GetPropertyValue(elem, "楼层位置", doc)
        If fl = "" OrElse fl Is Nothing Then
            Dim floor As Element = doc.GetElement(elem.LevelId)

            If floor Is Nothing Then
                If elem.Parameter(BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM) Is Nothing Then
                    Return ""
                Else
                    floor = doc.GetElement(elem.Parameter(BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM).AsElementId)
                End If
            End If

            Dim listLevels As List(Of Level) = RevitFloorClass.GetFloorLevels(doc)
            If listLevels Is Nothing OrElse listLevels.Count = 0 Then Return ""
            ' The one-level case is checked before the level itself, so with a single floor level
            ' even an element whose reference level resolves to nothing gets 独立一层; an empty or
            ' Nothing list gives an empty string.
            If listLevels.Count = 1 Then Return "独立一层"
            If floor Is Nothing Then Return ""
            If listLevels(0).Id = floor.Id Then Return "底层"

            If listLevels(listLevels.Count - 1).Id = floor.Id Then Return "顶层"
            Return "中间层"
        Else
            Return fl
        End If
    End Function

    ''' <summary>
    ''' Sets one of eight named height or elevation values, given in millimetres, by moving an
    ''' offset parameter. The current value is read with the getter the name maps to, and the chosen
    ''' offset is set to its old value plus (value − current) / 304.8. Example: a column whose top
    ''' reads 3000 mm with a 0 ft top offset, given 3300, gets 300 / 304.8 ≈ 0.984 ft. Parameter.Set
    ''' needs an open transaction, which this method does not start.
    ''' </summary>
    Public Shared Sub SetElemHeightValue(doc As Document, elem As Element, name As String, value As Double)
        ' The first pass records each kind's offset parameters, so topOffset and botOffset hold
        ' their old values in feet before anything is written. For walls, levelUp holds the
        ' top-constraint parameter and levelDown the unconnected height.
        Dim levelUp As Parameter = Nothing
        Dim offSetUp As Parameter = Nothing
        Dim levelDown As Parameter = Nothing
        Dim offSetDown As Parameter = Nothing
        '顶高度类
        If TypeOf elem Is FamilyInstance Then
            Select Case elem.Category.Id.IntegerValue
                Case BuiltInCategory.OST_Columns, BuiltInCategory.OST_StructuralColumns
                    offSetUp = elem.Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM)
                    offSetDown = elem.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM)
                ' For beams, the two end elevations stand in for the offsets: end 0 is treated as
                ' the top and end 1 as the bottom.
                Case BuiltInCategory.OST_StructuralFraming
                    offSetUp = elem.Parameter(BuiltInParameter.STRUCTURAL_BEAM_END0_ELEVATION)
                    offSetDown = elem.Parameter(BuiltInParameter.STRUCTURAL_BEAM_END1_ELEVATION)
                Case BuiltInCategory.OST_Doors, BuiltInCategory.OST_Windows
                    offSetDown = elem.Parameter(BuiltInParameter.INSTANCE_SILL_HEIGHT_PARAM)
                Case BuiltInCategory.OST_StructuralFoundation
                    offSetUp = elem.Parameter(BuiltInParameter.INSTANCE_FREE_HOST_OFFSET_PARAM)
                    offSetDown = RevitVersionClass.GetElemParameter(elem, "底部高程")
                Case BuiltInCategory.OST_GenericModel
                    offSetUp = elem.Parameter(BuiltInParameter.INSTANCE_FREE_HOST_OFFSET_PARAM)
            End Select
        ElseIf TypeOf elem Is Wall Then
            offSetUp = elem.Parameter(BuiltInParameter.WALL_TOP_OFFSET)
            offSetDown = elem.Parameter(BuiltInParameter.WALL_BASE_OFFSET)
            levelDown = elem.Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM)
            levelUp = elem.Parameter(BuiltInParameter.WALL_HEIGHT_TYPE)
        ElseIf TypeOf elem Is Floor Then
            offSetDown = elem.Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM)
        ElseIf TypeOf elem Is FootPrintRoof Then
            offSetDown = elem.Parameter(BuiltInParameter.ROOF_LEVEL_OFFSET_PARAM)
        ElseIf TypeOf elem Is Architecture.Railing Then
            offSetDown = elem.Parameter(BuiltInParameter.STAIRS_RAILING_BASE_OFFSET_PARAM)
        ElseIf TypeOf elem Is Ceiling Then
            offSetDown = elem.Parameter(BuiltInParameter.CEILING_HEIGHTABOVELEVEL_PARAM)
        ElseIf TypeOf elem Is WallSweep Then
            offSetDown = elem.Parameter(BuiltInParameter.HOST_BASE_OFFSET_PARAM)
        ElseIf RevitVersionClass.IsWallFoundation(elem) Then
            offSetDown = RevitVersionClass.GetElemParameter(elem, "底部高程")
        ElseIf TypeOf elem Is Group Then
            offSetDown = elem.Parameter(BuiltInParameter.GROUP_OFFSET_FROM_LEVEL)
        Else
            Select Case elem.Category.Id.IntegerValue
                Case BuiltInCategory.OST_Stairs
                    offSetUp = elem.Parameter(BuiltInParameter.STAIRS_TOP_OFFSET)
                    offSetDown = elem.Parameter(BuiltInParameter.STAIRS_BASE_OFFSET)
                Case BuiltInCategory.OST_Ramps
                    offSetDown = elem.Parameter(BuiltInParameter.STAIRS_BASE_OFFSET)
            End Select
        End If

        ' An offset parameter this element lacks counts as 0 ft in the new values computed below.
        Dim topOffset As Double = 0
        Dim botOffset As Double = 0
        If Not offSetUp Is Nothing Then
            topOffset = offSetUp.AsDouble
        End If

        If Not offSetDown Is Nothing Then
            botOffset = offSetDown.AsDouble
        End If

        Dim elemHeight As Double = 0
        ' Names other than the eight listed leave elemHeight at 0 and match no branch below, so
        ' the element is left unchanged. The start and end names share the getters of the plain
        ' top and bottom names.
        Select Case name
            Case "顶高度", "起点顶高度"
                elemHeight = RevitElemParamClass.GetTopHeight(doc, elem)
            Case "底高度", "终点顶高度"
                elemHeight = RevitElemParamClass.GetBotHeight(doc, elem)
            Case "顶标高", "起点顶标高"
                elemHeight = GetTopLevel(doc, elem)
            Case "底标高", "终点顶标高"
                elemHeight = GetBotLevel(doc, elem)
        End Select

        Select Case name
            Case "顶高度", "起点顶高度", "顶标高", "起点顶标高"
                If TypeOf elem Is FamilyInstance Then
                    Select Case elem.Category.Id.IntegerValue
                        Case BuiltInCategory.OST_Columns, BuiltInCategory.OST_StructuralColumns
                            elem.Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM).Set(topOffset + (value - elemHeight) / 304.8)
                        Case BuiltInCategory.OST_StructuralFraming
                            ' A beam moves end 0 by the difference. Unless its 构件类型 is in
                            ' RevitDBOClass.m_BeamClassNames or GeometryClass.m_BeamClassNames2,
                            ' end 1 is moved by the same amount, so the whole beam shifts instead
                            ' of changing slope.
                            elem.Parameter(BuiltInParameter.STRUCTURAL_BEAM_END0_ELEVATION).Set(topOffset + (value - elemHeight) / 304.8)
                            Dim como As String = RevitDBOClass.GetPropertyValue(elem, "构件类型", doc)
                            If RevitDBOClass.m_BeamClassNames.Contains(como) = False AndAlso
                                GeometryClass.m_BeamClassNames2.Contains(como) = False Then
                                elem.Parameter(BuiltInParameter.STRUCTURAL_BEAM_END1_ELEVATION).Set(botOffset + (value - elemHeight) / 304.8)
                            End If
                        Case BuiltInCategory.OST_Doors, BuiltInCategory.OST_Windows
                            ' Doors and windows have only a sill offset, so a top value moves the
                            ' sill by the difference.
                            elem.Parameter(BuiltInParameter.INSTANCE_SILL_HEIGHT_PARAM).Set(botOffset + (value - elemHeight) / 304.8)
                        Case BuiltInCategory.OST_StructuralFoundation
                            elem.Parameter(BuiltInParameter.INSTANCE_FREE_HOST_OFFSET_PARAM).Set(topOffset + (value - elemHeight) / 304.8)
                        Case BuiltInCategory.OST_GenericModel
                            elem.Parameter(BuiltInParameter.INSTANCE_FREE_HOST_OFFSET_PARAM).Set(topOffset + (value - elemHeight) / 304.8)
                    End Select
                ElseIf TypeOf elem Is Wall Then
                    ' An invalid top constraint id (-1) marks an unconnected wall, and its
                    ' unconnected height is set to value less the base level elevation and the
                    ' base offset. Example: value 3000 mm, base level at 0 ft and base offset
                    ' 0.5 ft give 9.8425 - 0.5 = 9.3425 ft. Otherwise the top offset is shifted.
                    If levelUp.AsElementId.IntegerValue = -1 Then
                        elem.Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).Set((value / 304.8) - botOffset - TryCast(doc.GetElement(elem.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT).AsElementId), Level).Elevation)
                    Else
                        elem.Parameter(BuiltInParameter.WALL_TOP_OFFSET).Set(topOffset + (value - elemHeight) / 304.8)
                    End If
                ElseIf TypeOf elem Is Floor Then
                    ' Floors, roofs, railings, ceilings, wall foundations and groups have only a
                    ' base offset here, so a top value moves that base offset by the difference.
                    elem.Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).Set(botOffset + (value - elemHeight) / 304.8)
                ElseIf TypeOf elem Is FootPrintRoof Then
                    elem.Parameter(BuiltInParameter.ROOF_LEVEL_OFFSET_PARAM).Set(botOffset + (value - elemHeight) / 304.8)
                ElseIf TypeOf elem Is Architecture.Railing Then
                    elem.Parameter(BuiltInParameter.STAIRS_RAILING_BASE_OFFSET_PARAM).Set(botOffset + (value - elemHeight) / 304.8)
                ElseIf TypeOf elem Is Ceiling Then
                    elem.Parameter(BuiltInParameter.CEILING_HEIGHTABOVELEVEL_PARAM).Set(botOffset + (value - elemHeight) / 304.8)
                ElseIf RevitVersionClass.IsWallFoundation(elem) Then
                    RevitVersionClass.GetElemParameter(elem, "底部高程").Set(botOffset + (value - elemHeight) / 304.8)
                ElseIf TypeOf elem Is Group Then
                    elem.Parameter(BuiltInParameter.GROUP_OFFSET_FROM_LEVEL).Set(botOffset + (value - elemHeight) / 304.8)
                Else
                    ' Among the remaining elements, only stairs take a top value, through
                    ' STAIRS_TOP_OFFSET; ramps and wall sweeps are left unchanged by the top
                    ' names.
                    Select Case elem.Category.Id.IntegerValue
                        Case BuiltInCategory.OST_Stairs
                            elem.Parameter(BuiltInParameter.STAIRS_TOP_OFFSET).Set(topOffset + (value - elemHeight) / 304.8)
                    End Select
                End If
            Case "底高度", "终点顶高度", "底标高", "终点顶标高"
                If TypeOf elem Is FamilyInstance Then
                    Select Case elem.Category.Id.IntegerValue
                        Case BuiltInCategory.OST_Columns, BuiltInCategory.OST_StructuralColumns
                            elem.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM).Set(botOffset + (value - elemHeight) / 304.8)
                        Case BuiltInCategory.OST_StructuralFraming
                            ' For the bottom names, end 1 moves and, under the same 构件类型 test, end
                            ' 0 follows by the same amount.
                            elem.Parameter(BuiltInParameter.STRUCTURAL_BEAM_END1_ELEVATION).Set(botOffset + (value - elemHeight) / 304.8)
                            Dim comp As String = RevitDBOClass.GetPropertyValue(elem, "构件类型", doc)
                            If RevitDBOClass.m_BeamClassNames.Contains(comp) = False AndAlso
                                GeometryClass.m_BeamClassNames2.Contains(comp) = False Then
                                elem.Parameter(BuiltInParameter.STRUCTURAL_BEAM_END0_ELEVATION).Set(topOffset + (value - elemHeight) / 304.8)
                            End If
                        Case BuiltInCategory.OST_Doors, BuiltInCategory.OST_Windows
                            elem.Parameter(BuiltInParameter.INSTANCE_SILL_HEIGHT_PARAM).Set(botOffset + (value - elemHeight) / 304.8)
                        Case BuiltInCategory.OST_StructuralFoundation
                            RevitVersionClass.GetElemParameter(elem, "底部高程").Set(botOffset + (value - elemHeight) / 304.8)
                        Case BuiltInCategory.OST_GenericModel
                            ' A generic model uses its single INSTANCE_FREE_HOST_OFFSET_PARAM for
                            ' bottom names too, so the whole instance shifts.
                            elem.Parameter(BuiltInParameter.INSTANCE_FREE_HOST_OFFSET_PARAM).Set(topOffset + (value - elemHeight) / 304.8)
                    End Select
                ElseIf TypeOf elem Is Wall Then
                    ' Only the wall's base offset moves; its top offset keeps its old value.
                    elem.Parameter(BuiltInParameter.WALL_BASE_OFFSET).Set(botOffset + (value - elemHeight) / 304.8)
                ElseIf TypeOf elem Is Floor Then
                    elem.Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).Set(botOffset + (value - elemHeight) / 304.8)
                ElseIf TypeOf elem Is FootPrintRoof Then
                    elem.Parameter(BuiltInParameter.ROOF_LEVEL_OFFSET_PARAM).Set(botOffset + (value - elemHeight) / 304.8)
                ElseIf TypeOf elem Is Architecture.Railing Then
                    elem.Parameter(BuiltInParameter.STAIRS_RAILING_BASE_OFFSET_PARAM).Set(botOffset + (value - elemHeight) / 304.8)
                ElseIf TypeOf elem Is Ceiling Then
                    elem.Parameter(BuiltInParameter.CEILING_HEIGHTABOVELEVEL_PARAM).Set(botOffset + (value - elemHeight) / 304.8)
                ElseIf TypeOf elem Is WallSweep Then
                    elem.Parameter(BuiltInParameter.HOST_BASE_OFFSET_PARAM).Set(botOffset + (value - elemHeight) / 304.8)
                ElseIf RevitVersionClass.IsWallFoundation(elem) Then
                    RevitVersionClass.GetElemParameter(elem, "底部高程").Set(botOffset + (value - elemHeight) / 304.8)
                ElseIf TypeOf elem Is Group Then
                    elem.Parameter(BuiltInParameter.GROUP_OFFSET_FROM_LEVEL).Set(botOffset + (value - elemHeight) / 304.8)
                Else
                    Select Case elem.Category.Id.IntegerValue
                        Case BuiltInCategory.OST_Ramps
                            elem.Parameter(BuiltInParameter.STAIRS_BASE_OFFSET).Set(botOffset + (value - elemHeight) / 304.8)
                        Case BuiltInCategory.OST_Stairs
                            elem.Parameter(BuiltInParameter.STAIRS_BASE_OFFSET).Set(botOffset + (value - elemHeight) / 304.8)
                    End Select
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Sets a wall's unconnected height from millimetres. When the parameter is writable it is set
    ''' directly. Otherwise the top offset is shifted by the target minus the current height: a
    ''' read-only height of 9 ft and a target of 3000 mm (9.8425 ft) add 0.8425 ft to the top
    ''' offset. An open transaction is needed.
    ''' </summary>
    Public Shared Sub SetWallHeight(wall As Wall, height As Double)
        If wall.Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).IsReadOnly = False Then
            wall.Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).Set(height / 304.8)
        Else
            '天正墙高不可修改，这时候修改墙顶偏移，仅限于修改到统一高度
            Dim wallHeight As Double
            wallHeight = wall.Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble
            Dim adjustHeight As Double = (height / 304.8) - wallHeight
            Dim wallUp As Double = wall.Parameter(BuiltInParameter.WALL_TOP_OFFSET).AsDouble
            wall.Parameter(BuiltInParameter.WALL_TOP_OFFSET).Set(wallUp + adjustHeight)
        End If
    End Sub

    ''' <summary>
    ''' Measures the height in millimetres from the level RevitFloorClass.GetFloorLevel returns for
    ''' the floor's level up to the floor's own level plus its height offset, less a fixed 2 mm.
    ''' Example: both levels at 10 ft with a 0.1 ft offset give 30.48 − 2 = 28.48 mm. Returns 0 when
    ''' no such level is found.
    ''' </summary>
    Public Shared Function GetDecorateFloorMHeight(doc As Document, floor As Element) As Double
        Dim floorLevel As Level = doc.GetElement(floor.Parameter(BuiltInParameter.LEVEL_PARAM).AsElementId)
        Dim floorOffset As Double = floor.Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).AsDouble()
        Dim elemUnderFloor As Level = RevitFloorClass.GetFloorLevel(doc, floorLevel)
        If elemUnderFloor Is Nothing Then
            Return 0
        End If
        ' The 2 mm is subtracted after the ×304.8 conversion, so it stays in millimetres.
        Dim underM = (floorLevel.Elevation - elemUnderFloor.Elevation + floorOffset) * 304.8 - 2
        underM = ChangeType(underM)
        Return underM
    End Function

    ''' <summary>
    ''' Moves the floor offset by the requested change. Only the difference Value − current is
    ''' applied, so the fixed 2 mm in GetDecorateFloorMHeight cancels out. Example: a current 28.48
    ''' mm and a Value of 50 add 21.52 / 304.8 ≈ 0.0706 ft. When no reference level exists, the
    ''' current value reads as 0 and the whole Value is added. An open transaction is needed.
    ''' </summary>
    Public Shared Sub SetDecorateFloorMHeight(doc As Document, floor As Element, Value As Double)
        Dim old As Double = GetDecorateFloorMHeight(doc, floor)
        Dim yz As Double = (Value - old) / 304.8

        Dim floorOffset As Double = floor.Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).AsDouble()
        floor.Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).Set(floorOffset + yz)
    End Sub

    '获取当前构件的强度，类型，密度
    Public Shared Sub GetPrjProperQDValue(doc As Document, elem As Element, ByRef TQDValue As String,
                                          ByRef LXValue As String, ByRef MSXValue As String)
        ' Fills the 强度, type and 密实性 outputs for an element. An ElementType returns at once and
        ' leaves the outputs as the caller set them; any other element starts with 随工程设置 in all
        ' three. When the element's 强度随工程 property is 否, the strength comes from its own 强度
        ' property; otherwise the values are read from floor-level properties named by 构件类型.
        ' Exceptions are swallowed, so outputs keep whatever was assigned before the failure.
        Try
            If TypeOf elem Is ElementType Then
                Return
            End If
            TQDValue = "随工程设置"
            LXValue = "随工程设置"
            MSXValue = "随工程设置"

            Dim elemClassName As String = RevitDBOClass.GetPropertyValue(elem, "构件类型", doc)

            Dim suiState As String = RevitDBOClass.GetPropertyValue(elem, "强度随工程", doc)
            If suiState = "否" Then
                TQDValue = RevitDBOClass.GetPropertyValue(elem, "强度", doc)
                Dim prjType As String = ""
                Select Case elemClassName
                    Case "独立基础(桩承台)"
                        prjType = "独立基础"
                    Case "条形基础(桩承台)"
                        prjType = "条形基础"
                    Case "筏板基础"
                        prjType = "满堂基础"
                    Case Else
                        prjType = elemClassName
                End Select
                Dim sValue As String
                If Not sValue Is Nothing AndAlso sValue <> "" Then

                    LXValue = sValue.Split(","c).ElementAt(1)
                    MSXValue = sValue.Split(","c).ElementAt(2)
                End If

                ' VB's = treats Nothing as equal to an empty string, so both an empty result and
                ' Nothing fall back to 随工程设置.
                If TQDValue = "" Then TQDValue = "随工程设置"
                If LXValue = "" Then LXValue = "随工程设置"
                If MSXValue = "" Then MSXValue = "随工程设置"
            Else
                Dim isReturn As Boolean = False
                Dim valueQD As String = ""
                Dim valueLX As String = ""
                Dim valueMSX As String = ""
                ' Maps 构件类型 to the names of the floor-level properties holding each value. 框架柱 and
                ' the masonry and 砖基础 classes name no 密实性 property, and classes not listed set
                ' isReturn and take the Else path below.
                Select Case elemClassName
                    Case "砼内墙", "砼外墙", "墙柱", "连梁", "暗梁"
                        valueQD = "砼墙砼强度等级"
                        valueLX = "砼墙砼类型"
                        valueMSX = "砼墙密实性"
                    Case "楼梯", "柱帽", "梯段"
                        valueQD = "板楼梯砼强度等级"
                        valueLX = "板楼梯砼类型"
                        valueMSX = "板楼梯密实性"
                    Case "现浇板"
                        valueQD = "板砼强度等级"
                        valueLX = "板砼类型"
                        valueMSX = "板密实性"
                    Case "框架梁", "次梁", "独立梁", "楼梯梁", "梁加腋"
                        valueQD = "梁砼强度等级"
                        valueLX = "梁砼类型"
                        valueMSX = "梁密实性"
                    Case "框架柱"
                        valueQD = "框架柱砼强度等级"
                        valueLX = "框架柱砼类型"
                    Case "砌体内墙", "砌体外墙"
                        valueQD = "砖墙砂浆强度"
                        valueLX = "砖墙砌体材质"
                    Case "砖基础"
                        valueQD = "条基砂浆强度"
                        valueLX = "条基砌体材质"
                    Case "人防门框墙"
                        valueQD = "人防墙砼强度等级"
                        valueLX = "人防墙砼类型"
                        valueMSX = "人防墙密实性"
                    Case Else
                        isReturn = True
                End Select
                If isReturn = False Then

                    ' The level comes from GetElemFloorLevel, so beams and 现浇板 read the properties
                    ' of the level it assigns them; with no level, the outputs stay at 随工程设置.
                    Dim parentFloor As Level = RevitElemParamClass.GetElemFloorLevel(doc, elem)
                    If parentFloor Is Nothing Then

                        Return
                    End If
                    TQDValue = RevitDBOClass.GetPropertyValue(parentFloor, valueQD, doc)
                    LXValue = RevitDBOClass.GetPropertyValue(parentFloor, valueLX, doc)
                    MSXValue = RevitDBOClass.GetPropertyValue(parentFloor, valueMSX, doc)


                    If TQDValue = "" Then TQDValue = "随工程设置"
                    If LXValue = "" Then LXValue = "随工程设置"
                    If MSXValue = "" Then MSXValue = "随工程设置"

                Else
                    Dim secType As String = ""
                    Select Case elemClassName
                        Case "独立基础(桩承台)"
                            secType = "独立基础"
                        Case "条形基础(桩承台)"
                            secType = "条形基础"
                        Case "筏板基础"
                            secType = "满堂基础"
                        Case Else
                            secType = elemClassName
                            isReturn = True
                    End Select

                    Dim sValue As String
                    If sValue Is Nothing OrElse sValue = "" Then Return
                    TQDValue = sValue.Split(","c).First.ToString()
                    LXValue = sValue.Split(","c).ElementAt(1)
                    MSXValue = sValue.Split(","c).ElementAt(2)
                    If TQDValue = "" Then TQDValue = "随工程设置"
                    If LXValue = "" Then LXValue = "随工程设置"
                    If MSXValue = "" Then MSXValue = "随工程设置"

                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Works like GetPrjProperQDValue, but the opt-out flag is key followed by 随工程. When that flag
    ''' reads 否, the element's own key property goes into TQDValue whatever the key is. GetElemTLX
    ''' and GetElemTMSX call this only after their own flag reads 是, so for them the level lookup
    ''' below decides LXValue and MSXValue.
    ''' </summary>
    Public Shared Sub GetPrjProperValue(doc As Document, elem As Element, key As String, ByRef TQDValue As String,
                                          ByRef LXValue As String, ByRef MSXValue As String)

        Try
            If TypeOf elem Is ElementType Then
                Return
            End If

            TQDValue = "随工程设置"
            LXValue = "随工程设置"
            MSXValue = "随工程设置"

            Dim elemClassName As String = RevitDBOClass.GetPropertyValue(elem, "构件类型", doc)

            Dim suiState As String = RevitDBOClass.GetPropertyValue(elem, key & "随工程", doc)
            If suiState = "否" Then
                TQDValue = RevitDBOClass.GetPropertyValue(elem, key, doc)
                Dim prjType As String = ""
                Select Case elemClassName
                    Case "独立基础(桩承台)"
                        prjType = "独立基础"
                    Case "条形基础(桩承台)"
                        prjType = "条形基础"
                    Case "筏板基础"
                        prjType = "满堂基础"
                    Case Else
                        prjType = elemClassName
                End Select
                Dim sValue As String
                If Not sValue Is Nothing AndAlso sValue <> "" Then

                    LXValue = sValue.Split(","c).ElementAt(1)
                    MSXValue = sValue.Split(","c).ElementAt(2)
                End If

                If TQDValue = "" Then TQDValue = "随工程设置"
                If LXValue = "" Then LXValue = "随工程设置"
                If MSXValue = "" Then MSXValue = "随工程设置"
            Else
                Dim isReturn As Boolean = False
                Dim valueQD As String = ""
                Dim valueLX As String = ""
                Dim valueMSX As String = ""
                ' The class-to-property table matches GetPrjProperQDValue's, so both methods
                ' return the same three values for one element whenever both reach the level
                ' lookup.
                Select Case elemClassName
                    Case "砼内墙", "砼外墙", "墙柱", "连梁", "暗梁"
                        valueQD = "砼墙砼强度等级"
                        valueLX = "砼墙砼类型"
                        valueMSX = "砼墙密实性"
                    Case "楼梯", "柱帽", "梯段"
                        valueQD = "板楼梯砼强度等级"
                        valueLX = "板楼梯砼类型"
                        valueMSX = "板楼梯密实性"
                    Case "现浇板"
                        valueQD = "板砼强度等级"
                        valueLX = "板砼类型"
                        valueMSX = "板密实性"
                    Case "框架梁", "次梁", "独立梁", "楼梯梁", "梁加腋"
                        valueQD = "梁砼强度等级"
                        valueLX = "梁砼类型"
                        valueMSX = "梁密实性"
                    Case "框架柱"
                        valueQD = "框架柱砼强度等级"
                        valueLX = "框架柱砼类型"
                    Case "砌体内墙", "砌体外墙"
                        valueQD = "砖墙砂浆强度"
                        valueLX = "砖墙砌体材质"
                    Case "砖基础"
                        valueQD = "条基砂浆强度"
                        valueLX = "条基砌体材质"
                    Case "人防门框墙"
                        valueQD = "人防墙砼强度等级"
                        valueLX = "人防墙砼类型"
                        valueMSX = "人防墙密实性"
                    Case Else
                        isReturn = True
                End Select
                If isReturn = False Then

                    Dim parentFloor As Level = RevitElemParamClass.GetElemFloorLevel(doc, elem)
                    If parentFloor Is Nothing Then

                        Return
                    End If
                    TQDValue = RevitDBOClass.GetPropertyValue(parentFloor, valueQD, doc)
                    LXValue = RevitDBOClass.GetPropertyValue(parentFloor, valueLX, doc)
                    MSXValue = RevitDBOClass.GetPropertyValue(parentFloor, valueMSX, doc)


                    If TQDValue = "" Then TQDValue = "随工程设置"
                    If LXValue = "" Then LXValue = "随工程设置"
                    If MSXValue = "" Then MSXValue = "随工程设置"

                Else
                    Dim secType As String = ""
                    Select Case elemClassName
                        Case "独立基础(桩承台)"
                            secType = "独立基础"
                        Case "条形基础(桩承台)"
                            secType = "条形基础"
                        Case "筏板基础"
                            secType = "满堂基础"
                        Case Else
                            secType = elemClassName
                            isReturn = True
                    End Select

                    Dim sValue As String
                    If sValue Is Nothing OrElse sValue = "" Then Return
                    TQDValue = sValue.Split(","c).First.ToString()
                    LXValue = sValue.Split(","c).ElementAt(1)
                    MSXValue = sValue.Split(","c).ElementAt(2)
                    If TQDValue = "" Then TQDValue = "随工程设置"
                    If LXValue = "" Then LXValue = "随工程设置"
                    If MSXValue = "" Then MSXValue = "随工程设置"

                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' When 强度随工程 is 是, the value comes from GetPrjProperQDValue's level lookup; otherwise,
    ''' including when the flag is empty, it comes from the element's own 强度 property.
    ''' </summary>
    Public Shared Function GetElemTQD(doc As Document, elem As Element) As String
        Dim rlt As String = RevitDBOClass.GetPropertyValue(elem, "强度随工程", doc)
        If rlt = "是" Then
            Dim TQDValue As String = ""
            Dim LXValue As String = ""
            Dim MSXValue As String = ""
            GetPrjProperQDValue(doc, elem, TQDValue, LXValue, MSXValue)
            rlt = TQDValue
        Else
            rlt = RevitDBOClass.GetPropertyValue(elem, "强度", doc)
        End If
        Return rlt
    End Function

    ''' <summary>
    ''' With 砼类型随工程 set to 是, the LXValue from GetPrjProperValue is used; otherwise the element's
    ''' own 砼类型 is used.
    ''' </summary>
    Public Shared Function GetElemTLX(doc As Document, elem As Element) As String
        Dim rlt As String = RevitDBOClass.GetPropertyValue(elem, "砼类型随工程", doc)
        If rlt = "是" Then
            Dim TQDValue As String = ""
            Dim LXValue As String = ""
            Dim MSXValue As String = ""
            GetPrjProperValue(doc, elem, "砼类型", TQDValue, LXValue, MSXValue)
            rlt = LXValue
        Else
            rlt = RevitDBOClass.GetPropertyValue(elem, "砼类型", doc)
        End If
        Return rlt
    End Function

    ''' <summary>
    ''' Follows the same pattern with 密实性随工程, taking the MSXValue output when the flag reads 是.
    ''' </summary>
    Public Shared Function GetElemTMSX(doc As Document, elem As Element) As String
        Dim rlt As String = RevitDBOClass.GetPropertyValue(elem, "密实性随工程", doc)
        If rlt = "是" Then
            Dim TQDValue As String = ""
            Dim LXValue As String = ""
            Dim MSXValue As String = ""
            GetPrjProperValue(doc, elem, "密实性", TQDValue, LXValue, MSXValue)
            rlt = MSXValue
        Else
            rlt = RevitDBOClass.GetPropertyValue(elem, "密实性", doc)
        End If
        Return rlt
    End Function
    ''' <summary>
    ''' With 抗渗等级随工程 set to 是, the value comes from GetPrjProperKSValue; otherwise it comes from the
    ''' element's own 抗渗等级 property.
    ''' </summary>
    Public Shared Function GetElemKSLevel(doc As Document, elem As Element) As String
        Dim rlt As String = RevitDBOClass.GetPropertyValue(elem, "抗渗等级随工程", doc)
        If rlt = "是" Then
            Dim KSValue As String = ""
            GetPrjProperKSValue(doc, elem, KSValue)
            rlt = KSValue
        Else
            rlt = RevitDBOClass.GetPropertyValue(elem, "抗渗等级", doc)
        End If
        Return rlt
    End Function

    ''' <summary>
    ''' Single-output form of the level lookup for 抗渗等级: an ElementType returns at once, and other
    ''' elements start at 随工程设置. With the flag 否 the element's own value is used; with any other
    ''' flag the level property named for the 构件类型 is read from GetElemFloorLevel's level. Unlike
    ''' the 强度 methods, an empty result stays empty instead of reverting to 随工程设置. Exceptions are
    ''' swallowed.
    ''' </summary>
    Public Shared Sub GetPrjProperKSValue(doc As Document, elem As Element, ByRef KSValue As String)

        Try
            If TypeOf elem Is ElementType Then
                Return
            End If

            KSValue = "随工程设置"

            Dim elemClassName As String = RevitDBOClass.GetPropertyValue(elem, "构件类型", doc)

            Dim suiState As String = RevitDBOClass.GetPropertyValue(elem, "抗渗等级随工程", doc)
            If suiState = "否" Then
                KSValue = RevitDBOClass.GetPropertyValue(elem, "抗渗等级", doc)
                Dim prjType As String = ""
                Select Case elemClassName
                    Case "独立基础(桩承台)"
                        prjType = "独立基础"
                    Case "条形基础(桩承台)"
                        prjType = "条形基础"
                    Case "筏板基础"
                        prjType = "满堂基础"
                    Case Else
                        prjType = elemClassName
                End Select
                If KSValue = "" Then KSValue = ""
            Else
                Dim isReturn As Boolean = False
                Dim valueQD As String = ""

                Select Case elemClassName
                    Case "砼内墙", "砼外墙", "墙柱", "连梁", "暗梁"
                        valueQD = "砼墙砼抗渗等级"
                    Case "楼梯", "柱帽", "梯段"
                        valueQD = "板楼梯抗渗等级"
                    Case "现浇板"
                        valueQD = "板抗渗等级"
                    Case "框架梁", "次梁", "独立梁", "楼梯梁", "梁加腋"
                        valueQD = "梁抗渗等级"
                    Case "框架柱"
                        valueQD = "框架柱抗渗等级"
                    Case "砌体内墙", "砌体外墙"
                        valueQD = "砖墙砂浆抗渗等级"
                    Case "砖基础"
                        valueQD = "条基砂浆抗渗等级"
                    Case "人防门框墙"
                        valueQD = "人防墙抗渗等级"
                    Case Else
                        isReturn = True
                End Select
                If isReturn = False Then

                    Dim parentFloor As Level = RevitElemParamClass.GetElemFloorLevel(doc, elem)
                    If parentFloor Is Nothing Then

                        Return
                    End If
                    KSValue = RevitDBOClass.GetPropertyValue(parentFloor, valueQD, doc)

                    If KSValue = "" Then KSValue = ""

                Else
                    Dim secType As String = ""
                    Select Case elemClassName
                        Case "独立基础(桩承台)"
                            secType = "独立基础"
                        Case "条形基础(桩承台)"
                            secType = "条形基础"
                        Case "筏板基础"
                            secType = "满堂基础"
                        Case Else
                            secType = elemClassName
                            isReturn = True
                    End Select

                    Dim sValue As String
                    If sValue Is Nothing OrElse sValue = "" Then Return
                    If sValue.Split(","c).Count = 4 Then
                        KSValue = sValue.Split(","c)(3).ToString()
                        If KSValue = "" Then KSValue = ""
                    Else
                        KSValue = ""
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    '所有信息更新到总的数据库
    Public Shared Sub UpdateAllQDValue(doc As Document, Optional ChangeCNs As List(Of String) = Nothing)
        ' Rewrites 强度, 材质类型 and 密实性 on every element of the given 构件类型 names from properties on
        ' each element's floor level, inside one transaction this method opens and commits. When
        ' no names are passed, a fixed default list is used. A Transaction cannot start while
        ' another is open on the document, so callers must not hold one.
        Dim tran = New Transaction(doc, "Everything")
        tran.Start()
        Dim ElemList As New List(Of Autodesk.Revit.DB.Element)
        ' The default list is built only when the caller passes Nothing; a caller's list is used
        ' as given and is not modified.
        If ChangeCNs Is Nothing Then
            ChangeCNs = New List(Of String)
            ChangeCNs.Add("框架柱")
            ChangeCNs.Add("砼外墙")
            ChangeCNs.Add("砼内墙")
            ChangeCNs.Add("墙柱")
            ChangeCNs.Add("连梁")
            ChangeCNs.Add("暗梁")
            ChangeCNs.Add("框架梁")
            ChangeCNs.Add("独立梁")
            ChangeCNs.Add("次梁")
            ChangeCNs.Add("楼梯梁")
            ChangeCNs.Add("现浇板")
            ChangeCNs.Add("楼梯")
            ChangeCNs.Add("柱帽")
            ChangeCNs.Add("梯段")
            ChangeCNs.Add("砌体外墙")
            ChangeCNs.Add("砌体内墙")
            ChangeCNs.Add("砖基础")

            ChangeCNs.Add("基础梁")
            ChangeCNs.Add("垫层")
            ChangeCNs.Add("独立基础(桩承台)")
            ChangeCNs.Add("条形基础(桩承台)")
            ChangeCNs.Add("筏板基础")
            ChangeCNs.Add("集水井")
            ChangeCNs.Add("底板后浇带")
            ChangeCNs.Add("梁板墙后浇带")
            ChangeCNs.Add("构造柱")
            ChangeCNs.Add("圈梁")
            ChangeCNs.Add("过梁")
            ChangeCNs.Add("反梁")
            ChangeCNs.Add("窗台")
            ChangeCNs.Add("栏板")
            ChangeCNs.Add("空调板")
            ChangeCNs.Add("设备基础")
            ChangeCNs.Add("桩基")
            ChangeCNs.Add("坡道")
            ChangeCNs.Add("台阶")
            ChangeCNs.Add("散水")
            ChangeCNs.Add("地沟")
            ChangeCNs.Add("腰线")
            ChangeCNs.Add("挑檐天沟")
        End If
        ' Elements are gathered per class name. A name for which GetElementByClassName gives
        ' Nothing adds nothing, and an element returned under two names is processed twice.
        For Each cn In ChangeCNs
            Dim tmpElemls = GetRevitElementClass.GetElementByClassName(doc, cn)
            If tmpElemls Is Nothing = False Then
                ElemList.AddRange(tmpElemls)
            End If
        Next

        Dim elemCount As Integer = 0
        Try
            For Each elem In ElemList
                elemCount += 1

                Dim qd As String = ""
                Dim lx As String = ""
                Dim mz As String = ""
                ' Elements whose 强度随工程 reads 否 keep their own values; any other flag value,
                ' including empty, counts as following the project.
                Dim qdSV As String = RevitDBOClass.GetPropertyValue(elem, "强度随工程", doc)

                If qdSV = "否" Then
                    Continue For
                End If
                Dim isReturn As Boolean = False
                Dim valueQD As String = ""
                Dim valueLX As String = ""
                Dim valueMSX As String = ""
                Dim elemClassName As String = RevitDBOClass.GetPropertyValue(elem, "构件类型", doc)
                ' This table has no 梁加腋 or 人防门框墙 entries, unlike GetPrjProperQDValue's, so those
                ' classes take the Else path here.
                Select Case elemClassName
                    Case "砼内墙", "砼外墙", "墙柱", "连梁", "暗梁"
                        valueQD = "砼墙砼强度等级"
                        valueLX = "砼墙砼类型"
                        valueMSX = "砼墙密实性"
                    Case "现浇板"
                        valueQD = "板砼强度等级"
                        valueLX = "板砼类型"
                        valueMSX = "板密实性"
                    Case "楼梯", "柱帽", "梯段"
                        valueQD = "板楼梯砼强度等级"
                        valueLX = "板楼梯砼类型"
                        valueMSX = "板楼梯密实性"
                    Case "框架梁", "次梁", "独立梁", "楼梯梁"
                        valueQD = "梁砼强度等级"
                        valueLX = "梁砼类型"
                        valueMSX = "梁密实性"
                    Case "框架柱"
                        valueQD = "框架柱砼强度等级"
                        valueLX = "框架柱砼类型"
                    Case "砌体内墙", "砌体外墙"
                        valueQD = "砖墙砂浆强度"
                        valueLX = "砖墙砌体材质"
                    Case "砖基础"
                        valueQD = "条基砂浆强度"
                        valueLX = "条基砌体材质"
                    Case Else
                        isReturn = True
                End Select
                If isReturn = False Then
                    ' An element with no floor level is skipped, and its properties are left as
                    ' they were.
                    Dim parentFloor As Level = RevitElemParamClass.GetElemFloorLevel(doc, elem)
                    If parentFloor Is Nothing Then
                        Continue For
                    End If
                    qd = RevitDBOClass.GetPropertyValue(parentFloor, valueQD, doc)
                    lx = RevitDBOClass.GetPropertyValue(parentFloor, valueLX, doc)
                    mz = RevitDBOClass.GetPropertyValue(parentFloor, valueMSX, doc)
                Else

                    Dim typePrj As String = ""
                    Select Case elemClassName
                        Case "独立基础(桩承台)"
                            typePrj = "独立基础"
                        Case "条形基础(桩承台)"
                            typePrj = "条形基础"
                        Case "筏板基础"
                            typePrj = "满堂基础"
                        Case Else
                            typePrj = elemClassName
                            isReturn = True
                    End Select

                    Dim prjValue As String
                    If Not prjValue Is Nothing AndAlso prjValue <> "" Then
                        qd = prjValue.Split(","c).First.ToString()
                        lx = prjValue.Split(","c).ElementAt(1)
                        mz = prjValue.Split(","c).ElementAt(2)
                    Else
                        ' No project setting for the class: the element is skipped and keeps its values.
                        Continue For
                    End If

                End If

                ' The type value is written to 材质类型, a different property name from the 砼类型 that
                ' GetElemTLX reads.
                RevitDBOClass.SetPropertyValue(elem, "强度", qd, doc)
                RevitDBOClass.SetPropertyValue(elem, "材质类型", lx, doc)
                RevitDBOClass.SetPropertyValue(elem, "密实性", mz, doc)
            Next
        Catch ex As Exception

        Finally
            ' Commit runs in Finally, so after an exception the writes made before it are still
            ' committed and the remaining elements are left unchanged; the exception itself is
            ' swallowed.
            tran.Commit()
        End Try
    End Sub

    ''' <summary>
    ''' Resolves an element's level: LevelId when it is valid, else a level parameter chosen by
    ''' kind. Family instances try a category-specific parameter and fall back to
    ''' FAMILY_LEVEL_PARAM; wall foundations take the first entry of RevitFloorClass.GetFloorLevels;
    ''' ramps and stairs go by category. Returns Nothing when no parameter applies or its id
    ''' resolves to no element; a wall foundation with an empty level list also ends with Nothing.
    ''' </summary>
    Public Shared Function GetElemLevel(doc As Document, elem As Element) As Level
        If elem.LevelId.IntegerValue <> -1 Then
            Return doc.GetElement(elem.LevelId)
        Else
            Dim levelPara As Parameter = Nothing
            If TypeOf elem Is FamilyInstance Then
                Select Case elem.Category.Id.IntegerValue
                    Case BuiltInCategory.OST_Columns, BuiltInCategory.OST_StructuralColumns
                        levelPara = elem.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM)
                    Case BuiltInCategory.OST_StructuralFoundation
                        levelPara = elem.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM)
                    Case BuiltInCategory.OST_StructuralFraming
                        levelPara = elem.Parameter(BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM)
                    Case BuiltInCategory.OST_GenericModel
                        levelPara = elem.Parameter(BuiltInParameter.SCHEDULE_BASE_LEVEL_PARAM)
                    Case BuiltInCategory.OST_Cornices
                        levelPara = elem.Parameter(BuiltInParameter.HOST_BASE_LEVEL_PARAM)
                    Case BuiltInCategory.OST_StructConnections
                        levelPara = elem.Parameter(BuiltInParameter.SCHEDULE_BASE_LEVEL_PARAM)
                End Select
                If levelPara Is Nothing Then
                    levelPara = elem.Parameter(BuiltInParameter.FAMILY_LEVEL_PARAM)
                End If
            ElseIf TypeOf elem Is Wall Then
                levelPara = elem.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT)
            ElseIf TypeOf elem Is Floor OrElse TypeOf elem Is Ceiling Then
                levelPara = elem.Parameter(BuiltInParameter.LEVEL_PARAM)
            ElseIf TypeOf elem Is FootPrintRoof Then
                levelPara = elem.Parameter(BuiltInParameter.ROOF_BASE_LEVEL_PARAM)
            ElseIf TypeOf elem Is Architecture.Railing Then
                levelPara = elem.Parameter(BuiltInParameter.STAIRS_RAILING_BASE_LEVEL_PARAM)
            ElseIf TypeOf elem Is Group Then
                levelPara = elem.Parameter(BuiltInParameter.GROUP_LEVEL)
            ElseIf RevitVersionClass.IsWallFoundation(elem) Then
                Dim listLevels As List(Of Level) = RevitFloorClass.GetFloorLevels(doc)
                If listLevels.Count > 0 Then
                    Return listLevels(0)
                End If
            Else
                ' An element with no category ends here with Nothing.
                If elem.Category Is Nothing Then Return Nothing
                Select Case elem.Category.Id.IntegerValue
                    Case BuiltInCategory.OST_Ramps, BuiltInCategory.OST_Stairs
                        levelPara = elem.Parameter(BuiltInParameter.STAIRS_BASE_LEVEL_PARAM)
                End Select
            End If
            If levelPara Is Nothing Then Return Nothing
            Dim level As Level = doc.GetElement(levelPara.AsElementId)
            Return level

        End If
    End Function
    ''' <summary>
    ''' Uses the same parameter chain as GetElemLevel, with two differences. Wall foundations use
    ''' the caller's listLevels. When no parameter applies, or its id resolves to nothing, the level
    ''' is found from the bounding box's lowest Z through RevitFloorClass.GetFloorLevel with that
    ''' list. The box is taken in the owner view; for a model element that id is invalid, GetElement
    ''' gives Nothing, and the model extents are used.
    ''' </summary>
    Public Shared Function GetElemLevelWithBox(doc As Document, elem As Element, listLevels As List(Of Level)) As Level
        If Not elem.LevelId Is Nothing AndAlso elem.LevelId.IntegerValue <> -1 Then
            Return doc.GetElement(elem.LevelId)
        Else
            Dim levelPara As Parameter = Nothing
            If TypeOf elem Is FamilyInstance Then
                Select Case elem.Category.Id.IntegerValue
                    Case BuiltInCategory.OST_Columns, BuiltInCategory.OST_StructuralColumns
                        levelPara = elem.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM)
                    Case BuiltInCategory.OST_StructuralFoundation
                        levelPara = elem.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM)
                    Case BuiltInCategory.OST_StructuralFraming
                        levelPara = elem.Parameter(BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM)
                    Case BuiltInCategory.OST_GenericModel
                        levelPara = elem.Parameter(BuiltInParameter.SCHEDULE_BASE_LEVEL_PARAM)
                    Case BuiltInCategory.OST_Cornices
                        levelPara = elem.Parameter(BuiltInParameter.HOST_BASE_LEVEL_PARAM)
                    Case BuiltInCategory.OST_StructConnections
                        levelPara = elem.Parameter(BuiltInParameter.SCHEDULE_BASE_LEVEL_PARAM)
                End Select
                If levelPara Is Nothing Then
                    levelPara = elem.Parameter(BuiltInParameter.FAMILY_LEVEL_PARAM)
                End If
            ElseIf TypeOf elem Is Wall Then
                levelPara = elem.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT)
            ElseIf TypeOf elem Is Floor OrElse TypeOf elem Is Ceiling Then
                levelPara = elem.Parameter(BuiltInParameter.LEVEL_PARAM)
            ElseIf TypeOf elem Is FootPrintRoof Then
                levelPara = elem.Parameter(BuiltInParameter.ROOF_BASE_LEVEL_PARAM)
            ElseIf TypeOf elem Is Architecture.Railing Then
                levelPara = elem.Parameter(BuiltInParameter.STAIRS_RAILING_BASE_LEVEL_PARAM)
            ElseIf TypeOf elem Is Group Then
                levelPara = elem.Parameter(BuiltInParameter.GROUP_LEVEL)
            ElseIf RevitVersionClass.IsWallFoundation(elem) Then
                If listLevels.Count > 0 Then
                    Return listLevels(0)
                End If

            Else
                If elem.Category Is Nothing Then Return Nothing
                Select Case elem.Category.Id.IntegerValue
                    Case BuiltInCategory.OST_Ramps, BuiltInCategory.OST_Stairs
                        levelPara = elem.Parameter(BuiltInParameter.STAIRS_BASE_LEVEL_PARAM)
                End Select
            End If

            ' Both the unresolved-parameter path and the no-parameter path use the same box
            ' fallback, and both return Nothing when the element has no box.
            If Not levelPara Is Nothing Then
                Dim level As Level = doc.GetElement(levelPara.AsElementId)
                If level Is Nothing Then
                    Dim box As BoundingBoxXYZ = elem.BoundingBox(doc.GetElement(elem.OwnerViewId))
                    If Not box Is Nothing Then
                        Return RevitFloorClass.GetFloorLevel(doc, box.Min.Z, listLevels)
                    Else
                        Return Nothing
                    End If
                Else
                    Return level
                End If

            Else
                Dim box As BoundingBoxXYZ = elem.BoundingBox(doc.GetElement(elem.OwnerViewId))
                If Not box Is Nothing Then
                    Return RevitFloorClass.GetFloorLevel(doc, box.Min.Z, listLevels)
                Else
                    Return Nothing
                End If

            End If
        End If

    End Function
    ''' <summary>
    ''' Maps an element to the floor level its data belongs to. Doors and windows use their host's
    ''' level instead of their own. The level is passed through RevitFloorClass.GetFloorLevel.
    ''' Without any level, the bounding box's lowest Z is mapped with RevitFloorClass.GetFloorLevel
    ''' instead.
    ''' </summary>
    Public Shared Function GetElemFloorLevel(doc As Document, elem As Element) As Level

        Dim level As Level = GetElemLevel(doc, elem)

        If elem.Category.Id.IntegerValue = BuiltInCategory.OST_Doors OrElse
            elem.Category.Id.IntegerValue = BuiltInCategory.OST_Windows Then
            Dim host As Element = TryCast(elem, FamilyInstance).Host
            level = GetElemLevel(doc, host)
        End If

        If Not level Is Nothing Then
            Dim floorLevel As Level = Nothing
            floorLevel = RevitFloorClass.GetFloorLevel(doc, level)
            If floorLevel Is Nothing Then Return Nothing
            Dim elemClassName As String = RevitDBOClass.GetPropertyValue(elem, "构件类型", doc)

            '梁，现浇板特殊处理，梁属于上一层
            If RevitDBOClass.m_BeamClassNames.Contains(elemClassName) _
            OrElse elemClassName = "现浇板" _
            OrElse elemClassName = "梁加腋" Then
                ' Elements listed in RevitDBOClass.m_BeamClassNames, 现浇板 and 梁加腋 move to
                ' RevitFloorClass.GetLastFloorLevel's result only when GetFloorLevel returned the
                ' element's own level. When it returned a different level, or no last level
                ' exists, the mapped level is kept.
                If level.Id.IntegerValue = floorLevel.Id.IntegerValue Then
                    Dim lastFloorLevel As Level = RevitFloorClass.GetLastFloorLevel(doc, floorLevel)
                    If Not lastFloorLevel Is Nothing Then
                        floorLevel = lastFloorLevel
                    End If
                End If
            End If
            If floorLevel Is Nothing Then Return Nothing

            Return floorLevel
        Else
            Dim floorLevel As Level = Nothing
            ' An invalid owner view marks a model element, whose box is taken with no view; a
            ' view-specific element uses its owner view. Both paths pass Nothing as the level list
            ' to GetFloorLevel.
            If elem.OwnerViewId Is Nothing OrElse elem.OwnerViewId.IntegerValue = -1 Then
                Dim box As BoundingBoxXYZ = elem.BoundingBox(Nothing)
                If box Is Nothing Then Return Nothing
                floorLevel = RevitFloorClass.GetFloorLevel(doc, box.Min.Z, CType(Nothing, List(Of Element)))
                If floorLevel Is Nothing Then Return Nothing
                Return floorLevel
            Else
                Dim box As BoundingBoxXYZ = elem.BoundingBox(doc.GetElement(elem.OwnerViewId))
                If box Is Nothing Then Return Nothing
                floorLevel = RevitFloorClass.GetFloorLevel(doc, box.Min.Z, CType(Nothing, List(Of Element)))
                If floorLevel Is Nothing Then Return Nothing
                Return floorLevel
            End If

        End If

    End Function

    ''' <summary>
    ''' Returns the entry just before level in RevitFloorClass.GetFloorLevels(doc, listLevels). With
    ''' levels [L1, L2, L3] and level L3, the loop reaches index 3 holding lastFloor = L2 and
    ''' returns it. For L1, for a level not in the list, or for a list of fewer than two, level
    ''' itself comes back. Nothing in gives Nothing out.
    ''' </summary>
    Private Shared Function GetLastFloorLevel(doc As Document, level As Level, Optional listLevels As List(Of Element) = Nothing) As Level
        If level Is Nothing Then Return Nothing
        Dim floorLevels As List(Of Level) = RevitFloorClass.GetFloorLevels(doc, listLevels)
        If floorLevels.Count < 2 Then Return level

        Dim floorIndex As Integer = 0
        For Each flo As Level In floorLevels
            floorIndex += 1
            Dim lastFloor As Level = level
            If floorIndex > 1 Then
                lastFloor = floorLevels(floorIndex - 2)
            End If
            If flo.Id.IntegerValue = level.Id.IntegerValue Then
                Return lastFloor
            End If
        Next
        Return level
    End Function

    ''' <summary>
    ''' Formats the floor number stored as 楼层编号 on the element's floor level, so 3 becomes 第3层; a
    ''' missing or empty number returns the prompt 请先进行楼层设置.
    ''' </summary>
    Public Shared Function GetElemSSLC_Str(doc As Document, elem As Element) As String
        Dim level As Level = GetElemFloorLevel(doc, elem)
        Dim floorIndex As String = RevitDBOClass.GetPropertyValue(level, "楼层编号", doc)
        If floorIndex Is Nothing OrElse floorIndex = "" Then Return "请先进行楼层设置"
        Dim sslc As String = "第" & floorIndex & "层"
        Return sslc

    End Function

    ''' <summary>
    ''' Returns the element's 备注 property as RevitDBOClass.GetPropertyValue gives it.
    ''' </summary>
    Public Shared Function GetRemarksValue(elem As Element, doc As Document) As String
        Dim cN As String = RevitDBOClass.GetPropertyValue(elem, "构件类型", doc)

        Dim rlt As String = RevitDBOClass.GetPropertyValue(elem, "备注", doc)

        Return rlt
    End Function
End Class
