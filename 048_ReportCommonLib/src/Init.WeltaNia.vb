' ReportCommonLib.Init, absent from the tree, written from its callers (034 Init.ExeInit): AfreshInitDB hands the
' project database that the command opened to the report library, whose classes read SqlDbOperating's g_db.
Public Class Init
    Public Sub AfreshInitDB(ByVal db As SqlDB.DbClass)
        SqlDbOperating.SqlPublicModule.g_db = db
    End Sub
End Class
