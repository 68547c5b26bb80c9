' A structure grouping an item name, its length and width strings, and a type name.
Imports CxGeometryLib
Imports RevitLibIxreVik
Imports GraphicsMathLib
Imports Autodesk.Revit.DB.Architecture

Public Class PublicConst
    Public Structure ReportFrameStructure
        Public strName As String '名称
        Public sizeList As List(Of String)   '长宽
        Public typeName As String  '名称
    End Structure


End Class
