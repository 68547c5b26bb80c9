''' <summary>
''' Holds a list of cell names beside a list of Revit element ids, both starting empty.
''' </summary>
Public Class data
	Public cellListName As New List(Of String)
	Public listId As New List(Of Autodesk.Revit.DB.ElementId)
End Class
