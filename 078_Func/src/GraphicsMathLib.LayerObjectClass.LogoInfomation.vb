' The member of GraphicsMathLib.LayerObjectClass that 024's DrawBitmapClass calls (for 068 LogoInfomation's rebar
' sketches), written from its callers.
Imports CadLib

Namespace Global.GraphicsMathLib
    Partial Public Class LayerObjectClass
        ''' <summary>
        ''' The arc from pt1 to pt3 through pt2 (the centre and radius the caller also hands in are those of the same
        ''' arc), as an ArcBlock; Nothing when the three points make no arc.
        ''' </summary>
        Public Shared Function ConstructGraphy1(ByVal OrignPt As PointDouble, ByVal Radius As Double, ByVal pt1 As PointDouble, ByVal pt3 As PointDouble, ByVal pt2 As PointDouble) As ArcBlock
            Return TryCast(ConstructGraphy(pt1, pt3, pt2), ArcBlock)
        End Function
    End Class
End Namespace
