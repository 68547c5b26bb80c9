' Opens SQL Server CE databases through SdfDB and disposes them. The system database sits at
' Data\Default\SysData.sdf under an install path, and a project database sits at a path the caller
' gives. Each kind is opened with its own fixed password. Opened wrappers are returned as ISqlDB;
' the caller keeps them open until passing them to a dispose method.
Imports RaldaZa.NetExtension
Imports RaldaZa.NetExtension.[Interface]

Public Class CommDBOperation
    ''' <summary>
    ''' Written only by GetProjectDB; it holds the path of the last project database opened, shared
    ''' by all callers.
    ''' </summary>
    Shared ProjecPath As String = ""

    ''' <summary>
    ''' The path is concatenated directly, so it needs a trailing separator. "C:\App\" gives
    ''' "C:\App\Data\Default\SysData.sdf", but "C:\App" gives "C:\AppData\Default\SysData.sdf". The
    ''' result of Open is ignored.
    ''' </summary>
    Public Shared Function GetSysDB(sysPath As String) As ISqlDB
        Dim sysDbPath As String = sysPath & "Data\Default\SysData.sdf"
        Dim sysDb As New SdfDB
        sysDb.Open(sysDbPath, "<SYS_DB_PASSWORD>")
        Return sysDb
    End Function
    ''' <summary>
    ''' Opens a system database from a full file path instead of an install folder.
    ''' </summary>
    Public Shared Function GetSysDB1(dbPath As String) As ISqlDB
        Dim sysDbPath As String = dbPath
        Dim sysDb As New SdfDB
        sysDb.Open(sysDbPath, "<SYS_DB_PASSWORD>")
        Return sysDb
    End Function
    ''' <summary>
    ''' Opens the database the same way as GetOpenDB and OpenDB, but also records the path in
    ''' ProjecPath.
    ''' </summary>
    Public Shared Function GetProjectDB(dbPath As String) As ISqlDB
        Dim proDb As New SdfDB
        proDb.Open(dbPath, "<PROJECT_DB_PASSWORD>")
        ProjecPath = dbPath

        Return proDb
    End Function
    Public Shared Function GetOpenDB(dbPath As String) As ISqlDB
        Dim proDb As New SdfDB
        proDb.Open(dbPath, "<PROJECT_DB_PASSWORD>")

        Return proDb
    End Function

    Public Shared Function OpenDB(dbPath As String) As ISqlDB
        Dim db As New SdfDB
        db.Open(dbPath, "<PROJECT_DB_PASSWORD>")
        Return db
    End Function

    ''' <summary>
    ''' Opens the project database and then the system database, disposing each right after opening
    ''' it.
    ''' </summary>
    Public Shared Sub ProjectDispose(dbPath As String, sysPath As String)
        Dim db2 As New SdfDB
        db2.Open(dbPath, "<PROJECT_DB_PASSWORD>")
        db2.Dispose()

        Dim sysDbPath As String = sysPath & "Data\Default\SysData.sdf"
        Dim sysDb As New SdfDB
        sysDb.Open(sysDbPath, "<SYS_DB_PASSWORD>")
        sysDb.Dispose()
    End Sub
    ''' <summary>
    ''' Each Nothing check lets a caller pass a pair in which only one database was opened.
    ''' </summary>
    Public Shared Sub DataBaseDispose(proDb As SdfDB, sysDb As SdfDB)
        If proDb IsNot Nothing Then proDb.Dispose()
        If sysDb IsNot Nothing Then sysDb.Dispose()
    End Sub
    Public Shared Sub ProjecDBDispose(proDb As SdfDB)
        If proDb IsNot Nothing Then proDb.Dispose()
    End Sub
    Public Shared Sub SystemDBDispose(sysDb As SdfDB)

        If sysDb IsNot Nothing Then sysDb.Dispose()
    End Sub


End Class
