Imports System.IO
Imports CommonLib
Imports NPOI.HSSF.UserModel
Imports NUnit.Framework

''' <summary>
''' 表格清单规则配置 (ApplyBillRuleFrm) as 014's BillRuleSetClass opens it once its licence check has passed: civil
''' (IsAz False) on the project database, modeless. Every change of a row is written to the database at once.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ApplyBillRuleTests
    Private _project As BillRuleProject
    Private _frm As ApplyBillRuleFrm

    <SetUp>
    Public Sub Open()
        _project = New BillRuleProject()
        _frm = New ApplyBillRuleFrm()
        _frm.allTextProperty = "*%截面尺寸"
        _frm.g_db = _project.Db
        _frm.IsAz = False
        _frm.Show()
        Application.DoEvents()
    End Sub

    <TearDown>
    Public Sub Close()
        Using New MessageBoxWatcher()
            Using New ModalFormDriver(Of TipMessageFrm)(Sub(f) f.btnApply.PerformClick())
                _frm.Close()
            End Using
        End Using
        _frm.Dispose()
        _project.Dispose()
    End Sub

    ''' <summary>选择清单: ticks a chapter of the bill library and replaces the rules with its bills.</summary>
    Private Sub SelectBills(ParamArray chapter As String())
        Using picker As New ModalFormDriver(Of BillQuotaDataFrm)(
            Sub(f)
                For Each name In chapter
                    f.tvwBillList_qd.Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = name).Checked = True
                Next
                f.btnReplace.PerformClick()
            End Sub)
            _frm.btnSelectBill.PerformClick()
            If picker.Failure IsNot Nothing Then Throw picker.Failure
            Assert.That(picker.Seen, [Is].True)
        End Using
    End Sub

    <Test>
    Public Sub SelectBill_AddsTheLibraryBillWithItsSectionRuleAndFeatures()
        SelectBills("现浇混凝土柱")

        Dim row As BillRuleSetData = _frm.lisBillRuleData.Single()
        Assert.That(row.qd_no, [Is].EqualTo("010502001001"))
        Assert.That(row.qd_name, [Is].EqualTo("矩形柱"))
        Assert.That(row.Unit, [Is].EqualTo("m3"))
        Assert.That(row.fbName, [Is].EqualTo("混凝土及钢筋混凝土工程"))
        Assert.That(row.BillSort, [Is].EqualTo("分部分项"))
        ' a feature with one value takes it; one with choices starts empty
        Assert.That(row.Character, [Is].EqualTo("1、混凝土种类:商品混凝土" & vbCrLf & "2、混凝土强度等级:"))

        Dim detail = _project.Query("select * from sys_zdy_template_detail").Rows.Cast(Of DataRow)().Single()
        Assert.That(detail("qd_no"), [Is].EqualTo("010502001001"))
        Assert.That(detail("property"), [Is].EqualTo("清单"))
        Assert.That(detail("calcrule"), [Is].EqualTo("按设计图示尺寸以体积计算"))
        Dim qdk = _project.Query("select q.qd_na, q.dw, f.name from pub_qdk_tj q join pub_fb_tj f on q.pid = f.id").Rows.Cast(Of DataRow)().Single()
        Assert.That(qdk("name"), [Is].EqualTo("混凝土及钢筋混凝土工程"))
        Assert.That(_project.Query("select tz_na from sys_qd_xmtz2_tj where fx_no='010502001001' order by orderid").Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()),
                    [Is].EqualTo({"混凝土种类", "混凝土强度等级"}))
    End Sub

    ''' <summary>A row's component type, calculation item and rule name as the grid's editors set them.</summary>
    Private Sub Configure(row As Integer, specialty As String, element As String, calcItem As String, ruleName As String)
        Dim view = _frm.gvwBillRule
        view.SetRowCellValue(row, _frm.gdcSpecialty, specialty)
        view.SetRowCellValue(row, _frm.gdcElementSort, element)
        view.SetRowCellValue(row, _frm.gdcCalaItem, calcItem)
        view.SetRowCellValue(row, _frm.gdcRuleName, ruleName)
    End Sub

    <Test>
    Public Sub RowSettings_AreSavedAndTheAdditionalSizeIsEdited()
        SelectBills("现浇混凝土柱")
        Configure(0, "混凝土", "矩形柱", "模板面积", "柱模板")

        ' the calculation item brings its default additional size; the rule name makes a rule of the component type
        Dim detail = _project.Query("select d.countitem, d.addstr, t.pid, t.name from sys_zdy_template_detail d join pub_calc_template t on d.pid = t.id").Rows(0)
        Assert.That(detail("countitem"), [Is].EqualTo("模板面积"))
        Assert.That(detail("addstr"), [Is].EqualTo("超高(3.6)"))
        Assert.That(detail("pid"), [Is].EqualTo(11))
        Assert.That(detail("name"), [Is].EqualTo("柱模板"))

        ' 附加尺寸: the cell opens the sizes of the row
        Using dlg As New ModalFormDriver(Of Adddlg)(
            Sub(f)
                Assert.That(f.gridAdd.Rows(0).Cells(1).Value, [Is].EqualTo("超高"))
                f.gridAdd.Rows(0).Cells(2).Value = "4.5"
                f.OK_Button.PerformClick()
            End Sub)
            ClickCell(_frm.gvwBillRule, 0, _frm.gdcAddParam)
            If dlg.Failure IsNot Nothing Then Throw dlg.Failure
            Assert.That(dlg.Seen, [Is].True)
        End Using
        Assert.That(_frm.lisBillRuleData(0).Addparam, [Is].EqualTo("超高(4.5)"))
        Assert.That(_project.Query("select value from sys_zdy_template_detail_add").Rows(0)(0), [Is].EqualTo("4.5"))

        ' a new specialty clears the row's component type, calculation item and rule
        _frm.gvwBillRule.SetRowCellValue(0, _frm.gdcSpecialty, "钢筋")
        Assert.That(_project.Query("select countitem, pid from sys_zdy_template_detail").Rows(0).ItemArray, [Is].EqualTo({"", -1}))
        Assert.That(_project.Query("select * from pub_calc_template").Rows.Count, [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub ExportedExcel_ReadsBackWithNpoiAndImportsAgain()
        SelectBills("现浇混凝土柱")
        Configure(0, "混凝土", "矩形柱", "体积", "柱体积")
        Dim file As String = Path.Combine(_project.Folder, "清单规则配置表.xls")
        Using dialogs As New FileDialogDriver(file), watcher As New MessageBoxWatcher()
            _frm.btnExportExl.PerformClick()
            Assert.That(watcher.Texts, [Is].EqualTo({"保存成功!"}))
        End Using

        Using fs As New FileStream(file, FileMode.Open, FileAccess.Read)
            Dim sheet = New HSSFWorkbook(fs).GetSheetAt(0)
            Dim header = Enumerable.Range(0, sheet.GetRow(0).LastCellNum).Select(Function(c) sheet.GetRow(0).GetCell(c).StringCellValue).ToList()
            Dim values = sheet.GetRow(1)
            Assert.That(header, Has.Member("清单编码").And.Member("构件类型").And.Member("规则名称"))
            Assert.That(values.GetCell(header.IndexOf("清单编码")).StringCellValue, [Is].EqualTo("010502001001"))
            Assert.That(values.GetCell(header.IndexOf("计算项目")).StringCellValue, [Is].EqualTo("体积"))
        End Using

        ' 导入Excel, 替换: the rules are made again from the file
        Using dialogs As New FileDialogDriver(file), import As New ModalFormDriver(Of TitleSetFrm)(Sub(f) f.btnReplace.PerformClick())
            _frm.btnImportExl.PerformClick()
            If import.Failure IsNot Nothing Then Throw import.Failure
        End Using
        Dim row As BillRuleSetData = _frm.lisBillRuleData.Single()
        Assert.That({row.qd_no, row.Specialty, row.ElementSort, row.CalcItem, row.RuleName}, [Is].EqualTo({"010502001001", "混凝土", "矩形柱", "体积", "柱体积"}))
        Dim detail = _project.Query("select d.qd_no, d.countitem, t.name from sys_zdy_template_detail d join pub_calc_template t on d.pid = t.id")
        Assert.That(detail.Rows.Count, [Is].EqualTo(1))
        Assert.That(detail.Rows(0).ItemArray, [Is].EqualTo({"010502001001", "体积", "柱体积"}))
        Assert.That(_project.Query("select tz_na from sys_qd_xmtz2_tj order by orderid").Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()),
                    [Is].EqualTo({"混凝土种类", "混凝土强度等级"}))
    End Sub

    <Test>
    Public Sub AutoMatch_TakesComponentTypeAndCalculationItemFromTheKeywords()
        SelectBills("现浇混凝土柱", "现浇混凝土板")
        Using New ModalFormDriver(Of TipMessageFrm)(Sub(f) f.btnOK.PerformClick())
            _frm.btnAutoApplySort.PerformClick()
        End Using
        Dim rows = _frm.lisBillRuleData.ToDictionary(Function(r) r.qd_name)
        ' 矩形柱 has two calculation items: the unit m3 and the keyword 柱 pick 体积
        Assert.That({rows("矩形柱").Specialty, rows("矩形柱").ElementSort, rows("矩形柱").CalcItem}, [Is].EqualTo({"混凝土", "矩形柱", "体积"}))
        ' every piece of "有梁;板" must stand in the name; 有梁板 has one calculation item
        Assert.That({rows("有梁板").ElementSort, rows("有梁板").CalcItem}, [Is].EqualTo({"有梁板", "体积"}))
        Assert.That(_project.Query("select countitem from sys_zdy_template_detail order by id").Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()),
                    [Is].EqualTo({"体积", "体积"}))
    End Sub

    <Test>
    Public Sub ConfigurationCheck_ListsWhatEachRowLacks()
        SelectBills("现浇混凝土柱", "现浇混凝土板")
        Configure(0, "混凝土", "矩形柱", "体积", "柱体积")
        _frm.btnCheckConfigure.PerformClick()
        Dim check = OpenFormsNow().OfType(Of CheckBillRulefrm)().Single()
        Try
            Assert.That(check.lisCheckRuleData.Select(Function(c) c.qd_name & ":" & c.message), [Is].EqualTo({
                "矩形柱:未设置规则;" & vbCrLf,
                "有梁板:未选择专业;" & vbCrLf & "未选择构件类型;" & vbCrLf & "未选择计算项目;" & vbCrLf & "规则名称不能为空;" & vbCrLf & "未设置规则;" & vbCrLf}))
        Finally
            check.Close()
        End Try
    End Sub

    ''' <summary>Closing with a row that has no rule name: 确定 gives it the bill's name and leaves the names already set.</summary>
    <Test>
    Public Sub Closing_FillsOnlyTheEmptyRuleNames()
        SelectBills("现浇混凝土柱", "现浇混凝土板")
        Configure(0, "混凝土", "矩形柱", "体积", "柱体积")
        _frm.gvwBillRule.SetRowCellValue(1, _frm.gdcSpecialty, "混凝土")
        _frm.gvwBillRule.SetRowCellValue(1, _frm.gdcElementSort, "有梁板")
        Using tip As New ModalFormDriver(Of TipMessageFrm)(Sub(f) f.btnOK.PerformClick())
            _frm.Close()
            Assert.That(tip.Seen, [Is].True)
        End Using
        Assert.That(_frm.lisBillRuleData.Select(Function(r) r.RuleName), [Is].EqualTo({"柱体积", "有梁板"}))
    End Sub

    ''' <summary>清单关键字 where two specialties hold a component type of the same name: the edit reaches the edited specialty.</summary>
    <Test>
    Public Sub BillKeywords_EditOfASharedTypeNameReachesItsSpecialty()
        Dim rules As New Dictionary(Of String, Dictionary(Of String, String)) From {
            {"混凝土", New Dictionary(Of String, String) From {{"矩形柱", "矩形柱"}}},
            {"模板", New Dictionary(Of String, String) From {{"矩形柱", "柱"}}}}
        Using f As New TypeRuleForm(rules)
            f.Show()
            Application.DoEvents()
            f.DGVMappingFrom.CurrentCell = f.DGVMappingFrom.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(4).Value) = "模板").Cells(2)
            Using edit As New ModalFormDriver(Of CategoriesFrom)(
                Sub(c)
                    c.txtKeywords.Lines = {"柱", "框架柱"}
                    c.btnOK.PerformClick()
                End Sub)
                GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.DGVMappingFrom, {EventArgs.Empty})
                If edit.Failure IsNot Nothing Then Throw edit.Failure
            End Using
            f.OK.PerformClick()
        End Using
        Assert.That(rules("模板")("矩形柱"), [Is].EqualTo("柱,框架柱"))
        Assert.That(rules("混凝土")("矩形柱"), [Is].EqualTo("矩形柱"))
    End Sub

    ''' <summary>清单关键字: a component type's keywords edited one alternative a line, saved to BillKeyName.xml.</summary>
    <Test>
    Public Sub BillKeywords_AreEditedAndSaved()
        Using keywords As New ModalFormDriver(Of TypeRuleForm)(
            Sub(f)
                Dim row = f.DGVMappingFrom.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(1).Value) = "矩形柱")
                f.DGVMappingFrom.CurrentCell = row.Cells(2)
                Using edit As New ModalFormDriver(Of CategoriesFrom)(
                    Sub(c)
                        Assert.That(c.txtKeywords.Lines, [Is].EqualTo({"矩形柱"}))
                        c.txtKeywords.Lines = {"矩形柱", "框架柱"}
                        c.btnOK.PerformClick()
                    End Sub)
                    GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.DGVMappingFrom, {EventArgs.Empty})
                    If edit.Failure IsNot Nothing Then Throw edit.Failure
                End Using
                f.OK.PerformClick()
            End Sub)
            _frm.btnBillKey.PerformClick()
            If keywords.Failure IsNot Nothing Then Throw keywords.Failure
            Assert.That(keywords.Seen, [Is].True)
        End Using
        Assert.That(_frm.m_dicXmlKeyRule("混凝土")("矩形柱"), [Is].EqualTo("矩形柱,框架柱"))
        Dim saved = XElement.Load(Path.Combine(BillRuleProject.ConfigFolder, "BillKeyName.xml"))
        Assert.That(saved.<param>.<param>.First(Function(p) p.@name = "矩形柱").@tag, [Is].EqualTo("矩形柱,框架柱"))
    End Sub
End Class
