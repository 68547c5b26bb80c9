Option Explicit On

Imports Autodesk.Revit.DB

Public Class FloorDefinition
    Public mElevation As Double
    Public mName As String
    Public Number As String = Nothing
    Public mElementId As ElementId

    Public Sub i()
        mElevation = 0.0
        mName = Nothing
        Number = Nothing
        mElementId = Nothing
    End Sub
End Class
