Imports MxDrawXLib

' RaldaZa.MxBase.MxMath (absent from the tree): the plane geometry on drawing points that GraphicParameter, ReadDwg and
' MxCadDraw call, written from those calls. Angles are degrees counter-clockwise from +X unless the name says radians.
Namespace MxMath
    Public Class GeometryMath
        ''' <summary>Radians to degrees.</summary>
        Public Shared Function RadianToAngle(ByVal radian As Double) As Double
            Return radian * 180 / Math.PI
        End Function

        ''' <summary>pt turned about center by the angle in radians (counter-clockwise); its z is kept.</summary>
        Public Shared Function RotatePointByRadian(ByVal center As MxDrawPoint, ByVal pt As MxDrawPoint, ByVal radian As Double) As MxDrawPoint
            Dim c As Double = Math.Cos(radian), s As Double = Math.Sin(radian)
            Dim dx As Double = pt.x - center.x, dy As Double = pt.y - center.y
            Dim result As New MxDrawPointClass
            result.x = center.x + dx * c - dy * s
            result.y = center.y + dx * s + dy * c
            result.z = pt.z
            Return result
        End Function

        ''' <summary>The direction from pt1 to pt2 in degrees, 0 to less than 360.</summary>
        Public Shared Function GetLineAngle(ByVal pt1 As MxDrawPoint, ByVal pt2 As MxDrawPoint) As Double
            Dim a As Double = RadianToAngle(Math.Atan2(pt2.y - pt1.y, pt2.x - pt1.x))
            If a < 0 Then a += 360
            If a >= 360 Then a -= 360
            Return a
        End Function

        ''' <summary>Whether two directions (degrees) are the same or opposite, within tolerance degrees.</summary>
        Public Shared Function IsSameOrInverseAngle(ByVal angle1 As Double, ByVal angle2 As Double, ByVal tolerance As Double) As Boolean
            Dim d As Double = Math.Abs(angle1 - angle2) Mod 180
            Return d <= tolerance OrElse 180 - d <= tolerance
        End Function

        ''' <summary>Degrees to radians.</summary>
        Public Shared Function AngleToRadian(ByVal angle As Double) As Double
            Return angle * Math.PI / 180
        End Function

        ''' <summary>The lower left and upper right corner of the box around all the entities of the list.</summary>
        Public Shared Function GetMaxBoundingBox(ByVal ents As IList) As List(Of MxDrawPoint)
            Dim x0 As Double = Double.MaxValue, y0 As Double = Double.MaxValue
            Dim x1 As Double = Double.MinValue, y1 As Double = Double.MinValue
            For Each ent As MxDrawEntity In ents
                Dim pMin As MxDrawPoint = Nothing, pMax As MxDrawPoint = Nothing
                ent.GetBoundingBox(pMin, pMax)
                x0 = Math.Min(x0, pMin.x) : y0 = Math.Min(y0, pMin.y)
                x1 = Math.Max(x1, pMax.x) : y1 = Math.Max(y1, pMax.y)
            Next
            Dim result As New List(Of MxDrawPoint)
            result.Add(MxGraphic.GraphicConstruct.ConstructPoint(x0, y0, 0))
            result.Add(MxGraphic.GraphicConstruct.ConstructPoint(x1, y1, 0))
            Return result
        End Function

        ''' <summary>The point halfway between the two.</summary>
        Public Shared Function GetCenterPoint(ByVal pt1 As MxDrawPoint, ByVal pt2 As MxDrawPoint) As MxDrawPoint
            Dim result As New MxDrawPointClass
            result.x = (pt1.x + pt2.x) / 2
            result.y = (pt1.y + pt2.y) / 2
            result.z = (pt1.z + pt2.z) / 2
            Return result
        End Function
    End Class

    Public Class PolylineUtil
        ''' <summary>A polyline through the points (of no drawing), closed or open.</summary>
        Public Shared Function NewPolyline(ByVal pts As MxDrawPoint(), ByVal isClosed As Boolean) As MxDrawPolyline
            Dim pl As New MxDrawPolylineClass()
            For Each pt As MxDrawPoint In pts
                pl.AddVertexAt(pt, 0, 0, 0)
            Next
            pl.IsClosed = isClosed
            Return pl
        End Function
    End Class
End Namespace
