' Extension method that writes a pipe's diameter parameter, found by its localized name, and
' returns the same element for chaining.
Imports Autodesk.Revit.DB

Module ReferenceExtension
    '''<summary>
    '''给管道添加直径属性的函数
    '''</summary>
    '''<param name="elem"></param>
    '''<param name="Diameter"></param>
    '''<returns></returns>
    <System.Runtime.CompilerServices.Extension()> Public Function AddParameter(ByVal elem As MEPCurve, Diameter As String) As MEPCurve
        Dim para As Parameter = elem.LookupParameter("直径")
        ' The string is parsed in the document's display units.
        para.SetValueString(Diameter)
        Return elem
    End Function


End Module
