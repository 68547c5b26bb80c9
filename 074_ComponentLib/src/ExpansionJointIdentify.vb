' The joint recognition (分隔缝识别) that 069 CADIntoLibIxreVik's expansion-joint conversion (ExpansionJointRecognition) hands the
' joint layers of the drawing and the slabs of the model to, written from that caller and from what ExpansionJointChange
' and the preview (ExpansionJointPreviewFrm) read of its results; the tree lacks it. Each joint line is cut where it
' leaves a slab and where it crosses an edge or crease of the slab; each piece that lies on a slab becomes a joint with the
' slab's height (mm) at its two ends: along the edge an end lies on, else weighted by the distance to the slab's edge points.
' The tolerance (1 mm), the 16 chords of an arc, the 2% of a radius and the inverse-square weighting are chosen here.
Imports CadLib

Namespace Global.RebarChange
    Public Class ExpansionJointIdentify
        ''' <summary>How near (mm) two points, or a point and a line, count as one.</summary>
        Private Const Tolerance As Double = 1

        Private layerDatas As List(Of LayerDataClass)
        Private floorSlabShapeDatas As List(Of FloorSlabShapeDataClass)
        Private useLineIds As List(Of Integer)
        Private EJGraphyDataDic As Dictionary(Of Integer, ExpansionJointGraphyDataClass)

        ''' <summary>The lists are the caller's: the recognition fills useLineIds and EJGraphyDataDic.</summary>
        Public Sub InitData(ByVal layerDatas As List(Of LayerDataClass), ByVal floorSlabShapeDatas As List(Of FloorSlabShapeDataClass),
                            ByVal useLineIds As List(Of Integer), ByVal EJGraphyDataDic As Dictionary(Of Integer, ExpansionJointGraphyDataClass))
            Me.layerDatas = layerDatas
            Me.floorSlabShapeDatas = floorSlabShapeDatas
            Me.useLineIds = useLineIds
            Me.EJGraphyDataDic = EJGraphyDataDic
        End Sub

        ''' <summary>
        ''' One record per layer that gives joints, with the layer's joint type and colour and its pieces on the slabs.
        ''' Every line met (each segment of a polyline) goes into EJGraphyDataDic under a running id; the ids of the lines
        ''' that gave a joint go into useLineIds.
        ''' </summary>
        Public Function ExpansionJointChangeMain() As List(Of ExpansionJointDataClass)
            Dim result As New List(Of ExpansionJointDataClass)
            Dim lineId As Integer = If(EJGraphyDataDic.Count = 0, 0, EJGraphyDataDic.Keys.Max())
            For Each layerData As LayerDataClass In layerDatas
                Dim joint As New ExpansionJointDataClass
                joint.typeName = layerData.ExpansionJointName
                joint.color = layerData.ChangeColor
                For Each obj As GraphicsBlock In layerData.objs
                    For Each part As GraphicsBlock In GetParts(obj)
                        lineId += 1
                        EJGraphyDataDic(lineId) = New ExpansionJointGraphyDataClass With {.Obj = part}
                        Dim pieces As New List(Of SlabShapeDataClass)
                        For Each slab As FloorSlabShapeDataClass In floorSlabShapeDatas
                            For Each piece As SlabShapeDataClass In CutBySlab(part, slab)
                                ' a piece on the edge that two slabs share is taken once, from the first slab
                                If pieces.Any(Function(p) IsOnPiece(piece, p)) Then Continue For
                                pieces.Add(piece)
                            Next
                        Next
                        If pieces.Count = 0 Then Continue For
                        joint.slabShapeDatas.AddRange(pieces)
                        useLineIds.Add(lineId)
                    Next
                Next
                If joint.slabShapeDatas.Count > 0 Then result.Add(joint)
            Next
            Return result
        End Function

        ''' <summary>The straight segments and arcs of a drawing object.</summary>
        Private Shared Function GetParts(ByVal obj As GraphicsBlock) As List(Of GraphicsBlock)
            Dim parts As New List(Of GraphicsBlock)
            If TypeOf obj Is PolyLineBlock Then
                Dim ps() As PointDouble = CType(obj, PolyLineBlock).ps
                If ps Is Nothing OrElse ps.Length < 2 Then Return parts
                If ps.Length = 2 Then
                    parts.Add(obj)
                Else
                    For i As Integer = 0 To ps.Length - 2
                        parts.Add(LayerObjectClass.ConstructGraphy(ps(i), ps(i + 1)))
                    Next
                End If
            ElseIf TypeOf obj Is ArcBlock Then
                parts.Add(obj)
            ElseIf TypeOf obj Is UnionBlock Then
                For Each child As GraphicsBlock In CType(obj, UnionBlock).data
                    parts.AddRange(GetParts(child))
                Next
            End If
            Return parts
        End Function

        ''' <summary>The pieces of the line or arc that lie on the slab, each with the slab's height at its ends.</summary>
        Private Shared Function CutBySlab(ByVal part As GraphicsBlock, ByVal slab As FloorSlabShapeDataClass) As List(Of SlabShapeDataClass)
            Dim pieces As New List(Of SlabShapeDataClass)
            If slab.Obj Is Nothing Then Return pieces
            Dim outline As List(Of PointDouble()) = Flatten(slab.Obj)
            If outline.Count = 0 Then Return pieces

            If TypeOf part Is ArcBlock Then
                ' an arc is kept whole when its middle lies on the slab
                Dim arcPs As List(Of PointDouble) = ArcPoints(CType(part, ArcBlock), 2)
                If IsInside(outline, arcPs(1)) Then pieces.Add(NewPiece(part, arcPs(0), arcPs(2), slab))
                Return pieces
            End If
            If Not TypeOf part Is PolyLineBlock Then Return pieces

            Dim ps() As PointDouble = CType(part, PolyLineBlock).ps
            Dim a As PointDouble = ps(0), b As PointDouble = ps(ps.Length - 1)
            Dim len As Double = ComponentMath.CalcDistance(a, b)
            If len < Tolerance Then Return pieces

            ' where the line meets the slab's outline and its edges or creases
            Dim cuts As New List(Of PointDouble())(outline)
            For Each edge As SlabShapeDataClass In slab.slabShapeDatas
                If edge.obj IsNot Nothing Then cuts.AddRange(Flatten(edge.obj))
            Next
            Dim ts As New List(Of Double) From {0, 1}
            For Each seg As PointDouble() In cuts
                Dim t As Double
                If SegmentCross(a, b, seg(0), seg(1), t) Then ts.Add(t)
                ' the ends of an edge that runs along the line
                For Each pt As PointDouble In seg
                    If Global.ComponentLib.CADComponentMath.PointToSegment(pt, a, b) < Tolerance Then ts.Add(Projection(pt, a, b))
                Next
            Next
            ts = ts.Where(Function(t) t >= 0 AndAlso t <= 1).OrderBy(Function(t) t).ToList()

            Dim t0 As Double = 0
            For Each t1 As Double In ts
                If (t1 - t0) * len < Tolerance Then Continue For
                If IsInside(outline, PointAt(a, b, (t0 + t1) / 2)) Then
                    Dim p0 As PointDouble = PointAt(a, b, t0), p1 As PointDouble = PointAt(a, b, t1)
                    Dim pieceObj As GraphicsBlock = If(t0 = 0 AndAlso t1 = 1, part, LayerObjectClass.ConstructGraphy(p0, p1))
                    pieces.Add(NewPiece(pieceObj, p0, p1, slab))
                End If
                t0 = t1
            Next
            Return pieces
        End Function

        Private Shared Function NewPiece(ByVal obj As GraphicsBlock, ByVal p0 As PointDouble, ByVal p1 As PointDouble, ByVal slab As FloorSlabShapeDataClass) As SlabShapeDataClass
            Dim piece As New SlabShapeDataClass
            piece.obj = obj
            piece.ptDataDic(p0) = GetHeight(slab, p0)
            piece.ptDataDic(p1) = GetHeight(slab, p1)
            Return piece
        End Function

        ''' <summary>Whether both ends of the piece lie on the other piece.</summary>
        Private Shared Function IsOnPiece(ByVal piece As SlabShapeDataClass, ByVal other As SlabShapeDataClass) As Boolean
            Dim ends As List(Of PointDouble) = other.ptDataDic.Keys.ToList()
            If ends.Count < 2 Then Return False
            Return piece.ptDataDic.Keys.All(Function(pt) Global.ComponentLib.CADComponentMath.PointToSegment(pt, ends(0), ends(1)) < Tolerance)
        End Function

        ''' <summary>
        ''' The slab's height at the point: along the edge or crease the point lies on (between the heights at its ends), else
        ''' the heights of the edges' end points weighted by the inverse square of their distance; 0 for a slab with no edges.
        ''' </summary>
        Private Shared Function GetHeight(ByVal slab As FloorSlabShapeDataClass, ByVal pt As PointDouble) As Double
            For Each edge As SlabShapeDataClass In slab.slabShapeDatas
                Dim ends As List(Of PointDouble) = edge.ptDataDic.Keys.ToList()
                If ends.Count < 2 Then Continue For
                Dim h0 As Double = edge.ptDataDic(ends(0)), h1 As Double = edge.ptDataDic(ends(1))
                Dim ratio As Double
                If TypeOf edge.obj Is ArcBlock Then
                    Dim arc As ArcBlock = CType(edge.obj, ArcBlock)
                    Dim center As PointDouble = ComponentMath.GetOriginPtByMbr(arc.DblMbr)
                    Dim radius As Double = ComponentMath.GetRadiusByMbr(arc.DblMbr)
                    If Math.Abs(ComponentMath.CalcDistance(center, pt) - radius) >= Tolerance Then Continue For
                    ' on the circle: on the arc when near one of its chords (a chord lies within 2% of the radius of it)
                    If Flatten(arc).Min(Function(seg) Global.ComponentLib.CADComponentMath.PointToSegment(pt, seg(0), seg(1))) >= radius * 0.02 + Tolerance Then Continue For
                    Dim d0 As Double = ComponentMath.CalcDistance(pt, ends(0)), d1 As Double = ComponentMath.CalcDistance(pt, ends(1))
                    ratio = If(d0 + d1 = 0, 0, d0 / (d0 + d1))
                Else
                    If Global.ComponentLib.CADComponentMath.PointToSegment(pt, ends(0), ends(1)) >= Tolerance Then Continue For
                    ratio = Projection(pt, ends(0), ends(1))
                End If
                Return h0 + (h1 - h0) * ratio
            Next
            Dim weightSum As Double = 0, heightSum As Double = 0
            For Each edge As SlabShapeDataClass In slab.slabShapeDatas
                For Each kv As KeyValuePair(Of PointDouble, Double) In edge.ptDataDic
                    Dim d As Double = ComponentMath.CalcDistance(pt, kv.Key)
                    If d < Tolerance Then Return kv.Value
                    weightSum += 1 / (d * d)
                    heightSum += kv.Value / (d * d)
                Next
            Next
            Return If(weightSum = 0, 0, heightSum / weightSum)
        End Function

        ''' <summary>The straight segments of an outline; an arc as 16 chords.</summary>
        Private Shared Function Flatten(ByVal obj As GraphicsBlock) As List(Of PointDouble())
            Dim segs As New List(Of PointDouble())
            If TypeOf obj Is PolyLineBlock Then
                Dim ps() As PointDouble = CType(obj, PolyLineBlock).ps
                If ps IsNot Nothing Then
                    For i As Integer = 0 To ps.Length - 2
                        segs.Add({ps(i), ps(i + 1)})
                    Next
                End If
            ElseIf TypeOf obj Is ArcBlock Then
                Dim ps As List(Of PointDouble) = ArcPoints(CType(obj, ArcBlock), 16)
                For i As Integer = 0 To ps.Count - 2
                    segs.Add({ps(i), ps(i + 1)})
                Next
            ElseIf TypeOf obj Is UnionBlock Then
                For Each child As GraphicsBlock In CType(obj, UnionBlock).data
                    segs.AddRange(Flatten(child))
                Next
            End If
            Return segs
        End Function

        ''' <summary>count + 1 points along the arc from its start to its end (angles as ComponentMath.GetArcTowPs takes them).</summary>
        Private Shared Function ArcPoints(ByVal arc As ArcBlock, ByVal count As Integer) As List(Of PointDouble)
            Dim center As PointDouble = ComponentMath.GetOriginPtByMbr(arc.DblMbr)
            Dim radius As Double = ComponentMath.GetRadiusByMbr(arc.DblMbr)
            Dim startAng As Double = 360 - arc.EndAng, endAng As Double = 360 - arc.StartAng
            Dim sweep As Double = (endAng - startAng + 720) Mod 360
            If sweep = 0 Then sweep = 360
            Dim ps As New List(Of PointDouble)
            For i As Integer = 0 To count
                Dim ang As Double = (startAng + sweep * i / count) * Math.PI / 180
                ps.Add(New PointDouble(center.X + Math.Cos(ang) * radius, center.Y + Math.Sin(ang) * radius))
            Next
            Return ps
        End Function

        ''' <summary>Whether the point lies in the closed outline or on it.</summary>
        Private Shared Function IsInside(ByVal outline As List(Of PointDouble()), ByVal pt As PointDouble) As Boolean
            Dim inside As Boolean = False
            For Each seg As PointDouble() In outline
                If Global.ComponentLib.CADComponentMath.PointToSegment(pt, seg(0), seg(1)) < Tolerance Then Return True
                If (seg(0).Y > pt.Y) <> (seg(1).Y > pt.Y) Then
                    Dim x As Double = seg(0).X + (pt.Y - seg(0).Y) * (seg(1).X - seg(0).X) / (seg(1).Y - seg(0).Y)
                    If x > pt.X Then inside = Not inside
                End If
            Next
            Return inside
        End Function

        ''' <summary>Where (t along a-b, 0 to 1) the segment a-b crosses the segment c-d; False when they are parallel or miss.</summary>
        Private Shared Function SegmentCross(ByVal a As PointDouble, ByVal b As PointDouble, ByVal c As PointDouble, ByVal d As PointDouble, ByRef t As Double) As Boolean
            Dim rx As Double = b.X - a.X, ry As Double = b.Y - a.Y
            Dim sx As Double = d.X - c.X, sy As Double = d.Y - c.Y
            Dim den As Double = rx * sy - ry * sx
            If Math.Abs(den) < 0.000000001 * Math.Sqrt(rx * rx + ry * ry) * Math.Sqrt(sx * sx + sy * sy) OrElse den = 0 Then Return False
            t = ((c.X - a.X) * sy - (c.Y - a.Y) * sx) / den
            Dim u As Double = ((c.X - a.X) * ry - (c.Y - a.Y) * rx) / den
            Return t >= 0 AndAlso t <= 1 AndAlso u >= 0 AndAlso u <= 1
        End Function

        Private Shared Function PointAt(ByVal a As PointDouble, ByVal b As PointDouble, ByVal t As Double) As PointDouble
            Return New PointDouble(a.X + (b.X - a.X) * t, a.Y + (b.Y - a.Y) * t)
        End Function

        ''' <summary>How far along a-b (0 to 1) the foot of the point lies.</summary>
        Private Shared Function Projection(ByVal p As PointDouble, ByVal a As PointDouble, ByVal b As PointDouble) As Double
            Dim dx As Double = b.X - a.X, dy As Double = b.Y - a.Y
            Dim len2 As Double = dx * dx + dy * dy
            If len2 = 0 Then Return 0
            Return Math.Max(0, Math.Min(1, ((p.X - a.X) * dx + (p.Y - a.Y) * dy) / len2))
        End Function
    End Class
End Namespace
