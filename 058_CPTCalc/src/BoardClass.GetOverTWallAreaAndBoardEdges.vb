' Works out two things for a slab-like element: the opening area that crossing walls and holes
' contribute within the slab's height, and the slab's boundary loops and hole outlines taken from
' Revit geometry. GetOverTWallArea keeps the walls that overlap the slab both in height and in
' plan. It adds the supplied hole objects, passes everything to GetOverObj, and sums the areas of
' the pieces that come back. GetBoardEdgeArray supplies curve loops to GetBoardEdgeColl, and
' GetBoardHoleObjs uses those loops when the bottom face is not planar. The area method relies on
' curEle, CurGraphy and PubModule.m_doc already being set.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Architecture
Imports GraphicsMathLib
Imports CadLib
Imports Graphics2DLib
Imports CptLib
Imports CPTCalc.ItemCalculate
Imports CPTCalc.LevelData
Imports RevitLib
Imports ComponentLib

Imports ElevationLib
Partial Public Class BoardClass
    Inherits BaseGraphy
#Region "板洞面积相交计算"
    ''' <summary>
    ''' 计算与板相交的墙上孔洞在板高度范围内的面积
    ''' </summary>
    ''' <param name="colCrossTwall">与板相交的墙的集合</param>
    ''' <param name="poleObjParam">所有圆柱和矩形孔洞的集合</param>
    ''' <param name="objTwallParam">返回与板相交的墙对象</param>
    ''' <returns>洞面积</returns>
    ''' <remarks></remarks>
    Private Function GetOverTWallArea(ByVal colCrossTwall As Collection, ByVal poleObjParam As Collection, ByRef objTwallParam As Collection) As Double
        Dim boardHoleArea As Double = 0

        ' objTwallParam is not replaced on this early return, so the caller keeps whatever
        ' collection it passed in.
        If colCrossTwall Is Nothing OrElse colCrossTwall.Count = 0 Then
            '无相交的墙
            Return 0
        End If
        ' Each call builds a new output collection, so walls found in an earlier call are not
        ' carried over.
        objTwallParam = New Collection
        '获取板的最大高度，计算洞口的过滤条件
        Dim dBbound As BoundingBoxXYZ = curEle.BoundingBox(CType(PubModule.m_doc.GetElement(curEle.OwnerViewId), View))
        ' Revit stores lengths in feet, and 304.8 converts them to millimetres; a Max.Z of 10 ft
        ' becomes 3048 mm.
        Dim boardMaxz As Double = dBbound.Max.Z * 304.8
        Dim boardminz As Double = dBbound.Min.Z * 304.8
        '构建本次计算的板参数类
        Dim tempBoardObj As New OverObjClass
        tempBoardObj.obj = Me.CurGraphy
        tempBoardObj.id = curEle.Id.IntegerValue
        ' CInt rounds to the nearest integer, so the slab's height range is compared in whole
        ' millimetres against the integer wall heights.
        tempBoardObj.upHeight = CInt(boardMaxz)
        tempBoardObj.downHeight = CInt(boardminz)
        Dim crossObjs As New Collection
#Region "从墙体上扣除孔洞"
        For Each tele As Element In colCrossTwall
            Dim twallup As Integer = 0
            Dim twalldown As Integer = 0
            ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, tele, twallup, twalldown)
            Dim twallCrossHight As Integer = 0
            ' A wall whose height range does not overlap the slab's range is dropped before any
            ' plan test; the overlap height it returns is not used here.
            If IsCross(CInt(boardMaxz), CInt(boardminz), twallup, twalldown, twallCrossHight) Then
                '获取与板相交的墙
                Dim objTWallGraphy As GraphicsBlock = GetWallGraphy(tele)
                ' Besides the vertical test, the wall's 2D outline must also overlap the slab
                ' outline, so walls are kept only when both tests pass.
                If Not objTWallGraphy Is Nothing AndAlso
                    GraphicsMathLib.OverlayClass.IsOverGraphy1(Me.CurGraphy, objTWallGraphy) Then
                    Dim tempTwallObj As New CptLib.OverObjClass
                    tempTwallObj.obj = objTWallGraphy
                    tempTwallObj.id = tele.Id.IntegerValue
                    tempTwallObj.upHeight = twallup
                    tempTwallObj.downHeight = twalldown
                    crossObjs.Add(tempTwallObj)
                    ' The same wall object goes into both collections: crossObjs feeds the overlay
                    ' step, and objTwallParam hands the walls back to the caller.
                    objTwallParam.Add(tempTwallObj)
                End If
            End If
        Next
#End Region
        ' With no qualifying wall, the supplied holes are never looked at and the result is 0.
        If crossObjs.Count = 0 Then
            Return boardHoleArea
        End If
#Region "加入孔洞"
        ' The holes are appended after the walls, so crossObjs holds walls first and then holes.
        If Not poleObjParam Is Nothing AndAlso poleObjParam.Count > 0 Then
            For Each holeobj As OverObjClass In poleObjParam
                crossObjs.Add(holeobj)
            Next
        End If
#End Region
        '将板边相交的墙截断,将墙中的孔洞分割成新的板内的孔洞
        Dim objOverColl As Collection = Nothing
        ' objOverColl is filled by GetOverObj from the slab and crossObjs, and only its output is
        ' measured below.
        GetOverObj(tempBoardObj, crossObjs, objOverColl)
        '计算孔洞在这个板上相交的面积
        If Not objOverColl Is Nothing AndAlso objOverColl.Count > 0 Then
            Dim cc As Integer = objOverColl.Count
            For u As Integer = 1 To cc
                Dim curObj As OverObjClass = CType(objOverColl.Item(u), OverObjClass)
                ' Pieces with id 0 have no element to classify, so they add no area.
                If Not IsDBNull(curObj.id) AndAlso CInt(curObj.id) <> 0 Then
                    '获取这个id对应的图素
                    Dim tempEle As Element = PubModule.m_doc.GetElement(New ElementId(curObj.id))
                    Dim classname As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(tempEle, PubModule.m_doc, "Name")
                    ' Pieces whose element is a wall, platform, floor, stair or architectural
                    ' column, or whose class name is empty, are skipped. The remaining pieces are
                    ' counted as openings.
                    Select Case classname
                        Case VipConstant.COMPONET_Wall, '墙
                              VipConstant.COMPONET_RevitcstPlat,
                              VipConstant.COMPONET_Floor,  '楼板
                             VipConstant.COMPONET_RevitStair,  '楼梯
                             VipConstant.COMPONET_ArchColumn,  '建筑柱
                            ""
                            Continue For
                        Case Else
                            '扣减与墙有交互作用的面积
                            Dim boardHoleIsCrossHight As Integer = 0
                            ' Each remaining piece is checked again against the slab's height
                            ' range using its own up and down heights. Only pieces that overlap
                            ' add their 2D area.
                            If IsCross(CInt(boardMaxz), CInt(boardminz), curObj.upHeight, curObj.downHeight, boardHoleIsCrossHight) Then
                                boardHoleArea += curObj.obj.CalcArea()
                            End If
                    End Select
                End If
            Next 'u
        End If

        Return boardHoleArea
    End Function
#End Region


#Region "板编条"
    ''' <summary>
    ''' 获得板的边线集合
    ''' </summary>
    ''' <param name="app"></param>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetBoardEdgeArray(ByVal doc As Document, ByVal app As Application, ByVal elem As Element) As CurveArrArray
        Dim edgearr As New EdgeArrayArray            '边的集合 
        Dim curvesArr As New CurveArrArray       '线的集合
        ' Floors, ceilings, footprint roofs and extrusion roofs are tried first through their
        ' bottom host face. Any other element, or a bottom face with no loops, falls through to
        ' the general geometry search.
        If TypeOf elem Is Floor OrElse TypeOf elem Is Ceiling OrElse TypeOf elem Is FootPrintRoof OrElse TypeOf elem Is ExtrusionRoof Then
            Dim hostface As Face = CalcGeometry3D.GetHostObjectBottomFace(elem)
            If Not hostface Is Nothing Then
                edgearr = hostface.EdgeLoops
            End If
            If edgearr IsNot Nothing AndAlso edgearr.Size > 0 Then
                For Each edgeloop As EdgeArray In edgearr
                    Dim curves As New CurveArray
                    For i As Integer = 0 To edgeloop.Size - 1
                        Dim edge As Edge = edgeloop.Item(i)
                        curves.Append(edge.AsCurve)
                    Next

                    ' Each edge loop becomes one CurveArray, keeping the loop order of the face.
                    curvesArr.Append(curves)
                Next
                Return curvesArr
            End If
        End If
        ' ComputeReferences is turned on so that the returned faces and edges carry references.
        Dim options As New Options
        options.ComputeReferences = True
        Dim result As GeometryElement = elem.Geometry(options)
        For Each geomObj As GeometryObject In result
            If TypeOf geomObj Is Solid Then
                Dim rfsolid As Solid = geomObj
                If Not rfsolid Is Nothing AndAlso rfsolid.Faces.Size > 0 Then
                    For Each rface As Face In rfsolid.Faces
                        If TypeOf rface Is PlanarFace Then
                            Dim rplanarface As PlanarFace = rface
                            ' The normal is sampled at the middle of the face's UV range. For a
                            ' flat slab the bottom face gives Z = -1 and is kept, the top gives Z
                            ' = 1, and vertical sides give Z = 0; the Z >= 0 test skips both of
                            ' those.
                            Dim facenormal As XYZ = rplanarface.ComputeNormal(New UV(0.5, 0.5))
                            If facenormal.Z >= 0 Then Continue For
                            For Each edgeloop As EdgeArray In rplanarface.EdgeLoops

                                If edgeloop IsNot Nothing Then
                                    edgearr.Append(edgeloop)
                                End If
                            Next
                        End If

                        ' Inside one solid, the face scan stops as soon as any loops have been
                        ' collected.
                        If edgearr IsNot Nothing And edgearr.Size > 0 Then
                            Exit For
                        End If

                    Next
                    ' The search stops at the first solid that gives loops.
                    If edgearr.Size > 0 Then Exit For
                End If
            ElseIf TypeOf geomObj Is GeometryInstance Then
                Dim geomInst As GeometryInstance = geomObj
                Dim rfsolid As Solid
                Dim rGeomElem As GeometryElement = geomInst.GetInstanceGeometry
                Dim classGeomObj As GeometryObject
                For Each classGeomObj In rGeomElem
                    If TypeOf classGeomObj Is Solid Then
                        rfsolid = classGeomObj
                        If Not rfsolid Is Nothing AndAlso rfsolid.Faces.Size > 0 Then
                            For Each rface As Face In rfsolid.Faces
                                If TypeOf rface Is PlanarFace Then
                                    Dim rplanarface As PlanarFace = rface
                                    Dim facenormal As XYZ = rplanarface.ComputeNormal(New UV(0.5, 0.5))
                                    If facenormal.Z >= 0 Then Continue For
                                    For Each edgeloop As EdgeArray In rplanarface.EdgeLoops

                                        If edgeloop IsNot Nothing Then
                                            edgearr.Append(edgeloop)
                                        End If
                                    Next
                                End If

                                If edgearr IsNot Nothing And edgearr.Size > 0 Then

                                    Exit For
                                End If

                            Next
                        Else
                            Continue For
                        End If
                    Else
                        Continue For
                    End If


                Next
                ' The first geometry instance ends the outer search whether or not it produced
                ' loops.
                Exit For
            End If
        Next
        ' As a last resort, only the first geometry object is examined, because both branches
        ' exit. If it is a solid, the loops of its first ruled face that has any are taken.
        If edgearr Is Nothing OrElse edgearr.Size = 0 Then
            For Each geomObj As GeometryObject In result
                If TypeOf geomObj Is Solid Then
                    Dim rfsolid As Solid = geomObj
                    For Each rface As Face In rfsolid.Faces
                        If Not TypeOf rface Is RuledFace Then
                            Continue For
                        Else
                            For Each edgeloop As EdgeArray In rface.EdgeLoops

                                If edgeloop IsNot Nothing Then
                                    edgearr.Append(edgeloop)
                                End If
                            Next
                        End If
                        If edgearr IsNot Nothing And edgearr.Size > 0 Then
                            Exit For
                        End If
                    Next
                    Exit For
                Else
                    Exit For
                End If
            Next
        End If

        ' Every collected loop is converted to curves in order. If nothing was found, an empty
        ' CurveArrArray is returned.
        If Not edgearr Is Nothing Then
            For Each edgeloop As EdgeArray In edgearr
                Dim curves As New CurveArray
                For i As Integer = 0 To edgeloop.Size - 1
                    Dim edge As Edge = edgeloop.Item(i)
                    curves.Append(edge.AsCurve)
                Next
                curvesArr.Append(curves)
            Next
        End If

        Return curvesArr

    End Function
    ''' <summary>
    ''' 获取板的洞口边线集合，跳过第一个外周集合，每个洞口一个集合
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetBoardEdgeColl(ByVal doc As Document, ByVal app As Application, ByVal elm As Element) As Collection
        Dim allEdgeColl As New Collection
        Dim boardedgearr As CurveArrArray = GetBoardEdgeArray(doc, app, elm)
        If boardedgearr Is Nothing OrElse boardedgearr.Size = 0 Then
            ' When the bottom-based search finds nothing, the loops from GetBoardTopEdgeArray are
            ' used instead.
            boardedgearr = GetBoardTopEdgeArray(doc, app, elm)

        End If
        ' Loop 0 is treated as the outer perimeter and skipped, so a slab with two openings (Size
        ' 3) yields two collections, for indices 1 and 2. A single loop yields an empty
        ' collection.
        If Not boardedgearr Is Nothing AndAlso boardedgearr.Size > 1 Then
            Dim cc As Integer = boardedgearr.Size - 1
            For e As Integer = 1 To cc
                Dim tempEdgecoll As New Collection
                Dim courvearr As CurveArray = boardedgearr.Item(e)
                For Each curve As Curve In courvearr
                    ' Only lines and arcs are kept; other curve types are dropped, which can leave
                    ' a hole's collection open or empty.
                    If TypeOf curve Is Line Then
                        tempEdgecoll.Add(CType(curve, Line))
                    ElseIf TypeOf curve Is Arc Then
                        tempEdgecoll.Add(CType(curve, Arc))
                    Else
                        Continue For
                    End If
                Next
                allEdgeColl.Add(tempEdgecoll)

            Next
        End If
        Return allEdgeColl

    End Function
    Public Shared Function GetBoardHoleObjs(doc As Document, ByVal app As Application, ByVal elm As Element) As GraphicsBlock()
        '先搜索是平面
        Dim holeGraphyArr As GraphicsBlock() = Nothing
        Dim hostobjFace As Face = CalcGeometry3D.GetHostObjectBottomFace(elm)
        ' A planar bottom face is converted straight into an outline with holes, and only its hole
        ' outlines are returned.
        If Not hostobjFace Is Nothing AndAlso TypeOf hostobjFace Is PlanarFace Then
            Dim outHole As CptLib.GraphicsWithHole = CalcTransform.TransformFaceToAreaGraphy(hostobjFace)
            If Not outHole Is Nothing Then
                holeGraphyArr = outHole.holeObjs
            End If
        Else
            Dim facesCurve As Collection = GetBoardEdgeColl(doc, app, elm)
            If Not facesCurve Is Nothing And facesCurve.Count > 0 Then
                For Each cullCurv As Object In facesCurve
                    Dim curGraphy As GraphicsBlock = Nothing
                    ' Loops that GetGraphyByObjCol cannot turn into a graphic are skipped without
                    ' adding a slot to the array.
                    If Graphics2D.GetGraphyByObjCol(CType(cullCurv, Collection), curGraphy) Then
                        If holeGraphyArr Is Nothing Then
                            ReDim holeGraphyArr(0)
                        Else
                            ' The array grows by one slot for each successful hole, and the new
                            ' graphic goes into the last slot.
                            ReDim Preserve holeGraphyArr(holeGraphyArr.Length)
                        End If
                        holeGraphyArr(holeGraphyArr.Length - 1) = curGraphy
                    End If

                Next
            End If
        End If
        ' Nothing is returned when no hole outline was built, so callers must check for Nothing
        ' rather than for an empty array.
        Return holeGraphyArr
    End Function

#End Region
End Class
