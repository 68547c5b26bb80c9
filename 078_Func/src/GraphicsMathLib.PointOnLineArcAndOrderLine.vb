' What 069 CADIntoLibIxreVik's conversions (PipePreviewFrm, BlackChange, RailingChange) call on GraphicsMathLib.ComponentMath
' and RebarChange.CADCommGraphyClass, and the tree lacks; written from those callers.
Imports CadLib

Namespace Global.GraphicsMathLib
    Partial Public Class ComponentMath
        ''' <summary>
        ''' The point at the fraction ren (0 the begin point, 1 the end point) of the way along a line or an arc: on an
        ''' arc the fraction is of its sweep from StartAng to EndAng, on any other block of the straight way between
        ''' its begin and end points.
        ''' </summary>
        Public Shared Function GetPointOnLineArc(ByVal obj As GraphicsBlock, ByVal ren As Double) As PointDouble
            If TypeOf obj Is ArcBlock Then
                Dim arc = CType(obj, ArcBlock)
                Dim sweep As Double = arc.EndAng - arc.StartAng
                If sweep < 0 Then sweep += 360
                Return MathClass.GetEllipseAnglePTDbl(arc.DblMbr, arc.StartAng + sweep * ren)
            End If
            Dim begPt As New PointDouble
            Dim endPt As New PointDouble
            obj.GetBegEndPoint(begPt, endPt)
            Return New PointDouble(begPt.X + (endPt.X - begPt.X) * ren, begPt.Y + (endPt.Y - begPt.Y) * ren)
        End Function

        ''' <summary>
        ''' Puts the ends of a line in the order the conversions keep (as PtOrder does): a line within 2 degrees of
        ''' vertical from its lower end up, any other from its left end.
        ''' </summary>
        Public Shared Sub OrderLine(ByRef pt1 As PointDouble, ByRef pt2 As PointDouble)
            Dim angle As Double = GetLineAngle(pt1, pt2)
            Dim byY As Boolean = Math.Abs(angle - 90) < 2 OrElse Math.Abs(angle - 270) < 2
            If If(byY, pt1.Y > pt2.Y, pt1.X > pt2.X) Then
                Dim t As PointDouble = pt1
                pt1 = pt2
                pt2 = t
            End If
        End Sub
    End Class
End Namespace

Namespace Global.RebarChange
    Partial Public Class CADCommGraphyClass
        ''' <summary>Whether the two area objects overlap: their boxes meet and the overlay of the two gives a common
        ''' part (069 BlackChange: a block over a duct's outline).</summary>
        Public Shared Function IsObjsOver(ByVal obj1 As GraphicsBlock, ByVal obj2 As GraphicsBlock) As Boolean
            If obj1 Is Nothing OrElse obj2 Is Nothing Then Return False
            If Not GraphicsMathLib.OverlayClass.IsMbrOver(obj1.DblMbr, obj2.DblMbr) Then Return False
            Dim common() As UnionBlock = Nothing
            GraphicsMathLib.OverlayClass.GetOverGraphy(Nothing, obj1, obj2, common)
            Return common IsNot Nothing AndAlso common.Length > 0
        End Function
    End Class
End Namespace
