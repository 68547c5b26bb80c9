' Builds the Revit solids used for calculation from walls, floors, ceilings, footprint roofs,
' stepped elements and filled regions. The wall overloads start from the element's own geometry.
' When asked to, they swap it for a slab of thickness zPly that is centred on a line or arc and
' extruded through the wall's full height. The board methods measure slab thickness between the
' first bottom face and a parallel top face, then extrude every bottom-face edge loop upward,
' splitting the loops into body and holes. The step method extrudes a profile taken from a face
' across the location curve, and filled regions are extruded between neighbouring entries of
' PubModule.listProjectFloorLevel.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports System.Math
Imports System.Collections.Generic

Imports GraphicsMathLib.ComponentMath
Imports GraphicsMathLib.MathFunc

Partial Public Class BaseGraphy


#Region "获取墙实体"
    ''' <summary>
    ''' 获取墙的实体
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="zPly">粘贴层的高度</param>
    ''' <param name="isRectWall"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetWallSolid(ByVal elem As Element, ByVal zPly As Double, ByVal isRectWall As Boolean) As Solid
        ' The fine-detail solids are unioned first; when that union is Nothing, a single
        ' medium-detail solid is used instead.
        Dim hostSolid As Solid = Intersect.GetUnionSolid(RevitGeometryLib.CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine))
        If hostSolid Is Nothing Then
            hostSolid = RevitGeometryLib.CalcGeometry3D.GetSolid(elem, ViewDetailLevel.Medium)
        End If

        ' Missing geometry and non-wall elements are returned as found, so only walls can be
        ' rebuilt as a rectangular slab.
        If hostSolid Is Nothing OrElse TypeOf elem Is Wall = False Then
            Return hostSolid
        End If

        If isRectWall Then
            Try
                ' Adds the box transform's origin Z to the local Min/Max Z to get model
                ' elevations; wallMinZ becomes the base plane and wallH the extrusion height.
                Dim wallMaxZ As Double = hostSolid.GetBoundingBox.Max.Z + hostSolid.GetBoundingBox.Transform.Origin.Z
                Dim wallMinZ As Double = hostSolid.GetBoundingBox.Min.Z + hostSolid.GetBoundingBox.Transform.Origin.Z
                Dim wallH As Double = wallMaxZ - wallMinZ
                Dim curve As Autodesk.Revit.DB.Curve = CType(elem.Location, LocationCurve).Curve
                ' Converts zPly from millimetres to Revit's internal feet; for example, 200 gives
                ' about 0.656 ft, so each side is offset about 0.328 ft.
                Dim plyH = zPly / 304.8
                Dim curveLoops As List(Of CurveLoop) = New List(Of CurveLoop)()
                Dim soild As Solid
                If TypeOf (curve) Is Line Then
                    Dim line1 As Line = CType(curve, Line)
                    ' Direction × BasisZ is the horizontal perpendicular in plan; a line along +X
                    ' gives (0,-1,0), so offsetting both ends by ±plyH/2 yields a rectangle
                    ' centred on the location line.
                    Dim xvec1 As XYZ = line1.Direction.CrossProduct(XYZ.BasisZ).Normalize
                    Dim p1 As XYZ = New XYZ(line1.GetEndPoint(0).X, line1.GetEndPoint(0).Y, wallMinZ)
                    Dim p2 As XYZ = New XYZ(line1.GetEndPoint(1).X, line1.GetEndPoint(1).Y, wallMinZ)
                    ' path(4) repeats path(0) so the loop to Length-2 emits four closing edges.
                    Dim path(4) As XYZ
                    path(0) = p1 + xvec1 * plyH / 2
                    path(1) = p2 + xvec1 * plyH / 2
                    path(2) = p2 - xvec1 * plyH / 2
                    path(3) = p1 - xvec1 * plyH / 2
                    path(4) = path(0)

                    Dim poly As CurveLoop = New CurveLoop
                    For k = 0 To path.Length - 2
                        Dim oline = Line.CreateBound(path(k), path(k + 1))
                        poly.Append(oline)
                    Next
                    curveLoops.Add(poly)
                Else
                    ' Any non-line location curve is cast to Arc; any other curve type throws,
                    ' which the Catch below absorbs, leaving the original solid.
                    Dim arc As Arc = CType(curve, Arc)
                    Dim c As XYZ = New XYZ(arc.Center.X, arc.Center.Y, wallMinZ)
                    Dim p1 As XYZ = New XYZ(arc.GetEndPoint(0).X, arc.GetEndPoint(0).Y, wallMinZ)
                    Dim p2 As XYZ = New XYZ(arc.GetEndPoint(1).X, arc.GetEndPoint(1).Y, wallMinZ)
                    ' The normalized-parameter midpoint is the third point that fixes which way
                    ' the offset arcs bulge.
                    Dim p3 As XYZ = New XYZ(arc.Evaluate(0.5, True).X, arc.Evaluate(0.5, True).Y, wallMinZ)
                    ' These are unit radial vectors, so adding them moves a point outward and
                    ' subtracting moves it inward, giving a ring sector plyH wide.
                    Dim mvec1 As XYZ = (p1 - c).Normalize
                    Dim mvec2 As XYZ = (p2 - c).Normalize
                    Dim mvec3 As XYZ = (p3 - c).Normalize
                    Dim pts(3) As XYZ
                    pts(0) = p1 + mvec1 * plyH / 2
                    pts(1) = p2 + mvec2 * plyH / 2
                    pts(2) = p2 - mvec2 * plyH / 2
                    pts(3) = p1 - mvec1 * plyH / 2

                    Dim curveloop As CurveLoop = New CurveLoop()
                    ' The loop runs outer arc p1→p2, radial line inward, inner arc p2→p1, and
                    ' radial line back, so it closes head to tail.
                    curveloop.Append(Arc.Create(pts(0), pts(1), p3 + mvec3 * plyH / 2))
                    curveloop.Append(Line.CreateBound(pts(1), pts(2)))
                    curveloop.Append(Arc.Create(pts(2), pts(3), p3 - mvec3 * plyH / 2))
                    curveloop.Append(Line.CreateBound(pts(3), pts(0)))
                    curveLoops.Add(curveloop)
                End If
                ' The extrusion runs upward from wallMinZ by the full wall height and only
                ' replaces hostSolid when one is produced; any exception keeps the element's own
                ' solid.
                soild = GeometryCreationUtilities.CreateExtrusionGeometry(curveLoops, XYZ.BasisZ, wallH)
                If soild IsNot Nothing Then
                    hostSolid = soild
                End If

            Catch ex As Exception
            End Try
        End If
        Return hostSolid

    End Function

    ''' <summary>
    ''' 获取墙的实体
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="obj">选中的CAD生成的折线或圆弧</param>
    ''' <param name="zPly">粘贴层的高度</param>
    ''' <param name="isRectWall">是否回填</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetWallSolid(ByVal elem As Element, ByVal obj As CadLib.GraphicsBlock, ByVal zPly As Double, ByVal isRectWall As Boolean) As Solid
        ' Uses the same geometry fallback as the other overload, but the slab centre line comes
        ' from the CAD object instead of the wall's location curve.
        Dim hostSolid As Solid = Intersect.GetUnionSolid(RevitGeometryLib.CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine))
        If hostSolid Is Nothing Then
            hostSolid = RevitGeometryLib.CalcGeometry3D.GetSolid(elem, ViewDetailLevel.Medium)
        End If

        Dim wallMinZ As Double
        Dim wallH As Double
        Dim p1 As CadLib.PointDouble
        Dim p2 As CadLib.PointDouble
        If hostSolid Is Nothing OrElse TypeOf elem Is Wall = False Then
            Return hostSolid
        End If

        If isRectWall Then
            Try
                Dim wallMaxZ As Double = hostSolid.GetBoundingBox.Max.Z + hostSolid.GetBoundingBox.Transform.Origin.Z
                wallMinZ = hostSolid.GetBoundingBox.Min.Z + hostSolid.GetBoundingBox.Transform.Origin.Z
                wallH = wallMaxZ - wallMinZ
                ' Fills p1 and p2 by reference with the CAD object's end points, which are then
                ' scaled by 304.8 the same way as zPly.
                obj.GetBegEndPoint(p1, p2)
                Dim plyH = zPly / 304.8
                Dim curveLoops As List(Of CurveLoop) = New List(Of CurveLoop)()
                Dim soild As Solid
                ' A polyline block is treated as the straight segment between its two end points
                ' only.
                If TypeOf obj Is CadLib.PolyLineBlock Then
                    Dim mp1 As XYZ = New XYZ(p1.X / 304.8, p1.Y / 304.8, wallMinZ)
                    Dim mp2 As XYZ = New XYZ(p2.X / 304.8, p2.Y / 304.8, wallMinZ)
                    ' The perpendicular is taken from mp1-mp2, the reverse of the other overload,
                    ' but the ±plyH/2 offsets are symmetric, so the rectangle is the same.
                    Dim xvec1 As XYZ = (mp1 - mp2).CrossProduct(XYZ.BasisZ).Normalize
                    Dim path(4) As XYZ
                    path(0) = mp1 + xvec1 * plyH / 2
                    path(1) = mp2 + xvec1 * plyH / 2
                    path(2) = mp2 - xvec1 * plyH / 2
                    path(3) = mp1 - xvec1 * plyH / 2
                    path(4) = path(0)

                    Dim poly As CurveLoop = New CurveLoop
                    For k = 0 To path.Length - 2
                        Dim oline = Line.CreateBound(path(k), path(k + 1))
                        poly.Append(oline)
                    Next
                    curveLoops.Add(poly)
                Else
                    ' Any other block is treated as an arc, with the centre from GetOriginPtByMbr
                    ' on the block's DblMbr and the bulge point from GetLineArcMiddlePoint.
                    Dim c As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(obj.DblMbr)
                    Dim wc As XYZ = New XYZ(c.X / 304.8, c.Y / 304.8, wallMinZ)
                    Dim wp1 As XYZ = New XYZ(p1.X / 304.8, p1.Y / 304.8, wallMinZ)
                    Dim wp2 As XYZ = New XYZ(p2.X / 304.8, p2.Y / 304.8, wallMinZ)
                    Dim mp3 As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetLineArcMiddlePoint(obj)
                    Dim p3 As XYZ = New XYZ(mp3.X / 304.8, mp3.Y / 304.8, wallMinZ)
                    Dim mvec1 As XYZ = (wp1 - wc).Normalize
                    Dim mvec2 As XYZ = (wp2 - wc).Normalize
                    Dim mvec3 As XYZ = (p3 - wc).Normalize
                    Dim pts(3) As XYZ
                    pts(0) = wp1 + mvec1 * plyH / 2
                    pts(1) = wp2 + mvec2 * plyH / 2
                    pts(2) = wp2 - mvec2 * plyH / 2
                    pts(3) = wp1 - mvec1 * plyH / 2

                    Dim curveloop As CurveLoop = New CurveLoop()
                    curveloop.Append(Arc.Create(pts(0), pts(1), p3 + mvec3 * plyH / 2))
                    curveloop.Append(Line.CreateBound(pts(1), pts(2)))
                    curveloop.Append(Arc.Create(pts(2), pts(3), p3 - mvec3 * plyH / 2))
                    curveloop.Append(Line.CreateBound(pts(3), pts(0)))
                    curveLoops.Add(curveloop)
                End If
                ' Success and failure are handled as in the other overload: only a non-Nothing
                ' extrusion replaces the element's solid.
                soild = GeometryCreationUtilities.CreateExtrusionGeometry(curveLoops, XYZ.BasisZ, wallH)
                If soild IsNot Nothing Then
                    hostSolid = soild
                End If

            Catch ex As Exception
            End Try
        End If
        Return hostSolid

    End Function


#End Region


    '获取板的实体
    Function GetBoardSolid1(elem As Element, isStander As Boolean, ByRef holeSolid As Solid) As Solid
        ' Kept as the result when none of the bottom-loop extrusions produce a solid.
        Dim curElemSolid As Solid = Intersect.GetUnionSolid(RevitGeometryLib.CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine))
        '底部面向上拉伸
        Dim bottomFaces As List(Of Face) = RevitGeometryLib.CalcGeometry3D.GetHostObjectBottomListFace(elem)
        Dim TopFaces As List(Of Face) = RevitGeometryLib.CalcGeometry3D.GetHostObjectTopListFace(elem)
        Dim hight As Double = 0

        ' Only the first bottom face is used to measure thickness; an empty list makes this
        ' indexing throw.
        Dim bottomface As Face = bottomFaces(0)
        For Each face As Face In TopFaces
            '如果是平面,符合条件,计算距离
            If bottomface.ComputeNormal(New UV(0, 0)).CrossProduct(face.ComputeNormal(New UV(0, 0))).GetLength() < PRECISION Then
                ' When either face is not ruled, the face-to-face distance is used; when both are
                ' ruled, the thickness parameter of the type is read instead, and if it is missing
                ' hight stays 0.
                If Not TypeOf bottomface Is RuledFace OrElse Not TypeOf face Is RuledFace Then
                    hight = RevitGeometryLib.CalcGeometry3D.CalcFaceToFaceDistance(bottomface, face) / 304.8
                Else
                    '板分坡的时候
                    Dim Onepodu_400 As Parameter = Nothing
                    Onepodu_400 = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(curEle.GetTypeId), "厚度:")
                    If Onepodu_400 Is Nothing Then Exit For

                    hight = Onepodu_400.AsDouble()
                End If
                Exit For
            End If
        Next

        Dim exeplyList = New List(Of Solid)
        Dim holeList = New List(Of Solid)
        Dim exeplySolid As Solid


        '对所有的底面进行拉伸，然后相交，则得到板的 实体
        For Each bface As Face In bottomFaces
            Dim normal As XYZ = bface.ComputeNormal(New UV(0, 0))
            For Each curvelooplist As CurveLoop In bface.GetEdgesAsCurveLoops

                Dim welems As List(Of CurveLoop) = New List(Of CurveLoop)
                welems.Add(curvelooplist)

                Try
                    ' The extrusion is vertical, but its height is hight/|normal.Z| so that a
                    ' sloped bottom still reaches the top; for example, hight 0.5 with normal.Z
                    ' 0.8 gives 0.625, and a flat face (Z = -1) gives 0.5.
                    exeplySolid = GeometryCreationUtilities.CreateExtrusionGeometry(welems, XYZ.BasisZ, Math.Abs(hight / normal.Z))
                    If exeplySolid IsNot Nothing Then
                        ' Loops counterclockwise about the face normal are outer boundaries and
                        ' become body solids; the rest are treated as openings.
                        If curvelooplist.IsCounterclockwise(normal) Then
                            exeplyList.Add(exeplySolid)
                        Else
                            holeList.Add(exeplySolid)
                        End If
                    End If

                Catch ex As Exception
                End Try
            Next
        Next

        ' holeSolid is always assigned through ByRef, even when the hole list yields no union.
        Dim unionSolid As Solid = Intersect.GetUnionSolid(exeplyList)
        holeSolid = Intersect.GetUnionSolid(holeList)

        If unionSolid IsNot Nothing Then
            Return unionSolid
        End If

        Return curElemSolid
    End Function


    '获取板的实体
    Public Function GetBoardSolid(elem As Element, isStander As Boolean, ByRef holeSolid As Solid) As Solid
        Dim unionSolid As Solid = Intersect.GetUnionSolid(RevitGeometryLib.CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine))

        ' Only floors, ceilings and footprint roofs are rebuilt; other elements get the fine
        ' union, and holeSolid is left untouched.
        If TypeOf (elem) Is Floor = False AndAlso TypeOf (elem) Is Ceiling = False AndAlso TypeOf (elem) Is FootPrintRoof = False Then
            Return unionSolid
        End If

        Dim bottomFaces As List(Of Face) = RevitGeometryLib.CalcGeometry3D.GetHostObjectBottomListFace(elem)
        Dim TopFaces As List(Of Face) = RevitGeometryLib.CalcGeometry3D.GetHostObjectTopListFace(elem)
        Dim hight As Double = 0
        ' Thickness is chosen by the same rule as GetBoardSolid1, using the first bottom face and
        ' the first parallel top face.
        Dim bottomface As Face = bottomFaces(0)
        For Each face As Face In TopFaces
            '如果是平面,符合条件,计算距离
            If bottomface.ComputeNormal(New UV(0, 0)).CrossProduct(face.ComputeNormal(New UV(0, 0))).GetLength() < PRECISION Then
                If Not TypeOf bottomface Is RuledFace OrElse Not TypeOf face Is RuledFace Then
                    hight = RevitGeometryLib.CalcGeometry3D.CalcFaceToFaceDistance(bottomface, face) / 304.8
                Else
                    '板分坡的时候
                    Dim Onepodu_400 As Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(curEle.GetTypeId), "厚度:")
                    If Onepodu_400 Is Nothing Then Exit For

                    hight = Onepodu_400.AsDouble()
                End If
                Exit For
            End If
        Next
        Dim exeplyList = New List(Of Solid)
        Dim holeList = New List(Of Solid)
        Dim exeplySolid As Solid
        '对所有的底面进行拉伸，然后相交，则得到板的 实体
        For Each bface As Face In bottomFaces
            Dim normal As XYZ = bface.ComputeNormal(New UV(0, 0))
            For Each curvelooplist As CurveLoop In bface.GetEdgesAsCurveLoops

                Dim welems As List(Of CurveLoop) = New List(Of CurveLoop)
                welems.Add(curvelooplist)
                Try
                    ' Each loop is extruded on its own so that its winding alone decides body or
                    ' hole; a failing loop is skipped.
                    exeplySolid = GeometryCreationUtilities.CreateExtrusionGeometry(welems, XYZ.BasisZ, Math.Abs(hight / normal.Z))
                    If exeplySolid IsNot Nothing Then
                        If curvelooplist.IsCounterclockwise(normal) Then
                            exeplyList.Add(exeplySolid)
                        Else
                            holeList.Add(exeplySolid)
                        End If
                    End If

                Catch ex As Exception
                End Try
            Next
        Next

        Dim finalSolid As Solid = Intersect.GetUnionSolid(exeplyList)
        holeSolid = Intersect.GetUnionSolid(holeList)
        ' The element's own union is replaced only when at least one body loop extruded.
        If finalSolid IsNot Nothing Then
            unionSolid = finalSolid
        End If
        Return unionSolid
    End Function

    '获取阶梯的实体（暂时只用于轮廓边与它平行的情况，其他待处理）
    Public Function GetStepSolid(ByVal stepElem As Element, ByVal ply As Double) As Solid
        Dim oSolid As Solid = Nothing
        '从卡紧获取的数据转换成体
        Try
            ' A location curve is required because its direction and length define the extrusion.
            If stepElem.Location Is Nothing OrElse Not TypeOf (stepElem.Location) Is LocationCurve Then Return Nothing

            Dim lCurve As Curve = CType(stepElem.Location, LocationCurve).Curve
            Dim cstartPt As XYZ = lCurve.GetEndPoint(0)
            Dim cEndPt As XYZ = lCurve.GetEndPoint(1)
            Dim subElems = RevitGeometryLib.CalcGeometry3D.GetSolids(stepElem, True, ViewDetailLevel.Fine)
            If subElems Is Nothing Then Return Nothing
            Dim objPlanarFace As PlanarFace = Nothing
            For Each s As Solid In subElems
                For Each face As Autodesk.Revit.DB.Face In s.Faces
                    If TypeOf (face) Is PlanarFace Then
                        ' Looks for a planar face whose normal is parallel or antiparallel to the
                        ' curve direction and that lies within 1 internal unit of the curve start;
                        ' Exit For leaves only the face loop, so a match in a later solid
                        ' overrides an earlier one.
                        If (Math.Abs(face.ComputeNormal(New UV(0.5, 0.5)).AngleTo((cEndPt - cstartPt).Normalize())) < PRECISION OrElse Math.Abs(face.ComputeNormal(New UV(0.5, 0.5)).AngleTo((cEndPt - cstartPt).Normalize()) - Math.PI) < PRECISION) Then
                            Dim dis As Double = RevitGeometryLib.CalcGeometry3D.CalcPointToFaceDistance(face, cstartPt)
                            If dis < 1 Then
                                objPlanarFace = face
                                Exit For
                            End If
                        End If
                    End If
                Next
            Next
            If objPlanarFace Is Nothing Then Return Nothing

            Dim lState As CurveArray = New CurveArray
            Dim iCount As Integer = 0
            Dim wIndex As Integer = 0
            ' The start value is huge so the first horizontal edge always becomes the candidate;
            ' wIndex ends on the horizontal edge with the lowest start point.
            Dim wminZ As Double = Integer.MaxValue
            ' Edges of every loop are flattened into lState in loop order, and the indices below
            ' treat this list as one cyclic profile.
            For Each lArr As EdgeArray In objPlanarFace.EdgeLoops
                For Each ed As Edge In lArr
                    ' Each edge is cast to Line, so a curved edge throws and the method returns
                    ' Nothing.
                    Dim lc As Line = ed.AsCurve
                    Dim lStartPt As XYZ = lc.GetEndPoint(0)
                    If Math.Abs(lc.Direction.Z) < 0.00001 AndAlso lStartPt.Z < wminZ Then
                        wIndex = iCount
                        wminZ = lStartPt.Z
                    End If
                    lState.Append(lc)
                    iCount = iCount + 1
                Next
            Next
            Dim pathLoop As CurveLoop = New CurveLoop
            Dim lState1 As XYZ = lState.Item(wIndex).GetEndPoint(0)
            Dim lEnd1 As XYZ = lState.Item(wIndex).GetEndPoint(1)

            ' Neighbours at ±1 and ±2 wrap around the list; for example, wIndex 0 with 10 edges
            ' picks tline1 = 9, line01 = 8, tline2 = 1 and line02 = 2.
            Dim tline1 = DirectCast(lState.Item((wIndex - 1 + lState.Size) Mod (lState.Size)), Line)
            Dim tline2 = DirectCast(lState.Item((wIndex + 1) Mod lState.Size), Line)
            Dim line01 = DirectCast(lState.Item((wIndex - 2 + lState.Size) Mod (lState.Size)), Line)
            Dim line02 = DirectCast(lState.Item((wIndex + 2) Mod lState.Size), Line)
            ' A nonzero difference between the two edges two steps away shifts one slope end point
            ' horizontally by that amount.
            Dim distance As Double = Math.Abs(line01.Length - line02.Length)
            Dim p1 = tline1.GetEndPoint(0)
            Dim p2 = tline1.GetEndPoint(1)
            Dim p3 = tline2.GetEndPoint(0)
            Dim p4 = tline2.GetEndPoint(1)
            Dim stepStartPt As XYZ = Nothing
            Dim stepEndPt As XYZ = Nothing
            ' The longer neighbour decides direction: if tline1 is longer, the slope runs from
            ' tline1's upper end to tline2's lower end; otherwise from tline1's lower end to
            ' tline2's upper end.
            If tline1.Length > tline2.Length Then
                stepStartPt = IIf(p1.Z > p2.Z, p1, p2)
                stepEndPt = IIf(p3.Z < p4.Z, p3, p4)
                If distance > 0.0 Then
                    Dim endVec As XYZ = New XYZ((stepEndPt - stepStartPt).X, (stepEndPt - stepStartPt).Y, 0)
                    stepStartPt = stepStartPt + distance * endVec.Normalize()
                End If
            Else
                stepStartPt = IIf(p1.Z < p2.Z, p1, p2)
                stepEndPt = IIf(p3.Z > p4.Z, p3, p4)
                If distance > 0.0 Then
                    Dim endVec As XYZ = New XYZ((stepStartPt - stepEndPt).X, (stepStartPt - stepEndPt).Y, 0)
                    stepEndPt = stepEndPt + distance * endVec.Normalize()
                End If
            End If

            ' Vertical depth that gives thickness ply measured across the slope; for example, 150
            ' mm is 0.492 ft, and on a slope 60° from vertical this gives 0.492/0.866 ≈ 0.568 ft.
            Dim vstepY = ply / 304.8 / Math.Sin((stepEndPt - stepStartPt).AngleTo(XYZ.BasisZ))
            ' Three edges outline a strip under the slope: down from the start, parallel to the
            ' slope, and back up to the end.
            pathLoop.Append(Line.CreateBound(stepStartPt, stepStartPt - vstepY * XYZ.BasisZ))
            pathLoop.Append(Line.CreateBound(stepStartPt - vstepY * XYZ.BasisZ, stepEndPt - vstepY * XYZ.BasisZ))
            pathLoop.Append(Line.CreateBound(stepEndPt - vstepY * XYZ.BasisZ, stepEndPt))
            If tline1.Length > tline2.Length Then
                pathLoop.Append(tline2)
            End If

            Dim TopEdges As Collection = New Collection

            ' Walks the remaining edges cyclically from wIndex+2. Any edge end matching an
            ' unshifted slope point is redirected to the shifted one, and the walk stops once an
            ' edge ends at stepStartPt, closing the loop.
            For I As Integer = wIndex + 2 To lState.Size - 1 + wIndex
                Dim curveline As Line = lState.Item(I Mod lState.Size)
                Dim lStartPt As XYZ = curveline.GetEndPoint(0)
                Dim lEndPt As XYZ = curveline.GetEndPoint(1)
                If distance > 0.0 Then
                    If tline1.Length > tline2.Length Then
                        Dim st As XYZ = IIf(p1.Z > p2.Z, p1, p2)
                        If Math.Abs(lEndPt.X - st.X) < 0.00001 AndAlso Math.Abs(lEndPt.Y - st.Y) < 0.00001 AndAlso Math.Abs(lEndPt.Z - st.Z) < 0.00001 Then
                            lEndPt = stepStartPt
                            curveline = Line.CreateBound(lStartPt, lEndPt)
                        End If

                    Else
                        Dim st As XYZ = IIf(p3.Z > p4.Z, p3, p4)
                        If Math.Abs(lStartPt.X - st.X) < 0.00001 AndAlso Math.Abs(lStartPt.Y - st.Y) < 0.00001 AndAlso Math.Abs(lStartPt.Z - st.Z) < 0.00001 Then
                            lStartPt = stepEndPt
                            curveline = Line.CreateBound(lStartPt, lEndPt)
                        End If
                    End If
                End If
                pathLoop.Append(curveline)
                If Math.Abs(lEndPt.X - stepStartPt.X) < 0.00001 AndAlso Math.Abs(lEndPt.Y - stepStartPt.Y) < 0.00001 AndAlso Math.Abs(lEndPt.Z - stepStartPt.Z) < 0.00001 Then
                    Exit For
                End If
            Next
            Dim pathLoops As List(Of CurveLoop) = New List(Of CurveLoop)
            pathLoops.Add(pathLoop)
            ' The profile is extruded along the location curve's direction for the curve's full
            ' length.
            Dim vstep As XYZ = (cEndPt - cstartPt).Normalize()
            oSolid = GeometryCreationUtilities.CreateExtrusionGeometry(pathLoops, vstep, lCurve.Length)
        Catch ex As Exception
        End Try
        Return oSolid
    End Function

    '家具的实体
    Shared Function GetHJDSolid(elem As Element) As Solid
        Dim zPt As Double
        If TypeOf (elem) Is FilledRegion Then
            ' The outline is the edge set of the top face of the region's solid; zPt ends as the Z
            ' of the last curve's start point.
            Dim lState As Autodesk.Revit.DB.CurveArray = RevitGeometryLib.CalcGeometry3D.GetFaceEdgesToCurveArray(RevitGeometryLib.CalcGeometry3D.GetSolidTopFace(RevitGeometryLib.CalcGeometry3D.ExtraSolid1(elem), False))
            Dim pathLoop As CurveLoop = New CurveLoop
            Dim zMax As Double = 0
            ' zMin is taken from zPt before the loop assigns it, so it starts at 0, as zMax does.
            Dim zMin As Double = zPt
            For Each c As Curve In lState
                pathLoop.Append(c)
                zPt = c.GetEndPoint(0).Z
            Next
            ' Levels are read in list order: each lower level overwrites zMin and the first higher
            ' level sets zMax. For example, levels 0, 10 and 20 with the region at 12 give zMin 10
            ' and zMax 20.
            For Each m As Level In PubModule.listProjectFloorLevel
                If m.Elevation < zPt Then
                    zMin = m.Elevation
                ElseIf m.Elevation > zPt Then
                    zMax = m.Elevation
                    Exit For

                End If
            Next

            ' The outline is moved down to zMin before extruding; if no level is above the region,
            ' zMax stays 0 and the height is |zMin|.
            Dim oTran = Transform.CreateTranslation(XYZ.BasisZ * (zMin - zPt))
            Dim pathLoops As List(Of CurveLoop) = New List(Of CurveLoop)
            pathLoops.Add(CurveLoop.CreateViaTransform(pathLoop, oTran))
            Try
                Return GeometryCreationUtilities.CreateExtrusionGeometry(pathLoops, XYZ.BasisZ, Math.Abs(zMax - zMin))
            Catch ex As Exception

            End Try
        Else
            ' Elements other than filled regions use their medium-detail solid directly.
            Return RevitGeometryLib.CalcGeometry3D.GetSolid(elem, ViewDetailLevel.Medium)
        End If
        ' Reached only when the filled-region extrusion throws.
        Return Nothing
    End Function

    '获取填充区域所在的标高
    Public Function GetFilledRegionHJDLevel(elem As Element) As Level
        ' Z is taken from the top-face outline, the same way as in GetHJDSolid.
        Dim lState As Autodesk.Revit.DB.CurveArray = RevitGeometryLib.CalcGeometry3D.GetFaceEdgesToCurveArray(RevitGeometryLib.CalcGeometry3D.GetSolidTopFace(RevitGeometryLib.CalcGeometry3D.ExtraSolid1(elem), False))
        Dim pathLoop As CurveLoop = New CurveLoop
        Dim zMin As Double
        For Each c As Curve In lState
            pathLoop.Append(c)
            zMin = c.GetEndPoint(0).Z
        Next
        ' Defaults to the first listed level, so a region below every level returns that entry,
        ' and an empty list throws.
        Dim riseLev = PubModule.listProjectFloorLevel(0)
        For Each m As Level In PubModule.listProjectFloorLevel
            ' Keeps the last level at or below the region's Z; for levels 0, 10 and 20, a region
            ' at 12 or at exactly 10 returns level 10.
            If m.Elevation <= zMin Then
                riseLev = m
            ElseIf m.Elevation >= zMin Then
                Exit For
            End If
        Next
        Return riseLev
    End Function


End Class
