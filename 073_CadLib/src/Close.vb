''' <summary>
''' Finds closed areas bounded by line and arc objects on CAD layers. Each object's two end points
''' are treated as one graph edge, and the faces of that graph are traced. GetAllPts and AddLinkNode
''' build the graph as a Collection of CloseLine nodes keyed by "X_Y", each holding ClosePoint
''' directed edges keyed the same way. GetOneArea then walks from a start edge by calling
''' GetNextPoint, which turns to the smallest or largest angle at each node. The LeftHand/RightHand
''' flags on the edges stop one side of a segment from being traced twice. The public methods filter
''' the traced rings by containment, or pick the ring around a given point; Init must run first.
''' </summary>
Public Class ClosePoint
    ''' <summary>
    ''' Layer number passed to GetAllPts for the object this edge was built from; together with fid
    ''' it names that object in CadObj.
    ''' </summary>
    Public fno As Integer
    Public fid As Integer
    ''' <summary>
    ''' Set when this edge is walked right-handed, or on the reverse edge when the segment is walked
    ''' left-handed; a set flag stops later right-hand walks here.
    ''' </summary>
    Public RightHand As Boolean = False
    Public LeftHand As Boolean = False
    ''' <summary>
    ''' End of the edge; its start is the key of the CloseLine that holds this entry.
    ''' </summary>
    Public ToPoint As Point
    ''' <summary>
    ''' Whole degrees from MathClass.GetLineAngle; GetNextPoint only compares it with other edges at
    ''' the same node, modulo 360.
    ''' </summary>
    Public Angle As Integer
End Class
Public Class CloseLine
    ''' <summary>
    ''' The node is stored in the graph under X &amp; "_" &amp; Y of this point.
    ''' </summary>
    Public key As Point
    ''' <summary>
    ''' Items are ClosePoint keyed by the X_Y of ToPoint, so at most one edge per pair of end points
    ''' is kept.
    ''' </summary>
    Public value As New Collection '此点发出的线
End Class
Public Class CloseFnoFid
    ''' <summary>
    ''' One entry per edge of a traced ring, in ring order; FNOs(k) and FIDs(k) name the object
    ''' between ring points k and k+1.
    ''' </summary>
    Public FNOs As Integer()
    Public FIDs As Integer()
End Class
Public Class CloseArea
    Dim CadObj As CadCore
    Dim CoreObj As MapFileCoreLib.MIGraphy
    ''' <summary>
    ''' Must be called before any public method, since every graph build reads objects through
    ''' CadObj.
    ''' </summary>
    Public Sub Init(ByVal obj1 As CadCore, ByVal obj2 As MapFileCoreLib.MIGraphy)
        CadObj = obj1 : CoreObj = obj2
    End Sub
    ''' <summary>
    ''' Appends to CloseGraphy each traced ring that has no other traced ring entirely inside it; an
    ''' existing array is extended rather than replaced.
    ''' </summary>
    Public Sub GetInnerArea(ByVal FNOs As Integer(), ByRef CloseGraphy As GraphicsBlock())
        ' All layers share one graph, so objects on different layers join wherever their end
        ' points have identical integer coordinates.
        Dim AllPts As New Collection
        For i As Integer = 0 To FNOs.Length - 1
            '把所有点读出来
            Me.GetAllPts(FNOs(i), AllPts)
        Next

        Dim AllColseArea As New Collection
        Me.GetAllArea(AllPts, AllColseArea)
        Dim gps As PolyLineBlock
        Dim path As New Drawing2D.GraphicsPath
        Dim idx As Integer
        ' For each ring i, the inner loop searches for another ring whose points all pass
        ' path.IsVisible; an early exit leaves idx on that ring, a full run leaves idx = Count +
        ' 1.
        For i As Integer = 1 To AllColseArea.Count
            gps = AllColseArea(i)
            path.Reset()
            path.AddPolygon(gps.ToSingle)
            For idx = 1 To AllColseArea.Count
                If i = idx Then
                    Continue For
                End If
                gps = AllColseArea(idx)
                Dim j As Integer
                For j = 0 To gps.ps.Length - 1
                    If path.IsVisible(gps.ps(j).GetPointF) = False Then
                        Exit For
                    End If
                Next
                ' j reaches ps.Length only when no point failed the test, meaning ring idx lies
                ' inside ring i.
                If j = gps.ps.Length Then
                    Exit For
                End If
            Next
            ' No other ring was found inside ring i, so it is kept.
            If idx > AllColseArea.Count Then
                If CloseGraphy Is Nothing Then
                    ReDim CloseGraphy(0)
                Else
                    ' Grows by one slot per kept ring; ReDim Preserve copies the array each time.
                    ReDim Preserve CloseGraphy(CloseGraphy.Length)
                End If
                CloseGraphy(CloseGraphy.Length - 1) = AllColseArea(i)
            End If
        Next
        path.Dispose()
    End Sub
    ''' <summary>
    ''' Same tracing and containment test as GetInnerArea, but keeps the rings that enclose at least
    ''' one other ring.
    ''' </summary>
    Public Sub GetOuterArea(ByVal FNOs As Integer(), ByRef CloseGraphy As GraphicsBlock())
        Dim AllPts As New Collection
        For i As Integer = 0 To FNOs.Length - 1
            '把所有点读出来
            Me.GetAllPts(FNOs(i), AllPts)
        Next
        Dim AllColseArea As New Collection
        Me.GetAllArea(AllPts, AllColseArea)
        Dim gps As PolyLineBlock
        Dim path As New Drawing2D.GraphicsPath
        Dim idx As Integer
        For i As Integer = 1 To AllColseArea.Count
            gps = AllColseArea(i)
            path.Reset()
            path.AddPolygon(gps.ToSingle)
            For idx = 1 To AllColseArea.Count
                If i = idx Then
                    Continue For
                End If
                gps = AllColseArea(idx)
                Dim j As Integer
                For j = 0 To gps.ps.Length - 1
                    If path.IsVisible(gps.ps(j).GetPointF) = False Then
                        Exit For
                    End If
                Next
                If j = gps.ps.Length Then
                    Exit For
                End If
            Next
            ' idx stopped early, so some ring lies inside ring i.
            If idx <= AllColseArea.Count Then
                If CloseGraphy Is Nothing Then
                    ReDim CloseGraphy(0)
                Else
                    ReDim Preserve CloseGraphy(CloseGraphy.Length)
                End If
                CloseGraphy(CloseGraphy.Length - 1) = AllColseArea(i)
            End If
        Next
        path.Dispose()
    End Sub
    ''' <summary>
    ''' Selects the same rings as GetOuterArea but returns, for each ring, the fno and fid of every
    ''' object along its boundary instead of the polygon.
    ''' </summary>
    Public Sub GetOuterFnoFid(ByVal FNOs As Integer(), ByRef ResultFnoFid As CloseFnoFid())
        Dim AllPts As New Collection
        For i As Integer = 0 To FNOs.Length - 1
            '把所有点读出来
            Me.GetAllPts(FNOs(i), AllPts)
        Next
        Dim AllColseArea As New Collection
        Me.GetAllArea(AllPts, AllColseArea)
        Dim gps As PolyLineBlock
        Dim path As New Drawing2D.GraphicsPath
        Dim idx As Integer
        ' Declared outside the loops because it is reused below as the index of the new result
        ' slot.
        Dim j As Integer
        Dim Cl As CloseLine, pt As ClosePoint
        For i As Integer = 1 To AllColseArea.Count
            gps = AllColseArea(i)
            path.Reset()
            path.AddPolygon(gps.ToSingle)
            For idx = 1 To AllColseArea.Count
                If i = idx Then
                    Continue For
                End If
                gps = AllColseArea(idx)
                For j = 0 To gps.ps.Length - 1
                    If path.IsVisible(gps.ps(j).GetPointF) = False Then
                        Exit For
                    End If
                Next
                If j = gps.ps.Length Then
                    Exit For
                End If
            Next
            If idx <= AllColseArea.Count Then
                If ResultFnoFid Is Nothing Then
                    ReDim ResultFnoFid(0)
                Else
                    ReDim Preserve ResultFnoFid(ResultFnoFid.Length)
                End If
                j = ResultFnoFid.Length - 1
                ResultFnoFid(j) = New CloseFnoFid

                ' Reloaded because the containment loop left gps pointing at another ring.
                gps = AllColseArea(i)
                ' A closed ring repeats its first point at the end, so n stored points give n - 1
                ' edges; a triangle stored as A,B,C,A gives 3 entries.
                ReDim ResultFnoFid(j).FNOs(gps.ps.Length - 2), ResultFnoFid(j).FIDs(gps.ps.Length - 2)
                For idx = 0 To ResultFnoFid(j).FNOs.Length - 1
                    ' Looks up the edge from point idx to idx+1; when several objects share both
                    ' end points, AddLinkNode kept only the first, so that object is reported.
                    Cl = AllPts.Item(gps.ps(idx).X & "_" & gps.ps(idx).Y)
                    pt = Cl.value.Item(gps.ps(idx + 1).X & "_" & gps.ps(idx + 1).Y)
                    ResultFnoFid(j).FNOs(idx) = pt.fno : ResultFnoFid(j).FIDs(idx) = pt.fid
                Next
            End If
        Next
        path.Dispose()
    End Sub
    ''' <summary>
    ''' Traces one ring from the directed edge CurPoint, appending to ResultPT (seeded by the caller
    ''' with the edge's two points), and adds the closed part to AllCloseArea; nothing is added if
    ''' the walk dead-ends or is stopped by a used edge.
    ''' </summary>
    Private Sub GetOneArea(ByRef AllPS As Collection, ByRef AllCloseArea As Collection, ByRef ResultPT As Collection, ByRef CurPoint As ClosePoint, ByVal LeftHand As Boolean)
        ' An edge already walked on this side already bounds a traced ring there, so starting
        ' again would only repeat it.
        If LeftHand AndAlso CurPoint.LeftHand Then
            Exit Sub
        End If
        If LeftHand = False AndAlso CurPoint.RightHand Then
            Exit Sub
        End If


        Dim lastPoint As Point
        ' Each call advances one edge and reassigns CurPoint; it returns False on a dead end, on a
        ' used reverse edge, or when the new point repeats an earlier one, which is then appended
        ' a second time.
        While Me.GetNextPoint(AllPS, ResultPT, CurPoint, LeftHand)
            lastPoint = ResultPT(ResultPT.Count)
        End While
        Dim startIdx As Integer
        Dim i As Integer
        ' The first earlier occurrence of the final point marks where the loop begins, and points
        ' before it form a lead-in spur that is dropped; if the walk did not close, the only match
        ' is the last point itself.
        For startIdx = 1 To ResultPT.Count
            Dim sp As Point = ResultPT(startIdx)
            If sp = CType(ResultPT(ResultPT.Count), Point) Then
                ' Count - startIdx is the number of edges in the loop; two or fewer is no area,
                ' and an unclosed walk gives 0 here.
                If ResultPT.Count - startIdx <= 2 Then
                    Exit For
                End If
                Dim CurGraphy As New PolyLineBlock
                ' Sized so the first point is repeated at the end: for P,A,B,C,A, startIdx = 2 and
                ' ps holds A,B,C,A.
                ReDim CurGraphy.ps(ResultPT.Count - startIdx)

                For i = 0 To CurGraphy.ps.Length - 1
                    CurGraphy.ps(i).EqualTo(CType(ResultPT(startIdx + i), Point))
                Next
                ' A right-hand walk can produce exactly the ring the previous call added, point
                ' for point; that copy is skipped, but only the most recently added ring is
                ' compared.
                If LeftHand = False AndAlso AllCloseArea.Count > 0 Then
                    Dim tempGraphy As PolyLineBlock = AllCloseArea(AllCloseArea.Count)
                    If tempGraphy.ps.Length = CurGraphy.ps.Length Then
                        For i = 0 To tempGraphy.ps.Length - 1
                            If tempGraphy.ps(i).X <> CurGraphy.ps(i).X Then
                                Exit For
                            End If
                            If tempGraphy.ps(i).Y <> CurGraphy.ps(i).Y Then
                                Exit For
                            End If
                        Next
                        If i = tempGraphy.ps.Length Then
                            Exit Sub '已经有一个多边形了，不需要再加了
                        End If
                    End If
                End If
                AllCloseArea.Add(CurGraphy)
                Exit Sub
            End If
        Next
    End Sub
    ''' <summary>
    ''' Starts a left-hand and a right-hand walk from every directed edge so each side of each
    ''' segment can be traced; flags set by earlier walks make most later starts exit at once.
    ''' </summary>
    Private Sub GetAllArea(ByRef AllPS As Collection, ByRef AllCloseArea As Collection)
        Dim TempPoints As New Collection
        For i As Integer = 1 To AllPS.Count
            Dim cl As CloseLine = AllPS(i)
            For Each CurPoint As ClosePoint In cl.value
                ' A zero-length object gives an edge back to its own node, which has no direction
                ' to turn from.
                If CurPoint.ToPoint = cl.key Then
                    Continue For
                End If
                ' GetOneArea takes CurPoint ByRef and the walk moves it forward, so the start edge
                ' is saved and restored before the second walk.
                Dim tempOnePoint As ClosePoint = CurPoint
                ' The seed holds the start node then the edge's end; GetNextPoint reads the
                ' second-to-last item as the node just left, and the keys let repeats be detected.
                TempPoints.Clear() : TempPoints.Add(cl.key, cl.key.X & "_" & cl.key.Y) : TempPoints.Add(CurPoint.ToPoint, CurPoint.ToPoint.X & "_" & CurPoint.ToPoint.Y)
                Me.GetOneArea(AllPS, AllCloseArea, TempPoints, CurPoint, True)

                CurPoint = tempOnePoint
                TempPoints.Clear() : TempPoints.Add(cl.key, cl.key.X & "_" & cl.key.Y) : TempPoints.Add(CurPoint.ToPoint, CurPoint.ToPoint.X & "_" & CurPoint.ToPoint.Y)
                Me.GetOneArea(AllPS, AllCloseArea, TempPoints, CurPoint, False)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Finds the ring enclosing pt. The object whose crossing with a vertical ray from pt has the
    ''' smallest Y is taken as the nearest boundary, and the rings on its two sides are tried. A
    ''' ring containing pt is returned as a one-item array; otherwise CloseGraphy is left unchanged.
    ''' </summary>
    Public Sub GetCloseAreaByPoint(ByVal FNOs As Integer(), ByVal pt As Point, ByRef CloseGraphy As GraphicsBlock())
        Dim AllPts As New Collection
        Dim CurFNO As Integer, CurFID As Integer
        Dim intLayers As Integer() = Nothing
        Dim dblMinY As Double = Double.MaxValue
        For i As Integer = 0 To FNOs.Length - 1
            intLayers = Nothing
            ' Candidate objects come from a narrow window from pt up to pt.Y + 1000000; exact
            ' crossings are then computed per object.
            Me.CadObj.GetLayerObj(FNOs(i), pt.X, pt.Y, pt.X, pt.Y + 1000000, intLayers, True)
            If intLayers Is Nothing Then
                Continue For
            End If
            For j As Integer = 0 To intLayers.Length - 1
                Dim tempObj As GraphicsBlock = Me.CadObj.GetObjValue(FNOs(i), intLayers(j))
                If TypeOf (tempObj) Is PolyLineBlock Then
                    Dim tempPolyLine As PolyLineBlock = tempObj
                    Dim tempPt As New Point(pt.X, Integer.MaxValue), ptResult As Point
                    ' Crossings use every consecutive vertex segment, whereas the graph joins only
                    ' the polyline's two end points.
                    For k As Integer = 0 To tempPolyLine.ps.Length - 2
                        If MathClass.LineCross(pt, tempPt, tempPolyLine.ps(k).GetPoint, tempPolyLine.ps(k + 1).GetPoint, ptResult, True) AndAlso ptResult.Y < dblMinY Then
                            CurFNO = FNOs(i) : CurFID = intLayers(j) : dblMinY = ptResult.Y
                        End If
                    Next
                ElseIf TypeOf (tempObj) Is ArcBlock Then
                    Dim ar As ArcBlock = tempObj
                    Dim tempColl As New Collection
                    ' The arc is passed as its bounding box and start/end angles; the second
                    ' collected value is treated as the crossing's Y.
                    MathClass.LineArc(pt.X, pt.Y, pt.X, Integer.MaxValue, ar.DblMbr.XMin, ar.DblMbr.YMin, ar.DblMbr.XMax, ar.DblMbr.YMax, ar.StartAng, ar.EndAng, tempColl, True)
                    If tempColl.Count = 2 AndAlso CDbl(tempColl.Item(2)) < dblMinY Then
                        CurFNO = FNOs(i) : CurFID = intLayers(j) : dblMinY = CDbl(tempColl.Item(2))
                    End If
                End If

            Next
        Next
        ' CurFNO stays 0 when no crossing was found.
        If CurFNO = 0 Then
            Exit Sub
        End If
        Dim AllPS As New Collection
        For idx As Integer = 0 To FNOs.Length - 1
            Me.GetAllPts(FNOs(idx), AllPS)
        Next
        ' The nearest object's end points identify its edge in the graph; the faces on its two
        ' sides are the candidates for the area around pt.
        Dim tempGOB As GraphicsBlock = Me.CadObj.GetObjValue(CurFNO, CurFID)
        Dim p1 As Point, p2 As Point
        tempGOB.GetBegEndPoint(p1, p2)
        Dim AllColseArea As New Collection, pa As New Drawing2D.GraphicsPath
        ' The left-hand ring is accepted only when exactly one ring results and it contains pt.
        Me.GetCloseArea(AllPS, p1, p2, True, AllColseArea)
        If AllColseArea.Count = 1 Then
            Dim resultPoly As PolyLineBlock = AllColseArea(1)
            pa.AddPolygon(resultPoly.ToSingle)
            If pa.IsVisible(pt) Then
                CloseGraphy = New GraphicsBlock() {resultPoly}
                pa.Dispose()
                Exit Sub
            End If
        End If
        AllColseArea.Clear()
        ' Otherwise the ring on the other side of the same edge is tried.
        Me.GetCloseArea(AllPS, p1, p2, False, AllColseArea)
        If AllColseArea.Count = 1 Then
            Dim resultPoly As PolyLineBlock = AllColseArea(1)
            pa.AddPolygon(resultPoly.ToSingle)
            If pa.IsVisible(pt) Then
                CloseGraphy = New GraphicsBlock() {resultPoly}
                pa.Dispose()
                Exit Sub
            End If
        End If
        pa.Dispose()
    End Sub
    ''' <summary>
    ''' Traces one ring from the directed edge pt1 to pt2; ResultArea is a reference, so rings added
    ''' by GetOneArea reach the caller. Both points must be graph nodes joined by an edge, or
    ''' Collection.Item throws.
    ''' </summary>
    Private Sub GetCloseArea(ByRef AllPs As Collection, ByVal pt1 As Point, ByVal pt2 As Point, ByVal LeftHand As Boolean, ByVal ResultArea As Collection)
        Dim tempKey As String = pt1.X & "_" & pt1.Y
        Dim Cl As CloseLine = AllPs.Item(tempKey)
        tempKey = pt2.X & "_" & pt2.Y
        Dim pt As ClosePoint = Cl.value.Item(tempKey)
        If pt.ToPoint = Cl.key Then
            Exit Sub
        End If
        If LeftHand AndAlso pt.LeftHand Then
            Exit Sub
        End If
        If LeftHand = False AndAlso pt.RightHand Then
            Exit Sub
        End If
        Dim TempPoints As New Collection
        TempPoints.Add(Cl.key, Cl.key.X & "_" & Cl.key.Y) : TempPoints.Add(pt.ToPoint, pt.ToPoint.X & "_" & pt.ToPoint.Y)
        Me.GetOneArea(AllPs, ResultArea, TempPoints, pt, LeftHand)
    End Sub
    ''' <summary>
    ''' Adds each polyline or arc on layer fno as one segment between its begin and end points,
    ''' stored in both directions; other object types are ignored.
    ''' </summary>
    Private Sub GetAllPts(ByVal fno As Integer, ByRef AllPs As Collection)
        Dim intLayers As Integer() = Nothing
        Me.CadObj.GetAllObjs(fno, intLayers)
        If intLayers Is Nothing Then
            Exit Sub
        End If
        Dim pt1 As Point, pt2 As Point
        For i As Integer = 0 To intLayers.Length - 1
            Dim tempObj As GraphicsBlock = Me.CadObj.GetObjValue(fno, intLayers(i))
            If TypeOf (tempObj) Is PolyLineBlock OrElse TypeOf (tempObj) Is ArcBlock Then
                tempObj.GetBegEndPoint(pt1, pt2)
                Me.AddLinkNode(fno, intLayers(i), AllPs, pt1, pt2) : Me.AddLinkNode(fno, intLayers(i), AllPs, pt2, pt1)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Adds the directed edge pt1 to pt2, creating pt1's node on first use; a later object joining
    ''' the same two points is ignored in that direction.
    ''' </summary>
    Private Sub AddLinkNode(ByVal fno As Integer, ByVal fid As Integer, ByRef AllPs As Collection, ByVal pt1 As Point, ByVal pt2 As Point)
        Dim tempKey As String = pt1.X & "_" & pt1.Y, Ln As CloseLine, pt As ClosePoint
        If AllPs.Contains(tempKey) Then
            Ln = AllPs.Item(tempKey)
        Else
            Ln = New CloseLine
            Ln.key = pt1
            AllPs.Add(Ln, tempKey)
        End If
        tempKey = pt2.X & "_" & pt2.Y
        If Ln.value.Contains(tempKey) Then
            Exit Sub
        End If
        pt = New ClosePoint
        pt.fno = fno : pt.fid = fid : pt.ToPoint.X = pt2.X : pt.ToPoint.Y = pt2.Y : pt.Angle = MathClass.GetLineAngle(pt2, pt1)
        Ln.value.Add(pt, tempKey)
    End Sub
    ''' <summary>
    ''' Advances the walk by one edge from the node at CurPoint.ToPoint, choosing among its outgoing
    ''' edges by angle, and returns whether the walk should continue.
    ''' </summary>
    Private Function GetNextPoint(ByRef AllPs As Collection, ByRef ResultPT As Collection, ByRef CurPoint As ClosePoint, ByVal LeftHand As Boolean) As Boolean
        Dim tempKey As String = CurPoint.ToPoint.X & "_" & CurPoint.ToPoint.Y
        Dim Ln As CloseLine = AllPs.Item(tempKey)
        ' Marks the edge just walked so GetOneArea will not start from it on this side again.
        If LeftHand Then
            CurPoint.LeftHand = True
        Else
            CurPoint.RightHand = True
        End If
        ' Turns CurPoint.Angle half a turn to get the direction back toward the previous node; 270
        ' becomes 90.
        Dim Angle1 As Integer = CurPoint.Angle + 180
        If Angle1 >= 360 Then
            Angle1 = Angle1 - 360
        End If
        Dim nextPoint As ClosePoint = Nothing, nextAngle As Integer = Integer.MinValue
        If LeftHand Then
            nextAngle = Integer.MaxValue
        End If
        For Each linkPoint As ClosePoint In Ln.value
            ' The edge leading straight back to the previous node is never chosen, so a node whose
            ' only edge goes back is a dead end.
            If CType(ResultPT.Item(ResultPT.Count - 1), Point) = linkPoint.ToPoint Then
                Continue For
            End If
            ' tempAngle is the turn measured from the back direction, kept in 0..359: with Angle1
            ' = 90, an edge at 135 gives 45 and one at 45 gives 315, so left-hand picks 135 and
            ' right-hand picks 45.
            Dim tempAngle As Integer = linkPoint.Angle - Angle1
            If tempAngle < 0 Then
                tempAngle = tempAngle + 360
            End If
            If LeftHand Then
                '找最小的夹角做为下一点
                If tempAngle < nextAngle Then
                    nextAngle = tempAngle : nextPoint = linkPoint
                End If
            Else
                If tempAngle > nextAngle Then
                    nextAngle = tempAngle : nextPoint = linkPoint
                End If
            End If
        Next
        If nextPoint Is Nothing Then
            Return False
        End If
        ' Looks up the same segment in the opposite direction, from the next node back to this
        ' one.
        tempKey = nextPoint.ToPoint.X & "_" & nextPoint.ToPoint.Y
        Ln = AllPs.Item(tempKey)
        tempKey = CurPoint.ToPoint.X & "_" & CurPoint.ToPoint.Y
        Dim closenextPoint As ClosePoint = Ln.value.Item(tempKey)
        ' Walking a segment on one side traces the same face as walking its reverse on the other
        ' side; if the reverse was already used that way, this face is already traced and the walk
        ' stops.
        If LeftHand AndAlso closenextPoint.RightHand Then
            Return False
        End If
        If LeftHand = False AndAlso closenextPoint.LeftHand Then
            Return False
        End If
        ' CurPoint is ByRef, so the caller and the next call continue from the chosen edge.
        CurPoint = nextPoint
        ' Flags the reverse edge on the opposite side to record that this face of the segment is
        ' taken.
        If LeftHand Then
            closenextPoint.RightHand = True
        Else
            closenextPoint.LeftHand = True
        End If
        ' A point already listed closes a loop; it is appended without a key, since a keyed Add
        ' would throw on the duplicate, and GetOneArea finds the loop start by matching this last
        ' item.
        If ResultPT.Contains(nextPoint.ToPoint.X & "_" & nextPoint.ToPoint.Y) Then
            ResultPT.Add(nextPoint.ToPoint)
            Return False
        End If
        ResultPT.Add(nextPoint.ToPoint, nextPoint.ToPoint.X & "_" & nextPoint.ToPoint.Y)
        Return True
    End Function
End Class
