' Creates one decoration wall along a given curve, using a wall type that must carry an
' extensible-storage property entity. The host comes from the caller or is found near the curve;
' which search runs depends on the shared m_classId, which picks walls and columns, columns only,
' or beams. The host supplies the level, base offset and height. The type's height properties then
' override these values inside a Try block that returns Nothing on any failure. The wall is built
' inside a SubTransaction, as a plain Wall.Create wall or as a non-rectangular wall from a
' profile, and then gets the type's storage entity and, optionally, its room.
Imports Autodesk.Revit.DB
Imports RevitLibIxreVik
Imports GraphicsMathLib
Imports CadLib
Imports ComponentFunctionLib
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture

Partial Public Class Decorate

#Region "装饰面 创建"
    ''' <summary>
    ''' 新建装饰墙 
    ''' </summary>
    ''' <param name="curve"></param>
    ''' <param name="TypeId"></param>
    ''' <param name="HostRoom">是哪个房间的装饰面</param>
    ''' <param name="HostElem">是哪个墙/梁/柱的装饰面</param>
    ''' <param name="cr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function NewDecorateWall(ByVal curve As Curve, ByVal TypeId As ElementId, _
                                           Optional ByVal HostRoom As Room = Nothing, _
                                           Optional ByVal HostElem As Element = Nothing, _
                                           Optional ByRef cr As CheckResult = Nothing) As Element

        ' Curves shorter than ten times GeometryMath.Precision2 are rejected before any lookup, so
        ' nothing is created and cr is left untouched.
        If curve.Length < GeometryMath.Precision2 * 10 Then Return Nothing ' 长度很短，不需要创建

        ' The type's storage entity is attached to the new wall later, so a type without one also
        ' yields Nothing.
        Dim decorateType As WallType = TryCast(m_activeDoc.GetElement(TypeId), WallType)
        If decorateType Is Nothing Then Return Nothing

        Dim proEntity As ExtensibleStorage.Entity = Nothing

        proEntity = RevitDBOClass.GetPropertyEntity(decorateType)
        If proEntity Is Nothing Then Return Nothing

        ' BaseType comes from the type's 构件类型 property, independent of m_classId. It controls the
        ' 楼地面起卷 exception, the 电梯井壁 host check and the 内墙面/外墙面 slanted-face profile.
        Dim BaseType As String = RevitDBOClass.GetProperValue(decorateType, m_activeDoc, "构件类型") ' 踢脚线//内墙面//墙裙
        Dim height As Double = 0 '高度
        Dim HostLevelId As ElementId = Nothing '引用的标高Id
        Dim Offset As Double = 0 '相对于标高偏移
        Dim baseoffset As Double = 0  '基部偏移
        ' bAdjust chooses later between building from the newCurveList profile and plain
        ' Wall.Create along the curve.
        Dim bAdjust As Boolean = False    '是否需要修改轮廓

        Dim newCurveList As New List(Of Curve)

        ' A supplied host is read directly and no search runs. m_classId still selects the height
        ' rules in the Try block below.
        If HostElem IsNot Nothing Then
            If TypeOf HostElem Is Wall Then
                HostLevelId = HostElem.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT).AsElementId
                baseoffset = HostElem.Parameter(BuiltInParameter.WALL_BASE_OFFSET).AsDouble
                height = HostElem.Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble
            ElseIf TypeOf HostElem Is FamilyInstance Then
                HostLevelId = HostElem.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM).AsElementId
                baseoffset = HostElem.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM).AsDouble

                Dim topLevelId As ElementId = HostElem.Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_PARAM).AsElementId
                Dim topOffset As Double = HostElem.Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM).AsDouble
                Dim height_l As Double = CType(m_activeDoc.GetElement(HostLevelId), Level).Elevation
                Dim height_u As Double = CType(m_activeDoc.GetElement(topLevelId), Level).Elevation
                ' Worked example: base level 0, base offset 0.5, top level 3.0, top offset 0 gives
                ' 3.0 + 0 - (0 + 0.5) = 2.5, the span from column bottom to column top.
                height = height_u + topOffset - (height_l + baseoffset)
            Else
                Return Nothing
            End If
        Else
            ' With no host, m_classId picks the category searched near the curve. Class ids not
            ' listed here leave level, offsets and height at their defaults.
            Select Case m_classId
                Case tjxClassid, nqmClassid, wqmClassid, qqClassid, wqfsClassid, tqbwClassid, zqbwClassid, dtjbClassid, ldmqjClassid
                    '以墙体和柱子作为载体，按墙体命令处理
                    If curve.GetType <> GetType(Line) AndAlso curve.GetType <> GetType(Arc) Then
                        If cr IsNot Nothing Then
                            cr.FailReason = "不支持线形"
                        End If
                        Return Nothing
                    End If

                    ' All three branches build the search solid with the same arguments.
                    ' Intersection results are limited to the candidate lists m_AllWallIds and
                    ' m_AllColumnIds.
                    Dim searchSolid As Solid = GeometryClass.CreateSolidFormCurve(m_activeDoc, curve, 0.016, 32.8, New XYZ(0, 0, 1))
                    Dim tempWallIds As IList(Of Element) = Nothing
                    Dim tempColumnIds As IList(Of Element) = Nothing

                    RevitIntersectClass.GetElementByInteserct(m_activeDoc, GetType(Wall), searchSolid, tempWallIds, m_AllWallIds)
                    RevitIntersectClass.GetElementByInteserct(m_activeDoc, GetType(FamilyInstance), BuiltInCategory.OST_StructuralColumns, searchSolid, tempColumnIds, m_AllColumnIds)

                    Dim elemList As New List(Of Element)
                    elemList.AddRange(tempWallIds)
                    elemList.AddRange(tempColumnIds)

                    ' An empty result ends here, except for 楼地面起卷, which still goes on to matching
                    ' with the empty list.
                    If elemList.Count = 0 AndAlso BaseType <> "楼地面起卷" Then
                        Return Nothing
                    End If

                    ' Walls take precedence: columns are tried only when no wall matches the edge.
                    ' cr is handed over so the matcher can record a reason.
                    Dim HostWall1 As Element = GetMatchingElemForEdge(elemList, curve, "墙", Nothing, cr)
                    If HostWall1 Is Nothing Then
                        HostWall1 = GetMatchingElemForEdge(elemList, curve, "柱", Nothing, cr)
                    End If
                    If HostWall1 Is Nothing Then
                        ' FunctionName is filled in only when a matcher left a FailReason, so a
                        ' function name never appears without a reason.
                        If cr IsNot Nothing AndAlso cr.FailReason <> "" Then
                            cr.FunctionName = "布置" & BaseType
                        End If
                        Return Nothing
                    End If

                    ' 电梯井壁 is accepted only on a host whose own 构件类型 is 砼内墙 or 砼外墙. Otherwise cr
                    ' gets a reason, a processing hint and a function name.
                    If BaseType = "电梯井壁" Then '判断是否在砼墙上
                        Dim Categoroy As String = RevitDBOClass.GetProperValue(HostWall1, m_activeDoc, "构件类型")
                        If Categoroy <> "砼内墙" AndAlso Categoroy <> "砼外墙" Then
                            If cr IsNot Nothing Then
                                cr.FailReason = "无依附砼墙"
                                cr.ProcessingMode = "线位置未找到砼墙，请核查模型和墙体构件类型后重新布置。"
                                cr.FunctionName = "布置电梯井壁"
                            End If
                            Return Nothing
                        End If

                    End If
                    ' The reassignment matters because the slanted-face search and the slab lookup
                    ' below both read HostElem.
                    HostElem = HostWall1 '将 HostElem 设置为 HostWall1，以它为依附主体再进行新建

                    ' The host is read exactly as a caller-supplied host is, so the later height
                    ' rules see the same values however the host was found.
                    If TypeOf HostWall1 Is Wall Then
                        HostLevelId = HostWall1.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT).AsElementId
                        baseoffset = HostWall1.Parameter(BuiltInParameter.WALL_BASE_OFFSET).AsDouble
                        height = HostWall1.Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble
                    ElseIf TypeOf HostWall1 Is FamilyInstance Then
                        HostLevelId = HostWall1.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM).AsElementId
                        baseoffset = HostWall1.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM).AsDouble

                        Dim topLevelId As ElementId = HostWall1.Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_PARAM).AsElementId
                        Dim topOffset As Double = HostWall1.Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM).AsDouble
                        Dim height_l As Double = CType(m_activeDoc.GetElement(HostLevelId), Level).Elevation
                        Dim height_u As Double = CType(m_activeDoc.GetElement(topLevelId), Level).Elevation
                        height = height_u + topOffset - (height_l + baseoffset)
                    End If

                ' Column finishes search structural columns only and pass Nothing for cr, so
                ' failures in this branch leave no reason.
                Case dlzmClassid, zbwClassid
                    '以柱子作为载体，按装饰柱命令处理
                    Dim searchSolid As Solid = GeometryClass.CreateSolidFormCurve(m_activeDoc, curve, 0.016, 32.8, New XYZ(0, 0, 1))

                    Dim tempColumnIds As IList(Of Element) = Nothing
                    RevitIntersectClass.GetElementByInteserct(m_activeDoc, GetType(FamilyInstance), BuiltInCategory.OST_StructuralColumns, searchSolid, tempColumnIds, m_AllColumnIds)

                    If tempColumnIds Is Nothing OrElse tempColumnIds.Count = 0 Then Return Nothing
                    Dim HostColumn As Element = GetMatchingElemForEdge(tempColumnIds, curve, "柱", Nothing, Nothing)

                    If HostColumn Is Nothing Then Return Nothing
                    HostElem = HostColumn

                    ' The height is again the span from column bottom to column top, computed as
                    ' in the supplied family-instance branch.
                    HostLevelId = HostColumn.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM).AsElementId
                    baseoffset = HostColumn.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM).AsDouble

                    Dim topLevelId As ElementId = HostColumn.Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_PARAM).AsElementId
                    Dim topOffset As Double = HostColumn.Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM).AsDouble
                    Dim height_l As Double = CType(m_activeDoc.GetElement(HostLevelId), Level).Elevation
                    Dim height_u As Double = CType(m_activeDoc.GetElement(topLevelId), Level).Elevation
                    height = height_u + topOffset - (height_l + baseoffset)

                Case lbwClassid, lczsClassid
                    '以梁作为载体，按新建梁面墙命令处理
                    Dim moveDown As Transform = Transform.CreateTranslation(New XYZ(0, 0, -1 / 304.8))
                    Dim curve2 As Curve = curve.CreateTransformed(moveDown)
                    Dim searchSolid As Solid = GeometryClass.CreateSolidFormCurve(m_activeDoc, curve2, 0.016, 32.8, New XYZ(0, 0, 1))

                    Dim tempBeamIds As IList(Of Element) = Nothing
                    RevitIntersectClass.GetElementByInteserct(m_activeDoc, GetType(FamilyInstance), BuiltInCategory.OST_StructuralFraming, searchSolid, tempBeamIds, m_AllBeamIds)
                    If tempBeamIds Is Nothing OrElse tempBeamIds.Count = 0 Then Return Nothing

                    Dim HostBeam As Element = GetMatchingElemForEdge(tempBeamIds, curve, "梁", Nothing, Nothing)
                    If HostBeam Is Nothing Then Return Nothing

                    ' baseoffset and Offset start as the beam's start and end elevations relative
                    ' to its reference level. height becomes the beam depth from
                    ' GetBeamDimensionSize.
                    HostLevelId = HostBeam.Parameter(BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM).AsElementId
                    baseoffset = HostBeam.Parameter(BuiltInParameter.STRUCTURAL_BEAM_END0_ELEVATION).AsDouble
                    Offset = HostBeam.Parameter(BuiltInParameter.STRUCTURAL_BEAM_END1_ELEVATION).AsDouble
                    Dim width As Double = 1
                    Dim height1 As Double = 1
                    RevitGeometryLib.GeometryGraphy.GetBeamDimensionSize(m_activeDoc, HostBeam, width, height1)
                    '墙高取梁高
                    height = height1

                    Dim downLevel As Level = CType(m_activeDoc.GetElement(HostLevelId), Level)
                    ' The wall is hosted on the level returned by GetLastFloorLevel. Without such
                    ' a level, nothing is created.
                    Dim upperLevel As Level = RevitFloorClass.GetLastFloorLevel(m_activeDoc, downLevel)
                    If upperLevel Is Nothing Then Return Nothing

                    HostLevelId = upperLevel.Id
                    ' Both ends are re-expressed relative to the new level and lowered by the beam
                    ' depth. Example: reference level 0, new level 3.0, end elevation 3.0, depth
                    ' 0.5 gives 0 - 3.0 + 3.0 - 0.5 = -0.5.
                    baseoffset = downLevel.Elevation - upperLevel.Elevation + baseoffset - height1
                    Offset = downLevel.Elevation - upperLevel.Elevation + Offset - height1
                    ' Justification 1 adds half the depth and 3 adds the full depth. Value 0, and
                    ' any value not listed, leaves both offsets unchanged.
                    Select Case HostBeam.Parameter(BuiltInParameter.Z_JUSTIFICATION).AsInteger
                        Case 0 '上
                        Case 1 '中
                            baseoffset = baseoffset + height1 / 2
                            Offset = Offset + height1 / 2
                        Case 3 '下
                            baseoffset = baseoffset + height1
                            Offset = Offset + height1
                    End Select

                    Dim H1 As Double = HostBeam.Parameter(BuiltInParameter.Z_OFFSET_VALUE).AsDouble
                    If Not GeometryMath.double_equals(H1, 0) Then
                        baseoffset = baseoffset + H1
                        Offset = Offset + H1
                    End If

                    ' Differing end offsets mean a sloped beam. For a Line curve, the wall's own
                    ' start and end offsets are interpolated from where its endpoints project onto
                    ' the beam. Other curve types keep the beam's end values.
                    If Not GeometryMath.double_equals(baseoffset, Offset) Then '基部偏移大于顶部偏移，梁顶为起点
                        Dim CrvBeam As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(HostBeam)
                        Dim p11 As XYZ = New XYZ(CrvBeam.GetEndPoint(0).X, CrvBeam.GetEndPoint(0).Y, 0)
                        Dim p22 As XYZ = New XYZ(CrvBeam.GetEndPoint(1).X, CrvBeam.GetEndPoint(1).Y, 0)
                        Dim pp1 As XYZ = New XYZ(curve.GetEndPoint(0).X, curve.GetEndPoint(0).Y, 0)
                        Dim pp2 As XYZ = New XYZ(curve.GetEndPoint(1).X, curve.GetEndPoint(1).Y, 0)

                        If TypeOf curve Is Line Then
                            ' d is the perpendicular distance of the flattened curve start from
                            ' the beam, and dh is its distance from the beam start. By Pythagoras,
                            ' dh2 is the distance along the beam. Example: beam length 10, offsets
                            ' 0 and 0.5, dh2 = 2 gives 0 + 0.5 × 2/10 = 0.1.
                            Dim d = GeometryMath.PtToLine(pp1, CrvBeam)
                            Dim dh As Double = p11.DistanceTo(pp1)
                            Dim dh2 As Double = Math.Sqrt(dh * dh - d * d)
                            Dim WallBelowelevation = baseoffset + (Offset - baseoffset) * (dh2 / CrvBeam.Length)
                            ' The second endpoint reuses the d measured at the first, which holds
                            ' when the curve runs parallel to the beam.
                            dh = p11.DistanceTo(pp2)
                            dh2 = Math.Sqrt(dh * dh - d * d)
                            Dim WallTopelevation = baseoffset + (Offset - baseoffset) * (dh2 / CrvBeam.Length)
                            baseoffset = WallBelowelevation
                            Offset = WallTopelevation
                        End If

                    End If
            End Select
        End If

        ' This prefix is used for the property lookups below. For other class ids it stays empty,
        ' so unprefixed names such as 顶高度 are read.
        Dim strSpeclName As String = "" '踢脚线，还是墙裙，还是内墙面
        If m_classId = tjxClassid Then
            strSpeclName = "踢脚线"
        ElseIf m_classId = qqClassid Then
            strSpeclName = "墙裙"
        ElseIf m_classId = nqmClassid Then
            strSpeclName = "内墙面"
        End If

        ' Any failure in this block, including a height string that is not an integer, returns
        ' Nothing before any transaction starts.
        Try
            Select Case m_classId
                Case tjxClassid, qqClassid
                    ' The type property is in millimetres and divided by 304.8 to give feet,
                    ' replacing the host height. For example, 150 becomes about 0.492.
                    height = CType(RevitDBOClass.GetProperValue(decorateType, m_activeDoc, strSpeclName & "无连接高度"), Integer) / 304.8  ' 踢脚线高度从墙上扣除
                    Dim baseHeightType As String = RevitDBOClass.GetProperValue(decorateType, m_activeDoc, strSpeclName & "底高度")
                    Dim base As Double = 0
                    ' 同层底 puts the bottom at the level, and 同墙底/随墙底 keep the host base offset. Any
                    ' other value is read as millimetres above the level: "100" gives about 0.328.
                    If baseHeightType = "同层底" Then
                        baseoffset = 0
                    ElseIf baseHeightType = "同墙底" OrElse baseHeightType = "随墙底" Then
                    Else
                        base = CType(baseHeightType, Integer) / 304.8
                        baseoffset = base
                    End If
                Case nqmClassid, wqmClassid
                    '内墙面/外墙面   45°斜交墙体时,轮廓偏移
                    Dim topType As String = RevitDBOClass.GetProperValue(decorateType, m_activeDoc, strSpeclName & "顶高度")
                    Dim baseHeightType As String = RevitDBOClass.GetProperValue(decorateType, m_activeDoc, strSpeclName & "底高度")
                    ' baseoffset1 keeps the host's base offset. The top rules measure from it even
                    ' after a numeric bottom has overwritten baseoffset.
                    Dim baseoffset1 = baseoffset
                    Dim tempLevel As Level = m_activeDoc.GetElement(HostLevelId)

                    Dim topoffset As Double = 1
                    Dim Offset1 As Double = 0
                    If BaseType = "内墙面" OrElse BaseType = "外墙面" Then
                        Dim midP1 As XYZ = curve.GetEndPoint(0)
                        Dim midP2 As XYZ = curve.GetEndPoint(1)
                        Dim resultFaceColl As Collection = GeometryClass.GetWallSideFaces(HostElem)
                        Dim bNeedQiee As Boolean = False
                        Dim targetCurveArr As CurveArray = Nothing

                        ' Only the first edge loop of each side face is tested. The target is a
                        ' slanted loop with one edge within 0.00001 of both curve endpoints; when
                        ' several match, the last one wins.
                        For Each item As Face In resultFaceColl
                            Dim faceEdgeArr As EdgeArrayArray = item.EdgeLoops
                            Dim curveArr As CurveArray = GeometryClass.EdgeArrArrToCurveArrArr(faceEdgeArr)(0)
                            If bSlantingWallCurveArr(curveArr) Then '偏移
                                bNeedQiee = True
                                For Each itemCurve As Curve In curveArr
                                    If itemCurve.Distance(midP1) < 0.00001 AndAlso itemCurve.Distance(midP2) < 0.00001 Then
                                        targetCurveArr = curveArr
                                    End If
                                Next
                            End If
                        Next

                        If bNeedQiee AndAlso targetCurveArr IsNot Nothing Then
                            ' A curve array is built from the curve with 10000/304.8 feet and
                            ' overlaid on the face loop. The first union block becomes the wall
                            ' profile and switches creation to the non-rectangular path.
                            Dim curveArr_p As CurveArray = CreateCurveArrayByCurve(curve, 10000 / 304.8)
                            Dim gb_fb As CadLib.GraphicsBlock = GeometryClass.CruveArrToGB(curveArr_p) ' 线图形块
                            Dim gb_zb As CadLib.GraphicsBlock = GeometryClass.CruveArrToGB(targetCurveArr)

                            Dim lsUnionBlock() As UnionBlock = Nothing
                            OverlayClass.GetOverGraphy(PubModule.CadObj, gb_fb, gb_zb, lsUnionBlock)
                            If lsUnionBlock IsNot Nothing AndAlso lsUnionBlock.Count > 0 Then
                                Dim unionLoop As CurveLoop = GeometryClass.GBToCruveArr(lsUnionBlock(0), targetCurveArr)
                                newCurveList = unionLoop.ToList
                                bAdjust = True
                            End If
                        End If
                    End If

                    ' Offset1 is an absolute elevation. A numeric bottom also replaces baseoffset,
                    ' which is used at creation.
                    If baseHeightType = "同墙底" OrElse baseHeightType = "随墙底" Then
                        Offset1 = tempLevel.Elevation + baseoffset
                    Else
                        Offset1 = tempLevel.Elevation + CType(baseHeightType, Integer) / 304.8
                        baseoffset = CType(baseHeightType, Integer) / 304.8
                    End If

                    ' topoffset is absolute too. The host top is level elevation + host base
                    ' offset + host height.
                    If topType = "同墙顶" OrElse topType = "随墙顶" Then
                        topoffset = tempLevel.Elevation + baseoffset1 + height
                    ElseIf topType = "同层高" Then
                        ' When the next floor level is the host level itself, the host top is used
                        ' instead.
                        Dim nextLevel As Level = RevitLibIxreVik.RevitFloorClass.GetNextFloorLevel(m_activeDoc, tempLevel)
                        If nextLevel.Id.IntegerValue = HostLevelId.IntegerValue Then '高层高
                            topoffset = tempLevel.Elevation + baseoffset1 + height
                        Else
                            topoffset = nextLevel.Elevation
                        End If
                    ElseIf topType = "同板顶" Then
                        ' 同板顶 takes the highest bounding-box top, in the active view, among the
                        ' floors from GetHostAndFloors. 同板底 first subtracts each floor's
                        ' thickness. Without floors, both fall back to the host top.
                        Dim floorLists As List(Of Element) = GetHostAndFloors(HostElem, curve, tempLevel)
                        If floorLists IsNot Nothing AndAlso floorLists.Count > 0 Then
                            Dim elevation As Double = floorLists(0).BoundingBox(m_activeDoc.ActiveView).Max.Z

                            For Each item As Floor In floorLists
                                elevation = Math.Max(elevation, item.BoundingBox(m_activeDoc.ActiveView).Max.Z)
                            Next
                            topoffset = elevation
                        Else
                            topoffset = tempLevel.Elevation + baseoffset1 + height
                        End If
                    ElseIf topType = "同板底" Then
                        Dim floorLists As List(Of Element) = GetHostAndFloors(HostElem, curve, tempLevel)
                        If floorLists IsNot Nothing AndAlso floorLists.Count > 0 Then
                            Dim elevation As Double = Double.MinValue
                            For Each item As Floor In floorLists
                                Dim dlbhd As Double = item.Parameter(BuiltInParameter.FLOOR_ATTR_THICKNESS_PARAM).AsDouble
                                elevation = Math.Max(elevation, item.BoundingBox(m_activeDoc.ActiveView).Max.Z - dlbhd)
                            Next
                            topoffset = elevation
                        Else
                            topoffset = tempLevel.Elevation + baseoffset1 + height
                        End If
                    Else
                        ' A numeric top counts from the host base, not from an overridden bottom.
                        ' Example: level 0, host base 0, top "2800" gives about 9.186; bottom
                        ' "100" gives Offset1 about 0.328, so the height is about 8.858.
                        topoffset = tempLevel.Elevation + baseoffset1 + CType(topType, Integer) / 304.8
                    End If

                    height = topoffset - Offset1

                Case dlzmClassid, zbwClassid
                    ' Column finishes read unprefixed properties. Unlike the wall finishes above,
                    ' they work with offsets relative to the level, not absolute elevations.
                    Dim topType As String = RevitDBOClass.GetProperValue(decorateType, m_activeDoc, "顶高度")
                    Dim baseHeightType As String = RevitDBOClass.GetProperValue(decorateType, m_activeDoc, "底高度")
                    Dim baseoffset1 = baseoffset
                    Dim topoffset As Double = 1
                    Dim Offset1 As Double = 0

                    If baseHeightType = "同柱底" OrElse baseHeightType = "随柱底" Then
                        Offset1 = baseoffset
                    Else
                        Offset1 = CType(baseHeightType, Integer) / 304.8
                        baseoffset = Offset1
                    End If

                    ' 同柱顶 means the column top relative to the level, and numeric values are
                    ' millimetres above the level. Example: column base 0, height 3.0, bottom
                    ' "500" (about 1.640) gives a height of about 1.360.
                    If topType = "同柱顶" OrElse topType = "随柱顶" Then
                        topoffset = height + baseoffset1
                    Else
                        topoffset = CType(topType, Integer) / 304.8
                    End If

                    height = topoffset - Offset1 '本控件柱体不偏移， 
                Case lbwClassid, lczsClassid

                    ' A sloped beam gets a closed four-line vertical profile. The start corner
                    ' sits at z = max(0, -h1) and the end corner at z = max(0, h1), so the lower
                    ' end is at 0 and the top edge lies height above.
                    If Not GeometryMath.double_equals(baseoffset, Offset) Then '距离
                        bAdjust = True
                        Dim h1 As Double = Offset - baseoffset
                        Dim p11 = New XYZ(curve.GetEndPoint(0).X, curve.GetEndPoint(0).Y, Math.Max(0, -h1))
                        Dim p21 = New XYZ(curve.GetEndPoint(1).X, curve.GetEndPoint(1).Y, Math.Max(0, h1))  '基部偏移大，梁底
                        Dim p22 = New XYZ(p21.X, p21.Y, p21.Z + height)
                        Dim p12 = New XYZ(p11.X, p11.Y, p11.Z + height)
                        Dim line11 As Line = GeometryClass.CreateLine(p11, p21)
                        Dim line21 As Line = GeometryClass.CreateLine(p21, p22)
                        Dim line12 As Line = GeometryClass.CreateLine(p22, p12)
                        Dim line22 As Line = GeometryClass.CreateLine(p12, p11)

                        If line11 IsNot Nothing Then newCurveList.Add(line11)
                        If line21 IsNot Nothing Then newCurveList.Add(line21)
                        If line12 IsNot Nothing Then newCurveList.Add(line12)
                        If line22 IsNot Nothing Then newCurveList.Add(line22)

                        ' baseoffset becomes the lower of the two ends so that profile z = 0 sits
                        ' there. Example: 0.5 and 0.2 give h1 = -0.3, start z 0.3, end z 0, and
                        ' baseoffset 0.2.
                        If baseoffset >= Offset Then
                            baseoffset = Offset
                        End If
                    End If
            End Select
        Catch ex As Exception
            Return Nothing
        End Try

        Dim newcurve As Curve = curve

        ' Heights below 0.1 feet skip creation. This also covers a negative height from a top set
        ' below the bottom.
        If height < 0.1 Then Return Nothing
        ' A SubTransaction can only start while a Transaction is open on m_activeDoc. It is
        ' rolled back when creation throws, so nothing made before the failure stays in the
        ' model.
        Dim subT As New SubTransaction(m_activeDoc)
        subT.Start()

        Dim newWall As Wall = Nothing
        ' Exceptions from creation or property setting are swallowed. The caller then gets
        ' Nothing.
        Try
            If bAdjust Then '不规则墙
                ' The profile wall is given its height here and its base offset just below.
                ' Wall.Create instead takes the curve, level, height and base offset, with both
                ' flip and structural set True.
                newWall = GeometryClass.NewNonRectangularWall(m_activeDoc, newCurveList, decorateType.Id, HostLevelId, True)
                newWall.Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).Set(height)
            Else
                newWall = Wall.Create(m_activeDoc, newcurve, decorateType.Id, HostLevelId, height, baseoffset, True, True)
            End If

            If newWall IsNot Nothing Then
                If bAdjust Then
                    newWall.Parameter(BuiltInParameter.WALL_BASE_OFFSET).Set(baseoffset)
                End If

                ' The location-line parameter is set to 0. The type's storage entity is then added
                ' to the wall, and the room id string is written to 所属房间 when a room was given.
                newWall.Parameter(BuiltInParameter.WALL_KEY_REF_PARAM).Set(0)
                RevitDBOClass.AddProperty(newWall, proEntity)

                If HostRoom IsNot Nothing Then
                    RevitDBOClass.SetPropertyValue(newWall, "所属房间", HostRoom.Id.ToString, m_activeDoc)
                End If
            End If

        Catch ex As Exception
            subT.RollBack()
            newWall = Nothing
        Finally
            ' After RollBack, HasEnded is true, so Commit runs only on the success path.
            If Not subT.HasEnded() Then subT.Commit()
        End Try
        Return newWall
    End Function

#End Region

End Class
