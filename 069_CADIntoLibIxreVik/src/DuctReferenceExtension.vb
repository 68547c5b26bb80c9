' Extension method that sets an MEP curve's width and height parameters from display-unit strings
' and returns the same element so calls can be chained.
Imports Autodesk.Revit.DB


Module DuctReferenceExtension
    '''<summary>
    '''添加宽、高
    '''</summary>
    '''<param name="elem"></param>
    '''<param name="width"></param>
    '''<param name="height"></param>
    '''<returns></returns>
    <System.Runtime.CompilerServices.Extension()> Public Function AddParameter3(ByVal elem As MEPCurve, width As String, height As String, ByVal alignInter As Integer) As MEPCurve
        Dim para As Parameter = Nothing

        ' Passing Nothing for either size leaves that parameter unchanged, so one dimension can be
        ' updated alone.
        If width IsNot Nothing Then
            para = elem.LookupParameter("宽度")
            ' SetValueString parses the text in the document's display units, so the string must
            ' match the project's unit format.
            para.SetValueString(width)
        End If
        If height IsNot Nothing Then
            para = elem.LookupParameter("高度")
            para.SetValueString(height)
        End If

        Return elem
    End Function
End Module
