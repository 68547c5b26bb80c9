Imports Autodesk.Revit.DB

' What 013 DigitalModelingLib calls on RevitIntersectClass, written from its calls.
Partial Public Class RevitIntersectClass
    ''' <summary>
    ''' 获取与实体相交的构件: the elements of the class (Floor, Wall …) whose body shares volume with the solid, into
    ''' Elems (empty when none); True when there is any.
    ''' </summary>
    Public Shared Function GetElementByInteserct(ByVal doc As Document, ByVal elemType As Type, ByVal solid As Solid, ByRef Elems As List(Of Element)) As Boolean
        Elems = IntersectingElements(doc, solid, Nothing, elemType, Nothing)
        Return Elems.Count > 0
    End Function
End Class
