' Holds a Revit element alongside two string values, MaxBH and MinBH, which start empty.
Imports Autodesk.Revit.DB

Public Class FBJInfo
    Public MaxBH As String = ""
    Public MinBH As String = ""
    Public Element As Element = Nothing
End Class
