' Projects Revit 3D curves onto a 2D drawing frame and rebuilds them as closed 2D outlines. Every
' curve endpoint and arc centre goes through ConstructPointByXYZ, which returns millimetre
' coordinates measured from the two frame axis lines. Arcs become ArcBlock objects and every other
' curve becomes a straight PolyLineBlock. A GraphicsBlockDataClass drops duplicate pieces and a
' CloseClassNew searches for the largest closed area, which is returned as a UnionBlock. The first
' two methods return one outline for a whole curve set; Transform3DTo2DGraphy1 returns one outline
' per face edge loop.
Imports CadLib
Imports GraphicsMathLib

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Func.GraphicsClass
Imports CadLib.BasicObject
Imports CadLib.SolidObject
Imports Func
Imports Func.BaseFunc
Imports Func.SnapshotClass
Imports Func.ParameterClass
Imports Func.PMainFS

Imports LockClass
Imports CptLib
Imports ElevationLib
Imports CptLib.Elevation
Imports CptLib.Radio

Imports GMConstruct

Partial Public Class CalcGeometry3D

    ''' <summary>
    ''' Returns one closed outline for a VB Collection of curves, or Nothing when the collection is
    ''' Nothing, no closed area is found, the area is below 10 or any exception is raised while
    ''' building the outline.
    ''' </summary>
    Public Shared Function Transform3DTo2DGraphy2(ByVal curveArr As Collection, ByVal axisX_3D As Line, ByVal axisY_3D As Line, ByVal originPt As XYZ, ByVal vectorX As XYZ, ByVal vectorY As XYZ, ByVal xyzRef As String) As GraphicsBlock

        If curveArr Is Nothing Then Return Nothing

        Dim curve As Curve

        Dim xyzStartPt As XYZ = Nothing
        Dim xyzEndPt As XYZ = Nothing

        Dim pEnd As New PointDouble

        Dim pStart As New PointDouble

        Dim pCenter As New PointDouble

        Dim plineArray() As PolyLineBlock = Nothing
        Dim arcObj() As ArcBlock = Nothing

        ' A VB Collection is indexed from 1, so the loop runs from 1 to Count inclusive.
        For nTmp As Integer = 1 To curveArr.Count
            curve = curveArr.Item(nTmp)

            If curve Is Nothing Then Continue For

            ' An arc keeps its centre, radius and swept angles; any other curve type is flattened
            ' below to a straight segment between its two endpoints.
            If TypeOf curve Is Arc Then
                Dim arc3DObj As Arc = curve
                Dim xyzCenter As XYZ = arc3DObj.Center
                ' Revit lengths are in feet, and 304.8 converts them to millimetres to match the
                ' units that ConstructPointByXYZ returns.
                Dim dbR As Double = arc3DObj.Radius * 304.8

                pCenter = ConstructPointByXYZ(xyzCenter, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)

                ' vectorZ_3D is the frame normal. The arc's endpoints are swapped when its normal
                ' points away from the frame normal, so the projected arc always runs the same way
                ' round its centre.
                Dim vectorZ_3D As XYZ = vectorX.CrossProduct(vectorY)
                ' Each reference mode compares only one world component of the two normals: Z for
                ' Enm_Axis, Y for Enm_Pos and X for Enm_Analysis. A product of exactly zero counts
                ' as opposite and swaps the endpoints.
                If xyzRef = PMainF.Enm_Axis Then
                    If arc3DObj.Normal.Z * vectorZ_3D.Z > 0 Then
                        xyzStartPt = curve.GetEndPoint(0)
                        xyzEndPt = curve.GetEndPoint(1)
                    Else
                        xyzStartPt = curve.GetEndPoint(1)
                        xyzEndPt = curve.GetEndPoint(0)
                    End If
                ElseIf xyzRef = PMainF.Enm_Pos Then
                    If arc3DObj.Normal.Y * vectorZ_3D.Y > 0 Then
                        xyzStartPt = curve.GetEndPoint(0)
                        xyzEndPt = curve.GetEndPoint(1)
                    Else
                        xyzStartPt = curve.GetEndPoint(1)
                        xyzEndPt = curve.GetEndPoint(0)
                    End If
                ElseIf xyzRef = PMainF.Enm_Analysis Then
                    If arc3DObj.Normal.X * vectorZ_3D.X > 0 Then
                        xyzStartPt = curve.GetEndPoint(0)
                        xyzEndPt = curve.GetEndPoint(1)
                    Else
                        xyzStartPt = curve.GetEndPoint(1)
                        xyzEndPt = curve.GetEndPoint(0)
                    End If
                End If

                pStart = ConstructPointByXYZ(xyzStartPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                pEnd = ConstructPointByXYZ(xyzEndPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)

                ' Start and end angles are taken from the projected endpoints as seen from the
                ' projected centre, so the arc's size comes only from the scaled 3D radius.
                Dim s As Double = ComponentMath.GetLineAngle(pStart, pCenter)
                Dim e As Double = ComponentMath.GetLineAngle(pEnd, pCenter)

                ' The array grows by one slot for each arc. The first arc creates index 0, and
                ' each later arc is written to the new last slot.
                If arcObj Is Nothing Then
                    ReDim arcObj(0)
                Else
                    ReDim Preserve arcObj(arcObj.Length)
                End If
                arcObj(arcObj.Length - 1) = LayerObjectClass.ConstructGraphy1(pCenter, dbR, s, e)

            Else
                xyzStartPt = curve.GetEndPoint(0)
                xyzEndPt = curve.GetEndPoint(1)

                pStart = ConstructPointByXYZ(xyzStartPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                pEnd = ConstructPointByXYZ(xyzEndPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                ' A line endpoint that ComponentMath reports as empty is replaced with the fixed
                ' point (0.01, 0.01), so the segment still gets built.
                If ComponentMath.IsPtDblNothing(pStart) Then pStart = New PointDouble(0.01, 0.01)
                If ComponentMath.IsPtDblNothing(pEnd) Then pEnd = New PointDouble(0.01, 0.01)
                If plineArray Is Nothing Then
                    ReDim plineArray(0)
                Else
                    ReDim Preserve plineArray(plineArray.Length)
                End If
                plineArray(plineArray.Length - 1) = LayerObjectClass.ConstructGraphy(pStart, pEnd)
            End If
        Next

        ' Both arrays may still be Nothing here. For example, a curve set made only of lines
        ' leaves arcObj as Nothing, and it is passed to DrawObj as it is.
        Try
            Dim newgbd As New GraphicsBlockDataClass
            newgbd.DrawObj(plineArray)
            newgbd.DrawObj(arcObj)

            Dim tmpclose As New CloseClassNew
            Dim nArr() As Collection = Nothing
            Dim maxArr() As Collection = Nothing

            ' Duplicates are removed before the key list and block dictionary are handed to
            ' CloseClassNew, so the area search sees each piece only once.
            newgbd.DelSameObj()

            tmpclose.SetData(newgbd.Tkeylist, newgbd.BlockInfoDic)

            tmpclose.GetMaxCloseArea(nArr, maxArr)

            ' A Nothing nArr means no closed area was found. Only the first entry of nArr is
            ' turned into a union outline.
            If nArr Is Nothing Then Return Nothing

            Dim newUnionBlock As UnionBlock = Nothing
            tmpclose.UnionPsToUnion(nArr(0), newUnionBlock)

            If newUnionBlock Is Nothing Then Return Nothing

            ' Outlines whose computed area is below 10 are rejected as too small to keep.
            If newUnionBlock.CalcArea < 10 Then Return Nothing

            Return newUnionBlock

        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Does the same work as Transform3DTo2DGraphy2, but reads an EdgeArray indexed from 0 and
    ''' turns each edge into a curve with AsCurve before projecting it.
    ''' </summary>
    Public Shared Overloads Function Transform3DTo2DGraphy(ByVal edgeArr As EdgeArray, ByVal axisX_3D As Line, ByVal axisY_3D As Line, ByVal originPt As XYZ, ByVal vectorX As XYZ, ByVal vectorY As XYZ, ByVal xyzRef As String) As GraphicsBlock

        If edgeArr Is Nothing Then Return Nothing

        Dim curve As Curve

        Dim xyzStartPt As XYZ = Nothing
        Dim xyzEndPt As XYZ = Nothing

        Dim pEnd As New PointDouble

        Dim pStart As New PointDouble

        Dim pCenter As New PointDouble

        Dim plineArray() As PolyLineBlock = Nothing
        Dim arcObj() As ArcBlock = Nothing

        For nTmp As Integer = 0 To edgeArr.Size - 1
            ' An edge whose AsCurve result is Nothing is skipped rather than ending the loop.
            curve = edgeArr.Item(nTmp).AsCurve

            If curve Is Nothing Then Continue For

            If TypeOf curve Is Arc Then
                Dim arc3DObj As Arc = curve
                Dim xyzCenter As XYZ = arc3DObj.Center
                Dim dbR As Double = arc3DObj.Radius * 304.8

                pCenter = ConstructPointByXYZ(xyzCenter, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)

                Dim vectorZ_3D As XYZ = vectorX.CrossProduct(vectorY)
                If xyzRef = PMainF.Enm_Axis Then
                    If arc3DObj.Normal.Z * vectorZ_3D.Z > 0 Then
                        xyzStartPt = curve.GetEndPoint(0)
                        xyzEndPt = curve.GetEndPoint(1)
                    Else
                        xyzStartPt = curve.GetEndPoint(1)
                        xyzEndPt = curve.GetEndPoint(0)
                    End If
                ElseIf xyzRef = PMainF.Enm_Pos Then
                    If arc3DObj.Normal.Y * vectorZ_3D.Y > 0 Then
                        xyzStartPt = curve.GetEndPoint(0)
                        xyzEndPt = curve.GetEndPoint(1)
                    Else
                        xyzStartPt = curve.GetEndPoint(1)
                        xyzEndPt = curve.GetEndPoint(0)
                    End If
                ElseIf xyzRef = PMainF.Enm_Analysis Then
                    If arc3DObj.Normal.X * vectorZ_3D.X > 0 Then
                        xyzStartPt = curve.GetEndPoint(0)
                        xyzEndPt = curve.GetEndPoint(1)
                    Else
                        xyzStartPt = curve.GetEndPoint(1)
                        xyzEndPt = curve.GetEndPoint(0)
                    End If
                End If

                pStart = ConstructPointByXYZ(xyzStartPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                pEnd = ConstructPointByXYZ(xyzEndPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)

                Dim s As Double = ComponentMath.GetLineAngle(pStart, pCenter)
                Dim e As Double = ComponentMath.GetLineAngle(pEnd, pCenter)

                If arcObj Is Nothing Then
                    ReDim arcObj(0)
                Else
                    ReDim Preserve arcObj(arcObj.Length)
                End If
                arcObj(arcObj.Length - 1) = LayerObjectClass.ConstructGraphy1(pCenter, dbR, s, e)

            Else
                xyzStartPt = curve.GetEndPoint(0)
                xyzEndPt = curve.GetEndPoint(1)

                pStart = ConstructPointByXYZ(xyzStartPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                pEnd = ConstructPointByXYZ(xyzEndPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                If ComponentMath.IsPtDblNothing(pStart) Then pStart = New PointDouble(0.01, 0.01)
                If ComponentMath.IsPtDblNothing(pEnd) Then pEnd = New PointDouble(0.01, 0.01)
                If plineArray Is Nothing Then
                    ReDim plineArray(0)
                Else
                    ReDim Preserve plineArray(plineArray.Length)
                End If
                plineArray(plineArray.Length - 1) = LayerObjectClass.ConstructGraphy(pStart, pEnd)
            End If
        Next

        Try
            Dim newgbd As New GraphicsBlockDataClass
            newgbd.DrawObj(plineArray)
            newgbd.DrawObj(arcObj)

            Dim tmpclose As New CloseClassNew
            Dim nArr() As Collection = Nothing
            Dim maxArr() As Collection = Nothing

            newgbd.DelSameObj()

            tmpclose.SetData(newgbd.Tkeylist, newgbd.BlockInfoDic)

            tmpclose.GetMaxCloseArea(nArr, maxArr)

            If nArr Is Nothing Then Return Nothing

            Dim newUnionBlock As UnionBlock = Nothing
            tmpclose.UnionPsToUnion(nArr(0), newUnionBlock)

            If newUnionBlock Is Nothing Then Return Nothing

            If newUnionBlock.CalcArea < 10 Then Return Nothing

            Return newUnionBlock

        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Unlike the two single-outline methods, this returns a list that holds at most one outline
    ''' per edge loop of the given faces. It returns Nothing only when faces is Nothing; otherwise
    ''' the list may be empty.
    ''' </summary>
    Public Shared Overloads Function Transform3DTo2DGraphy1(ByVal faces As Collection, ByVal axisX_3D As Line, ByVal axisY_3D As Line, ByVal originPt As XYZ, ByVal vectorX As XYZ, ByVal vectorY As XYZ, ByVal xyzRef As String) As List(Of GraphicsBlock)
        '将三维实体轮廓转化为二维的轮廓，并取最大封闭区域
        If faces Is Nothing Then Return Nothing

        Dim lstEdgeArr As New List(Of EdgeArray)
        ' Edge loops from all faces are gathered into one flat list first, so inner and outer
        ' loops of the same face are handled as separate outlines.
        For Each face As Face In faces
            For Each edgeLoop As EdgeArray In face.EdgeLoops
                lstEdgeArr.Add(edgeLoop)
            Next
        Next

        Dim lstGraphy As New List(Of GraphicsBlock)

        Dim edgeArr As EdgeArray

        For i As Integer = 0 To lstEdgeArr.Count - 1
            edgeArr = lstEdgeArr(i)
            If edgeArr Is Nothing Then Continue For

            Dim curve As Curve
            Dim xyzStartPt As XYZ = Nothing
            Dim xyzEndPt As XYZ = Nothing

            Dim pEnd As New PointDouble
            Dim pStart As New PointDouble
            Dim pCenter As New PointDouble

            ' The arc and line arrays are declared inside the loop body, so each edge loop starts
            ' with empty arrays and pieces from earlier loops never join its outline.
            Dim plineArray() As PolyLineBlock = Nothing
            Dim arcObj() As ArcBlock = Nothing

            For iIndex As Integer = 0 To edgeArr.Size - 1
                curve = edgeArr.Item(iIndex).AsCurve

                If curve Is Nothing Then Continue For

                If TypeOf curve Is Arc Then
                    Dim arc3DObj As Arc = curve
                    Dim xyzCenter As XYZ = arc3DObj.Center
                    Dim dbR As Double = arc3DObj.Radius * 304.8

                    pCenter = ConstructPointByXYZ(xyzCenter, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)

                    Dim vectorZ_3D As XYZ = vectorX.CrossProduct(vectorY)

                    If xyzRef = PMainF.Enm_Axis Then
                        If arc3DObj.Normal.Z * vectorZ_3D.Z > 0 Then
                            xyzStartPt = curve.GetEndPoint(0)
                            xyzEndPt = curve.GetEndPoint(1)
                        Else
                            xyzStartPt = curve.GetEndPoint(1)
                            xyzEndPt = curve.GetEndPoint(0)
                        End If
                    ElseIf xyzRef = PMainF.Enm_Pos Then
                        If arc3DObj.Normal.Y * vectorZ_3D.Y > 0 Then
                            xyzStartPt = curve.GetEndPoint(0)
                            xyzEndPt = curve.GetEndPoint(1)
                        Else
                            xyzStartPt = curve.GetEndPoint(1)
                            xyzEndPt = curve.GetEndPoint(0)
                        End If
                    ElseIf xyzRef = PMainF.Enm_Analysis Then
                        If arc3DObj.Normal.X * vectorZ_3D.X > 0 Then
                            xyzStartPt = curve.GetEndPoint(0)
                            xyzEndPt = curve.GetEndPoint(1)
                        Else
                            xyzStartPt = curve.GetEndPoint(1)
                            xyzEndPt = curve.GetEndPoint(0)
                        End If
                    End If

                    pStart = ConstructPointByXYZ(xyzStartPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                    pEnd = ConstructPointByXYZ(xyzEndPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)

                    Dim s As Double = ComponentMath.GetLineAngle(pStart, pCenter)
                    Dim e As Double = ComponentMath.GetLineAngle(pEnd, pCenter)

                    If arcObj Is Nothing Then
                        ReDim arcObj(0)
                    Else
                        ReDim Preserve arcObj(arcObj.Length)
                    End If
                    arcObj(arcObj.Length - 1) = LayerObjectClass.ConstructGraphy1(pCenter, dbR, s, e)

                Else
                    xyzStartPt = curve.GetEndPoint(0)
                    xyzEndPt = curve.GetEndPoint(1)

                    pStart = ConstructPointByXYZ(xyzStartPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                    pEnd = ConstructPointByXYZ(xyzEndPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                    If ComponentMath.IsPtDblNothing(pStart) Then pStart = New PointDouble(0.01, 0.01)
                    If ComponentMath.IsPtDblNothing(pEnd) Then pEnd = New PointDouble(0.01, 0.01)
                    If plineArray Is Nothing Then
                        ReDim plineArray(0)
                    Else
                        ReDim Preserve plineArray(plineArray.Length)
                    End If
                    plineArray(plineArray.Length - 1) = LayerObjectClass.ConstructGraphy(pStart, pEnd)

                End If
            Next

            ' An exception here drops only the current loop, because the empty Catch lets the
            ' outer loop go on to the next one.
            Try
                Dim newgbd As New GraphicsBlockDataClass
                newgbd.DrawObj(plineArray)
                newgbd.DrawObj(arcObj)

                Dim tmpclose As New CloseClassNew
                Dim nArr() As Collection = Nothing
                Dim maxArr() As Collection = Nothing

                newgbd.DelSameObj()

                tmpclose.SetData(newgbd.Tkeylist, newgbd.BlockInfoDic)

                tmpclose.GetMaxCloseArea(nArr, maxArr)

                ' A loop without any closed area is skipped, keeping profiles already
                ' gathered; the checks below skip only the current loop.
                If nArr Is Nothing Then Continue For

                Dim newUnionBlock As UnionBlock = Nothing
                tmpclose.UnionPsToUnion(nArr(0), newUnionBlock)

                If newUnionBlock Is Nothing Then Continue For

                If newUnionBlock.CalcArea < 10 Then Continue For

                lstGraphy.Add(newUnionBlock)

            Catch ex As Exception
            End Try
        Next

        ' The list keeps the order in which the faces and their edge loops were enumerated.
        Return lstGraphy
    End Function

    ''' <summary>
    ''' Maps a 3D point to 2D millimetre coordinates. X is the in-plane distance from the Y axis
    ''' line and Y is the in-plane distance from the X axis line, each given a sign by cross
    ''' products with the frame vectors. If either axis projection fails, it returns (0, 0).
    ''' </summary>
    Public Shared Function ConstructPointByXYZ(ByVal sourcePt As XYZ, ByVal axisX_3D As Line, ByVal axisY_3D As Line, ByVal originPt As XYZ, ByVal vectorX As XYZ, ByVal vectorY As XYZ, ByVal xyzRef As String) As PointDouble
        Dim ptDbl As New PointDouble(0, 0)

        ' MakeUnbound changes the Line objects the caller passed in, so the projections below give
        ' the perpendicular foot on the infinite line and are not clamped to the segment ends.
        With axisX_3D
            .MakeUnbound()
        End With

        With axisY_3D
            .MakeUnbound()
        End With

        Dim distanceX As Double = 0.0
        Dim distanceY As Double = 0.0

        '求出点到底面的垂直距离
        Dim pToPlaneDis As Double = GetPointToPlaneDistance(sourcePt, originPt, vectorX.CrossProduct(vectorY)) * 304.8
        ' Distances below 1 mm are snapped to zero, so points lying almost on the plane or an axis
        ' land exactly on it.
        If pToPlaneDis < 1 Then pToPlaneDis = 0 '美化

        '求出点到X轴的垂直距离
        Dim ir As IntersectionResult = axisX_3D.Project(sourcePt)
        ' A failed projection returns the origin point (0, 0) rather than a partial result.
        If ir Is Nothing Then Return ptDbl

        Dim xyz As XYZ = ir.XYZPoint
        If xyz Is Nothing Then Return ptDbl

        ' The distance to the X axis line becomes the Y coordinate.
        distanceY = xyz.DistanceTo(sourcePt) * 304.8
        If distanceY < 1 Then distanceY = 0 '美化

        ' This is Pythagoras: the point's height off the frame plane is removed, so only the
        ' in-plane part of the axis distance is kept. Results below 1 are clamped to zero, which
        ' also keeps Sqrt away from negatives.
        Dim dbZ As Double = distanceY ^ 2 - pToPlaneDis ^ 2
        If dbZ < 1 Then dbZ = 0 '美化
        distanceY = Math.Sqrt(dbZ)

        '求出点到Y轴的垂直距离
        ir = axisY_3D.Project(sourcePt)
        If ir Is Nothing Then Return ptDbl

        xyz = ir.XYZPoint
        If xyz Is Nothing Then Return ptDbl

        ' In the same way, the distance to the Y axis line becomes the X coordinate.
        distanceX = xyz.DistanceTo(sourcePt) * 304.8
        If distanceX < 1 Then distanceX = 0 '美化

        Dim dbZ2 As Double = distanceX ^ 2 - pToPlaneDis ^ 2
        If dbZ2 < 1 Then dbZ2 = 0 '美化
        distanceX = Math.Sqrt(dbZ2)

        ' Everything so far is a magnitude. The code below uses the offset from originPt to decide
        ' the sign of each coordinate.
        Dim vectorTarget As XYZ = sourcePt - originPt

        Dim vectorZ_3D As XYZ = vectorX.CrossProduct(vectorY)

        ' Each cross product is zero when the offset runs along that axis, and its sign shows
        ' which side of the axis the point lies on.
        Dim cpX As XYZ = vectorTarget.CrossProduct(vectorX)
        Dim cpY As XYZ = vectorTarget.CrossProduct(vectorY)

        ' The reference mode picks which world component is tested: X for Enm_Analysis, Y for
        ' Enm_Pos and Z for Enm_Axis.
        Select Case xyzRef
            Case PMainF.Enm_Analysis
                ' When that component of a cross product is about zero, the side test cannot be
                ' used. The sign then comes from the dot product with that same axis, and the
                ' other coordinate stays positive.
                If Math.Abs(cpX.X) < 0.00001 Then
                    If vectorTarget.DotProduct(vectorX) < 0 Then
                        distanceX = -distanceX
                    End If
                ElseIf Math.Abs(cpY.X) < 0.00001 Then
                    If vectorTarget.DotProduct(vectorY) < 0 Then
                        distanceY = -distanceY
                    End If
                Else
                    ' In the general case, X turns negative when cpY agrees in sign with the frame
                    ' normal, and Y turns negative when cpX opposes it.
                    If cpY.X * -vectorZ_3D.X > 0 Then
                        distanceX = -distanceX
                    End If
                    If cpX.X * -vectorZ_3D.X < 0 Then
                        distanceY = -distanceY
                    End If
                End If
            Case PMainF.Enm_Pos
                If Math.Abs(cpX.Y) < 0.00001 Then
                    If vectorTarget.DotProduct(vectorX) < 0 Then
                        distanceX = -distanceX
                    End If
                ElseIf Math.Abs(cpY.Y) < 0.00001 Then
                    If vectorTarget.DotProduct(vectorY) < 0 Then
                        distanceY = -distanceY
                    End If
                Else
                    If cpY.Y * -vectorZ_3D.Y > 0 Then
                        distanceX = -distanceX
                    End If
                    If cpX.Y * -vectorZ_3D.Y < 0 Then
                        distanceY = -distanceY
                    End If
                End If
            Case PMainF.Enm_Axis
                If Math.Abs(cpX.Z) < 0.00001 Then
                    If vectorTarget.DotProduct(vectorX) < 0 Then
                        distanceX = -distanceX
                    End If
                ElseIf Math.Abs(cpY.Z) < 0.00001 Then
                    If vectorTarget.DotProduct(vectorY) < 0 Then
                        distanceY = -distanceY
                    End If
                Else
                    If cpY.Z * -vectorZ_3D.Z > 0 Then
                        distanceX = -distanceX
                    End If
                    If cpX.Z * -vectorZ_3D.Z < 0 Then
                        distanceY = -distanceY
                    End If
                End If
        End Select

        ' Example in Enm_Axis mode with origin (0,0,0), vectorX (1,0,0), vectorY (0,1,0) and axis
        ' lines through the origin, for the point (1, 2, 0.5) in feet. The plane distance is 152.4
        ' and the raw X-axis distance is about 628.4, which leaves Y = 609.6; in the same way X =
        ' 304.8. cpY.Z is 1 and cpX.Z is -2, so neither sign flips and the result is (304.8,
        ' 609.6).
        ptDbl = New PointDouble(distanceX, distanceY)

        Return ptDbl
    End Function
End Class
