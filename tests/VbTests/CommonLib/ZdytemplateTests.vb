Imports System.IO
Imports CommonLib
Imports NUnit.Framework

''' <summary>
''' 自定义特征规则套用 (ZdytemplateFrm) as 014's TemplateClass opens it once its licence check has passed: civil, on the
''' project database that the add-in hands on (SqlPublicModule.g_db), modeless. The component type tree comes from
''' ComponentType.xml and pub_cpt_class; its first type (矩形柱, id 11) has the focus.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ZdytemplateTests
    Private _project As BillRuleProject
    Private _frm As ZdytemplateFrm

    <SetUp>
    Public Sub Open()
        _project = New BillRuleProject()
        SqlDbOperating.SqlPublicModule.g_db = _project.Db
        _frm = New ZdytemplateFrm()
        _frm.allTextProperty = "*%截面尺寸"
        _frm.g_db = SqlDbOperating.SqlPublicModule.g_db
        _frm.IsAz = False
        _frm.Show()
        Application.DoEvents()
    End Sub

    <TearDown>
    Public Sub Close()
        For Each f In OpenFormsNow().OfType(Of BillNavigateFrm)().ToList()
            f.Close()
        Next
        _frm.Close()
        _frm.Dispose()
        SqlDbOperating.SqlPublicModule.g_db = Nothing
        _project.Dispose()
    End Sub

    Private ReadOnly Property Rules As List(Of ZdyRuleClass)
        Get
            Return CType(_frm.GridControlRule.DataSource, List(Of ZdyRuleClass))
        End Get
    End Property

    <Test>
    Public Sub NavigatorAddsABillWithTheChosenUnitAndItsQuota()
        _frm.BtnAdd.PerformClick()
        Dim rule As ZdyRuleClass = Rules.Single()
        Assert.That({rule.Name, CStr(rule.Pid)}, [Is].EqualTo({"规则1", "11"}))

        _frm.btnAddQd.PerformClick()
        Dim nav = OpenFormsNow().OfType(Of BillNavigateFrm)().Single()
        Dim chapter As TreeNode = nav.tvwStandardList_QD.Nodes(0).Nodes(1)
        chapter.Expand()
        nav.tvwStandardList_QD.SelectedNode = chapter.Nodes(0)
        ' 有梁板 is measured in m3 or m2: the unit is asked for
        Using unit As New ModalFormDriver(Of UniteDlg)(
            Sub(f)
                Assert.That(f.ComboDW.Items.Cast(Of String)(), [Is].EqualTo({"m3", "m2"}))
                f.ComboDW.SelectedItem = "m2"
                f.OK_Button.PerformClick()
            End Sub)
            nav.btnAdd.PerformClick()
            If unit.Failure IsNot Nothing Then Throw unit.Failure
            Assert.That(unit.Seen, [Is].True)
        End Using

        ' the rule's bill: the unit chosen, and the type's calculation item of that unit with its additional size
        Dim bill = _project.Query("select id, qd_no, qd_dw, countitem, addstr from sys_zdy_template_detail where property='清单' and pid=" & rule.Id).Rows(0)
        Assert.That({bill("qd_no"), bill("qd_dw"), bill("countitem"), bill("addstr")}, [Is].EqualTo({"010505001001", "m2", "模板面积", "超高(3.6)"}))
        Assert.That(_project.Query("select dw from pub_qdk_tj where qd_no='010505001001'").Rows(0)(0), [Is].EqualTo("m2"))

        ' a quota goes under the focused bill row
        nav.TabControl1.SelectedTab = nav.tabDE
        Dim quotas As TreeNode = nav.tvwStandardList_DE.Nodes(0)
        quotas.Expand()
        nav.tvwStandardList_DE.SelectedNode = quotas.Nodes(0)
        nav.btnAdd.PerformClick()
        Dim quota = _project.Query("select qd_name, qd_dw, parent_id from sys_zdy_template_detail where property='定额'").Rows(0)
        Assert.That({quota("qd_name"), quota("qd_dw"), quota("parent_id")}, [Is].EqualTo({"现浇矩形柱", "m3", bill("id").ToString()}))
    End Sub

    <Test>
    Public Sub MoveUp_SwapsTheOrderOfTwoRules()
        _frm.BtnAdd.PerformClick()
        _frm.BtnAdd.PerformClick()
        Assert.That(_frm.GridViewRule.FocusedRowHandle, [Is].EqualTo(1))
        _frm.btnMoveUp.PerformClick()
        Assert.That(Rules.Select(Function(r) r.Name), [Is].EqualTo({"规则2", "规则1"}))
        Assert.That(_frm.GridViewRule.FocusedRowHandle, [Is].EqualTo(0))
        Assert.That(_project.Query("select name from pub_calc_template order by orderid").Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()),
                    [Is].EqualTo({"规则2", "规则1"}))
        ' the top rule goes no further up
        _frm.btnMoveUp.PerformClick()
        Assert.That(Rules.Select(Function(r) r.Name), [Is].EqualTo({"规则2", "规则1"}))
    End Sub

    ''' <summary>A rule's name edited in the grid to a name that no other rule has is kept and saved.</summary>
    <Test>
    Public Sub RenamedRule_KeepsTheNewName()
        _frm.BtnAdd.PerformClick()
        _frm.BtnAdd.PerformClick()
        Dim view = _frm.GridViewRule
        view.FocusedRowHandle = 0
        view.FocusedColumn = _frm.GridColumn2
        view.ShowEditor()
        view.ActiveEditor.EditValue = "柱体积"
        view.ActiveEditor.IsModified = True
        Using watcher As New MessageBoxWatcher()
            view.CloseEditor()
            Assert.That(watcher.Texts, [Is].Empty)
        End Using
        Assert.That(Rules.Select(Function(r) r.Name), [Is].EqualTo({"柱体积", "规则2"}))
        Assert.That(_project.Query("select name from pub_calc_template order by orderid").Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()),
                    [Is].EqualTo({"柱体积", "规则2"}))
    End Sub

    ''' <summary>恢复默认 for the focused type: its rules and their bill rows give way to the program's default rules.</summary>
    <Test>
    Public Sub RestoreDefault_ReplacesTheTypesRulesWithTheDefaults()
        _project.Execute("insert into sys_calc_template values (1, 11, '柱体积', '截面尺寸∈=∈400*400', 1)",
                         "insert into sys_calc_template values (2, 12, '板体积', '', 1)")
        _frm.BtnAdd.PerformClick()
        _project.Execute("insert into sys_zdy_template_detail values (" & Rules.Single().Id & ", 0, 1, '', '010502001001', '矩形柱', 'm3', '体积', '清单', '', '', '')")
        Using choice As New ModalFormDriver(Of ZDDYFSDlg)(
            Sub(f)
                Assert.That(f.RadioBtnSngleCPT.Visible, [Is].False)
                f.OK_Button.PerformClick()
            End Sub)
            _frm.Button2.PerformClick()
            Assert.That(choice.Seen, [Is].True)
        End Using
        Assert.That(Rules.Select(Function(r) r.Name & ":" & r.RuleValue), [Is].EqualTo({"柱体积:截面尺寸∈=∈400*400"}))
        Assert.That(_project.Query("select count(*) from sys_zdy_template_detail").Rows(0)(0), [Is].EqualTo(0))
    End Sub

    ''' <summary>导出 writes the rule library to a file; 导入 puts its rules back over the project's.</summary>
    <Test>
    Public Sub ExportedRuleLibraryImportsBack()
        _frm.BtnAdd.PerformClick()
        Dim file As String = Path.Combine(_project.Folder, "规则库.sdf")
        Using dialogs As New FileDialogDriver(file), watcher As New MessageBoxWatcher()
            _frm.btnExport.PerformClick()
            Assert.That(watcher.Texts, [Is].EqualTo({"导出成功!"}))
        End Using
        _frm.BtnAdd.PerformClick()
        Assert.That(Rules.Count, [Is].EqualTo(2))

        Using dialogs As New FileDialogDriver(file), watcher As New MessageBoxWatcher(DialogResult.Yes)
            _frm.btnImport.PerformClick()
        End Using
        Assert.That(Rules.Select(Function(r) r.Name), [Is].EqualTo({"规则1"}))
        Assert.That(_project.Query("select count(*) from pub_calc_template").Rows(0)(0), [Is].EqualTo(1))
    End Sub

    ''' <summary>An import whose row the project's table refuses leaves that table as it was.</summary>
    <Test>
    Public Sub FailedImportKeepsTheTablesRows()
        Dim file As String = Path.Combine(_project.Folder, "规则库.sdf")
        _project.Execute("insert into pub_fb_tj values (90, '甲', 1)", "insert into pub_fb_tj values (90, '乙', 2)")
        IO.File.Copy(_project.File, file)
        _project.Execute("delete from pub_fb_tj", "insert into pub_fb_tj values (1, '土建', 1)", "create unique index fb_id on pub_fb_tj (id)")
        Using dialogs As New FileDialogDriver(file), watcher As New MessageBoxWatcher(DialogResult.Yes)
            _frm.btnImport.PerformClick()
        End Using
        Assert.That(_project.Query("select name from pub_fb_tj").Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()), [Is].EqualTo({"土建"}))
    End Sub
End Class
