Imports ComponentProper
Imports NUnit.Framework

Namespace ComponentProper075Tests

    ''' <summary>
    ''' S1 (DALVONO) 公式 (MainForm.Report3DAndCadConvert: FormulaClass.ShowProperDlg with the system path and the project database) opens
    ''' the formula window FormulaForm; its 清单编辑 opens the bill and quota library editor ListEidt. The window lists
    ''' the groups (pub_cpt_gj) of the project's calculation mode (their flag), and a group's formula rows
    ''' (pub_cpt_formula). The project database holds the library section 土石方 with bill 010101001 and its quota 1-1.
    ''' </summary>
    <TestFixture>
    Public Class FormulaTests

        Private Shared Function NewProject(mode As Integer) As ProjectDb
            Return New ProjectDb(
                "create table Pro_Info (CaleMode int)",
                "insert into Pro_Info values (" & mode & ")",
                "create table prj_project (mode int)",
                "insert into prj_project values (" & mode & ")",
                "create table pub_cpt_gj (id int, name nvarchar(50), orderid int, flag int)",
                "create table pub_MaterialCxs (fb nvarchar(50), flag int)",
                "create table sys_qd_zyk (zy_no nvarchar(10), zy_na nvarchar(50))",
                "create table sys_de_chapter (chapter_no int, chapter nvarchar(50))",
                "create table sys_qd_xmtz2 (fx_no nvarchar(50), tz_id int, tz_na nvarchar(50), tz_nr nvarchar(50), orderid int, islook int)",
                "create table pub_fb (id int, name nvarchar(50), orderid int)",
                "create table pub_qdk (pid int, qd_id int, is_cs int, zy_no nvarchar(10), zy_na nvarchar(50), fb_no nvarchar(10), fb_na nvarchar(50), qd_no nvarchar(100), qd_na nvarchar(200), dw nvarchar(10), qd_sx nvarchar(50), orderid int)",
                "create table pub_dek (fx_no nvarchar(50), chapter_no int, chapter nvarchar(50), sector_no int, sector nvarchar(50), item_no int, item nvarchar(500), item_id int, de_id nvarchar(100), de_no nvarchar(100), de_na nvarchar(200), de_dw nvarchar(50), de_sx nvarchar(100), orderid int)",
                "insert into sys_qd_zyk values ('01', '建筑工程')",
                "insert into sys_de_chapter values (1, '土石方工程')",
                "insert into pub_fb values (1, '土石方', 1)",
                "insert into pub_qdk values (1, 1, 0, '', '', '', '', '010101001', '平整场地', 'm2', '', 1)",
                "insert into pub_dek values ('010101001', 0, '', 0, '', 0, '', 0, '', '1-1', '人工平整场地', 'm2', '', 1)")
        End Function

        Private Shared Function Find(Of T As Control)(f As Form, name As String) As T
            Return DirectCast(f.Controls.Find(name, True).Single(), T)
        End Function

        Private Shared Function Cells(grid As DataGridView, ParamArray columns As Integer()) As List(Of String)
            Return grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) String.Join("|", columns.Select(Function(c) CStr(r.Cells(c).Value)))).ToList()
        End Function

        ''' <summary>公式 → 清单编辑: the editor shows the library; 新增 adds an unnamed section after the last.</summary>
        <Test>
        Public Sub TheListEditorShowsTheLibraryAndAddsASection()
            Using p = NewProject(0), w As New MessageBoxWatcher()
                Dim sections As List(Of String) = Nothing, bills As List(Of String) = Nothing, quotas As List(Of String) = Nothing
                Dim trees As List(Of String) = Nothing
                Using t1 = ProjectDb.Answer(Of ListEidt)(
                    Sub(f)
                        sections = Cells(Find(Of DataGridView)(f, "grdZDY"), 0, 2)
                        bills = Cells(Find(Of DataGridView)(f, "grdQD"), 2, 3, 4)
                        quotas = Cells(Find(Of DataGridView)(f, "grdDE"), 2, 3, 4)
                        trees = {"TreeViewQD", "TreeViewDE"}.Select(Function(n) Find(Of TreeView)(f, n).Nodes(0).Text).ToList()
                        Find(Of Button)(f, "BtnAdd").PerformClick()
                        Find(Of Button)(f, "BtnClose").PerformClick()
                    End Sub),
                      t2 = ProjectDb.Answer(Of FormulaForm)(
                    Sub(f)
                        Find(Of Button)(f, "BtnToEidt").PerformClick()
                        f.Close()
                    End Sub)
                    Call New FormulaClass().ShowProperDlg(p.Folder, p.Db, Nothing)
                End Using
                Assert.That(sections, [Is].EqualTo({"1|土石方"}))
                Assert.That(bills, [Is].EqualTo({"010101001|平整场地|m2"}))
                Assert.That(quotas, [Is].EqualTo({"1-1|人工平整场地|m2"}))
                Assert.That(trees, [Is].EqualTo({"建筑工程", "土石方工程"}))
                Assert.That(p.Rows("select id, name, orderid from pub_fb order by orderid"), [Is].EqualTo({"1|土石方|1", "2||2"}))
            End Using
        End Sub

        ''' <summary>
        ''' 公式 → 清单编辑 with three bills in the section: opens the editor, lets act work in it as the user does and
        ''' closes it; an exception of act fails the test.
        ''' </summary>
        Private Shared Sub InListEditor(p As ProjectDb, act As Action(Of ListEidt))
            Dim failure As Exception = Nothing
            p.Exec("insert into pub_qdk values (1, 1, 0, '', '', '', '', '010101002', '挖土方', 'm3', '', 2)")
            p.Exec("insert into pub_qdk values (1, 1, 0, '', '', '', '', '010101003', '回填方', 'm3', '', 3)")
            Using w As New MessageBoxWatcher(),
                  t1 = ProjectDb.Answer(Of ListEidt)(
                Sub(f)
                    Try
                        act(f)
                    Catch ex As Exception
                        failure = ex
                    End Try
                    Find(Of Button)(f, "BtnClose").PerformClick()
                End Sub),
                  t2 = ProjectDb.Answer(Of FormulaForm)(
                Sub(f)
                    Find(Of Button)(f, "BtnToEidt").PerformClick()
                    f.Close()
                End Sub)
                Call New FormulaClass().ShowProperDlg(p.Folder, p.Db, Nothing)
            End Using
            If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
        End Sub

        ''' <summary>剪切 on the first bill, 粘贴 on the third: the bill moves down to just above the third.</summary>
        <Test>
        Public Sub ABillCutAndPastedOnALowerRowMovesDown()
            Using p = NewProject(0)
                InListEditor(p, Sub(f)
                                    Choose(f, "grdQD", 0, 2)
                                    Find(Of Button)(f, "BtnCut").PerformClick()
                                    Choose(f, "grdQD", 2, 2)
                                    Find(Of Button)(f, "BtnPaste").PerformClick()
                                End Sub)
                Assert.That(p.Rows("select qd_no, orderid from pub_qdk order by orderid"),
                            [Is].EqualTo({"010101002|1", "010101001|2", "010101003|3"}))
            End Using
        End Sub

        ''' <summary>剪切 on a quota, then 粘贴 on a bill that has no quota yet: the quota goes to that bill.</summary>
        <Test>
        Public Sub AQuotaPastedOnABillWithoutQuotasMovesToIt()
            Using p = NewProject(0)
                InListEditor(p, Sub(f)
                                    Choose(f, "grdQD", 0, 2)
                                    Choose(f, "grdDE", 0, 2)
                                    Find(Of Button)(f, "Btncutde").PerformClick()
                                    Choose(f, "grdQD", 1, 2)
                                    Find(Of Button)(f, "Btnpasede").PerformClick()
                                End Sub)
                Assert.That(p.Rows("select fx_no, de_no from pub_dek"), [Is].EqualTo({"010101002|1-1"}))
            End Using
        End Sub

        ''' <summary>
        ''' In the quota mode (1) both windows hide their bill side: the formula window its bill panel and second
        ''' quota page, the editor its bill panels and bill buttons, and its template buttons speak of quotas.
        ''' </summary>
        <Test>
        Public Sub InTheQuotaModeBothWindowsHideTheBillSide()
            Using p = NewProject(1), w As New MessageBoxWatcher()
                Dim formula As Boolean() = Nothing, editor As Boolean() = Nothing
                Dim templateText As String = Nothing
                Using t1 = ProjectDb.Answer(Of ListEidt)(
                    Sub(f)
                        editor = {Find(Of SplitContainer)(f, "SplitContainer2").Panel1Collapsed, Find(Of Button)(f, "BtnDelqd").Visible}
                        templateText = Find(Of Button)(f, "BtnLoadQDMB").Text
                        f.DialogResult = DialogResult.Cancel
                    End Sub),
                      t2 = ProjectDb.Answer(Of FormulaForm)(
                    Sub(f)
                        formula = {Find(Of SplitContainer)(f, "SplitQdDe").Panel1Collapsed, Find(Of TabControl)(f, "TabDE").TabCount = 1}
                        Find(Of Button)(f, "BtnToEidt").PerformClick()
                        f.Close()
                    End Sub)
                    Call New FormulaClass().ShowProperDlg(p.Folder, p.Db, Nothing)
                End Using
                Assert.That(formula, [Is].EqualTo({True, True}))
                Assert.That(editor, [Is].EqualTo({True, False}))
                Assert.That(templateText, [Is].EqualTo("导入定额模板"))
            End Using
        End Sub

        ''' <summary>
        ''' The formula rows as the window's statements use them: it lists a group's rows by gj_id, parentid and Remarks
        ''' (load_pub_cpt_formula) and writes rows by pid, parent_id and proname (Insertpub_cpt_formula); a row given
        ''' here fills both.
        ''' </summary>
        Private Const FormulaTable As String = "create table pub_cpt_formula (id int, pid int, qd_no nvarchar(20), qd_name nvarchar(50), qd_dw nvarchar(10), qd_formula nvarchar(200), qd_value nvarchar(50), proname nvarchar(10), is_query int, is_cs int, parent_id int, parent_qd_no nvarchar(20), orderid int, is_insert bit, gj_id int, parentid int, formula nvarchar(200), name nvarchar(50), Remarks nvarchar(10), js_type int, flag int, canshu_value nvarchar(50))"

        Private Shared Function Row(id As Integer, gj As Integer, no As String, kind As String, parent As Integer, parentNo As String, order As Integer, Optional formula As String = "", Optional value As String = "") As String
            Return String.Format("insert into pub_cpt_formula values ({0}, {1}, '{2}', '', '', '{7}', '{8}', '{3}', 0, 0, {4}, '{5}', {6}, 0, {1}, {4}, '{2}', '', '{3}', 0, 0, '{7}')", id, gj, no, kind, parent, parentNo, order, formula, value)
        End Function

        Private Shared Function NewGroups(ParamArray statements As String()) As ProjectDb
            Dim p As ProjectDb = NewProject(0)
            p.Exec(FormulaTable)
            For Each statement As String In statements
                p.Exec(statement)
            Next
            Return p
        End Function

        ''' <summary>Opens 公式 on the project, lets act work in the window as the user does and closes it; no message box may show.</summary>
        Private Shared Sub InFormula(p As ProjectDb, act As Action(Of FormulaForm))
            Dim failure As Exception = Nothing
            Using w As New MessageBoxWatcher(),
                  t = ProjectDb.Answer(Of FormulaForm)(
                Sub(f)
                    Try
                        act(f)
                    Catch ex As Exception
                        failure = ex
                    End Try
                    f.Close()
                End Sub)
                Call New FormulaClass().ShowProperDlg(p.Folder, p.Db, Nothing)
                If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
                Assert.That(w.Texts, [Is].Empty)
            End Using
        End Sub

        Private Shared Function Choose(f As Form, grid As String, row As Integer, column As Integer) As DataGridView
            Dim g As DataGridView = Find(Of DataGridView)(f, grid)
            g.CurrentCell = g.Rows(row).Cells(column)
            Return g
        End Function

        ''' <summary>添加父节点: a bill row (QD) goes at the end of the chosen group, numbered after the last bill row.</summary>
        <Test>
        Public Sub AddParentAddsABillRowToTheGroup()
            Using p = NewGroups("insert into pub_cpt_gj values (1, '柱', 1, 0)", "insert into pub_cpt_gj values (2, '梁', 2, 0)",
                                Row(1, 2, "Q01", "QD", 0, "", 1))
                InFormula(p, Sub(f)
                                 Choose(f, "GrdGjName", 0, 1)
                                 Find(Of Button)(f, "btnAddParent").PerformClick()
                             End Sub)
                Assert.That(p.Rows("select id, pid, qd_no, proname, parent_id, parent_qd_no, orderid from pub_cpt_formula order by id"),
                            [Is].EqualTo({"1|2|Q01|QD|0||1", "2|1|Q02|QD|0||2"}))
            End Using
        End Sub

        ''' <summary>添加明细 on a quota row: a quota row (de) goes under that row's bill row, after its last quota.</summary>
        <Test>
        Public Sub AddChildAddsAQuotaRowUnderTheBillRow()
            Using p = NewGroups("insert into pub_cpt_gj values (1, '柱', 1, 0)",
                                Row(1, 1, "Q01", "QD", 0, "", 1), Row(2, 1, "D01", "de", 1, "Q01", 1))
                InFormula(p, Sub(f)
                                 Choose(f, "GrdGjName", 0, 1)
                                 Dim rows As DataGridView = Find(Of DataGridView)(f, "grdQdDe")
                                 Choose(f, "grdQdDe", rows.RowCount - 1, 3)
                                 Find(Of Button)(f, "btnAddChild").PerformClick()
                             End Sub)
                Assert.That(p.Rows("select id, pid, qd_no, proname, parent_id, parent_qd_no, orderid from pub_cpt_formula where id=3"),
                            [Is].EqualTo({"3|1|D02|de|1|Q01|2"}))
            End Using
        End Sub

        ''' <summary>A bill row with a quota row under it: the quota row is listed once, under its bill row.</summary>
        <Test>
        Public Sub AQuotaRowIsListedOnceUnderItsBillRow()
            Using p = NewGroups("insert into pub_cpt_gj values (1, '柱', 1, 0)",
                                Row(1, 1, "Q01", "QD", 0, "", 1), Row(2, 1, "D01", "de", 1, "Q01", 2))
                Dim listed As List(Of String) = Nothing
                InFormula(p, Sub(f)
                                 Choose(f, "GrdGjName", 0, 1)
                                 listed = Cells(Find(Of DataGridView)(f, "grdQdDe"), 2, 3)
                             End Sub)
                Assert.That(listed, [Is].EqualTo({"1|Q01", "1.1|D01"}))
            End Using
        End Sub

        ''' <summary>添加父节点 after bill row Q12: the new bill row is Q13.</summary>
        <Test>
        Public Sub AddParentNumbersAfterATwoDigitBillNumber()
            Using p = NewGroups("insert into pub_cpt_gj values (1, '柱', 1, 0)", Row(1, 1, "Q12", "QD", 0, "", 1))
                InFormula(p, Sub(f)
                                 Choose(f, "GrdGjName", 0, 1)
                                 Find(Of Button)(f, "btnAddParent").PerformClick()
                             End Sub)
                Assert.That(p.Rows("select qd_no from pub_cpt_formula where id=2"), [Is].EqualTo({"Q13"}))
            End Using
        End Sub

        ''' <summary>上移 on the third of three formula rows: it trades its order with the second.</summary>
        <Test>
        Public Sub ForUpMovesTheThirdRowAboveTheSecond()
            Using p = NewGroups("insert into pub_cpt_gj values (1, '柱', 1, 0)",
                                Row(1, 1, "D01", "de", 0, "", 1), Row(2, 1, "D02", "de", 0, "", 2), Row(3, 1, "D03", "de", 0, "", 3))
                InFormula(p, Sub(f)
                                 Choose(f, "GrdGjName", 0, 1)
                                 Choose(f, "grdQdDe", 2, 3)
                                 Find(Of Button)(f, "ForUp").PerformClick()
                             End Sub)
                Assert.That(p.Rows("select qd_no, orderid from pub_cpt_formula order by orderid"), [Is].EqualTo({"D01|1", "D03|2", "D02|3"}))
            End Using
        End Sub

        ''' <summary>下移 on the first of three formula rows: it trades its display order (porder) with the second; another group's rows keep theirs.</summary>
        <Test>
        Public Sub ForDownMovesTheFirstRowBelowTheSecond()
            Using p = NewGroups("insert into pub_cpt_gj values (1, '柱', 1, 0)", "insert into pub_cpt_gj values (2, '梁', 2, 0)",
                                Row(11, 1, "D01", "de", 0, "", 1), Row(12, 1, "D02", "de", 0, "", 2), Row(13, 1, "D03", "de", 0, "", 3), Row(21, 2, "L01", "de", 0, "", 1),
                                "alter table pub_cpt_formula add porder int", "update pub_cpt_formula set porder=orderid")
                InFormula(p, Sub(f)
                                 Choose(f, "GrdGjName", 0, 1)
                                 Choose(f, "grdQdDe", 0, 3)
                                 Find(Of Button)(f, "ForDown").PerformClick()
                             End Sub)
                Assert.That(p.Rows("select qd_no, porder from pub_cpt_formula order by gj_id, porder"), [Is].EqualTo({"D02|1", "D01|2", "D03|3", "L01|1"}))
            End Using
        End Sub

        ''' <summary>上移 and 下移 trade the order of the chosen group and its neighbour.</summary>
        <Test>
        Public Sub UpAndDownMoveTheChosenGroup()
            Using p = NewGroups("insert into pub_cpt_gj values (1, 'A', 1, 0)", "insert into pub_cpt_gj values (2, 'B', 2, 0)",
                                "insert into pub_cpt_gj values (3, 'C', 3, 0)")
                InFormula(p, Sub(f)
                                 Choose(f, "GrdGjName", 2, 1)
                                 Find(Of Button)(f, "up").PerformClick()
                                 Choose(f, "GrdGjName", 0, 1)
                                 Find(Of Button)(f, "down").PerformClick()
                             End Sub)
                Assert.That(p.Rows("select name, orderid from pub_cpt_gj order by orderid"), [Is].EqualTo({"C|1", "A|2", "B|3"}))
            End Using
        End Sub

        ''' <summary>删除 removes the chosen group with its formula rows; the groups after it close up.</summary>
        <Test>
        Public Sub DeleteRemovesTheGroupAndItsRows()
            Using p = NewGroups("insert into pub_cpt_gj values (1, 'A', 1, 0)", "insert into pub_cpt_gj values (2, 'B', 2, 0)",
                                "insert into pub_cpt_gj values (3, 'C', 3, 0)", Row(1, 1, "Q01", "QD", 0, "", 1), Row(2, 2, "Q02", "QD", 0, "", 2))
                InFormula(p, Sub(f)
                                 Choose(f, "GrdGjName", 1, 1)
                                 Find(Of Button)(f, "del").PerformClick()
                             End Sub)
                Assert.That(p.Rows("select id, name, orderid from pub_cpt_gj order by orderid"), [Is].EqualTo({"1|A|1", "3|C|2"}))
                Assert.That(p.Rows("select id, pid from pub_cpt_formula"), [Is].EqualTo({"1|1"}))
            End Using
        End Sub

        ''' <summary>
        ''' 复制 makes a new group from the chosen one, last in the list, with copies of its rows (formulas and results
        ''' too); a quota row stays under its bill row's copy.
        ''' </summary>
        <Test>
        Public Sub CopyMakesANewGroupFromTheChosenOne()
            Using p = NewGroups("insert into pub_cpt_gj values (1, 'A', 1, 0)", "insert into pub_cpt_gj values (2, 'B', 2, 0)",
                                Row(1, 1, "Q01", "QD", 0, "", 1, "2*3", "6"), Row(2, 1, "D01", "de", 1, "Q01", 1, "4", "4"),
                                Row(3, 2, "Q02", "QD", 0, "", 2))
                Call New Func.Init().Init(p.Db, p.Folder)
                InFormula(p, Sub(f)
                                 Choose(f, "GrdGjName", 0, 1)
                                 Find(Of Button)(f, "BtnCopy").PerformClick()
                             End Sub)
                Assert.That(p.Rows("select id, name, orderid, flag from pub_cpt_gj where id=3"), [Is].EqualTo({"3|A|3|0"}))
                Assert.That(p.Rows("select id, qd_no, proname, parent_id, parent_qd_no, orderid, qd_formula, qd_value from pub_cpt_formula where pid=3 order by id"),
                            [Is].EqualTo({"4|Q01|QD|0||1|2*3|6", "5|D01|de|4|Q01|1|4|4"}))
            End Using
        End Sub

        ''' <summary>The list holds the groups of the project's mode only; a name edited in it is saved.</summary>
        <Test>
        Public Sub AGroupRenamedInTheListIsSaved()
            Using p = NewGroups("insert into pub_cpt_gj values (1, 'A', 1, 0)", "insert into pub_cpt_gj values (2, 'X', 2, 1)",
                                "insert into pub_cpt_gj values (3, 'B', 3, 0)")
                Dim listed As List(Of String) = Nothing
                InFormula(p, Sub(f)
                                 Dim groups As DataGridView = Choose(f, "GrdGjName", 1, 1)
                                 listed = Cells(groups, 1)
                                 groups.BeginEdit(True)
                                 groups.EditingControl.Text = "B2"
                                 groups.EndEdit()
                             End Sub)
                Assert.That(listed, [Is].EqualTo({"A", "B"}))
                Assert.That(p.Rows("select id, name from pub_cpt_gj order by id"), [Is].EqualTo({"1|A", "2|X", "3|B2"}))
            End Using
        End Sub

        ''' <summary>复制至 opens the import window (手工计算式导入) for this window, which it reloads after an import.</summary>
        <Test>
        Public Sub CopyToOpensTheImportWindow()
            Using p = NewGroups("insert into pub_cpt_gj values (1, 'A', 1, 0)")
                Dim importFor As FormulaForm = Nothing, formula As FormulaForm = Nothing
                Using t = ProjectDb.Answer(Of FormulaCopy)(
                    Sub(c)
                        importFor = c.FForm
                        c.Close()
                    End Sub)
                    InFormula(p, Sub(f)
                                     formula = f
                                     Find(Of Button)(f, "BtnEntersg").PerformClick()
                                 End Sub)
                End Using
                Assert.That(importFor, [Is].SameAs(formula))
            End Using
        End Sub
    End Class
End Namespace
