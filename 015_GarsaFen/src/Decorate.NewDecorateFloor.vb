' Creates Revit floor elements from boundary curves, builds walls along curves, and finds the
' thick slab-like elements that a new floor's height is measured against. NewDecorateFloor closes
' the input curves into a loop and splits it into an outer boundary and inner openings. It then
' uses the shared m_classId to choose how the height offset is found: from slabs located by
' GetRoomAndFloors or by a solid intersection, and checked with IsFloor. Lengths are in Revit's
' internal feet and are divided or multiplied by 304.8 wherever millimetre values are involved.
' The methods share class-level state such as m_activeDoc, the CheckResult list crs, m_NoDelLines
' and m_OpeningFloorDatas, and the floor and wall routines add entries to these lists.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Windows.Forms
Imports GraphicsMathLib
Imports ComponentFunctionLib
Imports System.Math
Imports Autodesk.Revit.DB.Architecture
Imports CadLib
Imports RevitLibIxreVik
Imports Graphics2DLib

Partial Public Class Decorate

#Region "造型处理"
    ''' <summary>
    ''' Collects floors, structural foundations, roofs and ceilings at least 80 mm thick whose
    ''' bounds meet a box around Curve. The box runs from the host's lowest Z to 3.28 ft above its
    ''' top. The curve endpoints are taken in millimetres, two copies are passed to MoveByCross with
    ''' 40 and -40, and corners from the two copies give the plan rectangle.
    ''' </summary>
    Public Shared Function GetHostAndFloors(HostElem As Element, Curve As Curve, baseLevel As Level) As List(Of Element)
        ' The box is read in the host's owner view, and its Min and Max are overwritten below, so
        ' only its Z range comes from the element.
        Dim bb = HostElem.get_BoundingBox(m_activeDoc.GetElement(HostElem.OwnerViewId))

        Dim Max As XYZ = New XYZ()
        Dim Min As XYZ = New XYZ()
        Dim p0 = New PointDouble(Curve.GetEndPoint(0).X * 304.8, Curve.GetEndPoint(0).Y * 304.8)
        Dim p1 = New PointDouble(Curve.GetEndPoint(1).X * 304.8, Curve.GetEndPoint(1).Y * 304.8)

        Dim p2 = New PointDouble(Curve.GetEndPoint(0).X * 304.8, Curve.GetEndPoint(0).Y * 304.8)
        Dim p3 = New PointDouble(Curve.GetEndPoint(1).X * 304.8, Curve.GetEndPoint(1).Y * 304.8)

        ComponentMath.MoveByCross(p0, p1, 40)
        ComponentMath.MoveByCross(p2, p3, -40)

        ' Each of the four outlines puts different corners in the minimum and maximum slots. Revit
        ' treats an outline whose minimum exceeds its maximum in some coordinate as empty, so
        ' testing them in turn picks an ordering that forms a real box whatever the curve's
        ' direction.
        Dim p0BoundingBox = New Outline(New XYZ(p1.X / 304.8, p1.Y / 304.8, bb.Min.Z), New XYZ(p2.X / 304.8, p2.Y / 304.8, bb.Max.Z + 3.28))
        Dim p2BoundingBox = New Outline(New XYZ(p2.X / 304.8, p2.Y / 304.8, bb.Min.Z), New XYZ(p1.X / 304.8, p1.Y / 304.8, bb.Max.Z + 3.28))
        Dim p1BoundingBox = New Outline(New XYZ(p0.X / 304.8, p0.Y / 304.8, bb.Min.Z), New XYZ(p3.X / 304.8, p3.Y / 304.8, bb.Max.Z + 3.28))
        Dim p3BoundingBox = New Outline(New XYZ(p3.X / 304.8, p3.Y / 304.8, bb.Min.Z), New XYZ(p0.X / 304.8, p0.Y / 304.8, bb.Max.Z + 3.28))

        ' When all four outlines are empty, Min and Max keep the zero values they were given at
        ' construction.
        If Not (p0BoundingBox.IsEmpty) Then
            Min = p0BoundingBox.MinimumPoint
            Max = p0BoundingBox.MaximumPoint
        ElseIf Not (p2BoundingBox.IsEmpty) Then
            Min = p2BoundingBox.MinimumPoint
            Max = p2BoundingBox.MaximumPoint
        ElseIf Not (p1BoundingBox.IsEmpty) Then
            Min = p1BoundingBox.MinimumPoint
            Max = p1BoundingBox.MaximumPoint
        ElseIf Not (p3BoundingBox.IsEmpty) Then
            Min = p3BoundingBox.MinimumPoint
            Max = p3BoundingBox.MaximumPoint
        End If

        bb.Min = Min
        bb.Max = Max

        '此处时间过长
        Dim hostelemlst As List(Of Element) = New List(Of Element)
        Dim bbFilter = New BoundingBoxIntersectsFilter(New Outline(bb.Min, bb.Max))
        Dim fec = New FilteredElementCollector(m_activeDoc).WherePasses(bbFilter)
        Dim elements = fec.ToElements()
        ' Thickness is read per category: from the instance for floors, foundations and roofs, and
        ' from the type for ceilings. Elements with no category, another category or no thickness
        ' parameter are skipped.
        For Each element In elements
            If element.Category Is Nothing Then Continue For
            Dim para As Parameter = Nothing
            Select Case element.Category.Id.IntegerValue
                Case BuiltInCategory.OST_StructuralFoundation, BuiltInCategory.OST_Floors
                    para = element.get_Parameter(BuiltInParameter.FLOOR_ATTR_THICKNESS_PARAM)
                Case BuiltInCategory.OST_Roofs
                    para = element.get_Parameter(BuiltInParameter.ROOF_ATTR_THICKNESS_PARAM)
                Case BuiltInCategory.OST_Ceilings
                    Dim typeElem = m_activeDoc.GetElement(element.GetTypeId())
                    para = typeElem.get_Parameter(BuiltInParameter.CEILING_THICKNESS)
                Case Else
                    Continue For
            End Select
            If para Is Nothing Then Continue For
            Dim value = para.AsDouble()
            ' 0.08 / 0.3048 ft equals 80 mm, so anything thinner is left out.
            If value < 0.08 / 0.3048 Then Continue For
            hostelemlst.Add(element)
        Next
        Return hostelemlst
    End Function

    ''' <summary>
    ''' Builds a vertical closed profile over curve: the base curve, an edge rising by height at the
    ''' second endpoint, a top edge back above the first endpoint, and an edge at the first
    ''' endpoint. The default height of 10000/304.8 ft is 10000 mm. For a curve that is neither a
    ''' Line nor an Arc, no top edge is added and the array holds three curves.
    ''' </summary>
    Public Shared Function CreateCurveArrayByCurve(curve As Curve, Optional height As Double = 10000 / 304.8) As CurveArray
        Dim oCurveArray As CurveArray = New CurveArray
        oCurveArray.Append(curve)
        Dim endPt1 As XYZ = curve.GetEndPoint(0)
        Dim endPt2 As XYZ = curve.GetEndPoint(1)
        oCurveArray.Append(Line.CreateBound(endPt2, New XYZ(endPt2.X, endPt2.Y, endPt2.Z + height)))
        If TypeOf curve Is Line Then
            oCurveArray.Append(Line.CreateBound(New XYZ(endPt2.X, endPt2.Y, endPt2.Z + height), New XYZ(endPt1.X, endPt1.Y, endPt1.Z + height)))
        ElseIf TypeOf curve Is Arc Then
            Dim tempCenterPt = GeometryMath.GetCenterPtForCurve(curve)
            ' The raised arc runs from above endPt1 to above endPt2 and passes through the raised
            ' point returned by GetCenterPtForCurve as its third point.
            oCurveArray.Append(Arc.Create(New XYZ(endPt1.X, endPt1.Y, endPt1.Z + height), New XYZ(endPt2.X, endPt2.Y, endPt2.Z + height), New XYZ(tempCenterPt.X, tempCenterPt.Y, tempCenterPt.Z + height)))
        End If
        oCurveArray.Append(Line.CreateBound(endPt1, New XYZ(endPt1.X, endPt1.Y, endPt1.Z + height)))
        Return oCurveArray
    End Function
    ''' <summary>
    ''' Returns True when the profile is not a plain four-edge vertical outline. That means any
    ''' count other than four, or any edge that changes in Z and also in X or Y by more than 0.0001
    ''' ft. For example, an edge from (0,0,0) to (1,0,3) gives True, while (0,0,0) to (0,0,3) is
    ''' vertical and passes.
    ''' </summary>
    Public Shared Function bSlantingWallCurveArr(caa As CurveArray) As Boolean
        If caa.Size <> 4 Then
            Return True
        Else
            For I As Integer = 0 To caa.Size - 1
                Dim cr As Curve = caa.Item(I)
                If Abs(cr.GetEndPoint(0).Z - cr.GetEndPoint(1).Z) > 0.0001 Then
                    If Abs(cr.GetEndPoint(0).X - cr.GetEndPoint(1).X) > 0.0001 OrElse Abs(cr.GetEndPoint(0).Y - cr.GetEndPoint(1).Y) > 0.0001 Then
                        Return True
                    End If
                End If
            Next
            Return False
        End If

    End Function

    ''' <summary>
    ''' Builds one wall per curve through the single-curve NewDecorateWall overload and returns only
    ''' the walls that were created. The curves list is indexed in step with the shared m_LineIds,
    ''' so each failure report and m_NoDelLines entry uses the id at the same position.
    ''' </summary>
    Public Shared Function NewDecorateWall(curves As List(Of Autodesk.Revit.DB.Curve), TypeId As ElementId,
                                           Optional ByVal HostRoom As Room = Nothing,
                                           Optional ByVal HostElem As Element = Nothing) As List(Of Element)

        Dim oWalls As List(Of Element) = New List(Of Element)
        For i As Integer = 0 To curves.Count - 1
            Dim curve As Autodesk.Revit.DB.Curve = curves(i)
            Dim cr As CheckResult = New CheckResult()
            Dim ele = NewDecorateWall(curve, TypeId, HostRoom, HostElem, cr)
            ' The "不支持线形" failure also gets funcName and a fixed processing note. Any other
            ' non-empty FailReason is recorded with only the element id. Both cases add the line
            ' id to m_NoDelLines.
            If cr.FailReason = "不支持线形" Then
                cr.FunctionName = funcName
                cr.ElemID = m_LineIds(i).ToString
                cr.ProcessingMode =
                    "电梯井壁使用墙族绘制，revit2016-2019版本不支持绘制椭圆和样条曲线墙体，请结合手算进行处理这部分的工程量。"
                crs.Add(cr)
                m_NoDelLines.Add(m_LineIds(i).ToString)
            ElseIf cr.FailReason <> "" Then
                cr.ElemID = m_LineIds(i).ToString
                crs.Add(cr)
                m_NoDelLines.Add(m_LineIds(i).ToString)
            End If
            If ele Is Nothing Then Continue For
            ' Each new wall receives the property entity read from its type, so the wall carries
            ' the same custom data as the type.
            Dim typeElem As Element = m_activeDoc.GetElement(TypeId)
            Dim entity As Autodesk.Revit.DB.ExtensibleStorage.Entity = RevitDBOClass.GetPropertyEntity(typeElem)
            RevitDBOClass.AddProperty(ele, entity)

            oWalls.Add(ele)
        Next

        Return oWalls
    End Function


    ''' <summary>
    ''' Finds slab-like elements at least 80 mm thick whose bounds meet the room's plan box within a
    ''' band of 6.5616798 ft (2000 mm) below and above l's elevation. The category and thickness
    ''' rules are the same as in GetHostAndFloors.
    ''' </summary>
    Private Shared Function GetRoomAndFloors(HostRoom As Room, l As Level) As List(Of Element)
        Dim bb = HostRoom.get_BoundingBox(m_activeDoc.GetElement(HostRoom.OwnerViewId))
        Dim bbMin = New XYZ(bb.Min.X, bb.Min.Y, l.Elevation - 6.5616798)
        Dim bbMAx = New XYZ(bb.Max.X, bb.Max.Y, l.Elevation + 6.5616798)
        Dim bb1 = New BoundingBoxXYZ()
        bb1.Min = bbMin
        bb1.Max = bbMAx
        Dim bbFilter = New BoundingBoxIntersectsFilter(New Outline(bb1.Min, bb1.Max))
        Dim oFloors As List(Of Element) = New List(Of Element)
        Dim fec = New FilteredElementCollector(m_activeDoc).WherePasses(bbFilter)
        Dim elements = fec.ToElements()
        For Each element In elements
            If element.Category Is Nothing Then Continue For
            Dim para As Parameter = Nothing
            Select Case element.Category.Id.IntegerValue
                Case BuiltInCategory.OST_StructuralFoundation, BuiltInCategory.OST_Floors
                    para = element.get_Parameter(BuiltInParameter.FLOOR_ATTR_THICKNESS_PARAM)
                Case BuiltInCategory.OST_Roofs
                    para = element.get_Parameter(BuiltInParameter.ROOF_ATTR_THICKNESS_PARAM)
                Case BuiltInCategory.OST_Ceilings
                    Dim typeElem = m_activeDoc.GetElement(element.GetTypeId())
                    para = typeElem.get_Parameter(BuiltInParameter.CEILING_THICKNESS)
                Case Else
                    Continue For
            End Select
            If para Is Nothing Then Continue For
            Dim value = para.AsDouble()
            If value < 0.08 / 0.3048 Then Continue For
            oFloors.Add(element)
        Next
        Return oFloors
    End Function

    ''' <summary>
    ''' 生成楼板
    ''' </summary>
    ''' <param name="curves"></param>
    ''' <param name="level"></param>
    ''' <param name="TypeId"></param>
    ''' <param name="HostRoom"></param>
    ''' <param name="cr"></param>
    ''' <returns></returns>
    Public Shared Function NewDecorateFloor(curves As List(Of Autodesk.Revit.DB.Curve), level As Level, TypeId As ElementId,
                                            Optional ByVal HostRoom As Room = Nothing,
                                            Optional ByRef cr As CheckResult = Nothing) As Element

        ' Returns Nothing without touching cr when level is missing, the type is not a FloorType,
        ' or the type has no property entity.
        If level Is Nothing Then Return Nothing
        Dim oFloorType = TryCast(m_activeDoc.GetElement(TypeId), FloorType)
        If oFloorType Is Nothing Then Return Nothing
        Dim entity As Autodesk.Revit.DB.ExtensibleStorage.Entity = Nothing
        entity = RevitDBOClass.GetPropertyEntity(oFloorType)
        If entity Is Nothing Then Return Nothing

        Dim floorTypeName = RevitDBOClass.GetProperValue(oFloorType, m_activeDoc, "构件类型")
        Dim caa As CurveArray = New CurveArray
        Dim caaFloor As CurveArray = New CurveArray
        ' Curves are copied into caa, and the loop is closed only at the last index. In Manual
        ' mode, if the first curve's start and the last curve's end are more than 0.0001 ft apart,
        ' and the first curve's end also misses the last curve's start, a line from the last
        ' curve's end to the first curve's start is appended just before the last curve.
        For I As Integer = 0 To curves.Count - 1
            If I = curves.Count - 1 Then
                Dim cr1 = curves.Item(0)
                Dim crStartP = cr1.GetEndPoint(0)
                Dim crendP = cr1.GetEndPoint(1)
                Dim crStartP2 = curves.Item(I).GetEndPoint(0)
                Dim crendP2 = curves.Item(I).GetEndPoint(1)
                If m_drawType = DrawType.Manual Then
                    If crStartP.DistanceTo(crendP2) > 0.0001 Then
                        If crendP.DistanceTo(crStartP2) > 0.0001 Then
                            Dim CR_C = GeometryClass.CreateLine(crendP2, crStartP)
                            If Not CR_C Is Nothing Then caa.Append(CR_C)
                        End If
                    End If
                Else
                    ' In other modes, a gap larger than 0.00001 ft and smaller than
                    ' GeometryMath.Precision2 is closed only when the first curve is a Line. The
                    ' last curve is replaced by a line from its start to the first curve's start,
                    ' and Continue For skips appending the original.
                    If crStartP.DistanceTo(crendP2) > 0.00001 AndAlso
                        crStartP.DistanceTo(crendP2) < GeometryMath.Precision2 Then
                        If cr1.GetType() Is GetType(Line) Then
                            Dim CR_C = GeometryClass.CreateLine(crStartP2, crStartP)
                            If Not CR_C Is Nothing Then
                                caa.Append(CR_C)
                                Continue For
                            End If
                        End If
                    End If

                End If

            End If
            caa.Append(curves.Item(I))
        Next
        ' GetCloseCurveArr groups caa into closed loops. If it finds none, the raw caa becomes the
        ' boundary; otherwise the first loop is the boundary, and any further loops become
        ' openings.
        Dim cor = GeometryMath.GetCloseCurveArr(caa, True)
        If cor.Size = 0 Then
            caaFloor = caa
        Else
            caaFloor = cor(0)
        End If
        Dim ocol = PublicClass.TransformCurveArrayToLineArcCollection(caaFloor)
        If ocol Is Nothing OrElse ocol.Count = 0 Then Return Nothing
        Dim tempGraphy As GraphicsBlock = Nothing
        ' tempGraphy is the 2D shape of the boundary, which IsFloor compares against slab faces.
        Graphics2D.GetGraphyByObjCol(ocol, tempGraphy)
        Dim oOpeningCurveArrArr As CurveArrArray = New CurveArrArray
        If cor.Size > 1 Then
            Dim i1 As Integer = 0
            For Each oOpeningCurveArr As CurveArray In cor
                If i1 = 0 Then
                    i1 += 1
                Else
                    oOpeningCurveArrArr.Append(oOpeningCurveArr)
                End If
            Next
        End If
        Dim FloorOutCurve As Curve = Nothing
        Dim zoffset As Double = 0
        Dim FloorNormal As XYZ = XYZ.BasisZ
        Dim FloorOffset As Double = 0
        Dim floornormal1 As XYZ = New XYZ(0, 0, 1)
        ' FloorOffset becomes the new floor's height above level. For tpClassid, slabs are
        ' searched above the level. With a room, slabs near the next level are used. Without one,
        ' a solid extruded upward from the boundary by tpheight + 32 is intersected with the ids
        ' in m_AllFloorIds.
        Select Case m_classId
            Case tpClassid
                FloorNormal = New XYZ(0, 0, -1)
                Dim ceilingheight As String = RevitDBOClass.GetProperValue(oFloorType, m_activeDoc, "天棚吊顶高度")
                Dim tpheight = RevitFloorClass.GetFloorLevelHeight(m_activeDoc, level)
                Dim oFloorsIsRoom As IList(Of Element) = Nothing
                If Not HostRoom Is Nothing Then
                    Dim nextLevel = RevitFloorClass.GetNextFloorLevel(m_activeDoc, level)
                    oFloorsIsRoom = GetRoomAndFloors(HostRoom, nextLevel)
                Else
                    Dim solid = GeometryClass.CreateSolidFormCurveArr(m_activeDoc, caaFloor, tpheight + 32, floornormal1)
                    If solid Is Nothing Then Return Nothing
                    RevitIntersectClass.GetElementByInteserct(m_activeDoc, solid, oFloorsIsRoom, m_AllFloorIds)
                End If
                ' When no slab is found, cr is filled with the reason, the room id (or an empty
                ' id) and the function name, and no floor is created.
                If oFloorsIsRoom Is Nothing OrElse oFloorsIsRoom.Count = 0 Then
                    If Not cr Is Nothing Then
                        cr.FailReason = "未找到对应的板构件"
                        cr.ProcessingMode = "布置失败，未在房间上方找到板族，请先布置楼板。"
                        If Not HostRoom Is Nothing Then
                            cr.ElemID = HostRoom.Id.ToString
                        Else
                            cr.ElemID = ""
                        End If
                        cr.FunctionName = "布置天棚"
                    End If
                    Return Nothing
                End If
                ' IsFloor with ismax True keeps the lowest qualifying slab top above the level,
                ' and a 2 mm margin (2/304.8 ft) is added. If no slab overlaps enough, the method
                ' returns Nothing.
                Dim Result2 As Boolean = IsFloor(CType(oFloorsIsRoom, List(Of Element)), level, tempGraphy, True, FloorOffset)
                If Not Result2 Then Return Nothing
                FloorOffset += 2 / 304.8
            Case ldmClassid
                FloorNormal = New XYZ(0, 0, -1)
                Dim floorbottomheight As String = RevitDBOClass.GetProperValue(oFloorType, m_activeDoc, "楼地面底高度")
                ' For "同板顶" or "随板顶" without a room, the boundary is raised by 10 ft and a solid
                ' extruded 32 downward from it is intersected with m_AllLastlevelFloorIds. With a
                ' room, slabs around level are used instead.
                If floorbottomheight = "同板顶" OrElse floorbottomheight = "随板顶" Then
                    Dim ldTopHeight = RevitFloorClass.GetFloorLevelHeight(m_activeDoc, level)
                    Dim UCurveArray As CurveArray = New CurveArray()
                    For Each curve As Curve In caaFloor
                        Dim vector = New XYZ(0, 0, 10)
                        Dim Transform = Autodesk.Revit.DB.Transform.CreateTranslation(vector)
                        Dim ucurve = curve.CreateTransformed(Transform)
                        UCurveArray.Append(ucurve)
                    Next
                    Dim oFloorsIsRoom As List(Of Element) = Nothing
                    If Not HostRoom Is Nothing Then
                        oFloorsIsRoom = GetRoomAndFloors(HostRoom, level)
                    Else
                        Dim solid = GeometryClass.CreateSolidFormCurveArr(m_activeDoc, UCurveArray, 32, New XYZ(0, 0, -1))
                        If solid Is Nothing Then Return Nothing
                        RevitIntersectClass.GetElementByInteserct(m_activeDoc, solid, oFloorsIsRoom, m_AllLastlevelFloorIds)
                    End If
                    ' With no candidate slabs the offset is just 2 mm. Otherwise IsFloor keeps the
                    ' highest qualifying slab top, then 2 mm is added. If no candidate overlaps
                    ' enough, FloorOffset stays 0 and ends at 2 mm.
                    If oFloorsIsRoom.Count = 0 Then
                        FloorOffset = 2 / 304.8
                    Else
                        Dim bResult1 As Boolean = IsFloor(oFloorsIsRoom, level, tempGraphy, False, FloorOffset)
                        FloorOffset += 2 / 304.8
                    End If

                ElseIf floorbottomheight.Contains("层底标高") Then
                    FloorOffset = 2 / 304.8
                    If floorbottomheight.Contains("层底标高+") Then
                        Dim offsetheight = floorbottomheight.Replace("层底标高+", "")
                        If IsNumeric(offsetheight) Then
                            Dim floorOffsetvalue = CDbl(offsetheight)
                            FloorOffset += floorOffsetvalue / 304.8
                        End If
                    ElseIf floorbottomheight.Contains("层底标高-") Then
                        Dim offsetheight = floorbottomheight.Replace("层底标高-", "")
                        If IsNumeric(offsetheight) Then
                            Dim floorOffsetvalue = CDbl(offsetheight)
                            FloorOffset -= floorOffsetvalue / 304.8
                        End If
                    End If
                Else
                    ' Any other value uses the "底高度" property as whole millimetres plus 2 mm, so
                    ' "100" gives 102/304.8 ft. This conversion sits outside the Try below, so an
                    ' exception from CInt reaches the caller.
                    FloorOffset = (CInt(RevitDBOClass.GetProperValue(oFloorType, m_activeDoc, "底高度")) + 2) / 304.8
                End If
        End Select
        ' Each creation call first uses the cleaned boundary caaFloor and, if that throws, retries
        ' with the raw caa. The slab variant is used only when FloorOutCurve is set. The outer Try
        ' catches any later exception, and the method returns whatever oFloor holds at that point.
        Dim oFloor As Floor = Nothing
        Try
            If Not FloorOutCurve Is Nothing Then
                Dim floortype2 As FloorType = CType(FuncIxreVik.PubModule.doc.GetElement(TypeId), FloorType)
                Try
                    oFloor = RevitVersionClass.NewSlab(m_activeDoc, caaFloor, level, floortype2, FloorOutCurve,
                                                   zoffset, True)
                Catch ex As Exception
                    oFloor = RevitVersionClass.NewSlab(m_activeDoc, caa, level, floortype2, FloorOutCurve,
                                                   zoffset, True)
                End Try
            Else
                Try
                    oFloor = RevitVersionClass.NewFloor(m_activeDoc, caaFloor, oFloorType, level, True)
                Catch ex As Exception
                    oFloor = RevitVersionClass.NewFloor(m_activeDoc, caa, oFloorType, level, True)
                End Try
            End If

            ' Rotation and slope are set to zero where writable. Then FloorOffset is written as
            ' the height above level, the type's property entity is copied onto the floor, and a
            ' room id is stored under "所属房间" when a room is given.
            If Not oFloor Is Nothing Then
                Dim pRotation = oFloor.get_Parameter(BuiltInParameter.STRUCTURAL_ROTATION_ANGLE)
                If Not pRotation Is Nothing AndAlso Not pRotation.IsReadOnly Then pRotation.Set(0)
                Dim pSlopeAngle = oFloor.get_Parameter(BuiltInParameter.STRUCTURAL_SLOPE_ANGLE)
                If Not pSlopeAngle Is Nothing AndAlso Not pSlopeAngle.IsReadOnly Then pSlopeAngle.Set(0)
                oFloor.get_Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).Set(FloorOffset)
                RevitDBOClass.AddProperty(oFloor, entity)
                If Not HostRoom Is Nothing Then
                    RevitDBOClass.SetPropertyValue(oFloor, "所属房间", HostRoom.Id.ToString, m_activeDoc)
                End If

                ' The floor is queued with its opening loops in the shared m_OpeningFloorDatas
                ' list, even when it has no openings.
                Dim ofloormech = New OpeningFloorData()
                ofloormech.Floor = oFloor
                ofloormech.OCurveArrArr = oOpeningCurveArrArr
                m_OpeningFloorDatas.Add(ofloormech)
            End If
        Catch ex As Exception

        End Try


        Return oFloor
    End Function
    ''' <summary>
    ''' Decides whether any slab in Floors2 covers the outline shape, and returns that slab's top
    ''' height relative to lvl through ZOffset. Only the edge loops of the first face from
    ''' GetDFaceFromInstance1 are compared, and a loop counts when its overlap with tempGraphy
    ''' exceeds 10% of either shape. With ismax the smallest qualifying offset wins; otherwise the
    ''' largest wins. ZOffset is left unchanged when nothing qualifies.
    ''' </summary>
    Private Shared Function IsFloor(Floors2 As List(Of Element), lvl As Level, tempGraphy As GraphicsBlock, ismax As Boolean, ByRef ZOffset As Double) As Boolean
        ' The values 9999 and -9999 are starting bounds, so a first qualifying slab whose offset
        ' lies within that range replaces them.
        Dim minZOffset As Double = 9999
        If Not ismax Then minZOffset = -9999
        Dim bAttach = False
        For Each fl In Floors2
            Dim h = GeometryClass.GetFloorElevation(m_activeDoc, fl, -1) '获取板表面顶高，所以只判断正数就是上方的顶，负数即是下方的顶
            Dim hOffset = h - lvl.Elevation
            Dim lstFace = GeometryClass.GetDFaceFromInstance1(m_activeDoc, m_app, fl)
            If lstFace.Count = 0 Then Continue For
            For Each ea As EdgeArray In lstFace.Item(0).EdgeLoops
                Dim cols As Collection = Nothing
                Dim tempGraphy2 As GraphicsBlock = Nothing
                cols = PublicClass.TransformEdgeArrayToLineArcCollection(ea)
                Graphics2D.GetGraphyByObjCol(cols, tempGraphy2)
                If cols Is Nothing OrElse cols.Count = 0 Then
                    Continue For
                Else
                    If tempGraphy2 Is Nothing Then Continue For

                    Dim oGraphys() As GraphicsBlock = Nothing
                    ' GetOverGraphy produces the overlap pieces between the slab loop and the
                    ' outline; when there is no result, the loop is skipped.
                    OverlayClass.GetOverGraphy(CadObj, tempGraphy2, tempGraphy, oGraphys)
                    If oGraphys Is Nothing Then Continue For
                    Dim AreaTotal As Double = 0
                    For Each oGraphy In oGraphys
                        AreaTotal += oGraphy.CalcArea
                    Next
                    ' Example: an outline of area 20 and a slab loop of area 100 that overlap by 3
                    ' qualify, because 3 exceeds 10% of 20; an overlap of 0.5 fails both tests.
                    If AreaTotal > tempGraphy.CalcArea * 0.1 OrElse AreaTotal > tempGraphy2.CalcArea * 0.1 Then 'Cover　然而立管和梁太小
                        If ismax AndAlso hOffset < minZOffset Then
                            ZOffset = hOffset
                            minZOffset = hOffset
                        ElseIf Not ismax AndAlso hOffset > minZOffset Then
                            ZOffset = hOffset
                            minZOffset = hOffset
                        End If
                        bAttach = True
                    End If
                End If
            Next

        Next
        Return bAttach
    End Function

#End Region

End Class
