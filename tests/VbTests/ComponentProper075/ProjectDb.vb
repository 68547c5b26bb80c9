Imports System.Data.SqlServerCe
Imports System.IO
Imports NUnit.Framework

Namespace ComponentProper075Tests

    ''' <summary>A project database (SQL Server Compact stand-in) in a folder of its own, made from the given statements.</summary>
    Friend NotInheritable Class ProjectDb
        Implements IDisposable

        Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "cp075-" & Guid.NewGuid().ToString("N"))
        Public ReadOnly Db As New SqlDB.DbClass()

        Public Sub New(ParamArray statements As String())
            Directory.CreateDirectory(Folder)
            Dim dbFile As String = Path.Combine(Folder, "MainDB.sdf")
            Using engine As New SqlCeEngine("Data Source=" & dbFile)
                engine.CreateDatabase()
            End Using
            Db.DbLogin(dbFile, "")
            For Each statement As String In statements
                Exec(statement)
            Next
        End Sub

        Public Sub Exec(sql As String)
            Assert.That(Db.ExecSQLPara(sql, True, ""), [Is].True, sql)
        End Sub

        ''' <summary>The rows of a query, each as its values joined with "|".</summary>
        Public Function Rows(sql As String) As List(Of String)
            Dim ds As DataSet = Nothing
            Db.SqlParameters.Clear()
            Assert.That(Db.QueryInterfacePara(sql, ds, ""), [Is].True, sql)
            Return ds.Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) String.Join("|", r.ItemArray.Select(Function(v) CStr(v)))).ToList()
        End Function

        ''' <summary>
        ''' Answers the next form of type T as the user does (reply), once it waits for the user: not from the loop of a
        ''' message box that a window's Load shows.
        ''' </summary>
        Public Shared Function Answer(Of T As Form)(reply As Action(Of T)) As Timer
            Dim timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    Dim dlg As T = OpenFormsNow().OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
                    If dlg Is Nothing Then Return
                    If New StackTrace().GetFrames().Any(Function(fr) fr.GetMethod().Name = "OnLoad") Then Return
                    timer.Stop()
                    reply(dlg)
                End Sub
            timer.Start()
            Return timer
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Db.Dispose()
            Directory.Delete(Folder, True)
        End Sub
    End Class
End Namespace
