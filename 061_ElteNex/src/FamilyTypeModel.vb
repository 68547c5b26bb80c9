''' <summary>
''' Plain data holder for one family type entry; its strings start empty, while the element id and
''' child list start as Nothing.
''' </summary>
Friend Class FamilyTypeModel
    Public Property GuidId As String = String.Empty
    Public Property ElemId As Autodesk.Revit.DB.ElementId = Nothing
    Public Property TypeName As String = String.Empty
    Public Property ParentName As String = String.Empty
    Public Property ChildrenList As List(Of Autodesk.Revit.DB.Element) = Nothing
    Public Property SizeStr As String = ""
End Class
