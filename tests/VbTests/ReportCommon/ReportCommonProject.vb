Imports System.Data.SqlServerCe
Imports System.IO
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes

''' <summary>
''' A small calculated civil project for the report jobs of 048 ReportCommonLib: a project database (SQL Server Compact
''' through its stand-in) with its name, the bill (清单) and quota (定额) libraries and the calculation results of two
''' framed columns, handed on as the add-in does (the project database is g_db). TreeOf builds the report window's
''' tree list (DevExpress) that the reports print and export.
''' </summary>
Public NotInheritable Class ReportCommonProject
    Implements IDisposable

    Public ReadOnly Folder As String
    Public ReadOnly Db As SqlDB.DbClass

    Public Sub New(ParamArray tables() As String)
        Folder = Path.Combine(Path.GetTempPath(), "reportcommon-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        Dim file = Path.Combine(Folder, "MainDB.sdf")
        Using engine As New SqlCeEngine("Data Source=" & file)
            engine.CreateDatabase()
        End Using
        Db = New SqlDB.DbClass()
        Db.DbLogin(file, "")
        Exec("create table prj_project (name nvarchar(100), designunit nvarchar(100), createunit nvarchar(100), writer nvarchar(50), mode int)")
        Exec("insert into prj_project values ('办公楼', '设计院', '建设单位', '张三', 0)")
        For Each statement In tables
            Exec(statement)
        Next
        SqlDbOperating.SqlPublicModule.g_db = Db
    End Sub

    Public Sub Exec(sql As String, ParamArray values() As Object)
        Db.SqlParameters.Clear()
        For Each v In values
            Db.SqlParameters.Add(v)
        Next
        If Not Db.ExecSQLPara(sql, True, "") Then Throw New InvalidOperationException(sql)
    End Sub

    Public Function Rows(sql As String) As DataRowCollection
        Dim ds As DataSet = Nothing
        Db.SqlParameters.Clear()
        If Not Db.QueryInterfacePara(sql, ds, "") Then Throw New InvalidOperationException(sql)
        Return ds.Tables(0).Rows
    End Function

    ''' <summary>A tree list with these column captions; each row is the cells of a node, "-" before the first cell
    ''' making it a child of the last node one level up.</summary>
    Public Shared Function TreeOf(captions As String(), ParamArray rows As String()()) As TreeList
        Dim tl As New TreeList()
        For Each caption In captions
            Dim col = tl.Columns.Add()
            col.Caption = caption
            col.FieldName = caption
            col.Visible = True
        Next
        Dim last As New Dictionary(Of Integer, TreeListNode)
        For Each cells In rows
            Dim depth = 0
            While cells(0) = "-"
                depth += 1
                cells = cells.Skip(1).ToArray()
            End While
            Dim node = tl.AppendNode(cells.Cast(Of Object)().ToArray(), If(depth = 0, Nothing, last(depth - 1)))
            last(depth) = node
        Next
        Return tl
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        SqlDbOperating.SqlPublicModule.g_db = Nothing
        Db.Dispose()
        Try
            Directory.Delete(Folder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
