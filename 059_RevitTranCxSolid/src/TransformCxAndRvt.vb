' Converts geometry between Revit's API types and the Cx geometry library in both directions,
' scaling every coordinate and length by 304.8 so that Cx values are in millimetres and Revit
' values are in feet. Points go through the two XYZ helpers, and curves are dispatched by type to
' the line and arc converters. Faces are built from the curve loops taken off each Revit face.
' Solids are rebuilt from their converted faces, either by merging them or, in the no-check path,
' by first testing whether the solid is a straight extrusion between two matching planar faces and
' extruding one of them. All members are shared and keep no state between calls.
Imports Autodesk.Revit.DB
Imports CXSolidClass

Public Class TransformCxAndRvt
    ''' <summary>
    ''' 将 Cx 的曲线列表转换为 Revit 的曲线列表
    ''' </summary>
    ''' <param name="listCurve">a list of "Cx" type</param>
    ''' <returns>return a list of "Revit" type</returns>
    Public Shared Function CxListCurveToRvtListCurve(ByVal listCurve As IList(Of CxCurve)) As List(Of Curve)
        ' Output keeps the input order, one Revit curve per Cx curve; an empty input gives an
        ' empty list.
        Dim rvtList As New List(Of Curve)
        For Each curve In listCurve
            rvtList.Add(CxCurveToRvtCurve(curve))
        Next

        Return rvtList
    End Function

    Public Shared Function CxLineToRvtLine(ByVal cxFace As CxLine) As Line
        ' Both endpoints are scaled from millimetres to feet before the bound line is built.
        Dim line As Line = Line.CreateBound(CxXYZToRvtXYZ(cxFace.Starxyz), CxXYZToRvtXYZ(cxFace.Endxyz))
        Return line
    End Function

    Public Shared Function CxArcToRvtArc(ByVal cxArc As CxArc) As Arc
        Dim cen As XYZ = CxXYZToRvtXYZ(cxArc.Orig)
        Dim rad As Double = cxArc.Radius / 304.8 'Cx单位为mm，rvt内部单位为尺
        ' CxArc angles are in degrees, as RvtArcToCxArc writes them, so both ends are converted to
        ' radians for Arc.Create.
        Dim angleBegin As Double = CxMath.AngleToRadian(cxArc.StarAngle)
        Dim angleEnd As Double = CxMath.AngleToRadian(cxArc.EndAngle)
        ' Scaling by 1/304.8 shrinks the axis vectors, so they are normalized again before being
        ' passed to Arc.Create as the arc's local X and Y directions.
        Dim ptX As XYZ = CxXYZToRvtXYZ(cxArc.Plane.XAxis).Normalize
        Dim ptY As XYZ = CxXYZToRvtXYZ(cxArc.Plane.YAxis).Normalize
        Dim arc As Arc = Arc.Create(cen, rad, angleBegin, angleEnd, ptX, ptY)
        Return arc
    End Function

    Public Shared Function CxXYZToRvtXYZ(ByVal pt As CxXYZ) As XYZ
        ' Divides each coordinate by 304.8, the number of millimetres in a foot; e.g. a Cx point
        ' (304.8, 609.6, 0) becomes Revit (1, 2, 0).
        Return New XYZ(pt.X / 304.8, pt.Y / 304.8, pt.Z / 304.8)
    End Function

    Public Shared Function CxXYZToRvtXYZ(ByVal cxArr() As CxXYZ) As XYZ()
        Dim list As New List(Of XYZ)
        ' The array form keeps element order and length; each element goes through the
        ' single-point overload.
        For Each pt As CxXYZ In cxArr
            Dim rvtPt As XYZ = CxXYZToRvtXYZ(pt)
            list.Add(rvtPt)
        Next

        Return list.ToArray
    End Function

    Public Shared Function CxCurveToRvtCurve(ByVal pCXCurve As CxCurve) As Curve
        ' Only CxLine is tested; every other CxCurve is cast to CxArc, so the cast decides what
        ' happens for other kinds.
        If TypeOf pCXCurve Is CxLine Then
            Return CxLineToRvtLine(CType(pCXCurve, CxLine))
        Else
            Return CxArcToRvtArc(CType(pCXCurve, CxArc))
        End If
    End Function

    Public Shared Function RvtXYZToCxXYZ(ByVal pt As XYZ) As CxXYZ
        ' Inverse of CxXYZToRvtXYZ: a Revit point (1, 2, 0) in feet becomes (304.8, 609.6, 0) in
        ' millimetres.
        Return New CxXYZ(pt.X * 304.8, pt.Y * 304.8, pt.Z * 304.8)
    End Function

    Public Shared Function RvtXYZToCxXYZ(ByVal rvtArr As XYZ()) As CxXYZ()
        Dim list As New List(Of CxXYZ)
        For Each pt As XYZ In rvtArr
            Dim cxPt As CxXYZ = RvtXYZToCxXYZ(pt)
            list.Add(cxPt)
        Next

        Return list.ToArray
    End Function

    ''' <summary>
    ''' 转换线
    ''' </summary>
    ''' <param name="rvtCurve"></param>
    ''' <returns></returns>
    Public Shared Function RvtLineToCxLine(ByVal rvtCurve As Line) As CxLine
        ' Parameters 0 and 1 are the start and end of the bound Revit line, so the Cx line keeps
        ' the same direction.
        Dim ptStart As XYZ = rvtCurve.GetEndPoint(0)
        Dim ptEnd As XYZ = rvtCurve.GetEndPoint(1)
        Dim line As New CxLine(RvtXYZToCxXYZ(ptStart), RvtXYZToCxXYZ(ptEnd))
        Return line
    End Function

    Public Shared Function RvtArcToCxArc(ByVal rvtArc As Arc) As CxArc
        Dim cen As CxXYZ = RvtXYZToCxXYZ(rvtArc.Center)
        Dim angelStart As Double
        Dim angelEnd As Double
        ' An unbound Revit arc is a full circle with no end parameters, so it is given the fixed
        ' range 0 to 360 degrees.
        If Not rvtArc.IsBound Then '是个圆
            angelStart = 0
            angelEnd = 360
        Else '有范围
            ' The end parameters of a bound arc are angles in radians; they are turned into
            ' degrees here.
            angelStart = rvtArc.GetEndParameter(0) * 180.0 / Math.PI
            angelEnd = rvtArc.GetEndParameter(1) * 180.0 / Math.PI
        End If

        ' Both ends shift by the same amount, so the sweep is unchanged; e.g. -30 to 60 becomes
        ' 330 to 420, which is still a 90-degree arc but now has a start within 0..360.
        If angelStart < 0 Then
            angelStart += 360.0
            angelEnd += 360.0
        End If

        ' Only when both ends lie past 360 are they pulled back one turn, e.g. 370 to 450 becomes
        ' 10 to 90; a range such as 330 to 420 that crosses 360 is left as is.
        If angelStart > 360.0 AndAlso angelEnd > 360 Then
            angelStart -= 360.0
            angelEnd -= 360.0
        End If

        ' Direction vectors pass through the point converter, which multiplies them by 304.8, so
        ' they are normalized back to unit length before the Cx plane is built.
        Dim xAxis As CxXYZ = RvtXYZToCxXYZ(rvtArc.XDirection).Normalize
        Dim yAxis As CxXYZ = RvtXYZToCxXYZ(rvtArc.YDirection).Normalize
        Dim plane As New CxPlane(cen, xAxis, yAxis)
        ' The radius is a length and gets the same feet-to-millimetre factor as the coordinates.
        Dim rad As Double = rvtArc.Radius * 304.8
        Dim arc As New CxArc(cen, rad, angelStart, angelEnd, plane)
        Return arc
    End Function

    Public Shared Function RvtCurveToCxCurve(ByVal rvtCurve As Curve) As CxCurve
        ' Lines and arcs get exact conversions; other curve types fall through to the
        ' approximations below.
        If TypeOf rvtCurve Is Line Then
            Return RvtLineToCxLine(CType(rvtCurve, Line))
        ElseIf TypeOf rvtCurve Is Arc Then
            Return RvtArcToCxArc(CType(rvtCurve, Arc))
        ElseIf TypeOf rvtCurve Is HermiteSpline Then
            ' A Hermite spline is approximated by the arc through its two endpoints and the point
            ' at normalized parameter 0.5, so only those three points of the spline are kept.
            Dim arc As Arc = Arc.Create(rvtCurve.GetEndPoint(0), rvtCurve.GetEndPoint(1), rvtCurve.Evaluate(0.5, True))
            Return RvtArcToCxArc(arc)
        Else '剩余的都按直线处理
            ' Any other curve type is replaced by the straight chord between its endpoints.
            Dim cxStart As CxXYZ = RvtXYZToCxXYZ(rvtCurve.GetEndPoint(0))
            Dim cxEnd As CxXYZ = RvtXYZToCxXYZ(rvtCurve.GetEndPoint(1))
            Return New CxLine(cxStart, cxEnd)
        End If
    End Function

    ''' <summary>
    ''' Differs from RvtCurveToCxCurve only for full circles, which are returned as two half arcs;
    ''' every other case yields a single-element list.
    ''' </summary>
    Public Shared Function RvtCurveToCxCurves(ByVal rvtCurve As Curve) As List(Of CxCurve)
        Dim list As New List(Of CxCurve)
        If TypeOf rvtCurve Is Line Then
            list.Add(RvtLineToCxLine(CType(rvtCurve, Line)))
        ElseIf TypeOf rvtCurve Is Arc Then
            Dim rvtArc As Arc = CType(rvtCurve, Arc)
            Dim cxArc As CxArc = RvtArcToCxArc(rvtArc)
            If Not rvtArc.IsBound Then '是个圆,使用上相同处理方式
                ' The circle is split into halves at 0-180 and 180-360 degrees, both using the
                ' converted radius and plane; this constructor takes no centre, and the plane's
                ' origin is the converted centre.
                list.Add(New CxArc(cxArc.Radius, 0, 180, cxArc.Plane))
                list.Add(New CxArc(cxArc.Radius, 180, 360, cxArc.Plane))
            Else '有范围
                list.Add(cxArc)
            End If
        ElseIf TypeOf rvtCurve Is HermiteSpline Then
            Dim arc As Arc = Arc.Create(rvtCurve.GetEndPoint(0), rvtCurve.GetEndPoint(1), rvtCurve.Evaluate(0.5, True))
            list.Add(RvtArcToCxArc(arc))
        Else '剩余的都按直线处理
            Dim cxStart As CxXYZ = RvtXYZToCxXYZ(rvtCurve.GetEndPoint(0))
            Dim cxEnd As CxXYZ = RvtXYZToCxXYZ(rvtCurve.GetEndPoint(1))
            list.Add(New CxLine(cxStart, cxEnd))
        End If

        Return list
    End Function

    Public Shared Function RvtCurveToCxCurves(ByVal rvtCurves As List(Of Curve)) As List(Of CxCurve)
        Dim list As New List(Of CxCurve)

        ' Applies the same per-curve rules as the single-curve overload inline, so results are
        ' flattened in input order and a full circle adds two entries.
        For Each rvtCurve In rvtCurves
            If TypeOf rvtCurve Is Line Then
                list.Add(RvtLineToCxLine(CType(rvtCurve, Line)))
            ElseIf TypeOf rvtCurve Is Arc Then
                Dim rvtArc As Arc = CType(rvtCurve, Arc)
                Dim cxArc As CxArc = RvtArcToCxArc(rvtArc)
                If Not rvtArc.IsBound Then '是个圆,使用上相同处理方式
                    list.Add(New CxArc(cxArc.Radius, 0, 180, cxArc.Plane))
                    list.Add(New CxArc(cxArc.Radius, 180, 360, cxArc.Plane))
                Else '有范围
                    list.Add(cxArc)
                End If
            ElseIf TypeOf rvtCurve Is HermiteSpline Then
                Dim arc As Arc = Arc.Create(rvtCurve.GetEndPoint(0), rvtCurve.GetEndPoint(1), rvtCurve.Evaluate(0.5, True))
                list.Add(RvtArcToCxArc(arc))
            Else '剩余的都按直线处理
                Dim cxStart As CxXYZ = RvtXYZToCxXYZ(rvtCurve.GetEndPoint(0))
                Dim cxEnd As CxXYZ = RvtXYZToCxXYZ(rvtCurve.GetEndPoint(1))
                list.Add(New CxLine(cxStart, cxEnd))
            End If
        Next

        Return list
    End Function

    Public Shared Function RvtFaceToCxOutlines(ByVal rvtface As Face) As List(Of CxFace)
        Dim list As New List(Of CxFace)
        ' Each supported face type is converted by its own routine; the result may hold zero, one
        ' or several Cx faces.
        If TypeOf rvtface Is PlanarFace Then
            list = RvtPlanarFaceToCxPlanarFaces(CType(rvtface, PlanarFace))
        ElseIf TypeOf rvtface Is CylindricalFace Then
            list = RvtCylindricalFaceToCxCyclindricalOutline(CType(rvtface, CylindricalFace))
        ElseIf TypeOf rvtface Is ConicalFace Then
            list = RvtConicalFaceToCxConicalFace(CType(rvtface, ConicalFace))
        ElseIf TypeOf rvtface Is RuledFace Then
            '多边形面
            For Each edgeArr As EdgeArray In rvtface.EdgeLoops
                Dim listCurves As New List(Of CxCurve)
                For Each ed As Edge In edgeArr
                    Dim rvtPtSt As XYZ = ed.AsCurve.GetEndPoint(0)
                    Dim rvtPtEnd As XYZ = ed.AsCurve.GetEndPoint(1)
                    listCurves.Add(New CxLine(New CxXYZ(rvtPtSt.X * 304.8, rvtPtSt.Y * 304.8, rvtPtSt.Z * 304.8), New CxXYZ(rvtPtEnd.X * 304.8, rvtPtEnd.Y * 304.8, rvtPtEnd.Z * 304.8)))
                Next
                Dim cxPlanarFace As CxPlanarFace = CxPlanarFace.Create(listCurves, Nothing, Nothing)
                ' Loops that CxPlanarFace.Create cannot turn into a face are dropped rather than
                ' failing the whole conversion.
                If cxPlanarFace IsNot Nothing Then
                    list.Add(cxPlanarFace)
                End If
            Next
        Else
            ' Any other face type stops the conversion with an exception that names the type.
            Throw New Exception(rvtface.GetType.ToString & "此类型:目前没有处理")
        End If

        Return list
    End Function

    ''' <summary>
    ''' 转换平面
    ''' </summary>
    ''' <param name="revitePlane">revite</param>
    ''' <returns>cx</returns>
    Public Shared Function RvtPlaneToCxPlane(ByVal revitePlane As Plane) As CxPlane
        Dim ptOrg As CxXYZ = RvtXYZToCxXYZ(revitePlane.Origin)
        ' XVec and YVec are normalized after the 304.8 scaling, so the Cx plane gets unit axes
        ' while its origin stays in millimetres.
        Dim ptX As CxXYZ = RvtXYZToCxXYZ(revitePlane.XVec).Normalize
        Dim ptY As CxXYZ = RvtXYZToCxXYZ(revitePlane.YVec).Normalize
        Return New CxPlane(ptOrg, ptX, ptY)
    End Function

    ''' <summary>
    ''' 转换平面
    ''' </summary>
    ''' <param name="revitePlane">cx</param>
    ''' <returns>revite</returns>
    Public Shared Function CxPlaneToRvtPlane(ByVal revitePlane As CxPlane) As Plane
        Dim ptOrg As XYZ = CxXYZToRvtXYZ(revitePlane.Origin)
        ' Only the origin and the normal are carried over; the Cx plane's in-plane axes are not
        ' passed on to the Revit plane.
        Dim normal As XYZ = CxXYZToRvtXYZ(revitePlane.Normal).Normalize
        Return RevitLib.RevitVersionClass.NewPlane(normal, ptOrg)
    End Function

    ''' <summary>
    ''' 转换List为线段
    ''' </summary>
    ''' <param name="XYZList"></param>
    ''' <returns></returns>
    Public Shared Function CxListXYZToRvtCurves(ByVal XYZList As IList(Of CxXYZ)) As List(Of Curve)
        Dim list As New List(Of Curve)
        ' Points are joined as an open polyline: n points give n-1 lines with no closing segment;
        ' e.g. four points give three lines, and fewer than two give an empty list.
        If XYZList.Count > 1 Then
            For i As Integer = 0 To XYZList.Count - 2
                Dim pt1 As XYZ = CxXYZToRvtXYZ(XYZList(i))
                Dim pt2 As XYZ = CxXYZToRvtXYZ(XYZList(i + 1))
                Dim ln As Curve = Line.CreateBound(pt1, pt2)
                list.Add(ln)
            Next
        End If

        Return list
    End Function

    Public Shared Function CxBoundingBoxToRvtBoundingBoxXYZ(ByVal pBox As CxBoundingBox) As BoundingBoxXYZ
        Dim rvtMin As XYZ = CxXYZToRvtXYZ(pBox.Min)
        Dim rvtMax As XYZ = CxXYZToRvtXYZ(pBox.Max)
        ' Only Min and Max are set on the new box.
        Dim box As New BoundingBoxXYZ
        box.Min = rvtMin
        box.Max = rvtMax

        Return box
    End Function

    Public Shared Function RvtBoundingBoxXYZToCxBoundingBox(ByVal pBox As BoundingBoxXYZ) As CxBoundingBox
        ' A missing Revit box is passed through as Nothing instead of raising an error.
        If pBox Is Nothing Then
            Return Nothing
        End If

        Dim cxMin As CxXYZ = RvtXYZToCxXYZ(pBox.Min)
        Dim cxMax As CxXYZ = RvtXYZToCxXYZ(pBox.Max)
        Dim cxBox As New CxBoundingBox(cxMin, cxMax)

        Return cxBox
    End Function

    Public Shared Function RvtTransformToCxTransform(ByVal pTs As Transform) As CxTransform
        Dim org As CxXYZ = RvtXYZToCxXYZ(pTs.Origin)
        ' Basis vectors are normalized after scaling, so any scale held in the Revit transform's
        ' basis is dropped and only its directions and its origin, in millimetres, remain.
        Dim basisX As CxXYZ = RvtXYZToCxXYZ(pTs.BasisX).Normalize
        Dim basisY As CxXYZ = RvtXYZToCxXYZ(pTs.BasisY).Normalize
        Dim basisZ As CxXYZ = RvtXYZToCxXYZ(pTs.BasisZ).Normalize

        Dim cxTs As New CxTransform(org, basisX, basisY, basisZ)
        Return cxTs
    End Function

    Public Shared Function RvtSolidToCxSolid(ByVal rvtSolid As Solid) As CxSolid
        Dim listAll As New List(Of CxFace)
        ' Each face may produce several Cx faces or none; empty results are skipped and the rest
        ' are pooled.
        For iface As Integer = 0 To rvtSolid.Faces.Size - 1
            Dim rvtface As Face = rvtSolid.Faces(iface)
            Dim list = RvtFaceToCxOutlines(rvtface)
            If list.Count = 0 Then Continue For

            listAll.AddRange(list)
        Next

        ' The pooled list is passed through CxFace.UnionSameFace, and that result, not the raw
        ' list, is used to build the solid.
        listAll = CxFace.UnionSameFace(listAll)
        Dim cxSolid As CxSolid = CxSolid.CreateByCxOutlines(listAll)
        Return cxSolid
    End Function

    Public Shared Function RvtSolidToCxSolidNoCheck(ByVal rvtSolid As Solid) As CxSolid
        '先尝试当成拉伸体处理
        Dim uFace As CxPlanarFace = Nothing
        Dim dFace As CxPlanarFace = Nothing
        Dim cxSolid As CxSolid = Nothing
        ' uFace and dFace are set only when IsStretchSolid returns True, so they are read only
        ' inside this branch.
        If IsStretchSolid(rvtSolid, uFace, dFace) Then
            ' The extrusion vector runs from the projection of dFace's origin onto uFace to that
            ' origin itself, so its length is the gap between the faces and it points from uFace
            ' towards dFace.
            Dim ptPlane As CxXYZ = uFace.GetProjectPt(dFace.Plane.Origin)
            Dim direct As CxXYZ = dFace.Plane.Origin - ptPlane
            cxSolid = CxSolid.CreateByFaceAndDirect(uFace, direct)

            '如果拉伸后的solid与原solid体积不等，改为直接合并面
            Dim volume As Double = rvtSolid.Volume * 304.8 * 304.8 * 304.8
            If Math.Abs(cxSolid.Volume - volume) > 0.1 Then
                Dim listAll As New List(Of CxFace)
                For iface As Integer = 0 To rvtSolid.Faces.Size - 1
                    Dim rvtface As Face = rvtSolid.Faces(iface)
                    Dim list = RvtFaceToCxOutlines(rvtface)
                    If list.Count = 0 Then Continue For

                    listAll.AddRange(list)
                Next

                ' This fallback builds the solid directly from all converted faces without
                ' UnionSameFace, unlike RvtSolidToCxSolid.
                cxSolid = CxSolid.CreateByNoCheck(listAll)
            End If
        Else '还是只是单纯的合并面
            ' Solids that fail the extrusion test take the same face-pooling route as the fallback
            ' above.
            Dim listAll As New List(Of CxFace)
            For iface As Integer = 0 To rvtSolid.Faces.Size - 1
                Dim rvtface As Face = rvtSolid.Faces(iface)
                Dim list = RvtFaceToCxOutlines(rvtface)
                If list.Count = 0 Then Continue For

                listAll.AddRange(list)
            Next

            cxSolid = CxSolid.CreateByNoCheck(listAll)
        End If

        Return cxSolid
    End Function

    ''' <summary>
    ''' 必定返回第一个面
    ''' </summary>
    ''' <param name="rvtface">该平面可能会被处理为多个面</param>
    ''' <returns></returns>
    Public Shared Function RvtPlanarFaceToCxPlaneOutline(ByVal rvtface As PlanarFace) As CxPlanarFace
        ' Takes the first face of the list; when the planar face yields several Cx faces the rest
        ' are discarded, and an empty result gives Nothing.
        Dim list As List(Of CxFace) = RvtPlanarFaceToCxPlanarFaces(rvtface)
        If list.Count = 0 Then
            Return Nothing
        End If

        Return CType(list(0), CxPlanarFace)
    End Function

    ''' <summary>
    ''' 转换圆锥面
    ''' </summary>
    ''' <param name="rvtface"></param>
    ''' <returns></returns>
    Private Shared Function RvtConicalFaceToCxConicalFace(ByVal rvtface As ConicalFace) As List(Of CxFace)
        '圆弧边列表列表
        Dim allList As List(Of List(Of CxCurve)) = GetAllListCurvesByFace(rvtface)
        ' A face with no usable edge loops yields an empty list.
        If allList.Count = 0 Then
            Return New List(Of CxFace)
        End If

        '轴线
        Dim axis As CxXYZ = RvtXYZToCxXYZ(rvtface.Axis).Normalize

        '获取上下圆弧
        Dim upArc As CxArc = Nothing
        Dim downArc As CxArc = Nothing
        ' Only the first edge loop is examined for the two boundary arcs; if they cannot be found,
        ' the face is dropped with an empty list.
        If Not CxConicalFace.GetUpArcAndDownArc(allList.Item(0), upArc, downArc) Then
            Return New List(Of CxFace)
        End If

        '创建圆锥面
        Dim cyFace As CxConicalFace = CxConicalFace.Create(upArc, downArc, axis)

        Dim facelist As New List(Of CxFace)
        facelist.Add(cyFace)
        Return facelist
    End Function

    ''' <summary>
    ''' 转换圆柱面
    ''' </summary>
    ''' <param name="rvtface">圆柱面只能是一个面</param>
    ''' <returns></returns>
    Private Shared Function RvtCylindricalFaceToCxCyclindricalOutline(ByVal rvtface As CylindricalFace) As List(Of CxFace)
        '圆弧边列表列表
        Dim allList As List(Of List(Of CxCurve)) = GetAllListCurvesByFace(rvtface)

        If allList.Count = 0 Then
            Return New List(Of CxFace)
        End If

        '轴线
        Dim axis As CxXYZ = RvtXYZToCxXYZ(rvtface.Axis).Normalize
        ' The face origin is passed to GetUpArcAndDownArc below, unlike the conical case, which
        ' works from the loop alone.
        Dim orig As CxXYZ = RvtXYZToCxXYZ(rvtface.Origin)
        Dim axisPlane As CxPlane = New CxPlane(orig, axis)

        '获取上下圆弧
        Dim upArc As CxArc = Nothing
        Dim downArc As CxArc = Nothing
        If Not CxCylindricalFace.GetUpArcAndDownArc(allList.Item(0), upArc, downArc, orig) Then
            Return New List(Of CxFace)
        End If

        '创建圆柱面
        Dim cyFace As CxCylindricalFace = CxCylindricalFace.Create(upArc, downArc, axis)

        Dim facelist As New List(Of CxFace)
        facelist.Add(cyFace)
        Return facelist
    End Function

    ''' <summary>
    ''' 平面,会有有个别情况,返回多个面，因为接触面可能会被处理为不同的面
    ''' </summary>
    ''' <param name="rvtface"></param>
    ''' <returns></returns>
    Private Shared Function RvtPlanarFaceToCxPlanarFaces(ByVal rvtface As PlanarFace) As List(Of CxFace)
        Dim alllist As New List(Of CxFace)
        Dim allList2 As List(Of List(Of CxCurve)) = GetAllListCurvesByFace(rvtface)

        ' Each edge loop is rebuilt as a planar face from its unordered curves; loops that cannot
        ' form a face are skipped.
        For Each curveslist As List(Of CxCurve) In allList2
            Dim cxface As CxFace = CxPlanarFace.CreateByUnordered(curveslist)
            If cxface IsNot Nothing Then
                alllist.Add(cxface)
            End If
        Next

        Dim retList As New List(Of CxFace)
        ' The Revit face normal, normalized after scaling, is used to orient every output face.
        Dim normal As CxXYZ = RvtXYZToCxXYZ(rvtface.FaceNormal).Normalize

        If alllist.Count = 0 Then
            Return retList
        End If

        '同一平面，同一平面的面，只会生成一个面，其他面都是空洞，且不相交
        If alllist.Count = 1 Then
            Dim cxplanar As CxPlanarFace = CType(alllist(0), CxPlanarFace)
            ' With a single loop, the face is reversed when its plane normal does not match the
            ' Revit normal, so its direction follows Revit's.
            If Not cxplanar.Plane.Normal.IsSameVector(normal) Then
                cxplanar = CType(cxplanar.Reversed, CxPlanarFace)
            End If

            retList.Add(cxplanar)
        Else
            '只是处理一个外轮廓面的时候把所有的内孔包括进去
            For i As Integer = 0 To alllist.Count - 1
                Dim cxplanarTemp As CxPlanarFace = CType(alllist(i), CxPlanarFace)
                Dim curveslist As List(Of CxCurve) = cxplanarTemp.LoopList
                Dim listHole As New List(Of List(Of CxCurve))

                ' Example: an outer square with two rectangular openings gives three loops; the
                ' square contains both openings and becomes one face with two holes, and each
                ' opening, being contained by the square, is skipped.
                For f As Integer = 0 To alllist.Count - 1
                    If i = f Then Continue For

                    Dim chechPlanar As CxPlanarFace = CType(alllist(f), CxPlanarFace)

                    ' Setting curveslist to Nothing marks this loop as a hole so it is not
                    ' emitted, and exiting early skips the remaining checks.
                    If chechPlanar.IsFullContain(cxplanarTemp) Then
                        curveslist = Nothing
                        listHole = Nothing
                        Exit For

                    ElseIf cxplanarTemp.IsFullContain(chechPlanar) Then
                        listHole.Add(chechPlanar.LoopList)
                    End If
                Next

                If curveslist IsNot Nothing Then
                    ' The normal passed here orients the face with holes the same way as in the
                    ' single-loop case.
                    Dim cxface As CxPlanarFace = CxPlanarFace.Create(curveslist, listHole, normal)
                    retList.Add(cxface)
                End If
            Next
        End If

        Return retList
    End Function

    Private Shared Function GetAllListCurvesByFace(ByVal reviteface As Face) As List(Of List(Of CxCurve))
        Dim allList As New List(Of List(Of CxCurve))
        ' Curves go through RvtCurveToCxCurve, so a full circle stays a single 0-360 arc here
        ' rather than being split.
        For Each Cirves As CurveLoop In reviteface.GetEdgesAsCurveLoops
            Dim temp As New List(Of CxCurve)
            For Each c As Curve In Cirves
                Dim cxc As CxCurve = RvtCurveToCxCurve(c)
                temp.Add(cxc)
            Next
            ' Empty loops are omitted, so a list's index may not match the loop's position on the
            ' face.
            If temp.Count = 0 Then Continue For

            allList.Add(temp)
        Next

        Return allList
    End Function

    Private Shared Function IsStretchSolid(ByVal rvtSolid As Solid, ByRef face1 As CxPlanarFace, ByRef face2 As CxPlanarFace) As Boolean
        Dim list As New List(Of List(Of PlData))
        Dim count As Integer
        ' Only planar faces are considered; each is summarised and filed into a group of faces
        ' with matching area, edge count and parallel normals.
        For Each face In rvtSolid.Faces
            If TypeOf face IsNot PlanarFace Then
                Continue For
            End If

            Dim pl As PlData = GetAllCxOutlineByFace1(CType(face, PlanarFace))
            AddPlanarFace(list, pl)
        Next

        '两个最大面积的面相等且必定为上下两个面
        Dim max As List(Of PlData) = Nothing
        ' Only groups of exactly two matching faces count as candidate caps; among them the pair
        ' with the most edges wins, and on ties the first group found is kept. Since count starts
        ' at 0, a pair with zero edges is never chosen.
        For Each templist As List(Of PlData) In list
            If templist.Count <> 2 Then
                Continue For
            End If

            If templist(0).Count > count Then
                count = templist(0).Count
                max = templist
            End If
        Next

        If max Is Nothing Then
            Return False
        End If

        ' Which member of the pair is treated as up or down is simply the order in which they were
        ' added, i.e. the face enumeration order.
        Dim rvtUp As PlanarFace = max(0).Pl
        Dim rvtDown As PlanarFace = max(1).Pl
        Dim cxUpFace1 As CxPlanarFace = RvtPlanarFaceToCxPlaneOutline(rvtUp)
        Dim cxDownFace2 As CxPlanarFace = RvtPlanarFaceToCxPlaneOutline(rvtDown)
        If cxUpFace1 Is Nothing OrElse cxDownFace2 Is Nothing Then
            Return False
        End If

        '上面的点投影到下面后必须都在下面内
        For Each ptTemp As CxXYZ In cxUpFace1.Xyzs
            Dim ptTemp2 As CxXYZ = cxDownFace2.GetProjectPt(ptTemp)
            If Not cxDownFace2.IsVisible(ptTemp2, True) Then
                Return False
            End If
        Next

        ' The projection distance is in millimetres and is divided by 304.8, so that area in
        ' square feet times height gives cubic feet to match rvtSolid.Volume; e.g. 2 ft² and 1524
        ' mm give 10 ft³.
        Dim distun As Double = cxUpFace1.GetProjectDistance(cxDownFace2.Plane.Origin) / 304.8
        Dim volumeMax As Double = rvtUp.Area * distun
        ' The tolerance here is 0.1 cubic feet, far looser than the mm³ tolerance applied after
        ' extrusion in RvtSolidToCxSolidNoCheck.
        If Math.Abs(volumeMax - rvtSolid.Volume) > 0.1 Then
            Return False
        End If

        face1 = cxUpFace1
        face2 = cxDownFace2

        Return True
    End Function

    Private Shared Sub AddPlanarFace(ByRef listFaces As List(Of List(Of PlData)), ByVal pl As PlData)
        For Each listFacesTemp As List(Of PlData) In listFaces
            Dim templData As PlData = listFacesTemp(0)
            ' Faces are compared only with the first member of each group; areas are in square
            ' feet, so 0.1 is a tolerance of 0.1 ft².
            If Math.Abs(templData.Pl.Area - pl.Pl.Area) > 0.1 Then Continue For
            If templData.Count <> pl.Count Then Continue For

            Dim normal1 As XYZ = templData.Pl.FaceNormal
            Dim normal2 As XYZ = pl.Pl.FaceNormal * -1
            ' Normals may be equal or opposite within 0.001, since the two caps of an extrusion
            ' face opposite ways.
            If normal1.IsAlmostEqualTo(pl.Pl.FaceNormal, 0.001) OrElse
                normal1.IsAlmostEqualTo(normal2, 0.001) Then
                listFacesTemp.Add(pl)
                Exit Sub
            End If
        Next

        ' No group matched, so the face starts a new group of one.
        listFaces.Add({pl}.ToList)
    End Sub

    ''' <summary>
    ''' 必定返回一个结果,拉伸体可能处理为一个面
    ''' </summary>
    ''' <param name="reviteface"></param>
    ''' <returns></returns>
    Private Shared Function GetAllCxOutlineByFace1(ByVal reviteface As PlanarFace) As PlData
        ' Count is the total number of edge curves over all loops, and Dist is their summed
        ' CalcDistance.
        Dim allList As List(Of List(Of CxCurve)) = GetAllListCurvesByFace(reviteface)

        '使用周长判定
        Dim serviceCount As Integer
        Dim distlength As Double
        For Each templist As List(Of CxCurve) In allList
            For Each c As CxCurve In templist
                distlength += c.CalcDistance
                serviceCount += 1
            Next
        Next

        Dim pl As New PlData
        pl.Pl = reviteface
        pl.Count = serviceCount
        pl.Dist = distlength
        Return pl
    End Function

    ''' <summary>
    ''' Per-face summary used by IsStretchSolid: the Revit face, its edge-curve count and its total
    ''' edge length.
    ''' </summary>
    Private Class PlData
        Public Pl As PlanarFace
        Public Count As Integer
        Public Dist As Double
    End Class
End Class
