''' <summary>
''' Holds text, a point, height, width, a Revit element and a text object block.
''' </summary>
Public Class MCDbz
    Public text As String
    Public pt As CadLib.PointDouble
    Public height, width As Double
    Public elem As Autodesk.Revit.DB.Element
    Public textobj As CadLib.TextObjectBlock
End Class
