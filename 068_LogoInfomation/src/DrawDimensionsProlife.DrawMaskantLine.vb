' Draws a short detail line inside a corner of a planar face, set in from the edges by the cover
' distance, and appends a reference to its start point so the caller can dimension to it. Both
' DrawMaskantLine overloads walk backward round the face's outer edge loop from the given edge to
' the nearest straight edge that is not parallel to it. They then find the corner the two edges
' share, or the corner their extensions make, and place the line there. The first overload offsets
' along the corner's bisector by one distance. The second uses GetVdir to offset inward from each
' edge by its own distance. Each call starts and commits the transaction it is handed, so that
' transaction must not already be running.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports RevitLib
Partial Public Class DrawDimensionsProlife
    Implements IExternalEventHandler

    '创建保护层连线，用于标注
    Public Function DrawMaskantLine(ByVal pFace As PlanarFace, Dir As XYZ, sameEd As Integer, ByVal InsideMaskant As Double, ByRef ts As Transaction, ByRef rerArr As ReferenceArray) As DetailCurve
        ' Holds the index of the neighbouring edge; it stays -1 only if the loop below never runs.
        Dim FirstEdge = -1
        Dim SameEde = pFace.EdgeLoops(0)(sameEd)
        ' Steps backward round the loop with wraparound: with 4 edges and sameEd = 2 the
        ' candidates are 1, 0, then 4 + (2 - 3) = 3; with sameEd = 0 they are 3, 2, 1.
        For i = 1 To pFace.EdgeLoops(0).Size - 1
            If sameEd = 0 Then
                FirstEdge = pFace.EdgeLoops(0).Size - i
            Else
                If sameEd < i Then
                    FirstEdge = pFace.EdgeLoops(0).Size + (sameEd - i)
                Else
                    FirstEdge = sameEd - i
                End If
            End If
            ' Arcs are skipped, and so are straight edges within one degree (pi/180 radians) of
            ' SameEde's direction; the first edge that turns more than that ends the search,
            ' otherwise FirstEdge keeps the last candidate tried.
            If pFace.EdgeLoops(0)(FirstEdge).AsCurve.IsCyclic Then
                Continue For
            Else
                Dim firstEdgLine = DirectCast(pFace.EdgeLoops(0)(FirstEdge).AsCurve, Line)
                Dim sameEle = DirectCast(SameEde.AsCurve, Line)
                If firstEdgLine.Direction.AngleTo(sameEle.Direction) > 0.017453292519943295 Then
                    Exit For
                End If
            End If
        Next
        Dim firstEde = pFace.EdgeLoops(0)(FirstEdge)
        Dim maskLine As Line = Nothing
        ' The four branches cover which endpoint of each edge is the shared corner, matched to
        ' 0.001 ft, so that both direction vectors point away from the corner along their edges.
        If IsSameXyz(firstEde.Evaluate(0), SameEde.Evaluate(0), 0.001) Then
            Dim fEdeVdir = (firstEde.Evaluate(1) - firstEde.Evaluate(0)).Normalize
            Dim sameEdeVdir = (SameEde.Evaluate(1) - SameEde.Evaluate(0)).Normalize
            ' The normalized sum of two unit vectors is the bisector of the corner angle.
            Dim newvDir = (fEdeVdir + sameEdeVdir).Normalize
            ' The perpendicular distance from the edge is pp times the sine of the bisector's
            ' angle to the edge, so the point lands InsideMaskant from both edges; at a
            ' right-angle corner the angle is 45 degrees, so a cover of 0.1 gives pp of about
            ' 0.1414.
            Dim pp = (InsideMaskant / Math.Sin(newvDir.AngleTo((SameEde.Evaluate(1) - SameEde.Evaluate(0)))))
            ' The line runs from that point along Dir; Dir / 304.8 makes it 1 mm long for a unit
            ' Dir, since Revit lengths are in feet.
            maskLine = Line.CreateBound(SameEde.Evaluate(0) + newvDir * pp, SameEde.Evaluate(0) + newvDir * pp + Dir / 304.8)
        ElseIf IsSameXyz(firstEde.Evaluate(1), SameEde.Evaluate(0), 0.001) Then
            Dim fEdeVdir = (firstEde.Evaluate(0) - firstEde.Evaluate(1)).Normalize
            Dim sameEdeVdir = (SameEde.Evaluate(1) - SameEde.Evaluate(0)).Normalize
            Dim newvDir = (fEdeVdir + sameEdeVdir).Normalize
            Dim pp = (InsideMaskant / Math.Sin(newvDir.AngleTo((SameEde.Evaluate(1) - SameEde.Evaluate(0)))))
            maskLine = Line.CreateBound(SameEde.Evaluate(0) + newvDir * pp, SameEde.Evaluate(0) + newvDir * pp + Dir / 304.8)
        ElseIf IsSameXyz(firstEde.Evaluate(0), SameEde.Evaluate(1), 0.001) Then
            Dim fEdeVdir = (firstEde.Evaluate(1) - firstEde.Evaluate(0)).Normalize
            Dim sameEdeVdir = (SameEde.Evaluate(0) - SameEde.Evaluate(1)).Normalize
            Dim newvDir = (fEdeVdir + sameEdeVdir).Normalize
            Dim pp = (InsideMaskant / Math.Sin(newvDir.AngleTo((SameEde.Evaluate(0) - SameEde.Evaluate(1)))))
            maskLine = Line.CreateBound(SameEde.Evaluate(1) + newvDir * pp, SameEde.Evaluate(1) + newvDir * pp + Dir / 304.8)
        ElseIf IsSameXyz(firstEde.Evaluate(1), SameEde.Evaluate(1), 0.001) Then
            Dim fEdeVdir = (firstEde.Evaluate(0) - firstEde.Evaluate(1)).Normalize
            Dim sameEdeVdir = (SameEde.Evaluate(0) - SameEde.Evaluate(1)).Normalize
            Dim newvDir = (fEdeVdir + sameEdeVdir).Normalize
            Dim pp = (InsideMaskant / Math.Sin(newvDir.AngleTo((SameEde.Evaluate(0) - SameEde.Evaluate(1)))))
            maskLine = Line.CreateBound(SameEde.Evaluate(1) + newvDir * pp, SameEde.Evaluate(1) + newvDir * pp + Dir / 304.8)
        Else
            ' When the edges do not touch, for example with an arc between them, both are extended
            ' to unbound lines and their intersection serves as a virtual corner.
            Dim firstcur As Curve = DirectCast(SameEde.AsCurve, Line).Clone
            firstcur.MakeUnbound()
            Dim secondcur As Curve = DirectCast(firstEde.AsCurve, Line).Clone
            secondcur.MakeUnbound()
            Dim intersectionArr As IntersectionResultArray = Nothing
            firstcur.Intersect(secondcur, intersectionArr)
            If intersectionArr IsNot Nothing Then
                Dim intersectionxyz = intersectionArr.Item(0).XYZPoint
                Dim fEdeVdir As XYZ = Nothing
                Dim sameEdeVdir As XYZ = Nothing
                ' Picks each edge's endpoint away from the intersection, so the direction runs
                ' from the corner along the edge.
                If IsSameXyz(intersectionxyz, firstEde.Evaluate(0), 0.001) = False Then
                    fEdeVdir = firstEde.Evaluate(0)
                Else
                    fEdeVdir = firstEde.Evaluate(1)
                End If
                If IsSameXyz(intersectionxyz, SameEde.Evaluate(0), 0.001) = False Then
                    sameEdeVdir = SameEde.Evaluate(0)
                Else
                    sameEdeVdir = SameEde.Evaluate(1)
                End If

                Dim newvDir = ((fEdeVdir - intersectionxyz).Normalize + (sameEdeVdir - intersectionxyz).Normalize).Normalize
                ' The reversed edge direction leaves pp unchanged, because sin(x) equals sin(180
                ' degrees - x).
                Dim pp = (InsideMaskant / Math.Sin(newvDir.AngleTo((SameEde.Evaluate(0) - SameEde.Evaluate(1)))))

                maskLine = Line.CreateBound(intersectionxyz + newvDir * pp, intersectionxyz + newvDir * pp + Dir / 304.8)
            End If
        End If
        Dim baohuceng As DetailCurve = Nothing
        ' With no corner found, for example when the extended lines give no intersection result,
        ' Nothing is returned before the transaction is started.
        If maskLine Is Nothing Then Return baohuceng
        Try
            ts.Start("绘制保护层详图线")
            ' Makes the Lines category visible in the active view, then draws the line in that
            ' view.
            RevitVersionClass.SetCategoryHidden(uidoc.ActiveView, doc.Settings.Categories("线"), False)
            baohuceng = doc.Create.NewDetailCurve(uidoc.ActiveView, maskLine)
            ' Only the start-point reference is appended, so each successful call adds one
            ' reference to rerArr for a later dimension.
            rerArr.Append(baohuceng.GeometryCurve.GetEndPointReference(0))
            ts.Commit()
        Catch ex As Exception
            ' On any failure the error is shown and the transaction is rolled back.
            MsgBox(ex.Message & ex.StackTrace)
            ts.RollBack()
        End Try
        Return baohuceng
    End Function

    '创建保护层连线，用于标注
    Public Function DrawMaskantLine(ByVal pFace As PlanarFace, Dir As XYZ, sameEd As Integer, ByVal SameMaskant As Double, ByVal NextMaskant As Double, ByRef ts As Transaction, ByRef rerArr As ReferenceArray) As DetailCurve
        Dim FirstEdge = -1
        Dim SameEde = pFace.EdgeLoops(0)(sameEd)
        For i = 1 To pFace.EdgeLoops(0).Size - 1
            If sameEd = 0 Then
                FirstEdge = pFace.EdgeLoops(0).Size - i
            Else
                If sameEd < i Then
                    FirstEdge = pFace.EdgeLoops(0).Size + (sameEd - i)
                Else
                    FirstEdge = sameEd - i
                End If

            End If
            If pFace.EdgeLoops(0)(FirstEdge).AsCurve.IsCyclic Then
                Continue For
            Else
                Dim firstEdgLine = DirectCast(pFace.EdgeLoops(0)(FirstEdge).AsCurve, Line)
                Dim sameEle = DirectCast(SameEde.AsCurve, Line)
                If firstEdgLine.Direction.AngleTo(sameEle.Direction) > 0.017453292519943295 Then
                    Exit For
                End If
            End If
        Next
        Dim firstEde = pFace.EdgeLoops(0)(FirstEdge)
        Dim maskLine As Line = Nothing
        ' The names are crossed: firstEdeVdir is the inward normal of SameEde and sameEdeVdir is
        ' the inward normal of firstEde.
        Dim firstEdeVdir = GetVdir(SameEde, pFace)
        Dim sameEdeVdir = GetVdir(firstEde, pFace)
        If IsSameXyz(firstEde.Evaluate(0), SameEde.Evaluate(0), 0.001) Then

            ' The start is the corner moved SameMaskant in from SameEde and NextMaskant in from
            ' firstEde, which is exactly those distances when the edges meet at right angles; the
            ' end adds 1/304.8 ft (1 mm) along SameEde's normal.
            maskLine = Line.CreateBound(SameEde.Evaluate(0) + firstEdeVdir * SameMaskant + sameEdeVdir * NextMaskant, SameEde.Evaluate(0) + firstEdeVdir * (SameMaskant + 1 / 304.8) + sameEdeVdir * NextMaskant)
        ElseIf IsSameXyz(firstEde.Evaluate(1), SameEde.Evaluate(0), 0.001) Then
            maskLine = Line.CreateBound(SameEde.Evaluate(0) + firstEdeVdir * SameMaskant + sameEdeVdir * NextMaskant, SameEde.Evaluate(0) + firstEdeVdir * (SameMaskant + 1 / 304.8) + sameEdeVdir * NextMaskant)
        ElseIf IsSameXyz(firstEde.Evaluate(0), SameEde.Evaluate(1), 0.001) Then
            maskLine = Line.CreateBound(SameEde.Evaluate(1) + firstEdeVdir * SameMaskant + sameEdeVdir * NextMaskant, SameEde.Evaluate(1) + firstEdeVdir * (SameMaskant + 1 / 304.8) + sameEdeVdir * NextMaskant)
        ElseIf IsSameXyz(firstEde.Evaluate(1), SameEde.Evaluate(1), 0.001) Then
            maskLine = Line.CreateBound(SameEde.Evaluate(1) + firstEdeVdir * SameMaskant + sameEdeVdir * NextMaskant, SameEde.Evaluate(1) + firstEdeVdir * (SameMaskant + 1 / 304.8) + sameEdeVdir * NextMaskant)
        Else
            ' Same virtual-corner fallback as in the first overload, with the same per-edge
            ' offsets applied to the intersection.
            Dim firstcur As Curve = DirectCast(SameEde.AsCurve, Line).Clone
            firstcur.MakeUnbound()
            Dim secondcur As Curve = DirectCast(firstEde.AsCurve, Line).Clone
            secondcur.MakeUnbound()
            Dim intersectionArr As IntersectionResultArray = Nothing
            firstcur.Intersect(secondcur, intersectionArr)
            If intersectionArr IsNot Nothing Then
                Dim intersectionxyz = intersectionArr.Item(0).XYZPoint
                maskLine = Line.CreateBound(intersectionxyz + firstEdeVdir * SameMaskant + sameEdeVdir * NextMaskant, intersectionxyz + firstEdeVdir * (SameMaskant + 1 / 304.8) + sameEdeVdir * NextMaskant)
            End If
        End If
        Dim baohuceng As DetailCurve = Nothing
        If maskLine Is Nothing Then Return baohuceng
        Try
            ts.Start("绘制保护层详图线")
            RevitVersionClass.SetCategoryHidden(uidoc.ActiveView, doc.Settings.Categories("线"), False)
            baohuceng = doc.Create.NewDetailCurve(uidoc.ActiveView, maskLine)
            rerArr.Append(baohuceng.GeometryCurve.GetEndPointReference(0))
            ts.Commit()
        Catch ex As Exception
            MsgBox(ex.Message & ex.StackTrace)
            ts.RollBack()
        End Try
        Return baohuceng
    End Function

    Public Function GetVdir(ByVal SameLine As Edge, pface As PlanarFace) As XYZ
        ' Crossing the edge direction with the view direction gives a vector perpendicular to the
        ' edge that lies in the face when the face is parallel to the view.
        Dim firstEdeVdir = (SameLine.Evaluate(0) - SameLine.Evaluate(1)).Normalize.CrossProduct(uidoc.ActiveView.ViewDirection)
        ' Edge.Evaluate takes a normalized parameter, so 0.5 is the midpoint; the test point sits
        ' a quarter foot to one side of it.
        Dim basePoi = SameLine.Evaluate(0.5)
        Dim basePoijia = basePoi + firstEdeVdir / 4
        Dim itr = pface.Project(basePoijia)
        ' A test point that does not project onto the face lies outside it, so the vector is
        ' flipped to point into the face.
        If itr Is Nothing Then
            firstEdeVdir = firstEdeVdir.Negate
        End If
        Return firstEdeVdir
    End Function
End Class
