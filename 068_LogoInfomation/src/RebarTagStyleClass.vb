''' <summary>
''' Holds two Revit text note types, a dimension type and a line style id, each starting as Nothing.
''' </summary>
Public Class RebarTagStyleClass
    Public LenghStyle As Autodesk.Revit.DB.TextNoteType = Nothing
    Public TextStyle As Autodesk.Revit.DB.TextNoteType = Nothing
    Public DimensStyle As Autodesk.Revit.DB.DimensionType = Nothing
    Public LineStyleId As Autodesk.Revit.DB.ElementId = Nothing
End Class
