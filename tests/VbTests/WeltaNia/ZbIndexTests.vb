Imports System.IO
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports NUnit.Framework

''' <summary>
''' 指标汇总 of the installation report window (034 ChaKanForm's 查看 on its index tab): ZbView sums the custom results of
''' the project database by floor for each index of the system database (its classes and count items) and shows, per
''' index, the total, the amount per square metre of the building and the limits, with one row per floor.
''' </summary>
<TestFixture>
Public Class ZbIndexTests
    <Test>
    Public Sub IndexSummaryShowsTotalsPerAreaAndFloors()
        Dim tl = IndexSummary({"1", "2"}, "1, 40", "2, 25", "2, 35")

        ' 100 m over 100 ㎡ of building is 1 per ㎡, above the limits 0.1-0.5
        Assert.That(tl.Nodes.Count, [Is].EqualTo(1))
        Dim index = tl.Nodes(0)
        Assert.That(Enumerable.Range(0, 7).Select(Function(i) CStr(index(i))),
                    [Is].EqualTo({"1", "管道长度", "m", "100", "1", "0.1-0.5", "异常"}))
        ' each floor over its own area
        Assert.That(index.Nodes.Cast(Of TreeListNode).Select(Function(n) String.Join(" ", Enumerable.Range(0, 5).Select(Function(i) CStr(n(i))))),
                    [Is].EqualTo({"1.1 1 m 40 0.8", "1.2 2 m 60 1.2"}))
    End Sub

    ''' <summary>A basement floor's number starts with a minus: its results still count for the index.</summary>
    <Test>
    Public Sub IndexSummaryShowsBasementFloors()
        Dim tl = IndexSummary({"-2", "-1"}, "-2, 40", "-1, 60")

        Assert.That(tl.Nodes.Count, [Is].EqualTo(1))
        Assert.That(tl.Nodes(0).Nodes.Cast(Of TreeListNode).Select(Function(n) String.Join(" ", Enumerable.Range(0, 5).Select(Function(i) CStr(n(i))))),
                    [Is].EqualTo({"1.1 -2 m 40 0.8", "1.2 -1 m 60 1.2"}))
    End Sub

    ''' <summary>
    ''' The index summary of a project whose 给水管 lengths are the given "floor, result" rows, each floor 50 ㎡, as the
    ''' command starts it: the project and system databases handed to the part.
    ''' </summary>
    Private Shared Function IndexSummary(floors As String(), ParamArray results As String()) As TreeList
        Dim sql As New List(Of String) From {
                "create table pub_cpt_class (id int, typename nvarchar(50))",
                "create table sys_cpt_zdy_detail (id int, pid int, countitem nvarchar(50), qd_dw nvarchar(10))",
                "create table ins_compute_zdy_result (pid int, floorfrom int, result float)",
                "create table pub_zb_pro_type (pid int)",
                "create table pub_zb_name (id int, pid int, name nvarchar(50), min_value nvarchar(20), max_value nvarchar(20))",
                "create table pub_zb_countitem (pid int, zb_pid int, countitem nvarchar(50), gjname nvarchar(50))",
                "insert into pub_cpt_class values (1, '给水管')",
                "insert into sys_cpt_zdy_detail values (10, 1, '长度', 'm')",
                "insert into pub_zb_pro_type values (1)",
                "insert into pub_zb_name values (5, 1, '管道长度', '0.1', '0.5')",
                "insert into pub_zb_countitem values (1, 5, '长度', '给水管')"}
        sql.AddRange(results.Select(Function(r) "insert into ins_compute_zdy_result values (10, " & r & ")"))
        Using project As New ReportCommonProject(sql.ToArray())
            Dim model = Path.Combine(project.Folder, "Tower.rvt")
            Call <Model version="2019"/>.Save(model)
            Dim app As New Autodesk.Revit.ApplicationServices.Application("2019")
            app.OpenDocumentFile(model)
            Dim projectDb As New RaldaZa.Az3D.Base.SdfDB()
            Assert.That(projectDb.Open(Path.Combine(project.Folder, "MainDB.sdf"), ""), [Is].True)
            Dim init As New WeltaNia.Init()
            init.ExeInit(New Autodesk.Revit.UI.UIApplication(app), projectDb, projectDb, project.Folder)
            init.ac(project.Db, project.Folder, Nothing)

            Dim floorAreas As New Collection
            For Each floor In floors
                floorAreas.Add(50.0, floor)
            Next
            Dim tl As New TreeList()
            Dim view As New WeltaNia.ZbView()
            view.floorjzmj = floorAreas
            view.init(project.Db, project.Db, tl, 100)
            view.Initdata()
            view.AddTreeListView1()
            Return tl
        End Using
    End Function
End Class
