' Module-level state shared across the assembly: database handle, application path, paper index
' start, message collection, current DXF file name and offsets.
Imports Func.DBOperationClass
Imports CadLib
Imports CadLib.GModule
Imports CadLib.CoreLib

Module PubModule
    Public g_db As SqlDB.DbClass
    ''' <summary>应用程序路径</summary>
    Public sysPath As String = ""         '系统所在路径，如D:\program fuiels\tcat
    ''' <summary>新建的纸张索引起点</summary>
    Public CADpaperid As Integer = -101


    '信息合集
    Public tipmsgcol As Collection = Nothing
    Public DXFFile As String
    Public dx, dy As Double


End Module
