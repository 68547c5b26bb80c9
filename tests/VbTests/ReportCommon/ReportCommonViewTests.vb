Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports NUnit.Framework
Imports ReportCommonLib

''' <summary>
''' The report views of 034's report window (048's GjView, FbQdView, FbQdDeView, FjZsView): the results that
''' GetDataClass reads from the project database go into the window's tree lists, by item, floor, component and element.
''' </summary>
<TestFixture>
Public Class ReportCommonViewTests
    <Test>
    Public Sub ComponentReportShowsItemsFloorsComponentsAndElements()
        Using project As New ReportCommonProject(ReportCommonDataTests.Tables)
            project.Exec("create table sys_qd_xmtz2_Az (fx_no nvarchar(100), tz_id int, tz_na nvarchar(200), tz_nr nvarchar(1000), orderid int, islook int)")
            project.Exec("insert into sys_qd_xmtz2_Az values ('010502001', 1, '混凝土强度等级', 'C30', 1, 1)")
            Dim qd As New Collection, de As New Collection
            Call New GetDataClass().GetDataResluts(0, New Dictionary(Of String, String), qd, de, New Collection, New Collection,
                                                  New Collection, New Collection, New Collection, New Collection,
                                                  New Collection, New Collection, New Collection, New Collection)
            Dim tl As New TreeList()
            Dim view As New GjView()
            view.init(tl, qd, de, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            view.DataInsert(False, False, True, False)
            view.GetGoujianResult({"框架柱"}, True, False, False, False, "sys_qd_xmtz2_Az", False, False)

            ' the bill item with its characteristic and total (0.7 on floor 1, 0.9 on each of floors 2 and 3), the quota item
            ' numbered under it
            Assert.That(tl.Nodes.Count, [Is].EqualTo(2))
            Dim bill = tl.Nodes(0)
            Assert.That({bill(0), bill(1), bill(2), bill(3)},
                        [Is].EqualTo({"1", "010502001" & vbCrLf & "矩形柱" & vbCrLf & "混凝土强度等级：C30", "m3", "2.5"}))
            Assert.That({tl.Nodes(1)(0), tl.Nodes(1)(3)}, [Is].EqualTo({"1.1", "0.75"}))

            ' floors, then (as the window expands them) components and elements with their ids
            Assert.That(bill.Nodes.Cast(Of TreeListNode).Select(Function(n) CStr(n(1)) & "=" & CStr(n(3))),
                        [Is].EqualTo({"1层=0.7", "2-3层=1.8"}))
            Assert.That(bill.Nodes(1)(4), [Is].EqualTo("0.9×2层"))
            Dim floor2 = bill.Nodes(1)
            view.LoadNodeLeve2(floor2)
            Assert.That(floor2.Nodes.Count, [Is].EqualTo(1))
            view.LoadNodeLeve3(floor2.Nodes(0))
            Dim element = floor2.Nodes(0).Nodes(0)
            Assert.That(element.Level, [Is].EqualTo(3))
            Assert.That({element(1), element(3), element(4), element(6)}, [Is].EqualTo({"B/1", "0.9", "0.5*0.6*3", "102"}))
            ' loading again keeps what is there
            view.LoadNodeLeve3(floor2.Nodes(0))
            Assert.That(floor2.Nodes(0).Nodes.Count, [Is].EqualTo(1))
        End Using
    End Sub

    <Test>
    Public Sub BillAndQuotaReportShowsSectionsItemsAndElements()
        Using project As New ReportCommonProject(ReportCommonDataTests.Tables)
            Dim qd As New Collection, de As New Collection
            Call New GetDataClass().GetDataResluts(0, New Dictionary(Of String, String), qd, de, New Collection, New Collection,
                                                  New Collection, New Collection, New Collection, New Collection,
                                                  New Collection, New Collection, New Collection, New Collection)
            Dim tl As New TreeList()
            Dim view As New FbQdDeView()
            view.init(tl, qd, de, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            view.DataInsert(False, False, True, False)
            view.AddFbQdDeTree(view.list, False, False, False, False, "sys_qd_xmtz2", False, False)

            ' the section, the bill item 1 and its quota item 1.1, each with its quantity (column 3)
            Assert.That(tl.Nodes.Count, [Is].EqualTo(1))
            Dim section = tl.Nodes(0)
            Assert.That(section(1), [Is].EqualTo("混凝土及钢筋混凝土工程"))
            Assert.That(section.Nodes.Cast(Of TreeListNode).Select(Function(n) CStr(n(0)) & " " & CStr(n(1)) & "=" & CStr(n(3))),
                        [Is].EqualTo({"1 010502001" & vbCrLf & "矩形柱=2.5", "1.1 5-10" & vbCrLf & "现浇混凝土矩形柱=0.75"}))
            ' under the bill item its floors, under each floor its elements with the element id in column 6
            Dim bill = section.Nodes(0)
            Assert.That(bill.Nodes.Cast(Of TreeListNode).Select(Function(n) CStr(n(1))), [Is].EqualTo({"1层", "2-3层"}))
            Assert.That({bill.Nodes(0).Nodes(0)(1), bill.Nodes(0).Nodes(0)(6)}, [Is].EqualTo({"KZ1 A/1", "101"}))
        End Using
    End Sub

    <Test>
    Public Sub DecorationReportShowsEachRoomsDecorationsItemsAndFloors()
        ' 房间装饰汇总表: the decoration results whose parent element is one of the model's rooms, by room
        Using project As New ReportCommonProject(ReportCommonDataTests.Tables)
            project.Exec("insert into pub_cpt_item_detail values (21, 40, 0, '011102001', '石材楼地面', 'm2', '面积', '清单', '')")
            project.Exec("insert into ins_compute_result values (21, 1, 1, '', '楼地面', 1, 301, 'LDM1', '', '5*4', 20, 7001, 1, '', '', 'g-301', '')")
            project.Exec("insert into ins_compute_result values (21, 2, 3, '', '楼地面', 1, 302, 'LDM1', '', '5*4', 20, 7002, 2, '', '', 'g-302', '')")
            project.Exec("insert into ins_compute_result values (21, 1, 1, '', '楼地面', 1, 303, 'LDM1', '', '2*2', 4, 7009, 3, '', '', 'g-303', '')")
            Dim tl As New TreeList()
            Dim view As New FjZsView()
            view.fjidnameCol = New Collection From {{"办公室", "7001"}, {"办公室", "7002"}}
            view.init(tl, False)
            view.DataInsert(False, False, True, False, False, False, False, False)
            view.TreeAdd({"办公室"}, False, False)

            ' the room, its floor finish, the bill item over floors 1 to 3 (20 + 20×2), the element outside a room left out
            Assert.That(tl.Nodes.Count, [Is].EqualTo(1))
            Dim room = tl.Nodes(0)
            Assert.That({room(0), room(1)}, [Is].EqualTo({"1", "办公室"}))
            Dim finish = room.Nodes(0)
            Assert.That({finish(0), finish(1)}, [Is].EqualTo({"1.1", "楼地面:LDM1"}))
            Dim item = finish.Nodes(0)
            Assert.That(Enumerable.Range(1, 4).Select(Function(c) CStr(item(c))), [Is].EqualTo({"011102001", "石材楼地面", "m2", "60"}))
            Assert.That(item.Nodes.Cast(Of TreeListNode).Select(Function(n) CStr(n(1)) & "=" & CStr(n(4))), [Is].EqualTo({"1层=20", "2-3层=40"}))
        End Using
    End Sub

    <Test>
    Public Sub GirderSegmentsOfOneBeamMergeWhenAskedAndOtherRowsStay()
        ' 合并梁计算式: the segments of one girder (same item, floor, name and parent beam) become one row
        Using project As New ReportCommonProject("create table pub_cpt_item (id int, descript nvarchar(50))",
                                                 "insert into pub_cpt_item values (40, '300x600')")
            Dim segment = Function(fid As Integer, pfid As Integer, cls As String, position As String, formula As String, result As Double) _
                New DataResluts With {.fb_name = "混凝土工程", .qd_no = "010503002", .qd_na = "矩形梁", .dw = "m3", .pro = "清单",
                                      .cptclass = cls, .Gj_name = "KL1", .Gj_id = 40, .floorfrom = "1", .floorto = "1",
                                      .fid = fid, .pfid = pfid, .position = position, .formula = formula, .result = result}
            Dim results As New Collection From {
                segment(501, 501, "框架梁", "A/1-2", "2.1", 2.1), segment(502, 501, "框架梁", "A/2-3", "1.5", 1.5),
                segment(503, 503, "框架梁", "B/1-2", "2", 2), segment(601, 0, "框架柱", "A/1", "0.3", 0.3),
                segment(602, 0, "框架柱", "A/2", "0.3", 0.3)}
            Dim view As New FbQdView()
            view.init(New TreeList(), results, Nothing, Nothing)

            view.DataInsert(False, False, False, True)
            Dim rows = view.list.Cast(Of DataResluts)().ToList()
            Assert.That(rows.Count, [Is].EqualTo(4))
            Dim beam = rows.Single(Function(r) r.pfid = 501)
            Assert.That({beam.formula, beam.position}, [Is].EqualTo({"【KL1(300x600)】2.1+【KL1(300x600)】1.5", "A/1-2"}))
            Assert.That(beam.result, [Is].EqualTo(3.6).Within(0.000001))
            ' another beam and the columns (not a girder class) keep their own rows
            Assert.That(rows.Where(Function(r) r.cptclass = "框架柱").Count, [Is].EqualTo(2))
            Assert.That(rows.Single(Function(r) r.pfid = 503).formula, [Is].EqualTo("2"))

            view.DataInsert(False, False, False, False)
            Assert.That(view.list.Count, [Is].EqualTo(5))
        End Using
    End Sub

    <Test>
    Public Sub TheWindowsFloorAndClassChoiceAndTheSignFiltersKeepOnlyThoseRows()
        Dim row = Function(cls As String, floor As String, result As Double) _
            New DataResluts With {.qd_no = "010502001", .pro = "清单", .cptclass = cls, .floorfrom = floor, .floorto = floor, .result = result}
        Dim results As New Collection From {row("框架柱", "1", 1), row("框架柱", "2", 2), row("框架柱", "3", 3), row("构造柱", "2", 4),
                                            row("框架柱", "2", -0.5), row("框架柱", "2", 0.0001)}
        Dim view As New FbQdView()
        view.init(New TreeList(), results, Nothing, Nothing)
        Try
            ViewClass.floorCol = New Collection From {New floorFromTo With {.layerfrom = 2, .layerto = 3}}
            ViewClass.dicGjName = New Dictionary(Of String, String) From {{"框架柱", "框架柱"}}
            ' floors 2 to 3 of 框架柱, without the negative and the zero row
            view.DataInsert(False, False, True, False)
            Assert.That(view.list.Cast(Of DataResluts)().Select(Function(r) r.result), [Is].EqualTo({2.0, 3.0}))
            ' with negatives and zeros shown
            view.DataInsert(True, True, True, False)
            Assert.That(view.list.Cast(Of DataResluts)().Select(Function(r) r.result), [Is].EqualTo({2.0, 3.0, -0.5, 0.0001}))
            ' without the floor choice every floor and class
            view.DataInsert(False, False, False, False)
            Assert.That(view.list.Count, [Is].EqualTo(4))
        Finally
            ViewClass.floorCol = Nothing
            ViewClass.dicGjName = Nothing
        End Try
    End Sub
    <Test>
    Public Sub CustomSummaryGivesEachComponentItsOwnCountValue()
        ' 自定义汇总 (ZdyhzView) of an installation class: two pipes, each with a length of its own
        Dim data As New DataTable()
        For Each c In {"计算项目", "楼层归属", "砼强度", "特征", "计算式", "计算结果", "构件id", "构件类型", "专业名称"}
            data.Columns.Add(c)
        Next
        data.Rows.Add("长度", "1", "", "", "3+2", "5", "101", "管道", "给排水")
        data.Rows.Add("长度", "2", "", "", "7", "7", "102", "管道", "给排水")
        Dim headers As New Collection(), counts As New Collection()
        headers.Add("楼层归属", "楼层归属") : headers.Add("长度", "长度") : counts.Add("长度", "长度")
        Dim table = New ZdyhzView().GetZdyhzDatatable3(New Dictionary(Of String, ArrayList), headers, counts, "管道", False,
                                                       CalculationMode.AZ, data, "给排水")
        Assert.That(table.Rows.Cast(Of DataRow).Select(Function(r) r("楼层归属") & " " & r("长度")), [Is].EqualTo({"1 5", "2 7"}))
    End Sub
End Class
