' Bundles the data kept for one error: a Revit element, cause text and error codes.
Imports CadLib
Imports Autodesk.Revit.DB
Public Class DError
    Public Property elem As Element
    Public Property Cause As String
    Public Property Obj As GraphicsBlock
    Public Property ErrId As List(Of EnumError)
    Public Property Tag As Object
End Class
