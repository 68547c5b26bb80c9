' Builds Revit elements that cover a picked face: floors for non-vertical faces, walls for
' vertical planar faces, and a sloped slab under a host's bottom face. NewFloorDecorateElemForFace
' resolves the picked reference to a geometry face through GetFaceByReference. It creates one
' floor per outer boundary in a first transaction, records each floor id with its opening loops,
' and cuts those openings in a second transaction. NewDecorateElemForFace turns each edge loop of
' a vertical planar face into a wall. CreateSlantedSlab converts the bottom face to millimetre 2D
' graphics (304.8 mm per foot) to build a flat profile and a slope reference line for a slab. The
' shared m_activeDoc and Decorate.m_TypeId supply the working document and the type of the created
' floors and walls.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports System.Collections.Generic
Imports GraphicsMathLib.ComponentMath
Imports Autodesk.Revit.UI.Selection
Imports System.Linq
Imports ComponentFunctionLib
Imports RevitLibIxreVik
Imports RevitDevHelper
Imports RevitGeometryLib

Partial Public Class Decorate


    ''' <summary>
    ''' 创建楼板的时候，按照CurveLoop的生成CurveArray，要保证CurveArray是顺时针的，避免创建的时候有些边界线是反方向的
    ''' </summary>
    ''' <param name="selectFace"></param>
    Public Shared Sub NewFloorDecorateElemForFace(ByVal selectFace As Reference, ByVal doc As Document)
        ' The element comes from m_activeDoc while the face is resolved through doc, and the
        ' openings are later created through doc inside a transaction on m_activeDoc, so both must
        ' be the same document.
        Dim selectElem As Element = m_activeDoc.GetElement(selectFace.ElementId)
        Dim geometryFace As Face = Decorate.GetFaceByReference(doc, selectFace, selectElem)
        ' The normal is sampled at face parameter (0.5, 0.5); for a planar face it is the same
        ' everywhere.
        Dim normalAng As XYZ = geometryFace.ComputeNormal(New UV(0.5, 0.5))
        ' A normal with almost no Z part means a vertical face, which gets no floor; this returns
        ' before any transaction is opened.
        If Math.Abs(normalAng.Z) < 0.00001 Then
            Return
        End If
        ' The angle is 0 for an upward face and π for a downward one; for example, a normal of (0,
        ' 0.6, 0.8) gives about 0.6435 rad and takes the sloped branch below.
        Dim angle As Double = normalAng.AngleTo(XYZ.BasisZ)
        ' Maps each new floor's integer id to its non-empty opening loops; the map is filled in
        ' the first transaction and read in the second.
        Dim dicHoleArr As New Dictionary(Of Integer, CurveArrArray)

        ' TryCast yields Nothing when m_TypeId is not a floor type.
        Dim floorType As FloorType = TryCast(m_activeDoc.GetElement(Decorate.m_TypeId), FloorType)
        Dim level As Level = CType(m_activeDoc.GetElement(selectElem.LevelId), Level)

        '在一个事物中开始创建楼板，防止创建失败的时候楼板不删除
        Dim transccreate As New Transaction(m_activeDoc, "CreateFloor")
        transccreate.Start()

        Dim edges As IList(Of CurveLoop) = geometryFace.GetEdgesAsCurveLoops()
        ' Always False here; it is only passed on to GetBoardFloorHoleCurveArray.
        Dim RevitVersion2020AndFuture As Boolean = False '记录是否是替换已有楼板的情况

        Dim lstFloorHole As List(Of GeometryClass.FloorHoleCurveArray)
        ' Each item pairs one outer boundary with its hole loops, and each item produces exactly
        ' one floor.
        lstFloorHole = GeometryClass.GetBoardFloorHoleCurveArray(edges, RevitVersion2020AndFuture)

        For Each FloorHole In lstFloorHole
            Dim FloorBoundary As CurveArray = FloorHole.floor
            Dim FloorHoleBoundary As CurveArrArray = FloorHole.hole

            ' Faces that are neither flat up nor flat down are sloped and have their boundary
            ' flattened before the floor is made.
            If Not ComponentFunctionLib.GeometryMath.double_equals(angle, 0) _
            AndAlso Not ComponentFunctionLib.GeometryMath.double_equals(angle, Math.PI) Then

                '处理顺时针的curvearray
                Dim clockwiseCurveArr As CurveArray = New CurveArray()
                '将curveloop 转化到 CurveArray
                clockwiseCurveArr = ComponentFunctionLib.GeometryMath.CurveArrVerticalToZ(FloorBoundary, 0)
                ' Because of operator precedence, the condition reads as "Nothing, or neither a
                ' Line nor an Arc"; any such curve aborts the whole call.
                For i As Integer = 0 To clockwiseCurveArr.Size - 1
                    If clockwiseCurveArr.Item(i) Is Nothing OrElse clockwiseCurveArr.Item(i).GetType IsNot GetType(Line) _
                AndAlso clockwiseCurveArr.Item(i).GetType IsNot GetType(Arc) Then
                        ' Rolling back here removes the floors made in earlier passes, so none of
                        ' them is left without its openings.
                        transccreate.RollBack()
                        Return
                    End If
                Next
                Try
                    ' The floor is created from the flattened copy, and FloorMatchingToCurveArr
                    ' then works with the original sloped boundary.
                    Dim boardnew As Floor = RevitVersionClass.NewFloor(m_activeDoc, clockwiseCurveArr, floorType, level, False)
                    '如果楼板的轮廓线和板是逆时针的的话就设置轮廓线为逆时针的
                    FloorMatchingToCurveArr(boardnew, FloorBoundary)
                    ' Empty hole loops are dropped so no opening is attempted with an empty
                    ' profile.
                    Dim cvarr As CurveArrArray = New CurveArrArray()
                    For Each cvs As CurveArray In FloorHoleBoundary
                        If cvs.Size > 0 Then
                            cvarr.Append(cvs)
                        End If
                    Next
                    ' Each new floor has its own id, so Add does not hit a duplicate key.
                    dicHoleArr.Add(boardnew.Id.IntegerValue, cvarr)
                Catch ex As Exception
                    ' Rolling back undoes every floor made earlier in this call, not just the
                    ' current one.
                    transccreate.RollBack()
                    MsgBox(ex.Message, MsgBoxStyle.OkOnly, "提示")
                    Return
                End Try
            Else
                Dim newNormalAng As XYZ = geometryFace.ComputeNormal(New UV(0.5, 0.5))

                '处理顺时针的CurveArrArray
                Try
                    ' Horizontal faces keep their original boundary, which already lies at the
                    ' face height.
                    Dim boardnew As Floor = RevitVersionClass.NewFloor(m_activeDoc, FloorBoundary, floorType, level, True)
                    ' The face is horizontal, so the first boundary point gives its height; for a
                    ' face at Z 10 ft on a level at 3 ft, the offset is 7 ft.
                    Dim faceLevelOffset As Double = FloorBoundary.Item(0).GetEndPoint(0).Z - level.Elevation
                    ' Adds half the floor thickness to the offset; with a 0.5 ft thick floor and
                    ' the 7 ft offset above, the parameter is set to 7.25 ft.
                    boardnew.Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).Set(faceLevelOffset + boardnew.Parameter(BuiltInParameter.FLOOR_ATTR_THICKNESS_PARAM).AsDouble / 2)
                    Dim cvarr As CurveArrArray = New CurveArrArray()
                    For Each cvs As CurveArray In FloorHoleBoundary
                        If cvs.Size > 0 Then
                            cvarr.Append(cvs)
                        End If
                    Next
                    dicHoleArr.Add(boardnew.Id.IntegerValue, cvarr)
                Catch ex As Exception
                    transccreate.RollBack()
                    MsgBox(ex.Message, MsgBoxStyle.OkOnly, "提示")
                    Return
                End Try
            End If
        Next
        ' The floors are committed before any opening is cut, so a failure while cutting openings
        ' leaves the floors in place.
        transccreate.Commit()

        '将CurveArray生成楼板加入当前楼板，并将洞口线加入当前楼板
        transccreate.Start()
        ' An exception stops the remaining openings, rolls back the openings already made and is
        ' shown.
        Try
            If dicHoleArr.Count > 0 Then
                Dim board As Floor = Nothing
                Dim boardloop As CurveArrArray = Nothing

                For Each entry In dicHoleArr
                    ' Floors are looked up again by the integer id recorded in the first
                    ' transaction.
                    board = TryCast(doc.GetElement(New ElementId(entry.Key)), Floor)
                    boardloop = entry.Value
                    If boardloop Is Nothing OrElse boardloop.Size = 0 Then
                        Continue For
                    End If
                    For Each curvearr As CurveArray In boardloop
                        ' The third argument, True, asks Revit to cut the opening perpendicular to
                        ' the floor face.
                        doc.Create.NewOpening(board, curvearr, True)
                    Next
                Next
            End If
        Catch ex As Exception
            transccreate.RollBack()
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "提示")
            Return
        End Try

        transccreate.Commit()
    End Sub

    ''' <summary>
    ''' 获取面集合里面和引用相同的一个面对象
    ''' </summary>
    ''' <param name="ref"></param>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    Public Shared Function GetFaceByReference(ByVal doc As Document, ByVal ref As Reference, ByVal elem As Element) As Face
        ' An empty stable representation cannot match any face, so Nothing is returned early.
        Dim strReference As [String] = ref.ConvertToStableRepresentation(doc)
        If strReference Is Nothing OrElse strReference.Length = 0 Then
            Return Nothing
        End If

        ' Get all solids of current element
        '=========================================
        Dim solids As Solid() = GeometryGraphy.GetSolids(elem)
        ' Nothing is returned when the element yields no solids.
        If solids Is Nothing Then
            Return Nothing
        End If


        ' Find matching face of current solid
        '=========================================
        Dim geometryFace As Face = Nothing

        ' Exit For leaves only the face loop, so the remaining solids are still scanned and a
        ' later match replaces an earlier one; Nothing is returned when no face matches.
        For Each solid As Solid In solids
            For Each face As Face In solid.Faces
                ' For a family instance, the selected reference string includes an instance part
                ' that the face references do not carry, so the face part is cut out of it first.
                If TypeOf elem Is FamilyInstance AndAlso strReference.Contains("INSTANCE") Then

                    ' Keeps the text after the last 'I' and then after its first ':'; for
                    ' "a:b:INSTANCE:c:d" this gives "NSTANCE:c:d" and then "c:d"; without a ':'
                    ' the whole piece is kept.
                    Dim typeReferenceArr As String() = strReference.Split("I"c)
                    Dim typeReference As String = typeReferenceArr(typeReferenceArr.Length - 1)
                    Dim facestrReference = typeReference.Substring(typeReference.IndexOf(":") + 1, typeReference.Length - typeReference.IndexOf(":") - 1)
                    '#############################################################################
                    '如果选择楼板边上的井或者墙，导致Face的引用和选择的面的引用相同是该Face的引用
                    '中有.1 或者.2这种，如果不加这个判断，该面创建构件会有问题
                    If face.Reference.ConvertToStableRepresentation(doc) = facestrReference Then
                        geometryFace = face
                        Exit For
                    End If
                Else
                    ' Other elements are matched by comparing the full stable representations.
                    If face.Reference.ConvertToStableRepresentation(doc) = strReference Then
                        geometryFace = face
                        Exit For
                    End If
                End If
            Next
        Next
        Return geometryFace
    End Function


    ''' <summary>
    ''' Returns the last wall created, or Nothing when the face is not vertical.
    ''' </summary>
    Public Shared Function NewDecorateElemForFace(ByVal selectFace As Reference) As Element
        Dim selectElem As Element = m_activeDoc.GetElement(selectFace.ElementId)
        ' CType throws if the referenced geometry is not a planar face.
        Dim geometryFace As PlanarFace = CType(selectElem.GetGeometryObjectFromReference(selectFace), PlanarFace)
        Dim normalZ As Double = geometryFace.FaceNormal.Z
        Dim createdElem As Element = Nothing
        ' Only a vertical normal, within a small tolerance, creates walls; any other face creates nothing.
        If Math.Abs(normalZ) < 0.00001 Then
            Dim transccreate As New Transaction(m_activeDoc, "CreateWall")
            transccreate.Start()
            ' Every edge loop, outer and inner, becomes its own wall, and createdElem keeps only
            ' the last one.
            For Each curveand As CurveLoop In geometryFace.GetEdgesAsCurveLoops()
                ' A loop that is not a rectangle in its own plane becomes a profile wall built
                ' from its curves.
                If Not curveand.IsRectangular(curveand.GetPlane()) Then
                    Dim narrwall As Wall = GeometryClass.NewNonRectangularWall(m_activeDoc, curveand.ToList(), Decorate.m_TypeId, selectElem.LevelId, False)
                    createdElem = narrwall
                Else
                    ' minZ is taken only from horizontal edges, while maxZ is taken from the start
                    ' point of any edge.
                    Dim minZ As Double = Double.MaxValue
                    Dim maxZ As Double = curveand.ToArray()(0).GetEndPoint(0).Z
                    Dim firstcurve As Curve = Nothing
                    For Each curveitem As Curve In curveand
                        If curveitem.GetEndPoint(0).Z > maxZ Then
                            maxZ = curveitem.GetEndPoint(0).Z
                        End If
                        ' Sloped or vertical edges can still raise maxZ, but they can never be
                        ' chosen as the base line.
                        If curveitem.GetEndPoint(0).Z <> curveitem.GetEndPoint(1).Z Then
                            Continue For
                        End If
                        ' The lowest horizontal edge becomes the wall's location line; for a
                        ' rectangle with edges at Z 0 and 3 ft, minZ is 0, maxZ is 3 and the
                        ' height is 3.
                        If minZ > curveitem.GetEndPoint(0).Z Then
                            minZ = Math.Min(minZ, curveitem.GetEndPoint(0).Z)
                            firstcurve = curveitem
                        End If
                    Next
                    Dim wallheight As Double = maxZ - minZ
                    Dim level As Level = CType(m_activeDoc.GetElement(selectElem.LevelId), Level)
                    ' The base offset is measured from the element's level; a face bottom at 5 ft
                    ' on a level at 3 ft gives an offset of 2 ft.
                    Dim offsetZ As Double = minZ - level.Elevation
                    ' Wall.Create receives flip = True and structural = True, along with the
                    ' height and offset derived above.
                    Dim newWall As Wall = Wall.Create(m_activeDoc, firstcurve, Decorate.m_TypeId, selectElem.LevelId, wallheight, offsetZ, True, True)
                    createdElem = newWall
                End If
            Next
            transccreate.Commit()
        End If
        Return createdElem
    End Function


    ''' <summary>
    ''' 创建屋顶坡度的楼板
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="hostBottomFace"></param>
    ''' <param name="hostElem"></param>
    ''' <param name="extendLen"></param>
    Public Shared Sub CreateSlantedSlab(ByVal doc As Document, ByVal hostBottomFace As Face, ByVal hostElem As Element, _
                                        ByVal extendLen As Double, ByVal typeId As ElementId)
        ' Slope is rise over run, as used by the slab creation at the end.
        Dim slope As Double = 0
        If TypeOf (hostElem) Is Floor Then
            ' For a floor host, the ROOF_SLOPE parameter is used when it is non-zero; otherwise
            ' the slope is derived from the face normal.
            Dim paramslope As Parameter = hostElem.Parameter(BuiltInParameter.ROOF_SLOPE)
            slope = paramslope.AsDouble
            If slope = 0 Then
                ' The angle between straight down and the bottom face normal is the tilt; a 30°
                ' tilt gives tan 30° ≈ 0.577.
                slope = Math.Tan(XYZ.BasisZ.Negate.AngleTo(hostBottomFace.ComputeNormal(New UV(0.5, 0.5))))
            End If
        Else
            slope = Math.Tan(XYZ.BasisZ.Negate.AngleTo(hostBottomFace.ComputeNormal(New UV(0.5, 0.5))))
        End If
        Dim bottomEdges As CurveArray = GeometryGraphy.GetFaceEdgesToCurveArray(hostBottomFace)  '取得底面上的边线集合
        Dim lowCurve As Curve = Nothing               '缩放后面上的坡度最低线
        Dim bottomMidZ As Double = Integer.MinValue   '缩放后面上的中间的平面的Z坐标
        ' Keeps the highest horizontal edge; bottomMidZ starts at Integer.MinValue so the first
        ' horizontal edge always wins.
        For Each cur As Curve In bottomEdges
            If Math.Abs(cur.GetEndPoint(0).Z - cur.GetEndPoint(1).Z) < 0.001 Then '及找到中间的这个面的直线
                If cur.GetEndPoint(0).Z > bottomMidZ Then
                    bottomMidZ = cur.GetEndPoint(0).Z
                    lowCurve = cur
                End If
            End If
        Next
        ' A bottom face with no horizontal edge yields no slab.
        If lowCurve Is Nothing Then
            Return
        End If
        bottomMidZ = bottomMidZ - 0 * slope / 304.8
        Dim pts As XYZ = (lowCurve.GetEndPoint(0))
        Dim pte As XYZ = (lowCurve.GetEndPoint(1))
        ' Feet are converted to millimetres for the 2D graphics library; 1 ft becomes 304.8.
        Dim ptsMM As CADLIb.PointDouble = New CADLIb.PointDouble(pts.X * 304.8, pts.Y * 304.8) '将英制转化为公制
        Dim pteMM As CADLIb.PointDouble = New CADLIb.PointDouble(pte.X * 304.8, pte.Y * 304.8)
        '转化底面面积图元
        '############################################
        Dim allgeoObj As CADLIb.GraphicsBlock = Graphics2DLib.Graphics2D.GetAreaGraphyByFace(hostBottomFace)
        If allgeoObj Is Nothing Then
            Return
        End If
        Dim allgeoObjEx As CADLIb.GraphicsBlock = Nothing
        ' The outline is offset by 0; when the call yields nothing, the unexpanded outline is used
        ' instead.
        GraphicsMathLib.LayerObjectClass.GetExtenGraphy(GraphicsMathLib.PubModule.CadObj, allgeoObj, 0, allgeoObjEx, False)
        If allgeoObjEx Is Nothing Then '为了发生外扩异常的时候
            allgeoObjEx = allgeoObj
        End If

        '############################################
        Dim curveArr As CurveArray = New CurveArray()

        ' Each returned piece becomes a Line or an Arc at bottomMidZ, which makes a flat profile;
        ' any other kind of piece is skipped.
        Dim geoblock As CADLIb.GraphicsBlock() = RevitCXConversionLib.TransformGraphy.TransformAreaobjToLineObj(allgeoObjEx)
        If geoblock Is Nothing OrElse geoblock.Length = 0 Then
            Return
        End If
        For Each geo As CADLIb.GraphicsBlock In geoblock
            Dim begp As CADLIb.PointDouble = New CADLIb.PointDouble()
            Dim endp As CADLIb.PointDouble = New CADLIb.PointDouble()
            geo.GetBegEndPoint(begp, endp)
            If TypeOf geo Is CADLIb.PolyLineBlock Then
                '如果是线段，直接连接成Curve
                '##########################################################
                curveArr.Append(Line.CreateBound(New XYZ(begp.X / 304.8, _
                                                         begp.Y / 304.8, _
                                                         bottomMidZ), _
                                                 New XYZ(endp.X / 304.8, _
                                                         endp.Y / 304.8, _
                                                         bottomMidZ)))
            ElseIf TypeOf (geo) Is CADLIb.ArcBlock Then
                ' Arc.Create takes the two end points plus a point on the arc, here the middle
                ' point from GetLineArcMiddlePoint.
                Dim geoMiddlePoint As CADLIb.PointDouble = GetLineArcMiddlePoint(geo)
                curveArr.Append(Arc.Create(New XYZ(begp.X / 304.8, _
                                                   begp.Y / 304.8, _
                                                   bottomMidZ), _
                                           New XYZ(endp.X / 304.8, _
                                                   endp.Y / 304.8, _
                                                   bottomMidZ), _
                                            New XYZ(geoMiddlePoint.X / 304.8, _
                                                   geoMiddlePoint.Y / 304.8, _
                                                   bottomMidZ)))
            End If
        Next
        '以上创建面边缘的curvearray ,用于创建屋顶
        '添明板边到curve的连接线图元，用找到i板的高处连接线，制作线的截面图元，从而找到红色标注线
        Dim level As Level = RevitFloorClass.GetElemLevel(doc, hostElem, Nothing)
        Dim hostFaceMidPoint As CADLIb.PointDouble = New CADLIb.PointDouble((ptsMM.X + pteMM.X) / 2, (ptsMM.Y + pteMM.Y) / 2)
        ' The direction of the chosen edge is used below to move copies of it sideways to either
        ' side.
        Dim hostFaceSlopeAng As Double = GetLineAngle(ptsMM, pteMM)
        Dim slopeUpLine As CADLIb.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(ptsMM, pteMM)
        Dim slopeUp As CADLIb.GraphicsBlock = Nothing
        '取得最低边线的延伸向上的连接线
        GraphicsMathLib.LayerObjectClass.GetMoveObj(slopeUpLine, extendLen, hostFaceSlopeAng + 90, slopeUp)
        '取得最高边线的延伸向下的连接线
        Dim slopedown As CADLIb.GraphicsBlock = Nothing
        GraphicsMathLib.LayerObjectClass.GetMoveObj(slopeUpLine, extendLen, hostFaceSlopeAng - 90, slopedown)
        Dim refer As Line = Nothing
        ' Whichever moved copy overlaps the face outline shows the side the face lies on; refer
        ' always runs from the midpoint of the other copy to the midpoint of the overlapping one,
        ' across the edge.
        If GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(slopeUp, allgeoObj) Then
            Dim begpUp As New CADLIb.PointDouble()
            Dim endpUp As New CADLIb.PointDouble()
            slopeUp.GetBegEndPoint(begpUp, endpUp)
            '取得最底边线的中点
            Dim midpt As New CADLIb.PointDouble((begpUp.X + endpUp.X) / 2, (begpUp.Y + endpUp.Y) / 2)
            Dim begpDown As New CADLIb.PointDouble()
            Dim endpDown As New CADLIb.PointDouble()
            slopedown.GetBegEndPoint(begpDown, endpDown)
            '取得最底边线的中点
            Dim midptDown As New CADLIb.PointDouble((begpDown.X + endpDown.X) / 2, (begpDown.Y + endpDown.Y) / 2)
            refer = Line.CreateBound(New XYZ(midptDown.X / 304.8, midptDown.Y / 304.8, bottomMidZ), _
                                     New XYZ(midpt.X / 304.8, midpt.Y / 304.8, bottomMidZ))

        ElseIf GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(slopedown, allgeoObj) Then
            Dim begpDown As New CADLIb.PointDouble()
            Dim endpDown As New CADLIb.PointDouble()
            slopedown.GetBegEndPoint(begpDown, endpDown)
            '取得最底边线的中点
            Dim midptDown As New CADLIb.PointDouble((begpDown.X + endpDown.X) / 2, (begpDown.Y + endpDown.Y) / 2)

            Dim begpUp As New CADLIb.PointDouble()
            Dim endpUp As New CADLIb.PointDouble()
            slopeUp.GetBegEndPoint(begpUp, endpUp)
            '取得最底边线的中点
            Dim midpt As New CADLIb.PointDouble((begpUp.X + endpUp.X) / 2, (begpUp.Y + endpUp.Y) / 2)
            refer = Line.CreateBound(New XYZ(midpt.X / 304.8, midpt.Y / 304.8, bottomMidZ), _
                                     New XYZ(midptDown.X / 304.8, midptDown.Y / 304.8, bottomMidZ))

        End If

        ' TryCast yields Nothing when typeId is not a floor type.
        Dim newFloorType As FloorType = TryCast(doc.GetElement(typeId), FloorType)
        ' The slab is built from the flat profile, with refer giving the slope direction and slope
        ' its rise over run.
        Dim newSlab As Floor = RevitLibIxreVik.RevitVersionClass.NewSlab(doc, curveArr, level, newFloorType, refer, slope, False)

    End Sub


End Class
