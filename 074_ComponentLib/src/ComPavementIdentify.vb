' The pavement-slab recognition (道面识别) that 069 CADIntoLibIxreVik's pavement conversion (ComPavementClass) hands the
' drawing to, written from that caller and from what PavementChange reads of its records (PavementDataClass); the tree
' lacks it. The division lines of the pavement close the slabs (CADCommGraphyClass.GetCloseGraphy gives each smallest
' closed area); each corner of a slab takes the spot height (a text in metres) written at it, or at the far end of an
' elevation marker line that starts at it.
Imports CadLib

Namespace Global.RebarChange
    Public Class ComPavementIdentify
        Private floorName As String
        Private ply As String
        Private pickBoxMbr As MBRDoubleVar
        ''' <summary>The lines of the elevation layers (the spot heights' marker lines).</summary>
        Private bzLineList As List(Of GraphicsBlock)
        ''' <summary>The texts of the elevation layers (the spot heights).</summary>
        Private bzTextList As List(Of TextObjectBlock)
        ''' <summary>The lines and arcs of the division layers.</summary>
        Private graphyObjList As List(Of GraphicsBlock)

        Public Sub InitData(ByVal floorName As String, ByVal ply As String, ByVal pickBoxMbr As MBRDoubleVar, ByVal bzLineList As List(Of GraphicsBlock),
                            ByVal bzTextList As List(Of TextObjectBlock), ByVal graphyObjList As List(Of GraphicsBlock))
            Me.floorName = floorName
            Me.ply = ply
            Me.pickBoxMbr = pickBoxMbr
            Me.bzLineList = bzLineList
            Me.bzTextList = bzTextList
            Me.graphyObjList = graphyObjList
        End Sub

        ''' <summary>
        ''' The slabs that the division lines close, each with the floor type's name and thickness and the spot heights
        ''' of its corners. With a picked box only the slabs whose middle lies in it; with a picked point only the slab
        ''' that holds it.
        ''' </summary>
        Public Function PavementChangeMain(ByVal pickPoint As PointDouble) As List(Of PavementDataClass)
            Dim result As New List(Of PavementDataClass)
            For Each area As GraphicsBlock In CADCommGraphyClass.GetCloseGraphy(graphyObjList, False)
                Dim union As UnionBlock = TryCast(area, UnionBlock)
                If union Is Nothing Then Continue For
                If pickBoxMbr IsNot Nothing Then
                    Dim middle As PointDouble = ComponentMath.GetOriginPtByMbr(union.DblMbr)
                    If middle.X < pickBoxMbr.XMin OrElse middle.X > pickBoxMbr.XMax OrElse middle.Y < pickBoxMbr.YMin OrElse middle.Y > pickBoxMbr.YMax Then Continue For
                End If
                If Not ComponentMath.IsPtDblNothing(pickPoint) AndAlso Not Global.GraphicsMathLib.OverlayClass.IsPointInGraphy(union, pickPoint) Then Continue For
                Dim pavement As New PavementDataClass
                pavement.Obj = union
                pavement.FloorName = floorName
                pavement.Ply = ply
                For Each pt As PointDouble In GetCorners(union)
                    pavement.PointHeightDic(pt) = GetPointHeight(pt)
                Next
                result.Add(pavement)
            Next
            Return result
        End Function

        ''' <summary>The ends of the outline's segments where the outline turns (a point on a straight side is no corner).</summary>
        Private Function GetCorners(ByVal union As UnionBlock) As List(Of PointDouble)
            ' each end point with the directions of the segments that meet there
            Dim ends As New List(Of KeyValuePair(Of PointDouble, Double))
            For Each gr As GraphicsBlock In union.data
                If TypeOf gr Is PolyLineBlock Then
                    Dim ps() As PointDouble = CType(gr, PolyLineBlock).ps
                    For i As Integer = 0 To ps.Length - 2
                        Dim ang As Double = ComponentMath.GetLineAngle(ps(i), ps(i + 1)) Mod 180
                        ends.Add(New KeyValuePair(Of PointDouble, Double)(ps(i), ang))
                        ends.Add(New KeyValuePair(Of PointDouble, Double)(ps(i + 1), ang))
                    Next
                ElseIf TypeOf gr Is ArcBlock Then
                    Dim arcEnds() As PointDouble = Nothing
                    ComponentMath.GetArcTowPs(ComponentMath.GetOriginPtByMbr(gr.DblMbr), ComponentMath.GetRadiusByMbr(gr.DblMbr),
                                              360 - CType(gr, ArcBlock).EndAng, 360 - CType(gr, ArcBlock).StartAng, arcEnds)
                    ' an arc turns at each of its ends
                    ends.Add(New KeyValuePair(Of PointDouble, Double)(arcEnds(0), -1))
                    ends.Add(New KeyValuePair(Of PointDouble, Double)(arcEnds(1), -1))
                End If
            Next
            Dim corners As New List(Of PointDouble)
            For Each e In ends
                If corners.Any(Function(c) ComponentMath.IsSamePoint(c, e.Key)) Then Continue For
                Dim angles = ends.Where(Function(o) ComponentMath.IsSamePoint(o.Key, e.Key)).Select(Function(o) o.Value).ToList()
                Dim straight As Boolean = angles.Count = 2 AndAlso angles(0) >= 0 AndAlso
                    (Math.Abs(angles(0) - angles(1)) < 0.5 OrElse Math.Abs(angles(0) - angles(1)) > 179.5)   ' half a degree either way: chosen here
                If straight AndAlso FindHeightText(e.Key) Is Nothing Then Continue For
                corners.Add(e.Key)
            Next
            Return corners
        End Function

        ''' <summary>The spot height of a corner; Nothing when the drawing gives none.</summary>
        Private Function GetPointHeight(ByVal pt As PointDouble) As PavementDataClass.PointHeightData
            Dim text As TextObjectBlock = FindHeightText(pt)
            If text Is Nothing Then Return Nothing
            Return New PavementDataClass.PointHeightData With {.TextObj = text}
        End Function

        ''' <summary>
        ''' The height text of a point: where a marker line starts at the point, the text at its far end, else the text
        ''' at the point; "at" is within the text's height of its box, the nearest one winning. Only a number is a height.
        ''' </summary>
        Private Function FindHeightText(ByVal pt As PointDouble) As TextObjectBlock
            If bzLineList IsNot Nothing Then
                For Each gr As GraphicsBlock In bzLineList
                    If Not TypeOf gr Is PolyLineBlock Then Continue For
                    Dim ps() As PointDouble = CType(gr, PolyLineBlock).ps
                    If ps Is Nothing OrElse ps.Length < 2 Then Continue For
                    Dim farEnd As PointDouble
                    If ComponentMath.IsSamePoint(ps(0), pt) Then
                        farEnd = ps(ps.Length - 1)
                    ElseIf ComponentMath.IsSamePoint(ps(ps.Length - 1), pt) Then
                        farEnd = ps(0)
                    Else
                        Continue For
                    End If
                    Dim atEnd As TextObjectBlock = NearestText(farEnd)
                    If atEnd IsNot Nothing Then Return atEnd
                Next
            End If
            Return NearestText(pt)
        End Function

        Private Function NearestText(ByVal pt As PointDouble) As TextObjectBlock
            If bzTextList Is Nothing Then Return Nothing
            Dim best As TextObjectBlock = Nothing
            Dim bestDist As Double = 0
            For Each text As TextObjectBlock In bzTextList
                Dim value As Double
                If text.TextStr Is Nothing OrElse Not Double.TryParse(text.TextStr.Trim(), value) Then Continue For
                Dim box As MBRDoubleVar = text.DblMbr
                Dim dist As Double, size As Double
                If box IsNot Nothing AndAlso box.XMax > box.XMin Then
                    Dim dx As Double = Math.Max(0, Math.Max(box.XMin - pt.X, pt.X - box.XMax))
                    Dim dy As Double = Math.Max(0, Math.Max(box.YMin - pt.Y, pt.Y - box.YMax))
                    dist = Math.Sqrt(dx * dx + dy * dy)
                    size = Math.Min(box.XMax - box.XMin, box.YMax - box.YMin)
                Else
                    dist = ComponentMath.CalcDistance(pt, New PointDouble(text.X, text.Y))
                    size = text.TextSize
                End If
                If dist > size Then Continue For
                If best Is Nothing OrElse dist < bestDist Then
                    best = text
                    bestDist = dist
                End If
            Next
            Return best
        End Function
    End Class
End Namespace
