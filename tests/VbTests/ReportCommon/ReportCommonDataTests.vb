Imports NUnit.Framework
Imports ReportCommonLib

''' <summary>
''' 取数 of the report windows (034 ChaKanForm, 058's result windows): GetDataClass reads the calculated project
''' database into the bill (清单) and quota (定额) result rows that the report trees are built from.
''' </summary>
<TestFixture>
Public Class ReportCommonDataTests
    Private _project As ReportCommonProject

    ' the libraries (a concrete section with a bill item and its quota), the class 框架柱 with the bill item 11 and
    ' its quota 12, and the results of KZ1 at A/1 on floor 1 and B/1 on floors 2 to 3; A/1 has a supplementary
    ' quantity (ins_compute_result2) of -0.05 on the bill item
    Friend Shared ReadOnly Tables As String() = {
        "create table Prj_TQD_CPTType (type nvarchar(50), class nvarchar(50), countitem nvarchar(50))",
        "create table prj_cpt_TQD (type nvarchar(50), layerfrom int, layerto int, value nvarchar(20))",
        "create table pub_fb (id int, name nvarchar(100), orderid int)",
        "create table pub_qdk (pid int, is_cs int, qd_no nvarchar(20), qd_na nvarchar(100), dw nvarchar(10), orderid int)",
        "create table pub_dek (fx_no nvarchar(20), de_no nvarchar(20), de_na nvarchar(100), de_dw nvarchar(10), orderid int)",
        "create table pub_cpt_item_detail (id int, pid int, parent_id int, qd_no nvarchar(20), qd_name nvarchar(100), qd_dw nvarchar(10), countitem nvarchar(50), property nvarchar(10), calcrule nvarchar(50))",
        "create table ins_compute_result (pid int, floorfrom int, floorto int, papername nvarchar(50), cptclass nvarchar(50), fno int, fid int, name nvarchar(50), position nvarchar(50), formula nvarchar(200), result float, pfid int, orderid int, remark nvarchar(200), TQD nvarchar(20), guid nvarchar(50), individualName nvarchar(50))",
        "create table ins_compute_result2 (fid int, detailid int, formula nvarchar(200), result nvarchar(20))",
        "create table pub_cpt_gj (id int, name nvarchar(50))",
        "create table pub_cpt_formula (id int, pid int, qd_no nvarchar(20), qd_name nvarchar(100), qd_dw nvarchar(10), result nvarchar(20), formula nvarchar(200), property nvarchar(10), parent_id int, parent_qd_no nvarchar(20), is_cs int, orderid int)",
        "create table sys_zdy_template_detail (qd_no nvarchar(20), calcrule nvarchar(50))",
        "create table pub_cpt_qdde_union (id int, property nvarchar(10), qd_no nvarchar(20), qd_name nvarchar(100), qd_dw nvarchar(10), is_cs int, orderid int, gj_name nvarchar(50), result nvarchar(20), formula nvarchar(200), parent_qd_no nvarchar(20))",
        "insert into pub_fb values (1, '混凝土及钢筋混凝土工程', 1)",
        "insert into pub_qdk values (1, 0, '010502001', '矩形柱', 'm3', 1)",
        "insert into pub_dek values ('010502001', '5-10', '现浇混凝土矩形柱', 'm3', 1)",
        "insert into pub_cpt_item_detail values (11, 30, 0, '010502001', '矩形柱', 'm3', '体积', '清单', '')",
        "insert into pub_cpt_item_detail values (12, 30, 11, '5-10', '现浇混凝土矩形柱', 'm3', '体积', '定额', '')",
        "insert into ins_compute_result values (11, 1, 1, '', '框架柱', 1, 101, 'KZ1', 'A/1', '0.5*0.5*3', 0.75, 0, 1, '', '砼强度C30', 'g-101', 'KZ1-A1')",
        "insert into ins_compute_result values (12, 1, 1, '', '框架柱', 1, 101, 'KZ1', 'A/1', '0.5*0.5*3', 0.75, 0, 1, '', '砼强度C30', 'g-101', 'KZ1-A1')",
        "insert into ins_compute_result values (11, 2, 3, '', '框架柱', 1, 102, 'KZ1', 'B/1', '0.5*0.6*3', 0.9, 0, 1, '', '砼强度C30', 'g-102', 'KZ1-B1')",
        "insert into ins_compute_result2 values (101, 11, '-0.05', '-0.05')"}

    <SetUp>
    Public Sub MakeProject()
        _project = New ReportCommonProject(Tables)
    End Sub

    <TearDown>
    Public Sub RemoveProject()
        _project.Dispose()
    End Sub

    <Test>
    Public Sub BillAndQuotaResultsAreReadPerItemFloorAndElement()
        Dim qd As New Collection, de As New Collection
        Using boxes As New MessageBoxWatcher()
            Call New GetDataClass().GetDataResluts(0, New Dictionary(Of String, String), qd, de, New Collection, New Collection,
                                                  New Collection, New Collection, New Collection, New Collection,
                                                  New Collection, New Collection, New Collection, New Collection)
            Assert.That(boxes.Texts, [Is].Empty)
        End Using

        Assert.That(qd.Count, [Is].EqualTo(2))
        Dim a1 As DataResluts = qd("11&1&1&101")
        Assert.That({a1.fb_name, a1.qd_no, a1.qd_na, a1.dw, a1.Gj_name, a1.position, a1.value, a1.gj_guid},
                    [Is].EqualTo({"混凝土及钢筋混凝土工程", "010502001", "矩形柱", "m3", "KZ1", "A/1", "C30", "g-101"}))
        ' the supplementary quantity is added to the bill item's result and formula
        Assert.That(a1.formula, [Is].EqualTo("0.5*0.5*3-0.05"))
        Assert.That(a1.result, [Is].EqualTo(0.7).Within(0.000001))
        Dim b1 As DataResluts = qd("11&2&1&102")
        Assert.That({b1.floorfrom, b1.floorto, b1.formula}, [Is].EqualTo({"2", "3", "0.5*0.6*3"}))
        Assert.That(b1.result, [Is].EqualTo(0.9))

        ' the quota item under the bill item, with the bill's concrete grade as its order
        Assert.That(de.Count, [Is].EqualTo(1))
        Dim q As DataResluts = de("12&1&1&101")
        Assert.That({q.qd_no, q.qd_na, q.parent_no, q.pro, q.value_orderid, q.formula}, [Is].EqualTo({"5-10", "现浇混凝土矩形柱", "010502001", "定额", "C30", "0.5*0.5*3"}))
    End Sub
End Class
