Imports MxDrawXLib

' RaldaZa.MxBase.MxMath.GeometryMath: what 009's commands add (CxTool_Move's move by a typed distance).
Namespace MxMath
    Partial Public Class GeometryMath
        ''' <summary>pt2 moved on along the line from pt1 through it by length (backwards for a negative length); z kept.</summary>
        Public Shared Function GetExtendPoint(ByVal pt1 As MxDrawPoint, ByVal pt2 As MxDrawPoint, ByVal length As Double) As MxDrawPoint
            Dim d As Double = Math.Sqrt((pt2.x - pt1.x) ^ 2 + (pt2.y - pt1.y) ^ 2)
            Dim result As New MxDrawPointClass
            result.x = pt2.x + (pt2.x - pt1.x) / d * length
            result.y = pt2.y + (pt2.y - pt1.y) / d * length
            result.z = pt2.z
            Return result
        End Function
    End Class
End Namespace
