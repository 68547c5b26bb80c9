' Pairs a name with a numeric height in a plain class whose two public fields can be written
' freely and are never checked.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Creation
Imports System.Windows.Forms
Imports System.Windows
Imports BaseControlLib
Imports Autodesk.Revit.UI.Selection
Imports CadLib
Imports RegexLib
Imports DevExpress.XtraVerticalGrid
Imports DevExpress.XtraGrid.Columns

Public Class LevelInfo
    ''' <summary>
    ''' Stays Nothing until a caller assigns it.
    ''' </summary>
    Public Name As String
    Public Hight As Double
End Class
