' Holds a specialty name and component type name paired with a Revit Level treated as the bottom
' level; strings default empty, level Nothing.
Imports Autodesk.Revit.DB
Public Class CptLevelInfo
    Public Property SpecialtyName As String = ""
    Public Property CptTypeName As String = ""
    Public Property BottomLevel As Level = Nothing
    Public Sub New()
    End Sub
    Public Sub New(specName As String, typeName As String, level As Level)
        SpecialtyName = specName
        CptTypeName = typeName
        BottomLevel = level
    End Sub
End Class
