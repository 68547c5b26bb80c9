Imports CadLib
Imports NUnit.Framework
Imports VbTests.ComponentLibTests.ToolInput

Namespace DalvonoTests

    ''' <summary>
    ''' S1 (DALVONO) 计算 (quantity calculation and checks) on a project with a column KZ1 whose bill item 010502001
    ''' (矩形柱, 体积) is not in the project's bill library and one result stored from an earlier calculation. The quantity
    ''' rules are not in the tree (CPTCalcEngine), so the calculations say so and leave the stored results as they were;
    ''' the check of the bills and quotas runs on the project.
    ''' </summary>
    <TestFixture>
    Public Class CalcTests

        <Test>
        Public Sub ChecksListTheMissingBillAndCalculationsLeaveTheStoredResults()
            Using p As New DalvonoProject(), watcher As New MessageBoxWatcher(DialogResult.Yes)
                Dim fid As Integer = p.PlaceColumn(5000, 5000)
                p.Exec("insert into pub_cpt_item_detail (id, pid, parent_id, property, qd_no, qd_name, qd_dw, countitem) values (1, 1, 0, '清单', '010502001', '矩形柱', 'm3', '体积')")
                p.Exec("insert into ins_compute_result (floorfrom, floorto, id, pid, cptclass, fno, fid, name, formula, result) values (1, 1, 1, 1, '框架柱', 101, " & fid & ", 'KZ1', '0.6*0.6*3', 1.08)")
                Dim stored = Function() String.Join("|", p.Rows("select fid, formula, result from ins_compute_result").Cast(Of DataRow)().Select(Function(r) r(0) & ";" & r(1) & ";" & r(2)))
                Dim before As String = stored()

                ' 工程量计算 once the dongle is found (MainForm.ToolStripBtnCal_Click after CadObj.IsRunning), 是 to the
                ' check: CheckQdDeForm finds KZ1's bill missing from the library; then the project is calculated
                Dim check As New ComponentProper.CheckQdDeForm
                check.init(p.Db, True)
                Assert.That(check.Check(), [Is].False)
                Dim found = CType(check.Controls.Find("ListBoxCheck", True).Single(), ListBox).Items.Cast(Of String)()
                Assert.That(found, [Has].Member("构件名称：KZ1  清单编号：010502001  清单名称：矩形柱"))
                check.Dispose()
                Dim calc As New CPTCalc.Calc
                calc.Init(p.Cad, p.Db)
                calc.Calc()
                Assert.That(watcher.Texts, [Is].EqualTo({CPTCalc.Calc.NotInTree}))

                ' 单构件查量 from the menu, then a click on the column's edge: the result window opens with nothing calculated
                p.Main.单构件查量ToolStripMenuItem.PerformClick()
                Click(p.Cad, New PointDouble(5300, 5000))
                Assert.That(watcher.Texts, [Is].EqualTo({CPTCalc.Calc.NotInTree, CPTCalc.Calc.NotInTree}))
                Dim window = OpenFormsNow().OfType(Of ComponentLib.SingleCPTResultForm)().Single()
                Assert.That(window.grdJG.Rows.Cast(Of DataGridViewRow)().Count(Function(r) Not r.IsNewRow), [Is].EqualTo(0))
                window.Close()

                Assert.That(stored(), [Is].EqualTo(before))
            End Using
        End Sub

        <Test>
        Public Sub RuleAdjustmentOpensOnAnEmptyRuleFolder()
            ' 计算规则调整 with the program's rule folder (计算规则) there but empty: the window opens with no rule file
            Dim folder As String = IO.Path.Combine(Application.StartupPath, "计算规则")
            IO.Directory.CreateDirectory(folder)
            Try
                Using p As New DalvonoProject(), watcher As New MessageBoxWatcher()
                    Dim rules As Integer = -1
                    Using t = DalvonoProject.Answer(Of DALVONO.CalcRule)(Sub(f)
                                                                             rules = f.cmbRule.Items.Count
                                                                             f.DialogResult = DialogResult.Cancel
                                                                         End Sub)
                        p.Main.ToolStripBtnCalAdust.PerformClick()
                    End Using
                    Assert.That(rules, [Is].EqualTo(0))
                    Assert.That(watcher.Texts, [Is].Empty)
                End Using
            Finally
                IO.Directory.Delete(folder)
            End Try
        End Sub

        <Test>
        Public Sub ADeductionOfSeveralItemsIsKeptForTheItem()
            ' 计算规则调整: the rule file's tables as LoadMdb holds them (Jet can't run here) and a component listed with
            ' its items 体积 and 模板面积; item 1 opened, its 扣减计算项目 typed as 体积+模板面积
            Using p As New DalvonoProject(), watcher As New MessageBoxWatcher(DialogResult.No)
                Dim color As Drawing.Color
                Using t = DalvonoProject.Answer(Of DALVONO.CalcRule)(
                    Sub(f)
                        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                        Dim tables As New Collection
                        tables.Add(New Collection, "sys_cpt_Default_condition2")
                        GetType(DALVONO.CalcRule).GetField("paramCol", flags).SetValue(f, tables)
                        Dim items = CType(GetType(DALVONO.CalcRule).GetField("CalcItems", flags).GetValue(f), Collection)
                        items.Add(1, "体积")
                        items.Add(2, "模板面积")
                        f.txtCurcountItem.Tag = 1
                        f.txtcondition2.Text = "体积+模板面积"
                        color = f.txtcondition2.BackColor
                        f.DialogResult = DialogResult.Cancel
                    End Sub)
                    p.Main.ToolStripBtnCalAdust.PerformClick()
                End Using
                Assert.That(color, [Is].EqualTo(Drawing.SystemColors.Window))
                ' the edit is held: closing asks whether to save it
                Assert.That(watcher.Texts, [Is].EqualTo({"是否需要保存调整的计算规则？"}))
            End Using
        End Sub
    End Class
End Namespace
