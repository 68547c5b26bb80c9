' The form of GraphicsMathLib.LayerObjectClass.GetExtenGraphy that 015 GarsaFen's finishes (Decorate) call, with the
' drawing they hand in first: the outline is found on the drawing data in memory, so the drawing isn't drawn on.
Imports CadLib

Namespace Global.GraphicsMathLib
    Partial Public Class LayerObjectClass
        Public Overloads Shared Sub GetExtenGraphy(ByVal CadObj As CadCore, ByVal graphy As GraphicsBlock, ByVal length As Double, ByRef reGraphy As GraphicsBlock, ByVal inFlag As Boolean)
            GetExtenGraphy(graphy, length, reGraphy, inFlag)
        End Sub
    End Class
End Namespace
