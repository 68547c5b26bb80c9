''' <summary>
''' Holds shared state used across forms: the database access object and two path strings.
''' </summary>
Module PubModule
    Public g_db As SqlDB.DbClass
    Public SysPath As String
    Public ProjectPath As String
End Module
