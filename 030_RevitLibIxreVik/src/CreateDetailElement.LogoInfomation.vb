Imports Autodesk.Revit.DB

' The member of CreateDetailElement that 068 LogoInfomation calls, written from its calls (the same form as 068's
' DragLogoClass.NewTextNote: the text's base and up directions are X and Y turned about Z by the angle).
Partial Public Class CreateDetailElement
    ''' <summary>
    ''' 创建文字: a text note of the type in the view at the origin, its line as wide as the length.
    ''' </summary>
    Public Shared Function NewTextNote(ByVal doc As Document, ByVal view As View, ByVal textT As TextNoteType, ByVal origin As XYZ, ByVal angle As Double, ByVal length As Double,
                                       ByVal textAlign As TextAlignFlags, ByVal strText As String) As TextNote
        Dim base As New XYZ(Math.Cos(angle), Math.Sin(angle), 0)
        Dim up As New XYZ(-Math.Sin(angle), Math.Cos(angle), 0)
        Return RevitVersionClass.NewTextNote(doc, view, textT, origin, base, up, length, textAlign, strText)
    End Function
End Class
