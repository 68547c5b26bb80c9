' Extension method that sets a pipe's diameter from a display-unit string and, when a number is
' given, its pipe-number parameter, returning the element.
Imports Autodesk.Revit.DB


Module VerticaExtension
    <System.Runtime.CompilerServices.Extension()> Public Function VerticaAddParameter(ByVal elem As MEPCurve, Diameter As String, number As String) As MEPCurve
        Dim para As Parameter = elem.LookupParameter("直径")
        para.SetValueString(Diameter)
        If number IsNot Nothing Then
            para = elem.LookupParameter("管道编号")
            ' Set with a string stores the text as given, without unit parsing.
            para.Set(number)
        End If

        Return elem
    End Function


End Module
