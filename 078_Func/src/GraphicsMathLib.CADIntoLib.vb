' What 069 CADIntoLibIxreVik's lane and parking conversions (LaneChange, ParkingChange) call on
' GraphicsMathLib.OverlayClass, GraphicsMathLib.LayerObjectClass and RebarChange.CADCommGraphyClass and the tree
' lacks, written from those callers. They work on the drawing data in memory (GraphicsBlockDataClass,
' CloseClassNew): the areas that the outlines of the blocks close when they are cut where they cross.
Imports CadLib

Namespace Global.GraphicsMathLib
    Partial Public Class OverlayClass
        ''' <summary>
        ''' The pieces of Obj1 that Obj2 does not cover (Obj1 less Obj2), each a closed union; Nothing when Obj2 does not
        ''' reach into Obj1, or covers it whole. CadObj is not needed for the data in memory.
        ''' </summary>
        Public Shared Sub GetNotOverGraphy2(ByVal CadObj As CadCore, ByVal Obj1 As GraphicsBlock, ByVal Obj2 As GraphicsBlock, ByRef UnionObjs() As UnionBlock)
            UnionObjs = Nothing
            If Obj1 Is Nothing OrElse Obj2 Is Nothing Then Exit Sub
            Dim faces As List(Of UnionBlock) = Nothing, inner As List(Of PointDouble) = Nothing
            If Not CloseFaces({Obj1, Obj2}, faces, inner) Then Exit Sub
            Dim kept As New List(Of UnionBlock)
            Dim over As Boolean = False
            For i As Integer = 0 To faces.Count - 1
                If Not Global.Func.LayerObjectClass.IsVisible(Obj1, inner(i)) Then Continue For
                If Global.Func.LayerObjectClass.IsVisible(Obj2, inner(i)) Then
                    over = True
                Else
                    kept.Add(faces(i))
                End If
            Next
            If over AndAlso kept.Count > 0 Then UnionObjs = kept.ToArray()
        End Sub

        ''' <summary>
        ''' Obj with the areas of Objs taken out (Obj less all of Objs), as closed unions; Nothing when nothing is left.
        ''' </summary>
        Public Shared Sub GetRidOfObj2(ByVal Objs() As UnionBlock, ByVal Obj As GraphicsBlock, ByRef UnionObjs() As UnionBlock)
            UnionObjs = Nothing
            If Obj Is Nothing Then Exit Sub
            Dim all As New List(Of GraphicsBlock) From {Obj}
            If Objs IsNot Nothing Then all.AddRange(Objs.Where(Function(o) o IsNot Nothing))
            Dim faces As List(Of UnionBlock) = Nothing, inner As List(Of PointDouble) = Nothing
            If Not CloseFaces(all.ToArray(), faces, inner) Then Exit Sub
            Dim kept As New List(Of UnionBlock)
            For i As Integer = 0 To faces.Count - 1
                Dim pt As PointDouble = inner(i)
                If Not Global.Func.LayerObjectClass.IsVisible(Obj, pt) Then Continue For
                If Objs IsNot Nothing AndAlso Objs.Any(Function(o) o IsNot Nothing AndAlso Global.Func.LayerObjectClass.IsVisible(o, pt)) Then Continue For
                kept.Add(faces(i))
            Next
            If kept.Count > 0 Then UnionObjs = kept.ToArray()
        End Sub

        ''' <summary>All the closed areas that the outlines of the blocks make, cut where they cross; none when they close none.</summary>
        Public Shared Function ClosedAreas(ByVal objs() As GraphicsBlock) As List(Of UnionBlock)
            Dim all As New List(Of UnionBlock)
            Dim data As New GraphicsBlockDataClass
            data.DrawObj(objs)
            Dim closeObj As New CloseClassNew
            closeObj.SetData(data.Tkeylist, data.BlockInfoDic)
            Dim ps() As Collection = Nothing
            closeObj.GetAllClose(ps)
            If ps Is Nothing Then Return all
            For Each p As Collection In ps
                Dim u As UnionBlock = Nothing
                closeObj.UnionPsToUnion(p, u)
                If u IsNot Nothing Then all.Add(u)
            Next
            Return all
        End Function

        ''' <summary>
        ''' The smallest closed areas that the outlines of the blocks make, cut where they cross, each with a point inside
        ''' it and outside the other areas; False when they close none.
        ''' </summary>
        Friend Shared Function CloseFaces(ByVal objs() As GraphicsBlock, ByRef faces As List(Of UnionBlock), ByRef inner As List(Of PointDouble)) As Boolean
            Dim all As List(Of UnionBlock) = ClosedAreas(objs)
            If all.Count = 0 Then Return False
            faces = New List(Of UnionBlock)
            inner = New List(Of PointDouble)
            For Each u As UnionBlock In all
                Dim pt As PointDouble = Nothing
                If InnerPoint(u, all, pt) Then
                    faces.Add(u)
                    inner.Add(pt)
                End If
            Next
            Return faces.Count > 0
        End Function

        ''' <summary>A point inside the area and inside none of the others (an area nested in it), tried on a grid over its box.</summary>
        Private Shared Function InnerPoint(ByVal area As UnionBlock, ByVal others As List(Of UnionBlock), ByRef pt As PointDouble) As Boolean
            Dim mbr As MBRDoubleVar = area.DblMbr
            Const n As Integer = 24
            For i As Integer = 0 To n * n
                Dim c As PointDouble
                If i = 0 Then
                    c = New PointDouble((mbr.XMin + mbr.XMax) / 2, (mbr.YMin + mbr.YMax) / 2)
                Else
                    Dim k As Integer = i - 1
                    c = New PointDouble(mbr.XMin + (mbr.XMax - mbr.XMin) * ((k Mod n) + 0.5) / n, mbr.YMin + (mbr.YMax - mbr.YMin) * ((k \ n) + 0.5) / n)
                End If
                If Not Global.Func.LayerObjectClass.IsVisible(area, c) Then Continue For
                If others.Any(Function(o) o IsNot area AndAlso mbr.FullContain(o.DblMbr) AndAlso Global.Func.LayerObjectClass.IsVisible(o, c)) Then Continue For
                pt = c
                Return True
            Next
            Return False
        End Function
    End Class

    Partial Public Class LayerObjectClass
        ''' <summary>
        ''' The outline of the largest area that the blocks of the collection close together (their outer outline), as a
        ''' union; Nothing when they close none. CadObj is not needed for the data in memory.
        ''' </summary>
        Public Shared Function GetMaxAreaGraphy(ByVal CadObj As CadCore, ByVal GrapList As Collection) As GraphicsBlock
            If GrapList Is Nothing OrElse GrapList.Count = 0 Then Return Nothing
            Dim data As New GraphicsBlockDataClass
            For Each obj As GraphicsBlock In GrapList
                data.DrawObj(obj, 0)
            Next
            Dim closeObj As New CloseClassNew
            closeObj.SetData(data.Tkeylist, data.BlockInfoDic)
            Dim ps() As Collection = Nothing, rePs() As Collection = Nothing
            closeObj.GetMaxCloseArea(ps, rePs)
            If ps Is Nothing Then Return Nothing
            Dim union As UnionBlock = Nothing
            closeObj.UnionPsToUnion(ps(0), union)
            Return union
        End Function

        ''' <summary>
        ''' The area with each arc of its outline cut into num straight chords of equal angle (lines stay as they are),
        ''' as a union; Nothing when the area has no segment.
        ''' </summary>
        Public Shared Function GetCutArcArea(ByVal graphy As GraphicsBlock, ByVal num As Integer) As GraphicsBlock
            If graphy Is Nothing Then Return Nothing
            Dim items As New List(Of GraphicsBlock)
            If TypeOf graphy Is UnionBlock Then
                For Each item As GraphicsBlock In CType(graphy, UnionBlock).data
                    items.Add(item)
                Next
            Else
                items.Add(graphy)
            End If
            Dim pieces As New List(Of GraphicsBlock)
            For Each item As GraphicsBlock In items
                If TypeOf item Is ArcBlock Then
                    Dim arc As ArcBlock = CType(item, ArcBlock)
                    Dim sweep As Double = arc.EndAng - arc.StartAng
                    If sweep <= 0 Then sweep += 360
                    Dim cuts As Integer = Math.Max(num, 1)
                    Dim prev As PointDouble = MathClass.GetEllipseAnglePTDbl(arc.DblMbr, arc.StartAng)
                    For k As Integer = 1 To cuts
                        Dim nextPt As PointDouble = MathClass.GetEllipseAnglePTDbl(arc.DblMbr, arc.StartAng + sweep * k / cuts)
                        pieces.Add(ConstructGraphy(prev, nextPt))
                        prev = nextPt
                    Next
                ElseIf item IsNot Nothing Then
                    pieces.Add(item)
                End If
            Next
            If pieces.Count = 0 Then Return Nothing
            Return ConstructGraphy(pieces.ToArray())
        End Function
    End Class
End Namespace

Namespace Global.RebarChange
    Partial Public Class CADCommGraphyClass
        ''' <summary>
        ''' Adds to BoundaryLinesList the outline of every group of joined blocks that closes an area, the largest first.
        ''' </summary>
        Public Shared Sub GetMaxClose(ByVal BoundaryLines As List(Of GraphicsBlock), ByVal BoundaryLinesList As List(Of GraphicsBlock))
            If BoundaryLines Is Nothing OrElse BoundaryLines.Count = 0 Then Exit Sub
            Dim data As New Global.GraphicsMathLib.GraphicsBlockDataClass
            data.DrawObj(BoundaryLines.ToArray())
            Dim closeObj As New Global.GraphicsMathLib.CloseClassNew
            closeObj.SetData(data.Tkeylist, data.BlockInfoDic)
            Dim ps() As Collection = Nothing, rePs() As Collection = Nothing
            closeObj.GetMaxCloseArea(ps, rePs)
            If ps Is Nothing Then Exit Sub
            For Each p As Collection In ps
                Dim union As UnionBlock = Nothing
                closeObj.UnionPsToUnion(p, union)
                If union IsNot Nothing Then BoundaryLinesList.Add(union)
            Next
        End Sub
    End Class
End Namespace
