Imports System.Data.SqlServerCe
Imports System.Reflection
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NUnit.Framework
Imports RebarComponenProper
Imports VbTests.RevitModels

''' <summary>
''' 031 避让检查 (AvoidanceCheckCmd, no licence check): the check window on the active document, a member picked in
''' the view (图中点选) and checked: each bar of the member whose body meets another bar's is reported, with both
''' members and the floor, in the report window.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class AvoidanceCheckTests
    Private Shared Function Ctl(Of T)(form As Form, name As String) As T
        Return CType(form.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(form), T)
    End Function

    <Test>
    Public Sub PickedMemberReportsItsBarCrossingAnotherMembersBar()
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <Level id="3" name="F2" elevation="3000"/>
                <ViewFamilyType id="20" name="三维视图" family="ThreeDimensional"/>
                <ViewPlan id="21" name="F1" level="2"/>
                <WallType id="4" name="200" width="200"/>
                <Wall id="5" type="4" baseLevel="2" height="3000"><Line from="0,0,0" to="4000,0,0"/></Wall>
                <Wall id="6" type="4" baseLevel="2" height="3000"><Line from="2000,-2000,0" to="2000,2000,0"/></Wall>
                <RebarBarType id="40" name="16 HRB400" diameter="16"/>
                <Rebar id="43" type="40" host="5" normal="0,0,1"><Line from="0,0,1500" to="4000,0,1500"/></Rebar>
                <Rebar id="44" type="40" host="6" normal="0,1,0"><Line from="2000,0,0" to="2000,0,3000"/></Rebar>
                <Rebar id="45" type="40" host="6" normal="0,1,0"><Line from="2000,500,0" to="2000,500,3000"/></Rebar>
            </Model>)
        Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), "avoid-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(folder)
        Dim file = IO.Path.Combine(folder, "MainDB.sdf")
        Using engine As New SqlCeEngine("Data Source=" & file)
            engine.CreateDatabase()
        End Using
        Dim db As New SqlDB.DbClass()
        db.DbLogin(file, "")
        For Each statement In {"create table 定义_钢筋_混凝土结构配筋 (ID int, 名称 nvarchar(50))", "create table 图形_钢筋_主体结构钢筋 (ID int, 钢筋ID int, 构件归类ID int)",
                         "create table 定义_钢筋_构件归类 (ID int, 构件中文描述 nvarchar(50))", "insert into 定义_钢筋_混凝土结构配筋 values (1, '墙身水平筋')",
                         "insert into 图形_钢筋_主体结构钢筋 values (7, 1, 8)", "insert into 定义_钢筋_构件归类 values (8, '剪力墙')"}
            db.SqlParameters.Clear()
            Assert.That(db.ExecSQLPara(statement, True, ""), [Is].True, statement)
        Next
        SqlDbOperating.SqlPublicModule.g_db = db
        RebarFunc.PubModule.InitRebarFunc(doc, "")
        FuncIxreVik.PubModule.doc = doc
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        data.Application.ActiveUIDocument.Selection.SetElementIds({New ElementId(5)})
        Try
            Using boxes As New MessageBoxWatcher()
                Assert.That(New AvoidanceCheckCmd().Execute(data, "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
                Dim checkWindow = OpenFormsNow().OfType(Of AvoidanceCheckForm)().Single()
                Ctl(Of Button)(checkWindow, "Button1").PerformClick()
                Assert.That(boxes.Texts, [Is].Empty)
            End Using
            Dim report = OpenFormsNow().OfType(Of AvoidanceCheckReportForm)().Single()
            Dim rows = CType(Ctl(Of DevExpress.XtraGrid.GridControl)(report, "GridControl1").DataSource, List(Of CheckRebarClass))
            Assert.That(rows.Select(Function(r) r.gjid1 & "/" & r.gjid2), [Is].EqualTo({"43/44"}), "bar 45 stands beside bar 43, not across it")
            Assert.That({rows(0).xh.ToString(), rows(0).bg, rows(0).name1, rows(0).name2}, [Is].EqualTo({"1", "1层", "200(5)", "200(6)"}))
        Finally
            For Each f In OpenFormsNow().OfType(Of Form)().Where(Function(w) TypeOf w Is AvoidanceCheckForm OrElse TypeOf w Is AvoidanceCheckReportForm).ToList()
                f.Close()
            Next
            SqlDbOperating.SqlPublicModule.g_db = Nothing
            db.Dispose()
        End Try
    End Sub

    ''' <summary>A check run while the report window is still open shows its result in that window.</summary>
    <Test>
    Public Sub CheckingWithTheReportStillOpenFillsIt()
        Call New AvoidanceCheckReportForm().Show()
        PickedMemberReportsItsBarCrossingAnotherMembersBar()
    End Sub

    ''' <summary>Tabbing through the gap field (间隙) with its default 0.00 keeps it, with no message.</summary>
    <Test>
    Public Sub LeavingTheGapFieldKeepsTheDefaultGap()
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <Level id="3" name="F2" elevation="3000"/>
                <ViewFamilyType id="20" name="三维视图" family="ThreeDimensional"/>
                <ViewPlan id="21" name="F1" level="2"/>
            </Model>)
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "avoid-" & Guid.NewGuid().ToString("N") & ".sdf")
        Using engine As New SqlCeEngine("Data Source=" & file)
            engine.CreateDatabase()
        End Using
        Dim db As New SqlDB.DbClass()
        db.DbLogin(file, "")
        SqlDbOperating.SqlPublicModule.g_db = db
        RebarFunc.PubModule.InitRebarFunc(doc, "")
        FuncIxreVik.PubModule.doc = doc
        Try
            Assert.That(New AvoidanceCheckCmd().Execute(New ExternalCommandData(New UIApplication(doc.Application)), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
            Dim checkWindow = OpenFormsNow().OfType(Of AvoidanceCheckForm)().Single()
            Dim gap = Ctl(Of DevExpress.XtraEditors.ComboBoxEdit)(checkWindow, "ComboBoxEdit1")
            Using boxes As New MessageBoxWatcher()
                checkWindow.ActiveControl = gap
                checkWindow.ActiveControl = Ctl(Of Button)(checkWindow, "Button1")
                Assert.That(boxes.Texts, [Is].Empty)
            End Using
            Assert.That(gap.Text, [Is].EqualTo("0.00"))
        Finally
            For Each f In OpenFormsNow().OfType(Of AvoidanceCheckForm)().ToList()
                f.Close()
            Next
            SqlDbOperating.SqlPublicModule.g_db = Nothing
            db.Dispose()
        End Try
    End Sub
End Class
