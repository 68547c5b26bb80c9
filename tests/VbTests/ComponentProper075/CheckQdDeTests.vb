Imports ComponentProper
Imports NUnit.Framework

Namespace ComponentProper075Tests

    ''' <summary>
    ''' S1 (DALVONO) 工程量计算 → 是否检查工程的清单定额 → 是 (MainForm.ToolStripBtnCal_Click): CheckQdDeForm lists the
    ''' components' bills (清单) and quotas (定额) that the project's bill and quota library (pub_qdk, pub_dek) lacks,
    ''' components with no bill or quota and bills with no calculation item; shown only when it finds some, where
    ''' 自行添加编号入库 adds the missing bills and quotas to the library. The project database is made here: bill
    ''' section 1 土石方, the library bill 010101001 with quota 1-1, and components KZ1 (框架柱) and ROOM1 (房间).
    ''' </summary>
    <TestFixture>
    Public Class CheckQdDeTests

        Private Shared ReadOnly Tables As String() = {
            "create table prj_project (mode int)",
            "create table pub_fb (id int, name nvarchar(50), orderid int)",
            "create table pub_qdk (pid int, qd_id int, is_cs int, zy_no nvarchar(10), zy_na nvarchar(50), fb_no nvarchar(10), fb_na nvarchar(50), qd_no nvarchar(100), qd_na nvarchar(200), dw nvarchar(10), qd_sx nvarchar(50), orderid int)",
            "create table pub_dek (fx_no nvarchar(50), chapter_no int, chapter nvarchar(50), sector_no int, sector nvarchar(50), item_no int, item nvarchar(500), item_id int, de_id nvarchar(100), de_no nvarchar(100), de_na nvarchar(200), de_dw nvarchar(50), de_sx nvarchar(100), orderid int)",
            "create table pub_cpt_class (pid int, id int, typename nvarchar(50), prename nvarchar(50), descript nvarchar(50))",
            "create table pub_cpt_item (pid int, id int, name nvarchar(50), descript nvarchar(50), graphytype int, orderid int)",
            "create table pub_cpt_item_detail (id int, pid int, parent_id nvarchar(20), property nvarchar(10), qd_no nvarchar(20), qd_name nvarchar(100), qd_dw nvarchar(10), countitem nvarchar(50))",
            "insert into pub_fb values (1, '土石方', 1)",
            "insert into pub_qdk values (1, 1, 0, '', '', '', '', '010101001', '平整场地', 'm2', '', 1)",
            "insert into pub_dek values ('010101001', 0, '', 0, '', 0, '', 0, '', '1-1', '人工平整场地', 'm2', '', 1)",
            "insert into pub_cpt_class values (1, 2, '框架柱', 'KZ', '')",
            "insert into pub_cpt_class values (9, 90, '房间', 'FJ', '')",
            "insert into pub_cpt_item values (2, 31, 'KZ1', '600*600', 1, 1)",
            "insert into pub_cpt_item values (90, 91, 'ROOM1', '', 0, 1)"}

        Private project As ProjectDb

        <SetUp>
        Public Sub MakeProject()
            project = New ProjectDb(Tables)
        End Sub

        <TearDown>
        Public Sub DropProject()
            project.Dispose()
        End Sub

        Private Sub Exec(sql As String)
            project.Exec(sql)
        End Sub

        Private Function Rows(sql As String) As IEnumerable(Of String)
            Return project.Rows(sql)
        End Function

        ''' <summary>As the program does: init with its database, Check; the dialog only when something is found.</summary>
        Private Function Check() As CheckQdDeForm
            Dim dlg As New CheckQdDeForm()
            dlg.init(project.Db, True)
            dlg.Tag = dlg.Check()
            Return dlg
        End Function

        Private Shared Function Found(dlg As CheckQdDeForm) As List(Of String)
            Return DirectCast(dlg.Controls.Find("ListBoxCheck", True).Single(), ListBox).Items.Cast(Of String)().ToList()
        End Function

        ''' <summary>KZ1's bill 010502001 and its quota 5-1 are not in the library: 自行添加编号入库 adds both.</summary>
        <Test>
        Public Sub MissingBillsAndQuotasAreListedAndAddedToTheLibrary()
            Exec("insert into prj_project values (0)")
            Exec("insert into pub_cpt_item_detail values (1, 31, '0', '清单', '010502001', '矩形柱', 'm3', '体积')")
            Exec("insert into pub_cpt_item_detail values (2, 31, '1', '定额', '5-1', '现浇柱', 'm3', '体积')")
            Exec("insert into pub_cpt_item_detail values (3, 91, '0', '清单', '010101001', '平整场地', 'm2', '面积')")
            Using dlg = Check()
                Assert.That(dlg.Tag, [Is].False)
                Assert.That(Found(dlg), [Is].EqualTo({
                    "清单未入库的：", "构件名称：KZ1  清单编号：010502001  清单名称：矩形柱",
                    "定额未入库的：", "构件名称：KZ1  定额编号：5-1  定额名称：现浇柱"}))
                Using w As New MessageBoxWatcher()
                    Using ProjectDb.Answer(Of CheckQdDeForm)(
                        Sub(f) DirectCast(f.Controls.Find("BtnChuLi", True).Single(), Button).PerformClick())
                        dlg.ShowDialog()
                    End Using
                    Assert.That(w.Texts, [Is].EqualTo({"处理后的清单所属的分部名称是：土石方" & vbCrLf & "请自行处理"}))
                End Using
                Assert.That(dlg.DialogResult, [Is].Not.EqualTo(DialogResult.OK))
            End Using
            Assert.That(Rows("select pid, qd_id, is_cs, qd_no, qd_na, dw, orderid from pub_qdk order by orderid"),
                        [Is].EqualTo({"1|1|0|010101001|平整场地|m2|1", "1|10000|0|010502001|矩形柱|m3|2"}))
            Assert.That(Rows("select fx_no, de_no, de_na, de_dw, orderid from pub_dek order by fx_no"),
                        [Is].EqualTo({"010101001|1-1|人工平整场地|m2|1", "010502001|5-1|现浇柱|m3|1"}))
            ' checked again, the project passes and the calculation goes on without the dialog
            Using dlg = Check()
                Assert.That(Found(dlg), [Is].Empty)
                Assert.That(dlg.Tag, [Is].True)
            End Using
        End Sub

        ''' <summary>
        ''' Rooms need no bill; any other component without one is listed, and so is a bill without a calculation
        ''' item.
        ''' </summary>
        <Test>
        Public Sub ComponentsWithoutBillsAndBillsWithoutCalculationItemsAreListed()
            Exec("insert into prj_project values (0)")
            Exec("insert into pub_cpt_item values (2, 32, 'KZ2', '500*500', 1, 2)")
            Exec("insert into pub_cpt_item_detail values (1, 31, '0', '清单', '010101001', '平整场地', 'm2', '')")
            Using dlg = Check()
                Assert.That(Found(dlg), [Is].EqualTo({
                    "未添加清单定额的构件：", "构件名称：KZ2  构件描述：500*500",
                    "未添加计算项目的：", "构件名称：KZ1  项目编号：010101001项目名称：平整场地"}))
                Assert.That(dlg.Tag, [Is].False)
            End Using
        End Sub

        ''' <summary>
        ''' In the quota mode (prj_project.mode 1) every detail row is a quota whose parent_id names its bill: one that
        ''' the library holds under another bill is listed, and 自行添加编号入库 (which reads the measure rows so) adds
        ''' a measure's missing bill as a measure bill (is_cs 1) without name, and the quota under it.
        ''' </summary>
        <Test>
        Public Sub InTheQuotaModeAQuotaCountsUnderTheBillItsParentNames()
            Exec("insert into prj_project values (1)")
            Exec("insert into pub_cpt_item_detail values (1, 31, '010101001', '定额', '1-1', '人工平整场地', 'm2', '面积')")
            Exec("insert into pub_cpt_item_detail values (2, 31, 'S001', '措施', '1-1', '人工平整场地', 'm2', '面积')")
            Using dlg = Check()
                Assert.That(Found(dlg), [Is].EqualTo({"定额未入库的：", "构件名称：KZ1  定额编号：1-1  定额名称：人工平整场地"}))
                Using w As New MessageBoxWatcher()
                    Using ProjectDb.Answer(Of CheckQdDeForm)(
                        Sub(f) DirectCast(f.Controls.Find("BtnChuLi", True).Single(), Button).PerformClick())
                        dlg.ShowDialog()
                    End Using
                End Using
            End Using
            Assert.That(Rows("select is_cs, qd_no, qd_na, orderid from pub_qdk where qd_no='S001'"), [Is].EqualTo({"1|S001||2"}))
            Assert.That(Rows("select de_no, orderid from pub_dek where fx_no='S001'"), [Is].EqualTo({"1-1|1"}))
        End Sub
    End Class
End Namespace
