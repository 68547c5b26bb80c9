Imports NUnit.Framework
Imports ReportCommonLib
Imports ReportCommonLib.TJ

''' <summary>
''' 自动套清单 (the civil report windows, 021's ChaKanReportForm: ApplyQDByZdyResult): the calculation results of a
''' class are checked against the class's rules (pub_calc_template); each result that meets every condition of a
''' rule gets the rule's default bill items (sys_zdy_template_detail) and is written to the automatic tables
''' (pub_cpt_item_detail_auto, ins_compute_result_auto); the others come back as unmatched.
''' </summary>
<TestFixture>
Public Class ReportCommonAutoBillTests
    Private _project As ReportCommonProject

    ' the class 框架柱 (id 1); its rule 5: floors 1 to 2 and concrete C30 or C35, giving the bill item 010502001 for
    ' the volume; the results of four columns
    Private Shared ReadOnly Tables As String() = {
        "create table pub_cpt_class (id int, typename nvarchar(50))",
        "create table pub_calc_template (id int, pid int, name nvarchar(50), ruleValue nvarchar(200))",
        "create table sys_zdy_template_detail (id int, pid int, parent_id nvarchar(20), qd_no nvarchar(20), qd_name nvarchar(100), qd_dw nvarchar(10), countitem nvarchar(50), property nvarchar(10), addstr nvarchar(50), calcrule nvarchar(50), express nvarchar(50))",
        "create table ins_compute_enterprise_result (pid int, property nvarchar(10), floorfrom int, floorto int, papername nvarchar(50), cptclass nvarchar(50), fid int, name nvarchar(50), position nvarchar(50), formula nvarchar(200), result float, pfid int, orderid int, characteristics nvarchar(200), TQD nvarchar(20), countitem nvarchar(50), caption nvarchar(50), addstr nvarchar(50), guid nvarchar(50), individualName nvarchar(50), projectName nvarchar(50), qd_dw nvarchar(10))",
        "create table pub_cpt_item_detail_auto (id int, pid int, parent_id nvarchar(20), qd_no nvarchar(20), qd_name nvarchar(100), qd_dw nvarchar(10), countitem nvarchar(50), property nvarchar(10), addstr nvarchar(50), calcrule nvarchar(50), express nvarchar(50), orderid int)",
        "create table ins_compute_result_auto (id int, pid int, floorfrom int, floorto int, papername nvarchar(50), cptclass nvarchar(50), fno int, fid int, name nvarchar(50), position nvarchar(50), formula nvarchar(200), result float, pfid int, orderid int, remark nvarchar(200), TQD nvarchar(20), caption nvarchar(50), guid nvarchar(50), individualName nvarchar(50), projectName nvarchar(50))",
        "insert into pub_cpt_class values (1, '框架柱')",
        "insert into pub_calc_template values (5, 1, '矩形柱', '楼层归属∈等于∈1~2∑混凝土强度等级∈等于∈C30/C35∑')",
        "insert into sys_zdy_template_detail values (1, 5, '', '010502001', '矩形柱', 'm3', '体积', '清单', '', '', '')",
        "insert into sys_zdy_template_detail values (2, 5, '1', '5-10', '现浇混凝土矩形柱', 'm3', '体积', '定额', '', '', '')"}

    <SetUp>
    Public Sub MakeProject()
        _project = New ReportCommonProject(Tables)
    End Sub

    <TearDown>
    Public Sub RemoveProject()
        _project.Dispose()
    End Sub

    Private Sub Column(fid As Integer, floor As Integer, grade As String, volume As Double)
        _project.Exec("insert into ins_compute_enterprise_result values (1, '清单', ?, ?, '', '框架柱', ?, 'KZ1', ?, '0.5*0.5*3', ?, 0, 1, ?, '', '体积', '', '', ?, 'KZ1', '办公楼', 'm3')",
                      floor, floor, fid, "P" & fid, volume, "混凝土强度等级∈" & grade & "∑", "g-" & fid)
    End Sub

    <Test>
    Public Sub ResultsMeetingAClassRuleGetItsBillItems()
        Column(101, 1, "C30", 0.75)
        Column(102, 2, "C35", 0.9)
        Column(103, 3, "C30", 0.9)   ' floor 3: not in 1~2
        Column(104, 1, "C25", 0.75)  ' C25: not C30/C35
        Dim unmatchedQD As Dictionary(Of Integer, List(Of DataResluts)) = Nothing
        Dim unmatchedDE As Dictionary(Of Integer, List(Of DataResluts)) = Nothing
        Assert.That(New AutoQDDEApplication().ApplyQDByZdyResult(Nothing, unmatchedQD, unmatchedDE), [Is].True)

        ' the rule's bill item once, for the class's rule, and a result row for each matching column pointing at it
        Dim items = _project.Rows("select id, pid, qd_no, property from pub_cpt_item_detail_auto")
        Assert.That(items.Count, [Is].EqualTo(1))
        Assert.That({items(0)("id"), items(0)("pid"), items(0)("qd_no"), items(0)("property")}, [Is].EqualTo({1, 5, "010502001", "清单"}))
        Dim results = _project.Rows("select pid, fid, floorfrom, position, result, guid from ins_compute_result_auto order by fid")
        Assert.That(results.Cast(Of DataRow).Select(Function(r) CInt(r("fid"))), [Is].EqualTo({101, 102}))
        Assert.That(results.Cast(Of DataRow).All(Function(r) CInt(r("pid")) = 1))
        Assert.That({results(1)("floorfrom"), results(1)("position"), results(1)("result"), results(1)("guid")}, [Is].EqualTo({2, "P102", 0.9, "g-102"}))

        Assert.That(unmatchedQD(1).Select(Function(r) r.fid), [Is].EquivalentTo({103, 104}))
    End Sub
    ''' <summary>Puts a rule (class 框架柱) that gives a bill item of its own for the volume.</summary>
    Private Sub Rule(id As Integer, ruleValue As String)
        _project.Exec("insert into pub_calc_template values (?, 1, ?, ?)", id, "规则" & id, ruleValue)
        _project.Exec("insert into sys_zdy_template_detail values (?, ?, '', ?, '矩形柱', 'm3', '体积', '清单', '', '', '')", 100 + id, id, "0105020" & id)
    End Sub

    ''' <summary>Matches, then gives for each rule the elements (fid) whose results it took.</summary>
    Private Function Matched() As Dictionary(Of Integer, Integer())
        Dim unmatchedQD As Dictionary(Of Integer, List(Of DataResluts)) = Nothing
        Call New AutoQDDEApplication().ApplyQDByZdyResult(Nothing, unmatchedQD, Nothing)
        Return _project.Rows("select b.pid, a.fid from ins_compute_result_auto a, pub_cpt_item_detail_auto b where a.pid = b.id").Cast(Of DataRow)().
            GroupBy(Function(r) CInt(r("pid")), Function(r) CInt(r("fid"))).ToDictionary(Function(g) g.Key, Function(g) g.OrderBy(Function(f) f).ToArray())
    End Function

    <Test>
    Public Sub FloorWordsAndFloorListsPickTheirFloors()
        _project.Exec("delete from pub_calc_template")
        Rule(1, "楼层归属∈等于∈首层")
        Rule(2, "楼层归属∈等于∈非首层")
        Rule(3, "楼层归属∈等于∈地下")
        Rule(4, "楼层归属∈等于∈1/4~5")
        Rule(6, "楼层归属∈等于∈全部")
        For Each floor In {-1, 1, 2, 4, 6}
            Column(200 + floor, floor, "C30", 1)
        Next
        Dim byRule = Matched()
        Assert.That(byRule(1), [Is].EqualTo({201}))
        Assert.That(byRule(2), [Is].EqualTo({199, 202, 204, 206}))
        Assert.That(byRule(3), [Is].EqualTo({199}))
        Assert.That(byRule(4), [Is].EqualTo({201, 204}))
        Assert.That(byRule(6), [Is].EqualTo({199, 201, 202, 204, 206}))
    End Sub

    <Test>
    Public Sub CompoundConditionsReadLeftToRight()
        ' "/" is or, ";" is and, read from the left: (钢 or 铁) and 管; a condition on a property that the result lacks
        ' never holds
        _project.Exec("delete from pub_calc_template")
        Rule(1, "混凝土强度等级∈包含∈钢/铁;管")
        Rule(2, "混凝土强度等级∈不包含∈钢")
        Rule(3, "混凝土强度等级∈等于∈C30/C35")
        Rule(4, "截面∈等于∈500x500")
        Column(301, 1, "钢管", 1)
        Column(302, 1, "铁管", 1)
        Column(303, 1, "钢板", 1)
        Column(304, 1, "C35", 1)
        Dim byRule = Matched()
        Assert.That(byRule(1), [Is].EqualTo({301, 302}))
        Assert.That(byRule(2), [Is].EqualTo({302, 304}))
        Assert.That(byRule(3), [Is].EqualTo({304}))
        Assert.That(byRule.ContainsKey(4), [Is].False)
    End Sub

    <Test>
    Public Sub NotEqualRejectsOnlyTheEqualValue()
        _project.Exec("delete from pub_calc_template")
        Rule(1, "混凝土强度等级∈不等于∈C3")
        Column(401, 1, "C30", 1)
        Column(402, 1, "C3", 1)
        Assert.That(Matched()(1), [Is].EqualTo({401}))
    End Sub

    <Test>
    Public Sub AWaterRuleOfOnlyAutomaticPartsTakesOnlyResultsThatHaveThem()
        ' a rule made only of an automatic part (自动分量), stored with the usual closing ∑
        _project.Exec("delete from pub_calc_template")
        Rule(1, "混凝土强度等级∈等于∈自动分量∑")
        Column(501, 1, "C30", 1)
        Column(502, 1, "", 1)
        Dim unmatchedQD As Dictionary(Of Integer, List(Of DataResluts)) = Nothing
        Call New AutoQDDEApplication().ApplyQDByZdyResult(Nothing, unmatchedQD, Nothing, AutoMode.Water)
        Assert.That(_project.Rows("select fid from ins_compute_result_auto").Cast(Of DataRow).Select(Function(r) CInt(r("fid"))), [Is].EqualTo({501}))
    End Sub
End Class
