''' <summary>
''' Bundles a Revit element id, a name, a CadLib point array and a graphics block; only the name
''' starts non-Nothing.
''' </summary>
Public Class TypePsData
    Public id As Autodesk.Revit.DB.ElementId = Nothing
    Public name As String = ""
    Public ps As CadLib.PointDouble() = Nothing
    Public Obj As CadLib.GraphicsBlock = Nothing
End Class
