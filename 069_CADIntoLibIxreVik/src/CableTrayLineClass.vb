' Plain field record for a cable tray line: layer name and Revit colour, height, width, offset, a
' Revit line type id and three GraphicsBlock objects.
Imports CadLib
Imports CASING = Autodesk.Revit.DB

Public Class CableTrayLineClass
    Public Id As Integer
    Public isExtend As Boolean = False '是否延伸
    Public LayerName As String
    Public LayerColor As CASING.Color
    Public Height As Double
    Public Width As Double
    Public Offset As Double
    Public CableTrayLine As GraphicsBlock
    Public lineType As CASING.ElementId
    Public LeftLine As GraphicsBlock
    Public RightLine As GraphicsBlock
End Class
