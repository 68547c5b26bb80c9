Imports Autodesk.Revit.DB
Imports GraphicsMathLib
Imports Graphics2DLib
Imports RevitCXConversionLib

' CalcTransform's members that CalcGeometry2D uses (faces and edges to 2D blocks), and what they use, moved whole
' from CalcTransform.vb (left out with the rest of the group).
Partial Public Class CalcTransform
    ''' <summary>
    ''' One tolerance serves both lengths in Revit feet and angles in radians.
    ''' </summary>
    Public Const PRECISION As Double = 0.001

    '将EdgeArray转换为LineArc的集合
    Public Shared Function TransformEdgeArrayToLineArcCollection(ByVal edgeArr As EdgeArray) As Collection
        Dim cv As CurveArray = TransformEdgeArrayToCurveArray(edgeArr)
        Dim objCol As Collection = TransformCurveArrayToLineArcCollection(cv)
        Return objCol
    End Function

    '将EdgeArray转换为CurveArray
    Public Shared Function TransformEdgeArrayToCurveArray(ByVal edgeArr As EdgeArray) As CurveArray
        Dim curveArr As New CurveArray
        If edgeArr Is Nothing OrElse edgeArr.Size = 0 Then
            Return curveArr
        End If

        For Each ed As Edge In edgeArr
            curveArr.Append(ed.AsCurve)
        Next
        Return curveArr
    End Function

    '将CurveArray转换为LineArc的集合
    Public Shared Function TransformCurveArrayToLineArcCollection(ByVal curveArr As CurveArray) As Collection
        Dim objCol As New Collection
        If curveArr Is Nothing OrElse curveArr.Size = 0 Then
            Return objCol
        End If

        ' Only Line, Arc and HermiteSpline are kept. Other curve types are dropped, so the result
        ' can be shorter than the input.
        Dim l As Line = Nothing
        Dim a As Arc = Nothing
        For Each cur As Curve In curveArr
            If TypeOf cur Is Line Then
                l = CType(cur, Line)
                objCol.Add(l)
            ElseIf TypeOf cur Is Arc Then
                a = CType(cur, Arc)
                objCol.Add(a)
            ElseIf TypeOf cur Is HermiteSpline Then
                Dim h As HermiteSpline = CType(cur, HermiteSpline)
                objCol.Add(h)
            End If
        Next
        Return objCol
    End Function

    Public Shared Function TransformFaceToAreaGraphy1(ByVal f As Face) As CadLib.GraphicsBlock
        If f Is Nothing Then
            Return Nothing
        End If

        Dim objCol As Collection = CalcGeometry3D.GetFaceEdgesToLineArc(f)
        If objCol Is Nothing OrElse objCol.Count = 0 Then Return Nothing

        Dim areaObj As CadLib.GraphicsBlock = Nothing
        GetGraphyByObjCol(objCol, areaObj)

        Return areaObj

    End Function

    ''' <summary>
    ''' A single curve becomes one line or arc block. Several curves are split into line blocks and
    ''' arc blocks, then merged by LayerObjectClass.ConstructMaxAreaGraphy. Only X and Y are read,
    ''' so Z is dropped. The result is False only for Nothing or empty input; obj stays unchanged
    ''' for an unsupported single curve type.
    ''' </summary>
    Public Shared Function GetGraphyByObjCol(ByVal ObjCol As Collection, ByRef obj As CadLib.GraphicsBlock) As Boolean
        If ObjCol Is Nothing OrElse ObjCol.Count = 0 Then Return False

        If ObjCol.Count = 1 Then
            If TypeOf ObjCol.Item(1) Is Line Then
                'line
                Dim line As Line = ObjCol.Item(1)
                Dim blockBorder(1) As CadLib.PointDouble
                blockBorder(0).X = Unit.CovertToMilliMeters(line.GetEndPoint(0).X)
                blockBorder(0).Y = Unit.CovertToMilliMeters(line.GetEndPoint(0).Y)
                blockBorder(1).X = Unit.CovertToMilliMeters(line.GetEndPoint(1).X)
                blockBorder(1).Y = Unit.CovertToMilliMeters(line.GetEndPoint(1).Y)
                obj = LayerObjectClass.ConstructGraphy(blockBorder(0), blockBorder(1))
                Return True
            ElseIf TypeOf ObjCol.Item(1) Is Arc Then
                'arc
                Dim arc As Arc = ObjCol.Item(1)
                Dim areaArc As New CadLib.ArcBlock
                Dim p1 As CadLib.PointDouble = TransformGraphy.XYToPointDouble(arc.GetEndPoint(0))
                Dim p2 As CadLib.PointDouble = TransformGraphy.XYToPointDouble(arc.GetEndPoint(1))
                Dim tp As CadLib.PointDouble = TransformGraphy.XYToPointDouble(arc.Evaluate(0.5, True))
                ' An arc whose midpoint lies on its chord is drawn as a straight line.
                If ComponentMath.IsOnLine(tp, p1, p2) Then
                    obj = LayerObjectClass.ConstructGraphy(p1, p2)

                Else
                    Dim centerPt As CadLib.PointDouble
                    centerPt.X = Unit.CovertToMilliMeters(arc.Center.X)
                    centerPt.Y = Unit.CovertToMilliMeters(arc.Center.Y)
                    Dim radius As Double = Unit.CovertToMilliMeters(arc.Radius)
                    Dim sAng As Double = 0
                    Dim eAng As Double = 0
                    TransformGraphy.TransAngle(arc, sAng, eAng)        '°
                    If ComponentMath.IsPtDblNothing(centerPt) Then ComponentMath.ConstructPointdouble(centerPt)
                    areaArc = LayerObjectClass.ConstructGraphy1(centerPt, radius, sAng, eAng)
                    obj = areaArc
                End If
                Return True
            ElseIf TypeOf ObjCol.Item(1) Is HermiteSpline Then
                '曲线画arc
                Dim areaArc As New CadLib.ArcBlock
                Dim hermiteSpline As HermiteSpline = ObjCol.Item(1)
                Dim p1 As CadLib.PointDouble = TransformGraphy.XYToPointDouble(hermiteSpline.GetEndPoint(0))
                Dim p2 As CadLib.PointDouble = TransformGraphy.XYToPointDouble(hermiteSpline.GetEndPoint(1))
                Dim vp1 As XYZ = hermiteSpline.GetEndPoint(0)
                Dim vp2 As XYZ = hermiteSpline.GetEndPoint(1)
                Dim vp As XYZ = Nothing
                Dim reschardL As IList(Of XYZ) = hermiteSpline.Tessellate
                If Not reschardL Is Nothing AndAlso reschardL.Count > 0 Then
                    For index As Integer = 0 To reschardL.Count - 1
                        vp = reschardL(index)
                        ' The third point for the circle fit is the first tessellated point that
                        ' differs from both ends by more than PRECISION in every coordinate. If
                        ' none qualifies, vp is left at the last tessellated point.
                        If Math.Abs(vp.X - vp1.X) > PRECISION AndAlso Math.Abs(vp.Y - vp1.Y) > PRECISION AndAlso
                                 Math.Abs(vp.Z - vp1.Z) > PRECISION AndAlso Math.Abs(vp.X - vp2.X) > PRECISION AndAlso
                                 Math.Abs(vp.Y - vp2.Y) > PRECISION AndAlso Math.Abs(vp.Z - vp2.Z) > PRECISION Then
                            Exit For
                        End If
                    Next
                End If

                Dim thirdPoint As CadLib.PointDouble = TransformGraphy.XYToPointDouble(vp)
                Dim se1 As Double = Unit.CovertToJD(hermiteSpline.GetEndParameter(0))
                Dim se2 As Double = Unit.CovertToJD(hermiteSpline.GetEndParameter(1))
                Dim stmp As Double = se1
                ' The parameter range is mirrored and swapped, so 30 to 120 becomes 240 to 330.
                se1 = 360 - se2
                se2 = 360 - stmp
                Dim r1 As Double = ComponentMath.CalRadius(p1, p2, thirdPoint)
                Dim centerPt As CadLib.PointDouble = ComponentMath.CalOriginPt(p1, p2, r1, thirdPoint)
                If ComponentMath.IsPtDblNothing(centerPt) Then ComponentMath.ConstructPointdouble(centerPt)

                areaArc = LayerObjectClass.ConstructGraphy1(centerPt, r1, se1, se2)
                obj = areaArc

                Return True
            End If
            Return True
        Else
            Dim polyline As CadLib.PolylineBlock() = Nothing
            Dim arcBlock As CadLib.ArcBlock() = Nothing
            For index As Integer = 1 To ObjCol.Count
                If TypeOf ObjCol(index) Is Line Then
                    'line
                    Dim line As Line = DirectCast(ObjCol(index), Line)
                    Dim blockBorder(1) As CadLib.PointDouble
                    blockBorder(0).X = Unit.CovertToMilliMeters(line.GetEndPoint(0).X)
                    blockBorder(0).Y = Unit.CovertToMilliMeters(line.GetEndPoint(0).Y)
                    blockBorder(1).X = Unit.CovertToMilliMeters(line.GetEndPoint(1).X)
                    blockBorder(1).Y = Unit.CovertToMilliMeters(line.GetEndPoint(1).Y)
                    If polyline Is Nothing Then
                        ReDim polyline(0)
                    Else
                        ReDim Preserve polyline(polyline.Length)
                    End If
                    polyline(polyline.Length - 1) = LayerObjectClass.ConstructGraphy(blockBorder(0), blockBorder(1))
                ElseIf TypeOf ObjCol(index) Is Arc Then
                    'arc
                    Dim arc As Arc = DirectCast(ObjCol(index), Arc)
                    Dim areaArc As New CadLib.ArcBlock
                    Dim p1 As CadLib.PointDouble = TransformGraphy.XYToPointDouble(arc.GetEndPoint(0))
                    Dim p2 As CadLib.PointDouble = TransformGraphy.XYToPointDouble(arc.GetEndPoint(1))
                    Dim tp As CadLib.PointDouble = TransformGraphy.XYToPointDouble(arc.Evaluate(0.5, True))
                    If ComponentMath.IsOnLine(tp, p1, p2) Then
                        If polyline Is Nothing Then
                            ReDim polyline(0)
                        Else
                            ReDim Preserve polyline(polyline.Length)
                        End If
                        polyline(polyline.Length - 1) = LayerObjectClass.ConstructGraphy(p1, p2)
                    Else
                        Dim centerPt As CadLib.PointDouble
                        centerPt.X = Unit.CovertToMilliMeters(arc.Center.X)
                        centerPt.Y = Unit.CovertToMilliMeters(arc.Center.Y)
                        Dim radius As Double = Unit.CovertToMilliMeters(arc.Radius)
                        Dim sAng As Double = 0
                        Dim eAng As Double = 0
                        TransformGraphy.TransAngle(arc, sAng, eAng)        '°

                        If arcBlock Is Nothing Then
                            ReDim arcBlock(0)
                        Else
                            ReDim Preserve arcBlock(arcBlock.Length)
                        End If
                        If ComponentMath.IsPtDblNothing(centerPt) Then ComponentMath.ConstructPointdouble(centerPt)
                        arcBlock(arcBlock.Length - 1) = LayerObjectClass.ConstructGraphy1(centerPt, radius, sAng, eAng)
                    End If
                ElseIf TypeOf ObjCol(index) Is HermiteSpline Then
                    '曲线画arc
                    Dim areaArc As New CadLib.ArcBlock
                    Dim hermiteSpline As HermiteSpline = DirectCast(ObjCol(index), HermiteSpline)
                    Dim p1 As CadLib.PointDouble = TransformGraphy.XYToPointDouble(hermiteSpline.GetEndPoint(0))
                    Dim p2 As CadLib.PointDouble = TransformGraphy.XYToPointDouble(hermiteSpline.GetEndPoint(1))
                    Dim vp1 As XYZ = hermiteSpline.GetEndPoint(0)
                    Dim vp2 As XYZ = hermiteSpline.GetEndPoint(1)
                    Dim vp As XYZ = Nothing
                    Dim reschardL As IList(Of XYZ) = hermiteSpline.Tessellate
                    If Not reschardL Is Nothing AndAlso reschardL.Count > 0 Then
                        For index2 As Integer = 0 To reschardL.Count - 1
                            vp = reschardL(index2)
                            ' Same interior-point rule as the single-curve spline case: every
                            ' coordinate must differ from both ends, else vp stays at the last
                            ' tessellated point.
                            If Math.Abs(vp.X - vp1.X) > PRECISION AndAlso Math.Abs(vp.Y - vp1.Y) > PRECISION AndAlso
                                     Math.Abs(vp.Z - vp1.Z) > PRECISION AndAlso Math.Abs(vp.X - vp2.X) > PRECISION AndAlso
                                     Math.Abs(vp.Y - vp2.Y) > PRECISION AndAlso Math.Abs(vp.Z - vp2.Z) > PRECISION Then
                                Exit For
                            End If
                        Next
                    End If

                    Dim thirdPoint As CadLib.PointDouble = TransformGraphy.XYToPointDouble(vp)
                    Dim r1 As Double = ComponentMath.CalRadius(p1, p2, thirdPoint)
                    Dim centerPt1 As CadLib.PointDouble = ComponentMath.CalOriginPt(p1, p2, r1, thirdPoint)
                    Dim sAng1 As Double = ComponentMath.GetLineAngle(p1, centerPt1)
                    Dim eAng1 As Double = ComponentMath.GetLineAngle(p2, centerPt1)
                    Dim tAng As Double = sAng1
                    ' Start and end are mirrored and swapped, then the end is raised by 360 if it
                    ' falls below the start. So 300 to 10 becomes 350 to 420.
                    sAng1 = 360 - eAng1
                    eAng1 = 360 - tAng
                    If eAng1 < sAng1 Then
                        eAng1 = eAng1 + 360
                    End If
                    Dim tmpArc As CadLib.ArcBlock = LayerObjectClass.ConstructGraphy(centerPt1, r1, sAng1, eAng1)
                    If arcBlock Is Nothing Then
                        ReDim arcBlock(0)
                    Else
                        ReDim Preserve arcBlock(arcBlock.Length)
                    End If
                    If ComponentMath.IsPtDblNothing(centerPt1) Then ComponentMath.ConstructPointdouble(centerPt1)

                    arcBlock(arcBlock.Length - 1) = LayerObjectClass.ConstructGraphy(centerPt1, r1, sAng1, eAng1)

                End If

            Next
            obj = LayerObjectClass.ConstructMaxAreaGraphy(polyline, arcBlock)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Appends one block per loop to objs and keeps earlier contents. No hole detection is done.
    ''' </summary>
    Public Shared Sub TransformFaceToAreaGraphy(ByVal f As Face, ByRef objs() As CadLib.GraphicsBlock)
        If f Is Nothing OrElse Not TypeOf f Is PlanarFace Then
            Return
        End If

        For Each ear As EdgeArray In f.EdgeLoops
            Dim objCol As Collection = TransformEdgeArrayToLineArcCollection(ear)
            If objCol Is Nothing OrElse objCol.Count = 0 Then Continue For

            Dim areagraphy As CadLib.GraphicsBlock = Nothing
            Graphics2D.GetGraphyByObjCol(objCol, areagraphy)
            If areagraphy Is Nothing Then Continue For

            If objs Is Nothing Then
                ReDim objs(0)
            Else
                ReDim Preserve objs(objs.Length)
            End If
            objs(objs.Length - 1) = areagraphy
        Next
    End Sub
End Class
