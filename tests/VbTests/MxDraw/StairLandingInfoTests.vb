Imports System.Data.SqlServerCe
Imports System.IO
Imports System.Reflection
Imports MxDrawFunction
Imports NUnit.Framework

''' <summary>
''' 009 StairLandingInfoForm (楼梯平台配筋): the bar-spec boxes offer the specs stored in the project database under the
''' form's check (pub_gj_input, rows as 031's GirderDJFrm writes them), and OK hands back the edited face bars, the
''' negative bars with their distribution bars, and the negative bars' length.
''' </summary>
<TestFixture>
Public Class StairLandingInfoTests
    Private _file As String
    Private _db As SqlDB.DbClass

    <SetUp>
    Public Sub CreateProjectDatabase()
        _file = Path.Combine(Path.GetTempPath(), "stairlanding-" & Guid.NewGuid().ToString("N") & ".sdf")
        Using engine As New SqlCeEngine("Data Source=" & _file)
            engine.CreateDatabase()
        End Using
        _db = New SqlDB.DbClass()
        _db.DbLogin(_file, "")
        Assert.That(_db.ExecSQLPara("create table pub_gj_input (id int, value nvarchar(100), verifykey nvarchar(100), remark nvarchar(100), other nvarchar(100))", True, ""), [Is].True)
        Call New SqlDbOperating.InitClass().Init(_db)
    End Sub

    <TearDown>
    Public Sub RemoveProjectDatabase()
        SqlDbOperating.SqlPublicModule.g_db = Nothing
        _db.Dispose()
        File.Delete(_file)
    End Sub

    Private Sub Store(id As Integer, value As String, key As String)
        _db.SqlParameters.Clear()
        For Each v As Object In New Object() {id, value, key, ""}
            _db.SqlParameters.Add(v)
        Next
        Assert.That(_db.ExecSQLPara("insert into pub_gj_input values(?,?,?,?,NULL)", True, ""), [Is].True)
    End Sub

    Private Shared Function Part(Of T)(form As Object, name As String) As T
        Return CType(form.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(form), T)
    End Function

    <Test>
    Public Sub TheStoredSpecsAreOfferedAndOkHandsBackTheEditedBars()
        Store(2, "C10@150", "楼梯边缘构件箍筋")
        Store(1, "C8@200", "楼梯边缘构件箍筋")
        Store(3, "C25", "梁大筋修正字段")
        Store(4, "C10@150", "楼梯边缘构件箍筋")
        Using form As New StairLandingInfoForm()
            form.init("c8-200", "C10@150", "C8@200", "1200")
            form.Show()
            Dim offered = Part(Of ComboBox)(form, "FjTextBox").Items.Cast(Of String)().ToArray()
            Assert.That(offered, [Is].EqualTo({"C8@200", "C10@150"}), "the form's own check only, each spec once, as entered")
            Part(Of ComboBox)(form, "FbjTextBox").Text = "c8 - 250"
            Part(Of Button)(form, "OKBtn").PerformClick()
            Assert.That(form.DialogResult, [Is].EqualTo(DialogResult.OK))
            Assert.That(form.newGjValue, [Is].EqualTo("C8@200"))
            Assert.That(form.newFjValue, [Is].EqualTo("C10@150(C8@250)"))
            Assert.That(form.fjLen, [Is].EqualTo(1200.0))
        End Using

        Assert.That(_db.ExecSQLPara("delete from pub_gj_input", True, ""), [Is].True)
        Using form As New StairLandingInfoForm()
            form.init("", "C10@150", "", "900")
            form.Show()
            Assert.That(Part(Of ComboBox)(form, "GjTextBox").Items.Cast(Of String)().ToArray(), [Is].EqualTo({"C8@200", "C12@200"}), "no stored specs: the form's own list")
            Assert.That(Part(Of GroupBox)(form, "MjOrDjBox").Enabled, [Is].False)
        End Using
    End Sub
End Class
