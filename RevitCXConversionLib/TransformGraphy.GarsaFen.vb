Imports Autodesk.Revit.DB

' What 015 GarsaFen calls on TransformGraphy (its construction-stage and foundation tools), written from the callers.
Partial Public Module TransformGraphy
    ''' <summary>
    ''' A closed flat outline (lines and arcs, in order, end to start) moved outward by dist millimetres (inward for a
    ''' negative dist), whichever way round it runs: each edge is moved along its outer normal, lines meet again at
    ''' the crossing of their moved lines, an arc keeps its centre and changes its radius. Nothing for fewer than three
    ''' edges or when the outline collapses.
    ''' </summary>
    Public Function GetExtendCurveArray(ByVal curveArr As CurveArray, ByVal dist As Double) As CurveArray
        If curveArr Is Nothing OrElse curveArr.Size < 3 Then Return Nothing
        Dim d As Double = dist / MILLIMETERS
        Dim curves As New List(Of Curve)
        For Each c As Curve In curveArr
            curves.Add(c)
        Next
        ' Shoelace area over the tessellated outline: positive runs counter-clockwise, so outward is to the right.
        Dim area As Double = 0
        For Each c As Curve In curves
            Dim pts As IList(Of XYZ) = c.Tessellate()
            For i As Integer = 0 To pts.Count - 2
                area += pts(i).X * pts(i + 1).Y - pts(i + 1).X * pts(i).Y
            Next
        Next
        Dim side As Double = If(area > 0, 1.0, -1.0)
        Dim n As Integer = curves.Count
        ' The moved end points of each edge.
        Dim starts(n - 1) As XYZ, ends(n - 1) As XYZ
        For i As Integer = 0 To n - 1
            Dim c As Curve = curves(i)
            Dim p0 As XYZ = c.GetEndPoint(0), p1 As XYZ = c.GetEndPoint(1)
            If TypeOf c Is Arc Then
                Dim ac As Arc = CType(c, Arc)
                ' An arc bulging outward (turning the same way as the outline) grows.
                Dim turn As Double = If(ac.Normal.Z > 0, 1.0, -1.0) * side
                Dim r As Double = ac.Radius + d * turn
                If r <= 0 Then Return Nothing
                starts(i) = ac.Center + (p0 - ac.Center).Normalize() * r
                ends(i) = ac.Center + (p1 - ac.Center).Normalize() * r
            Else
                Dim dir As XYZ = (p1 - p0).Normalize()
                Dim nrm As New XYZ(dir.Y * side, -dir.X * side, 0)
                starts(i) = p0 + nrm * d
                ends(i) = p1 + nrm * d
            End If
        Next
        ' Where two moved lines meet: the crossing of the two lines; beside an arc, the arc's moved end.
        Dim corners(n - 1) As XYZ
        For i As Integer = 0 To n - 1
            Dim prev As Integer = (i + n - 1) Mod n
            If TypeOf curves(i) Is Arc Then
                corners(i) = starts(i)
            ElseIf TypeOf curves(prev) Is Arc Then
                corners(i) = ends(prev)
            Else
                corners(i) = LineCrossing(starts(prev), ends(prev), starts(i), ends(i))
            End If
        Next
        Dim result As New CurveArray
        Try
            For i As Integer = 0 To n - 1
                Dim a As XYZ = corners(i), b As XYZ = corners((i + 1) Mod n)
                If TypeOf curves(i) Is Arc Then
                    Dim ac As Arc = CType(curves(i), Arc)
                    Dim mid As XYZ = ac.Evaluate(0.5, True)
                    Dim r As Double = a.DistanceTo(ac.Center)
                    result.Append(Arc.Create(a, b, ac.Center + (mid - ac.Center).Normalize() * r))
                Else
                    result.Append(Line.CreateBound(a, b))
                End If
            Next
        Catch ex As Exception
            Return Nothing
        End Try
        Return result
    End Function

    ''' <summary>The crossing of the unbounded lines a0-a1 and b0-b1 in plan (a1 itself when they run parallel).</summary>
    Private Function LineCrossing(ByVal a0 As XYZ, ByVal a1 As XYZ, ByVal b0 As XYZ, ByVal b1 As XYZ) As XYZ
        Dim dax As Double = a1.X - a0.X, day As Double = a1.Y - a0.Y
        Dim dbx As Double = b1.X - b0.X, dby As Double = b1.Y - b0.Y
        Dim den As Double = dax * dby - day * dbx
        If Math.Abs(den) < 0.000000001 Then Return a1
        Dim t As Double = ((b0.X - a0.X) * dby - (b0.Y - a0.Y) * dbx) / den
        Return New XYZ(a0.X + dax * t, a0.Y + day * t, a0.Z)
    End Function
End Module
