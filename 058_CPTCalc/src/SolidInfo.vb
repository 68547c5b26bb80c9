Imports Autodesk.Revit.DB

' CptLib.SolidInfo, which the calculation classes name and the tree lacks, written from its callers: a solid
' (the part of a component that intersects or is left over) and the id of the element it comes from.
Namespace Global.CptLib

Public Class SolidInfo
    Public id As Integer
    Public solid As Solid

    Public Sub New(ByVal id As Integer, ByVal solid As Solid)
        Me.id = id
        Me.solid = solid
    End Sub
End Class

End Namespace
