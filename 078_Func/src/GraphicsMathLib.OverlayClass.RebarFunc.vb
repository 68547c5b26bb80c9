' What 019 RebarFunc's CxToolClass (a member's outline seen from above) calls on GraphicsMathLib.OverlayClass and the
' tree lacks, written from that caller: the closed outline that the edges of a face loop make.
Imports CadLib

Namespace Global.GraphicsMathLib
    Partial Public Class OverlayClass
        ''' <summary>
        ''' The outlines that the pieces close (the largest areas, each holding any smaller ones), as unions, the largest
        ''' first; Nothing when they close none. CadObj is not needed for the data in memory.
        ''' </summary>
        Public Shared Sub GetOverGraphyObjs(ByVal CadObj As CadCore, ByVal Objs() As GraphicsBlock, ByRef UnionObjs() As UnionBlock)
            UnionObjs = Nothing
            If Objs Is Nothing OrElse Objs.Length = 0 Then Exit Sub
            Dim areas = Global.RebarChange.CADCommGraphyClass.GetCloseGraphy(Objs.ToList(), True).OfType(Of UnionBlock)().
                OrderByDescending(Function(u) Math.Abs(u.CalcArea())).ToArray()
            If areas.Length > 0 Then UnionObjs = areas
        End Sub
    End Class
End Namespace
