' Members that 013 DigitalModelingLib (the street-lamp conversion, StreerLampChangeMainForm) calls on
' GraphicsMathLib.ComponentMath, GraphicsMathLib.LayerObjectClass and RebarChange.CADCommGraphyClass and the tree
' lacks, written from those calls.
Imports CadLib

Namespace Global.GraphicsMathLib
    Partial Public Class ComponentMath
        ''' <summary>MinPointToX that carries a second array (the points' ids) along in the same order.</summary>
        Public Overloads Shared Sub MinPointToX(ByRef ps() As PointDouble, ByRef ids() As Integer)
            If ps Is Nothing OrElse ids Is Nothing Then Exit Sub
            For i As Integer = 0 To ps.Length - 2
                For j As Integer = i + 1 To ps.Length - 1
                    If Math.Abs(ps(i).X - ps(j).X) < 0.1 Then
                        If ps(i).Y > ps(j).Y Then SwapAt(ps, ids, i, j)
                    ElseIf ps(i).X > ps(j).X Then
                        SwapAt(ps, ids, i, j)
                    End If
                Next
            Next
        End Sub

        ''' <summary>MinPointToY that carries a second array (the points' ids) along in the same order.</summary>
        Public Overloads Shared Sub MinPointToY(ByRef ps() As PointDouble, ByRef ids() As Integer)
            If ps Is Nothing OrElse ids Is Nothing Then Exit Sub
            For i As Integer = 0 To ps.Length - 2
                For j As Integer = i + 1 To ps.Length - 1
                    If Math.Abs(ps(i).Y - ps(j).Y) < 0.1 Then
                        If ps(i).X > ps(j).X Then SwapAt(ps, ids, i, j)
                    ElseIf ps(i).Y > ps(j).Y Then
                        SwapAt(ps, ids, i, j)
                    End If
                Next
            Next
        End Sub

        Private Shared Sub SwapAt(ByVal ps() As PointDouble, ByVal ids() As Integer, ByVal i As Integer, ByVal j As Integer)
            Dim tempPt As PointDouble = ps(i) : ps(i) = ps(j) : ps(j) = tempPt
            Dim tempId As Integer = ids(i) : ids(i) = ids(j) : ids(j) = tempId
        End Sub

        ''' <summary>
        ''' The least distance from the point to the graphic: to each segment of a line, to the ends of an arc, to the
        ''' nearest member of a union. Double.MaxValue for no graphic.
        ''' </summary>
        Public Shared Function GetPtToObjMinLen(ByVal pt As PointDouble, ByVal obj As GraphicsBlock) As Double
            Dim minLen As Double = Double.MaxValue
            If TypeOf obj Is PolyLineBlock Then
                Dim ps() As PointDouble = DirectCast(obj, PolyLineBlock).ps
                If ps IsNot Nothing Then
                    For i As Integer = 0 To ps.Length - 2
                        minLen = Math.Min(minLen, GetMinPtToLine(pt, ps(i), ps(i + 1)))
                    Next
                End If
            ElseIf TypeOf obj Is ArcBlock Then
                Dim cpt(1) As PointDouble
                Dim origin As PointDouble = GetOriginPtByMbr(obj.DblMbr)
                Dim r As Double = GetRadiusByMbr(obj.DblMbr)
                GetArcTowPs(origin, r, 360 - DirectCast(obj, ArcBlock).EndAng, 360 - DirectCast(obj, ArcBlock).StartAng, cpt)
                minLen = Math.Min(CalcDistance(pt, cpt(0)), CalcDistance(pt, cpt(1)))
            ElseIf TypeOf obj Is UnionBlock Then
                Dim union As UnionBlock = DirectCast(obj, UnionBlock)
                For i As Integer = 1 To union.data.Count
                    minLen = Math.Min(minLen, GetPtToObjMinLen(pt, union.data(i)))
                Next
            End If
            Return minLen
        End Function
    End Class

    Partial Public Class LayerObjectClass
        ''' <summary>
        ''' The line lengthened by len at both ends (an arc: by len of its length at both ends); any other graphic is
        ''' given back as it is.
        ''' </summary>
        Public Shared Function GetExtendLineArc(ByVal obj As GraphicsBlock, ByVal len As Double) As GraphicsBlock
            If TypeOf obj Is PolyLineBlock Then
                Dim ps() As PointDouble = DirectCast(obj, PolyLineBlock).ps
                If ps Is Nothing OrElse ps.Length < 2 Then Return obj
                Dim p0 As PointDouble = ps(0), p1 As PointDouble = ps(ps.Length - 1)
                Return ConstructGraphy(ComponentMath.GetExtendPt(p1, p0, len), ComponentMath.GetExtendPt(p0, p1, len))
            ElseIf TypeOf obj Is ArcBlock Then
                Dim arc As ArcBlock = DirectCast(obj, ArcBlock)
                Dim origin As PointDouble = ComponentMath.GetOriginPtByMbr(arc.DblMbr)
                Dim r As Double = ComponentMath.GetRadiusByMbr(arc.DblMbr)
                If r <= 0 Then Return obj
                Dim d As Double = len / r * 180 / Math.PI
                Return ConstructGraphy(origin, r, 360 - arc.EndAng - d, 360 - arc.StartAng + d)
            End If
            Return obj
        End Function
    End Class
End Namespace

Namespace Global.RebarChange
    Partial Public Class CADCommGraphyClass
        ''' <summary>The rectangle of the box as a union of its four sides.</summary>
        Public Shared Function GetUnionGraphyByMbr(ByVal mbr As MBRDoubleVar) As GraphicsBlock
            If mbr Is Nothing Then Return Nothing
            Dim p1 As New PointDouble(mbr.XMin, mbr.YMin), p2 As New PointDouble(mbr.XMax, mbr.YMin)
            Dim p3 As New PointDouble(mbr.XMax, mbr.YMax), p4 As New PointDouble(mbr.XMin, mbr.YMax)
            Dim sides() As GraphicsBlock = {
                Global.GraphicsMathLib.LayerObjectClass.ConstructGraphy(p1, p2), Global.GraphicsMathLib.LayerObjectClass.ConstructGraphy(p2, p3),
                Global.GraphicsMathLib.LayerObjectClass.ConstructGraphy(p3, p4), Global.GraphicsMathLib.LayerObjectClass.ConstructGraphy(p4, p1)}
            Return Global.GraphicsMathLib.LayerObjectClass.ConstructGraphy(sides)
        End Function
    End Class
End Namespace
