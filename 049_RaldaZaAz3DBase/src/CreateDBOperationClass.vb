' Creates SQL Server CE database files and runs schema statements against the SdfDB it holds.
' CreateDB builds the file with SqlCeEngine and then calls DBLogin, which creates the wrapper if
' none exists. CreateTable, IsExistTable and TransactionSql all use that wrapper. For this reason
' the SdfDB constructor, CreateDB or DBLogin must run before them.
Imports System.Data.SqlServerCe
Imports System.IO
Imports RaldaZa.NetExtension

Public Class CreateDBOperationClass

    Private mDb As SdfDB = Nothing

    Public Sub New()

    End Sub

    Public Sub New(db As SdfDB)
        mDb = db
    End Sub

    ''' <summary>
    ''' Exposes the wrapper that TransactionSql passes on to SqlCEClass.
    ''' </summary>
    Public Property CurreDB As SdfDB
        Get
            Return mDb
        End Get
        Set(value As SdfDB)

        End Set
    End Property

    Public Function CreateDB(path As String, pwd As String) As Boolean
        ' The connection string caps both the temp file and the database at 1024 MB.
        ' CreateDatabase throws if a file already exists at the path.
        Using engine As New SqlCeEngine(String.Format("Data Source={0};password={1};Temp File Max Size = 1024;Max Database Size=1024; ", path, pwd))
            engine.CreateDatabase()
        End Using
        Return DBLogin(path, pwd)
    End Function

    Public Function DBLogin(path As String, pwd As String) As Boolean
        ' Reuses a wrapper that is already set and returns whether Open succeeded.
        If mDb Is Nothing Then mDb = New SdfDB
        Return mDb.Open(path, pwd)
    End Function

    Public Function CreateTable(sqlTable As String) As Boolean
        Return mDb.ExecuteSQLCommand(sqlTable, True, "创建表失败")
    End Function

    ''' <summary>
    ''' Loads every table name and compares each one with VB "=" against an Object. The case rule
    ''' therefore follows the project's Option Compare setting.
    ''' </summary>
    Public Function IsExistTable(tableName As String) As Boolean
        Dim exist As Boolean = False
        Dim ds As New DataSet
        mDb.QueryInterfacePara("select table_name from Information_Schema.Tables", ds, "查询通风系统回路失败")
        If ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
            For Each dr In ds.Tables(0).Rows
                If tableName = dr(0) Then
                    exist = True
                    Exit For
                End If
            Next
        End If
        Return exist
    End Function

    ''' <summary>
    ''' Hands the whole parameter list to SqlCEClass.TransactionSql on the current wrapper and
    ''' returns its result.
    ''' </summary>
    Public Function TransactionSql(sqlParamList As List(Of SqlParamModel)) As Boolean
        Return SqlCEClass.TransactionSql(CurreDB, sqlParamList)
    End Function


End Class
