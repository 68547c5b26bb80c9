' Groups the text settings for a table (style name, text height, row height and a row limit) with
' its list of column headers.
Imports System.Drawing
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid

Public Class FontStyle
    Public textStyle As String '文字样式
    Public textSize As String '字高
    Public columnHeight As String '列行高
    Public MaxRow As Integer '最大行高
    Public listHeader As List(Of HeaderClass)
End Class
