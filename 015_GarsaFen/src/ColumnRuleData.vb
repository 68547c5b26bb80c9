' Plain data holder: each instance pairs a wall width range with column sizes, a Revit column
' family and type name, and rebar text.
Imports Autodesk.Revit.DB

''' <summary>
''' 墙身宽度对应施工缝时的钢筋信息
''' </summary>
Public Class ColumnRuleData
    Public bCheck As Boolean = False
    Public WallWidthMin As Integer = 0
    Public WallWidthMax As Integer = 100
    Public H As Integer = 100
    Public B As Integer = 100
    ''' <summary>
    ''' Stays Nothing until a caller assigns a family.
    ''' </summary>
    Public ColumnFamily As Autodesk.Revit.DB.Family = Nothing
    Public ColumnTypeName As String = ""
    '纵筋钢筋
    Public ZXGJ As String = ""
    '拉筋
    Public PJ As String = ""
End Class
