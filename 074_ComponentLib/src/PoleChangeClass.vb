' The column recognition (柱识别) that 069 CADIntoLibIxreVik's column conversion (ComPoleClass) hands the drawing to,
' written from that caller and from what ComPoleClass and ComPoleChangeClass read of its results (pole); the tree lacks
' it. A column is a closed outline that the lines of the outline layers close (CADCommGraphyClass.GetCloseGraphy);
' its name is the label of the label layers written in it, at the end of a leader line that starts at it, or next to
' it; a label names a column only when it starts with one of the column marks given (KZ, LZ ...).
Imports CadLib
Imports System.Text.RegularExpressions

Namespace Global.RebarChange
    Public Class PoleChangeClass
        ''' <summary>The texts of the label layers; after ComPole, those that name no column.</summary>
        Public bzTextList As List(Of TextObjectBlock)
        ''' <summary>The lines of the label layers (the leaders).</summary>
        Private bzLineList As List(Of GraphicsBlock)
        ''' <summary>The lines and arcs of the outline layers.</summary>
        Private graphyObjList As List(Of GraphicsBlock)
        ''' <summary>The column marks a label starts with.</summary>
        Private keys As List(Of String)

        Private Shared ReadOnly sizeRegex As New Regex("(\d+)\s*(×|X|x|\*)\s*(\d+)")

        Public Sub Init(ByVal bzTextList As List(Of TextObjectBlock), ByVal bzLineList As List(Of GraphicsBlock), ByVal graphyObjList As List(Of GraphicsBlock),
                        ByVal keys As List(Of String), ByVal isChange As Boolean, ByVal defName As String)
            Me.bzTextList = If(bzTextList, New List(Of TextObjectBlock))
            Me.bzLineList = bzLineList
            Me.graphyObjList = graphyObjList
            Me.keys = keys
            ' isChange (make columns with no label) and defName (their name) are the conversion's (ComPoleChangeClass) to
            ' use: the pile and footing windows pass False here and give theirs to the conversion
        End Sub

        ''' <summary>
        ''' Adds the columns of the drawing to polesDataList (with a picked point only the column that holds it), each with
        ''' its label; the labels used leave bzTextList.
        ''' </summary>
        Public Sub ComPole(ByVal pickPoint As PointDouble, ByVal polesDataList As List(Of pole))
            Dim poles As New List(Of pole)
            For Each area As GraphicsBlock In CADCommGraphyClass.GetCloseGraphy(graphyObjList, False)
                If Not ComponentMath.IsPtDblNothing(pickPoint) AndAlso Not Global.GraphicsMathLib.OverlayClass.IsPointInGraphy(area, pickPoint) Then Continue For
                poles.Add(New pole With {.graphyObj = AsCircle(area)})
            Next
            If poles.Count = 0 Then Return

            ' each label names the column it is nearest to; a column named twice keeps the nearer label
            Dim dists As New Dictionary(Of pole, Double)
            For Each text As TextObjectBlock In bzTextList
                If Not IsPoleName(text.TextStr) Then Continue For
                Dim dist As Double
                Dim target As pole = FindPole(text, poles, dist)
                If target Is Nothing Then Continue For
                If target.zBzStr IsNot Nothing AndAlso dists(target) <= dist Then Continue For
                target.zBzStr = text
                dists(target) = dist
            Next

            For Each p As pole In poles
                ' an unlabelled column is kept too: whether it is made, and under which name, is the conversion's choice
                ' (ComPoleChangeClass: IsZHNOName and the default name), where the pile and footing windows give theirs
                If p.zBzStr IsNot Nothing Then
                    bzTextList.Remove(p.zBzStr)
                    Dim size As Match = sizeRegex.Match(p.zBzStr.TextStr)
                    If size.Success Then
                        p.widh = CDbl(size.Groups(1).Value)
                        p.height = CDbl(size.Groups(3).Value)
                    End If
                End If
                polesDataList.Add(p)
            Next
        End Sub

        ''' <summary>
        ''' A round outline (arcs of one circle close it) as that circle (EllipseBlock), which the conversion places as a
        ''' round column or pile (ComPoleChangeClass.DrawCirclePole) and measures by its box (ComPoleClass); any other
        ''' outline as it is.
        ''' </summary>
        Private Shared Function AsCircle(ByVal area As GraphicsBlock) As GraphicsBlock
            Dim union As UnionBlock = TryCast(area, UnionBlock)
            If union Is Nothing OrElse union.data.Count = 0 Then Return area
            Dim first As MBRDoubleVar = Nothing
            For Each g As Object In union.data
                If Not TypeOf g Is ArcBlock Then Return area
                Dim box As MBRDoubleVar = CType(g, ArcBlock).DblMbr
                If first Is Nothing Then first = box
                ' the same box within 1 (chosen here)
                If Math.Abs(box.XMin - first.XMin) > 1 OrElse Math.Abs(box.YMin - first.YMin) > 1 OrElse
                   Math.Abs(box.XMax - first.XMax) > 1 OrElse Math.Abs(box.YMax - first.YMax) > 1 Then Return area
            Next
            Return LayerObjectClass.ConstructGraphy(ComponentMath.GetOriginPtByMbr(first), ComponentMath.GetRadiusByMbr(first))
        End Function

        Private Function IsPoleName(ByVal str As String) As Boolean
            If String.IsNullOrWhiteSpace(str) Then Return False
            Dim marks As List(Of String) = If(keys, New List(Of String)).Select(Function(k) If(k, "").Trim()).Where(Function(k) k <> "").ToList()
            If marks.Count = 0 Then Return True
            Return marks.Any(Function(k) str.Trim().StartsWith(k, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>
        ''' The column a label names: the one that holds it, else the one a leader runs to from it, else the nearest one
        ''' within its larger side (chosen here); dist is how far the label lies from it.
        ''' </summary>
        Private Function FindPole(ByVal text As TextObjectBlock, ByVal poles As List(Of pole), ByRef dist As Double) As pole
            Dim textPt As PointDouble = TextMiddle(text)
            For Each p As pole In poles
                If Global.GraphicsMathLib.OverlayClass.IsPointInGraphy(p.graphyObj, textPt) Then
                    dist = 0
                    Return p
                End If
            Next
            If bzLineList IsNot Nothing Then
                For Each gr As GraphicsBlock In bzLineList
                    If Not TypeOf gr Is PolyLineBlock Then Continue For
                    Dim ps() As PointDouble = CType(gr, PolyLineBlock).ps
                    If ps Is Nothing OrElse ps.Length < 2 Then Continue For
                    For Each ends In {(ps(0), ps(ps.Length - 1)), (ps(ps.Length - 1), ps(0))}
                        If TextDistance(text, ends.Item1) > text.TextSize Then Continue For
                        For Each p As pole In poles
                            If BoxDistance(p.graphyObj.DblMbr, ends.Item2) <= text.TextSize Then
                                dist = 0
                                Return p
                            End If
                        Next
                    Next
                Next
            End If
            Dim best As pole = Nothing
            For Each p As pole In poles
                Dim box As MBRDoubleVar = p.graphyObj.DblMbr
                Dim d As Double = BoxDistance(box, textPt)
                If d > Math.Max(box.XMax - box.XMin, box.YMax - box.YMin) Then Continue For
                If best Is Nothing OrElse d < dist Then
                    best = p
                    dist = d
                End If
            Next
            Return best
        End Function

        Friend Shared Function TextMiddle(ByVal text As TextObjectBlock) As PointDouble
            Dim box As MBRDoubleVar = text.DblMbr
            If box IsNot Nothing AndAlso box.XMax > box.XMin Then Return ComponentMath.GetOriginPtByMbr(box)
            Return New PointDouble(text.X, text.Y)
        End Function

        ''' <summary>How far the point lies from the label: from its box, or from its insertion point when it has none.</summary>
        Friend Shared Function TextDistance(ByVal text As TextObjectBlock, ByVal pt As PointDouble) As Double
            Dim box As MBRDoubleVar = text.DblMbr
            If box IsNot Nothing AndAlso box.XMax > box.XMin Then Return BoxDistance(box, pt)
            Return ComponentMath.CalcDistance(pt, New PointDouble(text.X, text.Y))
        End Function

        ''' <summary>How far the point lies from the box (0 inside it).</summary>
        Friend Shared Function BoxDistance(ByVal box As MBRDoubleVar, ByVal pt As PointDouble) As Double
            If box Is Nothing OrElse box.XMax < box.XMin Then Return Double.MaxValue
            Dim dx As Double = Math.Max(0, Math.Max(box.XMin - pt.X, pt.X - box.XMax))
            Dim dy As Double = Math.Max(0, Math.Max(box.YMin - pt.Y, pt.Y - box.YMax))
            Return Math.Sqrt(dx * dx + dy * dy)
        End Function
    End Class
End Namespace
