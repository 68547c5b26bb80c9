' Stores the database handle and application path in shared module variables.
Imports CadLib.GModule
Imports Func.DBOperationClass

Public Class Init

    Public Sub Init(ByRef db As SqlDB.DbClass, ByVal Path As String)
        g_db = db
        '初始化路径
        sysPath = Path
    End Sub

End Class
