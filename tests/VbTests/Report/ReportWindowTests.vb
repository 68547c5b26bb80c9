Imports System.Reflection
Imports NUnit.Framework

''' <summary>
''' The report window of the standalone program (081 menu 报表 / 报表预览 → DllAddClass.LoadReport → 079 ChaKanForm) on
''' the small calculated project that ReportProject makes: its tabs build the bill, quota and measure trees from the
''' calculation results, its component tree filters them by class, 显示控制 by floor, and 指标汇总 gives the indexes
''' per m2 of floor area.
''' </summary>
<TestFixture>
Public Class ReportWindowTests
    Private _project As ReportProject
    Private _window As report.ChaKanForm

    <SetUp>
    Public Sub OpenReportWindow()
        _project = New ReportProject()
        ' 081 MainForm.BtnJSSPreView_Click: the project, the system database, the drawing and the main window's
        ' paper and floor boxes
        Call New report.DllAddClass().LoadReport(_project.Project, _project.SystemDb, Nothing, New ToolStripComboBox(), New ToolStripComboBox(), New Form())
        _window = OpenFormsNow().OfType(Of report.ChaKanForm)().Single()
    End Sub

    <TearDown>
    Public Sub CloseReportWindow()
        If _window IsNot Nothing AndAlso Not _window.IsDisposed Then _window.Close()
        report.ChaKanForm.floorCol.Clear()
        report.ChaKanForm.gjNameCol.Clear()
        _project.Dispose()
    End Sub

    Private Shared Function Texts(item As TreeListViewItem) As String()
        Return item.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text).ToArray()
    End Function

    Private Shared Sub ClickNode(tree As TreeView, node As TreeNode)
        ' as a mouse click on the node raises it
        GetType(TreeView).GetMethod("OnNodeMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(
            tree, {New TreeNodeMouseClickEventArgs(node, MouseButtons.Left, 1, 0, 0)})
    End Sub

    <Test>
    Public Sub ReportMenuOpensOneWindowWhoseBillTabTotalsTheFloors()
        Assert.That(_window.TreeGouJian.Nodes(0).Text, [Is].EqualTo("所有构件"))
        Assert.That(_window.TreeGouJian.Nodes(0).Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text), [Is].EqualTo({"框架柱", "构造柱"}))
        ' a second click on the menu while the window is open opens none
        Call New report.DllAddClass().LoadReport(_project.Project, _project.SystemDb, Nothing, New ToolStripComboBox(), New ToolStripComboBox(), New Form())
        Assert.That(OpenFormsNow().OfType(Of report.ChaKanForm)().Count(), [Is].EqualTo(1))

        _window.TabZong.SelectedIndex = 1   ' 分部分项 → 清单
        Dim section = _window.TreeFbQdFormula.Items(0)
        Assert.That(section.SubItems(1).Text, [Is].EqualTo("混凝土及钢筋混凝土工程"))
        Dim bill = section.Items(0)
        Assert.That(Texts(bill), [Is].EqualTo({"1", "010502001" & vbCrLf & "矩形柱" & vbCrLf & "(1)混凝土强度等级:C30", "m3", "2.55", "0.75+1.8"}))
        ' floor 1 once, the column on floors 2 to 3 twice
        Assert.That(Texts(bill.Items(0)).Take(4), [Is].EqualTo({"", "1层", "", "0.75"}))
        Assert.That(Texts(bill.Items(1)), [Is].EqualTo({"", "2-3层", "", "1.8", "0.9×2层"}))
        Assert.That(Texts(bill.Items(1).Items(0).Items(0)), [Is].EqualTo({"", "B/1", "", "0.9", "0.5*0.6*3", "1", "102"}))

        _window.Close()
        Call New report.DllAddClass().LoadReport(_project.Project, _project.SystemDb, Nothing, New ToolStripComboBox(), New ToolStripComboBox(), New Form())
        _window = OpenFormsNow().OfType(Of report.ChaKanForm)().Single()
        Assert.That(_window.Visible, [Is].True)
    End Sub

    <Test>
    Public Sub QuotaAndMeasureTabsSortTheItemsByTheirLibrary()
        _window.TabZong.SelectedIndex = 1
        _window.TabFbFormula.SelectedIndex = 1   ' 清单与定额: the quota under its bill item
        Dim bill = _window.TreeFbDeFormual.Items(0).Items
        Assert.That(bill.Count, [Is].EqualTo(2))
        Assert.That(Texts(bill(1)).Take(4), [Is].EqualTo({"1.1", "10-1" & vbCrLf & "现浇混凝土矩形柱", "m3", "2.55"}))

        _window.TabZong.SelectedIndex = 2   ' 措施项目: only the measure bill item (is_cs = 1)
        Assert.That(_window.TreeCsqd.Items.Count, [Is].EqualTo(1))
        Assert.That(_window.TreeCsqd.Items(0).SubItems(1).Text, [Is].EqualTo("措施项目"))
        Assert.That(Texts(_window.TreeCsqd.Items(0).Items(0)).Skip(2), [Is].EqualTo({"m2", "6", "6"}))
        _window.TabControCuos.SelectedIndex = 2   ' 定额计价模式: the measure quotas by section
        Assert.That(_window.TreeCSJJ.Items.Count, [Is].EqualTo(1))
        Dim quota = Texts(_window.TreeCSJJ.Items(0).Items(0))
        Assert.That({quota(1), quota.Last()}, [Is].EqualTo({"17-1" & vbCrLf & "矩形柱模板", "6"}))

        _window.TabZong.SelectedIndex = 3   ' 工程量: the bill items without the measures
        Assert.That(_window.TreeqdResult.Items.Count, [Is].EqualTo(1))
        Assert.That(Texts(_window.TreeqdResult.Items(0).Items(0)), [Is].EqualTo({"1", "010502001", "矩形柱", "(1)混凝土强度等级:C30", "m3", "2.55"}))
    End Sub

    <Test>
    Public Sub ASingleQuotaKeepsItsQuantityAndFormulaInTheirColumns()
        _window.TabZong.SelectedIndex = 2
        _window.TabControCuos.SelectedIndex = 2   ' 定额计价模式: one quota only
        Assert.That(Texts(_window.TreeCSJJ.Items(0).Items(0)), [Is].EqualTo({"1", "17-1" & vbCrLf & "矩形柱模板", "m2", "6", "6"}))
    End Sub

    <Test>
    Public Sub ComponentTreeShowsTheItemsOfTheClickedClassOnly()
        Dim columns = _window.TreeGouJian.Nodes(0).Nodes(0)
        ClickNode(_window.TreeGouJian, columns.Nodes(0))   ' 框架柱
        Assert.That(_window.TreeGJFormula.Items.Cast(Of TreeListViewItem)().Select(Function(i) i.SubItems(1).Text.Split(CChar(vbCr))(0)),
                    [Is].EqualTo({"010502001", "10-1", "011702002", "17-1"}))
        Assert.That(columns.Nodes(0).BackColor, [Is].EqualTo(Color.SkyBlue))

        ClickNode(_window.TreeGouJian, columns.Nodes(1))   ' 构造柱: nothing calculated
        Assert.That(_window.TreeGJFormula.Items.Count, [Is].EqualTo(0))
        Assert.That(columns.Nodes(0).BackColor, [Is].EqualTo(Color.White))

        ClickNode(_window.TreeGouJian, columns)   ' the type: every class below it
        Assert.That(_window.TreeGJFormula.Items.Count, [Is].EqualTo(4))
    End Sub

    <Test>
    Public Sub ComponentTreeTotalsABillItemWhoseLastFloorsSpanSeveral()
        ClickNode(_window.TreeGouJian, _window.TreeGouJian.Nodes(0).Nodes(0).Nodes(0))   ' 框架柱
        ' the bill item ends on floors 2 to 3: 0.75 + 0.9 x 2; its quota of the same total refers to it
        Assert.That(Texts(_window.TreeGJFormula.Items(0)).Skip(2), [Is].EqualTo({"m3", "2.55", ""}))
        Assert.That(Texts(_window.TreeGJFormula.Items(1)).Skip(3), [Is].EqualTo({"2.55", "同上清单计算式子"}))
    End Sub

    <Test>
    Public Sub ARepeatedBillNumberInTheLibraryStillGivesTheBillTab()
        ' the library holds 010502001 twice, the second time under the measures
        _window.Close()
        ReportProject.Exec(_project.Project, "insert into pub_qdk values (2, 0, '010502001', '矩形柱', 'm3', 3)")
        Call New report.DllAddClass().LoadReport(_project.Project, _project.SystemDb, Nothing, New ToolStripComboBox(), New ToolStripComboBox(), New Form())
        _window = OpenFormsNow().OfType(Of report.ChaKanForm)().Single()
        _window.TabZong.SelectedIndex = 1
        Assert.That(_window.TreeFbQdFormula.Items(0).Items(0).SubItems(3).Text, [Is].EqualTo("2.55"))
    End Sub

    <Test>
    Public Sub UnmarkingARowTakesItsMarkAway()
        ClickNode(_window.TreeGouJian, _window.TreeGouJian.Nodes(0).Nodes(0).Nodes(0))   ' 框架柱
        Dim row = _window.TreeGJFormula.Items(0)
        row.Selected = True
        _window.标记ToolStripMenuItem.PerformClick()
        Assert.That(row.SubItems(1).BackColor, [Is].EqualTo(Color.Red))
        _window.取消标记ToolStripMenuItem.PerformClick()
        Assert.That(row.SubItems(1).BackColor, [Is].Not.EqualTo(Color.Red))
    End Sub

    <Test>
    Public Sub DisplayControlKeepsOnlyTheChosenFloorsAndClasses()
        ' what 显示控制 (SetGuiZeForm) leaves for 按控制显示: floor 1 of the framed columns
        report.ChaKanForm.floorCol.Add(New report.floorFromTo With {.layerfrom = 1, .layerto = 1})
        report.ChaKanForm.gjNameCol.Add("框架柱", "框架柱")
        _window.TabZong.SelectedIndex = 1
        Assert.That(_window.TreeFbQdFormula.Items(0).Items(0).SubItems(3).Text, [Is].EqualTo("2.55"))

        _window.CheckFloor.Checked = True
        Dim bill = _window.TreeFbQdFormula.Items(0).Items(0)
        Assert.That(bill.SubItems(3).Text, [Is].EqualTo("0.75"))
        Assert.That(bill.Items.Count, [Is].EqualTo(1))

        ' another class chosen: nothing of the framed columns is left
        report.ChaKanForm.gjNameCol.Clear()
        report.ChaKanForm.gjNameCol.Add("构造柱", "构造柱")
        _window.CheckFloor.Checked = False
        _window.CheckFloor.Checked = True
        Assert.That(_window.TreeFbQdFormula.Items.Count, [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub IndexSummaryGivesQuantitiesPerSquareMetreAndFlagsThoseOutOfRange()
        Assert.That(_window.TextBoxJZMJ.Text, [Is].EqualTo("100"))   ' prj_project.area
        _window.TabZong.SelectedIndex = 6
        _window.ComboBoxType.SelectedItem = "办公"
        _window.BtnYesLook.PerformClick()

        Dim rows = _window.TreeListZb.Items.Cast(Of TreeListViewItem)().Select(Function(i) String.Join("|", Texts(i))).ToArray()
        ' concrete 0.75 + 0.9 x 2 floors (the quota item of the same quantity is not counted again); formwork 6
        Assert.That(rows, [Is].EqualTo({"1|柱混凝土含量|m3|2.55|0.026|0.3-0.5|异常", "2|柱模板含量|m2|6|0.06|0.01-0.1"}))
        ' the chosen type is kept for the project
        Assert.That(CInt(ReportProject.Rows(_project.SystemDb, "select pid from pub_zb_pro_type")(0)(0)), [Is].EqualTo(2))

        ' an area that is no number is not taken: the window goes back to the project's area
        _window.TextBoxJZMJ.Text = "abc"
        Assert.That(_window.TextBoxJZMJ.Text, [Is].EqualTo("100"))
    End Sub

    <Test>
    Public Sub PrintAndExportsStayLockedWithoutTheDongle()
        _window.TabZong.SelectedIndex = 1
        Using boxes As New MessageBoxWatcher()
            _window.BtnReadreport.PerformClick()   ' 生成报表
            _window.BtnOpen.PerformClick()         ' 按展开内容生成报表
            Call New report.DllAddClass().LoadXmlOut(_project.Project)      ' 导出计价
            Call New report.DllAddClass().LoadShouGaoOut(_project.Project)  ' 导出手稿
            Assert.That(boxes.Texts, [Is].EqualTo(Enumerable.Repeat("识别不到正式版狗！", 4)))
        End Using
        Assert.That(OpenFormsNow().OfType(Of report.PreviewForm)().Any(), [Is].False)
        Assert.That(OpenFormsNow().OfType(Of report.XmlOutForm)().Any(), [Is].False)
        Assert.That(OpenFormsNow().OfType(Of report.ShouGaoForm)().Any(), [Is].False)
    End Sub
End Class
