' Holds one column's data as text properties, filled from the constructor's ten arguments.
' BaseDataClass adds an IsTable flag, which defaults to True and is labelled "是否生成表格" (whether to
' generate a table) for property-grid display.
Imports System.ComponentModel

Public Class ColDataClass
    Inherits BaseDataClass
    Public Property ColNum As String
    Public Property Level As String
    Public Property Bxh As String
    Public Property Allzj As String
    Public Property Jj As String
    Public Property BCenter As String
    Public Property HCenter As String
    Public Property GjStyle As String
    Public Property Gj As String
    Public Property Mainj As String

    ''' <summary>
    ''' VB names are case-insensitive, so _allZj and _mainJ write the backing fields of Allzj and
    ''' Mainj.
    ''' </summary>
    Public Sub New(colNum As String, level As String, bxh As String, allZj As String, jj As String, bCenter As String, hCenter As String, gjStyle As String, gj As String, mianj As String)
        _colNum = colNum
        _level = level
        _bxh = bxh
        _allZj = allZj
        _jj = jj
        _bCenter = bCenter
        _hCenter = hCenter
        _gjStyle = gjStyle
        _gj = gj
        _mainJ = mianj
    End Sub
End Class
Public Class BaseDataClass

    <DisplayName("是否生成表格")>
    Public Property IsTable As Boolean = True

End Class
