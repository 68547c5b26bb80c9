Imports CadLib

Partial Public Class ComponentMath
    ' Members that the Revit add-in's parts call on this class (as GraphicsMathLib.ComponentMath).

    ''' <summary>Millimetres per foot, Revit's internal length unit.</summary>
    Private Const MillimetresPerFoot As Double = 304.8

    ''' <summary>
    ''' Like GetLineAngle(linept1, linept2): the direction of the vector from linept2 to linept1 in degrees
    ''' within [0, 360), but a difference under tolerance (instead of 1 unit) in X or Y snaps it to an axis,
    ''' for points in feet or other small units.
    ''' </summary>
    Public Shared Function GetLineAngle(ByVal linept1 As PointDouble, ByVal linept2 As PointDouble, ByVal tolerance As Double) As Double
        Dim dx As Double = linept1.X - linept2.X
        Dim dy As Double = linept1.Y - linept2.Y
        If Math.Abs(dx) < tolerance AndAlso Math.Abs(dy) < tolerance Then Return 0
        If Math.Abs(dx) < tolerance Then Return If(dy > 0, 90, 270)
        If Math.Abs(dy) < tolerance Then Return If(dx > 0, 0, 180)
        Dim angle As Double = Math.Atan2(dy, dx) * 180 / Math.PI
        If angle < 0 Then angle += 360
        If angle > 359.999 Then angle = 0
        Return angle
    End Function

    ''' <summary>A point in millimetres as Revit's feet (X and Y divided by 304.8).</summary>
    Public Shared Function PointDoubleToXYZ(ByVal pt As PointDouble) As PointDouble
        Return New PointDouble(pt.X / MillimetresPerFoot, pt.Y / MillimetresPerFoot)
    End Function
End Class
