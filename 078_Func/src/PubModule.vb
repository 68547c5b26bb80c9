' Holds process-wide shared values: the database object g_db and SysPath.
Imports SqlDB
Imports CadLib
Module PubModule
    Public g_db As DbClass
    Public SysPath As String = ""
End Module
