Imports MxDrawXLib

' RaldaZa.MxBase.MxMath (absent from the tree): the plane geometry on drawing points that GraphicParameter and ReadDwg
' call, written from those calls. Angles are degrees counter-clockwise from +X unless the name says radians.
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

        ''' <summary>The point halfway between the two.</summary>
        Public Shared Function GetCenterPoint(ByVal pt1 As MxDrawPoint, ByVal pt2 As MxDrawPoint) As MxDrawPoint
            Dim result As New MxDrawPointClass
            result.x = (pt1.x + pt2.x) / 2
            result.y = (pt1.y + pt2.y) / 2
            result.z = (pt1.z + pt2.z) / 2
            Return result
        End Function
    End Class
End Namespace
