' Module-level globals for the whole project: the database handle, property panel, file paths,
' offsets, tip messages and a paper id.
Imports SqlDB
Imports Func
Imports SolvoTixLib
Imports CadLib

Module PubModule
    Public g_db As DbClass
    '属性框类
    Public g_ProperParam As UserCtlProper
    Public sysPath As String = ""
    Public DXFFile As String

    Public dx As Double
    Public dy As Double
    Public tipmsgcol As Collection = Nothing
    Public CADpaperid As Integer = -101

End Module
