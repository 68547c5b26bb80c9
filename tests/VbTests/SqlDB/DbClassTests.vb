Imports System.Data.SqlServerCe
Imports System.IO
Imports NUnit.Framework

''' <summary>
''' SqlDB.DbClass, the project database of the standalone program and the Revit-side jobs, on a database file on
''' disk (SQL Server Compact is served by its stand-in over SQLite). The calls are the ones its callers make, e.g.
''' 081's OpenProj and PrjParamClass.
''' </summary>
<TestFixture>
Public Class DbClassTests
    Private _folder As String
    Private _path As String

    <SetUp>
    Public Sub CreateProjectDatabase()
        _folder = Path.Combine(Path.GetTempPath(), "sqldb-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(_folder)
        ' the callers build the file name with a backslash, as in SysPath & "\pathdata.sdf"
        _path = _folder & "\pathdata.sdf"
        Using engine As New SqlCeEngine("Data Source=" & _path & ";password=DB_PASSWORD_PLACEHOLDER")
            engine.CreateDatabase()
        End Using
    End Sub

    <TearDown>
    Public Sub RemoveProjectDatabase()
        Directory.Delete(_folder, True)
    End Sub

    Private Function Login(Optional path As String = Nothing) As SqlDB.DbClass
        Dim db As New SqlDB.DbClass()
        db.DbLogin(If(path, _path), "<DB_PASSWORD>")
        Return db
    End Function

    ' An empty error text keeps DbClass from showing a message box, so a failure fails the test at once.
    Private Shared Function Rows(db As SqlDB.DbClass, sql As String, ParamArray values() As Object) As DataRowCollection
        Dim ds As DataSet = Nothing
        For Each v In values
            db.SqlParameters.Add(v)
        Next
        Assert.That(db.QueryInterfacePara(sql, ds, ""), [Is].True, sql)
        Return ds.Tables(0).Rows
    End Function

    Private Shared Sub Exec(db As SqlDB.DbClass, sql As String, commit As Boolean, ParamArray values() As Object)
        For Each v In values
            db.SqlParameters.Add(v)
        Next
        Assert.That(db.ExecSQLPara(sql, commit, ""), [Is].True, sql)
    End Sub

    <Test>
    Public Sub ProjectListKeepsWhatOpenProjStored()
        Dim db = Login()
        Assert.That(db.bLogin, [Is].True)
        Exec(db, "create table sys_project (id int, name nvarchar(100), path nvarchar(500))", True)

        ' 081 ProjClass.OpenProj: delete the path's row, take max(id)+1 (NULL on an empty table), insert the row
        Dim mainFile = "D:\工程\办公楼.sdf"
        Exec(db, "delete from sys_project where path=?", True, mainFile)
        Dim nextId = Rows(db, "select max(id)+1 from sys_project")(0)(0)
        Assert.That(IsDBNull(nextId), [Is].True)
        Dim name = mainFile.Substring(mainFile.LastIndexOf("\") + 1).Replace(".sdf", "")
        Exec(db, "insert into sys_project(id, name, path) values(?, ?, ?)", True, 1, name, mainFile)
        db.Dispose()

        ' a later login on the same file reads the committed row back
        Dim again = Login()
        Dim found = Rows(again, "select id, name from sys_project where path=?", mainFile)
        Assert.That(found.Count, [Is].EqualTo(1))
        Assert.That(CInt(found(0)("id")), [Is].EqualTo(1))
        Assert.That(found(0)("name"), [Is].EqualTo("办公楼"))
        Assert.That(CInt(Rows(again, "select max(id)+1 from sys_project")(0)(0)), [Is].EqualTo(2))
        again.Dispose()
    End Sub

    <Test>
    Public Sub FailedStatementRollsBackTheUncommittedChanges()
        Dim db = Login()
        Exec(db, "create table prj_project_param (id int not null, name nvarchar(100), value nvarchar(100))", True)
        Exec(db, "insert into prj_project_param (id, name) values (?, ?)", False, 1, "a")
        Assert.That(Rows(db, "select * from prj_project_param").Count, [Is].EqualTo(1))

        Using boxes As New MessageBoxWatcher()
            Assert.That(db.ExecSQLPara("insert into prj_project_param (id, name) values (2, 'b', 'c')", True, "出错："), [Is].False)
            Assert.That(boxes.Texts.Count, [Is].EqualTo(1))
            Assert.That(boxes.Texts(0), [Does].StartWith("出错："))
        End Using
        ' the failure rolled back the pending insert as well; the next transaction works
        Assert.That(Rows(db, "select * from prj_project_param").Count, [Is].EqualTo(0))
        Exec(db, "insert into prj_project_param (id) values (?)", True, 3)
        db.Dispose()
        Dim again = Login()
        Assert.That(CInt(Rows(again, "select id from prj_project_param")(0)(0)), [Is].EqualTo(3))
        again.Dispose()
    End Sub

    <Test>
    Public Sub LoginToAMissingFileFailsWithTheMessage()
        Dim missing = _folder & "\nosuch.sdf"
        Using boxes As New MessageBoxWatcher()
            Dim db = Login(missing)
            Assert.That(db.bLogin, [Is].False)
            Assert.That(boxes.Texts.Count, [Is].EqualTo(1))
            Assert.That(boxes.Texts(0), [Does].StartWith("打开文件" & missing & "不成功："))
        End Using
        Assert.That(File.Exists(missing.Replace("\", "/")), [Is].False)
    End Sub

    <Test>
    Public Sub ProjectFolderIsTakenFromTheConnectionString()
        Dim db = Login()
        ' 074/078 take the project folder from m_cn.ConnectionString: the text after the first "=" up to the last "\"
        Dim cs = db.m_cn.ConnectionString
        Assert.That(cs.Substring(cs.IndexOf("="c) + 1, cs.LastIndexOf("\"c) - cs.IndexOf("="c) - 1) & "\", [Is].EqualTo(_folder & "\"))
        Assert.That(db.m_cn.DataSource, [Is].EqualTo(_path))
        db.Dispose()
    End Sub

    <Test>
    Public Sub CompactFormsOfTheCallersRun()
        Dim db = Login()
        ' 081 PrjParamClass: the table is looked up in information_schema before it is made
        Const lookUp = "select table_name from information_schema.tables where table_name='prj_project_param'"
        Assert.That(Rows(db, lookUp).Count, [Is].EqualTo(0))
        Exec(db, "create table Prj_Project_Param (id int not null ,name nvarchar(100) ,value nvarchar(100))", True)
        Assert.That(Rows(db, lookUp).Count, [Is].EqualTo(1))

        ' 068: N'' literals; 058/081: delete without FROM; 024/068: select top(1) in a subquery
        Exec(db, "create table pub_cpt_zdygjname (id int, name nvarchar(50), bz nvarchar(50))", True)
        Exec(db, "insert into pub_cpt_zdygjname values (1, N'柱', 'a')", True)
        Exec(db, "insert into pub_cpt_zdygjname values (2, N'柱', 'b')", True)
        Exec(db, "insert into Prj_Project_Param values (1, 'x', '1')", True)
        Exec(db, "insert into Prj_Project_Param values (2, 'x', '2')", True)
        Dim picked = Rows(db, "select value from Prj_Project_Param where id in (select top(1) id from pub_cpt_zdygjname where name=? or bz=?) order by id", "柱", "柱")
        Assert.That(picked.Count, [Is].EqualTo(1))
        Exec(db, "delete Prj_Project_Param where id=?", True, 2)
        Assert.That(Rows(db, "select * from Prj_Project_Param").Count, [Is].EqualTo(1))
        db.Dispose()
    End Sub
End Class
