' What 069 CADIntoLibIxreVik's block conversions (BlackChange: 附件转化, 风口转化) and AZFMCommMethod call on
' GraphicsMathLib.OverlayClass: the overlap of two outlines with no drawing to work in (CadObj Nothing), which Func's
' GetOverGraphy needs for the outlines that cross; written from those callers, on the drawing data in memory.
Imports CadLib

Namespace Global.GraphicsMathLib
    Partial Public Class OverlayClass
        ''' <summary>
        ''' The areas that Obj1 and Obj2 both cover, each a closed union; Nothing when they share none. Without a drawing
        ''' (CadObj Nothing) the areas come from the outlines in memory; with one, as Func.OverlayClass finds them.
        ''' </summary>
        Public Shared Shadows Sub GetOverGraphy(ByVal CadObj As CadCore, ByVal Obj1 As GraphicsBlock, ByVal Obj2 As GraphicsBlock, ByRef UnionObjs() As UnionBlock)
            If CadObj IsNot Nothing Then
                Global.Func.OverlayClass.GetOverGraphy(CadObj, Obj1, Obj2, UnionObjs)
                Exit Sub
            End If
            UnionObjs = Nothing
            If Obj1 Is Nothing OrElse Obj2 Is Nothing Then Exit Sub
            Dim faces As List(Of UnionBlock) = Nothing, inner As List(Of PointDouble) = Nothing
            If Not CloseFaces({Obj1, Obj2}, faces, inner) Then Exit Sub
            Dim kept As New List(Of UnionBlock)
            For i As Integer = 0 To faces.Count - 1
                If Global.Func.LayerObjectClass.IsVisible(Obj1, inner(i)) AndAlso Global.Func.LayerObjectClass.IsVisible(Obj2, inner(i)) Then kept.Add(faces(i))
            Next
            If kept.Count > 0 Then UnionObjs = kept.ToArray()
        End Sub
    End Class
End Namespace
