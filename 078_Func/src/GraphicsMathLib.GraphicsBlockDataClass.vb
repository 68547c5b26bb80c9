' Written from its callers (003 CxGeometryLib, and in 015, 017, 027, 031, 055, 056, 058, 059): the drawing data
' that the closed-area search CloseClassNew reads. It holds the lines and arcs in memory, each under a key of its
' own, where GirderBreakClass draws them onto a layer of a CadCore.
Imports CadLib

Namespace Global.GraphicsMathLib

    ''' <summary>One drawn line or arc: the block, the member type it stands for and that member's width.</summary>
    Public Class BlockInfo
        Public obj As GraphicsBlock
        ''' <summary>The type given when the block was drawn (callers pass a member id times 10, or 0).</summary>
        Public type As Integer
        ''' <summary>The member's width; CloseClassNew.TransformIntOutClose offsets by half of it.</summary>
        Public width As Double
    End Class

    ''' <summary>
    ''' 图元数据：lines and arcs kept in memory under keys 1, 2, 3, … (Tkeylist in drawing order, BlockInfoDic by
    ''' key). A polyline of several points stays one block; a union is drawn member by member.
    ''' </summary>
    Public Class GraphicsBlockDataClass
        Public BlockInfoDic As New Dictionary(Of Integer, BlockInfo)
        Public Tkeylist As New List(Of Integer)
        Private nextKey As Integer = 1

        ''' <summary>Draws every block of the array with type 0; Nothing entries and a Nothing array are skipped.</summary>
        Public Sub DrawObj(ByVal objs As GraphicsBlock())
            If objs Is Nothing Then Exit Sub
            For Each obj As GraphicsBlock In objs
                DrawObj(obj, 0)
            Next
        End Sub

        Public Sub DrawObj(ByVal obj As GraphicsBlock, ByVal type As Integer)
            DrawObj(obj, type, 0)
        End Sub

        Public Sub DrawObj(ByVal obj As GraphicsBlock, ByVal type As Integer, ByVal width As Double)
            If obj Is Nothing Then Exit Sub
            If TypeOf obj Is UnionBlock Then
                For Each item As GraphicsBlock In CType(obj, UnionBlock).data
                    DrawObj(item, type, width)
                Next
            ElseIf TypeOf obj Is PolyLineBlock OrElse TypeOf obj Is ArcBlock Then
                Dim info As New BlockInfo
                info.obj = obj
                info.type = type
                info.width = width
                BlockInfoDic.Add(nextKey, info)
                Tkeylist.Add(nextKey)
                nextKey += 1
            End If
        End Sub

        Public Sub DrawLine(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble)
            DrawLine(pt1, pt2, 0, 0)
        End Sub

        Public Sub DrawLine(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal type As Integer)
            DrawLine(pt1, pt2, type, 0)
        End Sub

        Public Sub DrawLine(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal type As Integer, ByVal width As Double)
            DrawObj(LayerObjectClass.ConstructGraphy(pt1, pt2), type, width)
        End Sub

        ''' <summary>An arc counter-clockwise from StartAngle to EndAngle (degrees, as LayerObjectClass.ConstructGraphy takes them).</summary>
        Public Sub DrawArc(ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double)
            DrawArc(OriginPt, Radius, StartAngle, EndAngle, 0, 0)
        End Sub

        Public Sub DrawArc(ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal type As Integer)
            DrawArc(OriginPt, Radius, StartAngle, EndAngle, type, 0)
        End Sub

        Public Sub DrawArc(ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal type As Integer, ByVal width As Double)
            If ComponentMath.IsPtDblNothing(OriginPt) Then ComponentMath.ConstructPointdouble(OriginPt)
            DrawObj(LayerObjectClass.ConstructGraphy(OriginPt, Radius, StartAngle, EndAngle), type, width)
        End Sub

        ''' <summary>
        ''' Removes every block that repeats an earlier one: a line with the same two ends (either way round), an arc
        ''' with the same centre, radius and ends. The earlier block and its key stay.
        ''' </summary>
        Public Sub DelSameObj()
            Dim kept As New List(Of Integer)
            For Each key As Integer In Tkeylist.ToArray()
                Dim obj As GraphicsBlock = BlockInfoDic(key).obj
                Dim same As Boolean = False
                For Each k As Integer In kept
                    If IsSameObj(BlockInfoDic(k).obj, obj) Then
                        same = True
                        Exit For
                    End If
                Next
                If same Then
                    BlockInfoDic.Remove(key)
                    Tkeylist.Remove(key)
                Else
                    kept.Add(key)
                End If
            Next
        End Sub

        Private Shared Function IsSameObj(ByVal a As GraphicsBlock, ByVal b As GraphicsBlock) As Boolean
            If a.GetType() IsNot b.GetType() Then Return False
            If TypeOf a Is PolyLineBlock Then
                Dim pa() As PointDouble = CType(a, PolyLineBlock).ps
                Dim pb() As PointDouble = CType(b, PolyLineBlock).ps
                If pa Is Nothing OrElse pb Is Nothing OrElse pa.Length <> pb.Length Then Return False
                Dim forward As Boolean = True, backward As Boolean = True
                For i As Integer = 0 To pa.Length - 1
                    If Not ComponentMath.IsSamePoint(pa(i), pb(i)) Then forward = False
                    If Not ComponentMath.IsSamePoint(pa(i), pb(pb.Length - 1 - i)) Then backward = False
                Next
                Return forward OrElse backward
            End If
            ' arcs: same circle and the same two ends
            If Not ComponentMath.IsSamePoint(ComponentMath.GetOriginPtByMbr(a.DblMbr), ComponentMath.GetOriginPtByMbr(b.DblMbr)) Then Return False
            If Math.Abs(ComponentMath.GetRadiusByMbr(a.DblMbr) - ComponentMath.GetRadiusByMbr(b.DblMbr)) > 1 Then Return False
            Dim a1, a2, b1, b2 As PointDouble
            a.GetBegEndPoint(a1, a2)
            b.GetBegEndPoint(b1, b2)
            Return ComponentMath.IsSamePoint(a1, b1) AndAlso ComponentMath.IsSamePoint(a2, b2)
        End Function

        ''' <summary>
        ''' The keys of the blocks whose boxes meet the box given; False, with keys Nothing, when there is none.
        ''' </summary>
        Public Function GetLayerObj(ByVal xmin As Double, ByVal ymin As Double, ByVal xmax As Double, ByVal ymax As Double, ByRef keys As Integer()) As Boolean
            Dim found As New List(Of Integer)
            For Each key As Integer In Tkeylist
                Dim m As MBRDoubleVar = BlockInfoDic(key).obj.DblMbr
                If m.XMax >= xmin AndAlso m.XMin <= xmax AndAlso m.YMax >= ymin AndAlso m.YMin <= ymax Then found.Add(key)
            Next
            keys = If(found.Count = 0, Nothing, found.ToArray())
            Return found.Count > 0
        End Function
    End Class
End Namespace
