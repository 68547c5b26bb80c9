Imports ComponentLib
Imports ComponentProper
Imports NUnit.Framework
Imports VbTests.ComponentLibTests

Namespace ComponentProper075Tests

    ''' <summary>
    ''' S1 (DALVONO) 构件属性: the program's component panel asks for the properties of a component (MainForm.ProperEvent
    ''' → ComponentProper.ProperClass.ShowProperDlg with the project database, the drawing, the kind, class and
    ''' component): the dialog (ProperForm) lists the class's components; 截面 (MapForm) gives the current one another
    ''' section shape, or hands a user-defined section back to the program to draw. The project is 074's test project
    ''' (框架柱 KZ1, pub id 31, shape 1, 600 x 600) with the class's section shapes: 1 矩形 and 2 圆形 (default diameter
    ''' 500), and 1001, a user-defined section.
    ''' </summary>
    <TestFixture>
    Public Class ProperFormTests

        Private Shared Function NewProject() As ComponentProject
            Dim p As New ComponentProject("柱网平面图")
            p.Exec("create table pub_cpt_graphy (id int, pid int, name nvarchar(50))")
            p.Exec("create table pub_cpt_graphy_param (id int, pid int, value int)")
            p.Exec("insert into pub_cpt_graphy values (1, 2, '矩形')")
            p.Exec("insert into pub_cpt_graphy values (2, 2, '圆形')")
            p.Exec("insert into pub_cpt_graphy values (1001, 2, '自定义')")
            p.Exec("insert into pub_cpt_graphy_param values (1, 1, 400)")
            p.Exec("insert into pub_cpt_graphy_param values (2, 1, 400)")
            p.Exec("insert into pub_cpt_graphy_param values (1, 2, 500)")
            p.Exec("insert into pub_cpt_graphy_param values (1, 1001, 0)")
            p.Exec("update pub_cpt_class set descript='矩形柱' where id=2")
            Return p
        End Function

        ''' <summary>Opens the dialog as the program does for 柱/框架柱/KZ1 and answers it with the reply.</summary>
        Private Shared Sub ShowProper(p As ComponentProject, reply As Action(Of ProperForm))
            Using ComponentProject.Answer(Of ProperForm)(reply)
                Call New ProperClass().ShowProperDlg(p.ProjectPath, p.Folder, p.Db, p.Cad, "柱", "框架柱", 31)
            End Using
        End Sub

        Private Shared Function Find(Of T As Control)(f As Form, name As String) As T
            Return DirectCast(f.Controls.Find(name, True).Single(), T)
        End Function

        ''' <summary>截面 → 圆形 → 确定: the component takes the shape, its class's description and the shape's defaults.</summary>
        <Test>
        Public Sub AnotherSectionShapeReplacesTheComponentsShapeAndParameters()
            Using p = NewProject()
                Dim shown As New List(Of String)
                Using ComponentProject.Answer(Of ComponentProper.MapForm)(
                    Sub(m)
                        Dim tree = Find(Of TreeView)(m, "TreeView1")
                        shown.AddRange(tree.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
                        tree.SelectedNode = tree.Nodes(1)
                        Find(Of Button)(m, "OK").PerformClick()
                    End Sub)
                    ShowProper(p, Sub(f)
                                      Assert.That(f.CPid, [Is].EqualTo(31))
                                      f.BtnMap.PerformClick()
                                      ' the list shows the new shape at once
                                      Assert.That(f.gridPubComponent.CurrentRow.Cells("graphytype").Value, [Is].EqualTo(2))
                                      Assert.That(f.gridParam.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CInt(r.Cells(1).Value)), [Is].EqualTo({500}))
                                      f.Close()
                                  End Sub)
                End Using
                Assert.That(shown, [Is].EqualTo({"矩形", "圆形", "自定义"}))
                Dim item As DataRow = p.Rows("select descript, graphytype from pub_cpt_item where id=31")(0)
                Assert.That({CStr(item("descript")), CStr(item("graphytype"))}, [Is].EqualTo({"矩形柱", "2"}))
                Dim params = p.Rows("select id, value from pub_cpt_item_param where pid=31 order by id")
                Assert.That(params.Cast(Of DataRow)().Select(Function(r) r(0) & "=" & r(1)), [Is].EqualTo({"1=500"}))
                Assert.That(ProperForm.IsZDYArea, [Is].False)
            End Using
        End Sub

        ''' <summary>
        ''' 截面 → 图形窗口定义: both dialogs close and the program learns that component 31 gets a user-defined section
        ''' on the chosen paper (MainForm then draws it: IsZDYArea, CurPubID).
        ''' </summary>
        <Test>
        Public Sub AUserDefinedSectionIsHandedBackToTheProgram()
            Using p = NewProject()
                Dim paper As Integer = Func.PaperClass.GetPaperId("柱网平面图", "1")
                Using ComponentProject.Answer(Of ComponentProper.MapForm)(Sub(m) Find(Of Button)(m, "BtnDefine").PerformClick())
                    ShowProper(p, Sub(f)
                                      f.ComboPaperType.SelectedItem = "柱网平面图"
                                      f.BtnMap.PerformClick()
                                  End Sub)
                End Using
                Try
                    Assert.That(ProperForm.IsZDYArea, [Is].True)
                    Assert.That(ProperForm.CurPubID, [Is].EqualTo(31))
                    Assert.That(ProperForm.ZDYPaperID, [Is].EqualTo(paper))
                    Assert.That({ProperForm.ZDYClassType, ProperForm.ZDYClassName}, [Is].EqualTo({"柱", "框架柱"}))
                    Assert.That(DeFinedAreaClass.defindType, [Is].EqualTo(1))
                    Assert.That(OpenFormsNow().OfType(Of ProperForm)(), [Is].Empty)
                    ' nothing of the component changes until the section is drawn
                    Assert.That(CInt(p.Rows("select graphytype from pub_cpt_item where id=31")(0)(0)), [Is].EqualTo(1))
                Finally
                    ProperForm.IsZDYArea = False
                End Try
            End Using
        End Sub

        ''' <summary>A shape that would give the component the name and description of another one is refused.</summary>
        <Test>
        Public Sub AShapeThatDuplicatesAnotherComponentIsRefused()
            Using p = NewProject()
                p.Exec("insert into pub_cpt_item values (2, 32, 'KZ1', '矩形柱', 1, 2)")
                Using w As New MessageBoxWatcher()
                    Using ComponentProject.Answer(Of ComponentProper.MapForm)(
                        Sub(m)
                            Dim tree = Find(Of TreeView)(m, "TreeView1")
                            tree.SelectedNode = tree.Nodes(1)
                            Find(Of Button)(m, "OK").PerformClick()
                            m.Close()
                        End Sub)
                        ShowProper(p, Sub(f)
                                          f.BtnMap.PerformClick()
                                          f.Close()
                                      End Sub)
                    End Using
                    Assert.That(w.Texts, [Is].EqualTo({"已存在相同的名称和描述的构件"}))
                End Using
                Assert.That(CInt(p.Rows("select graphytype from pub_cpt_item where id=31")(0)(0)), [Is].EqualTo(1))
                Assert.That(p.Rows("select value from pub_cpt_item_param where pid=31").Count, [Is].EqualTo(2))
            End Using
        End Sub

        ''' <summary>
        ''' A user-defined shape (id over 1000) is described 自定义截面, then numbered on from the highest number the
        ''' component's name already has.
        ''' </summary>
        <Test>
        Public Sub UserDefinedShapesAreNumberedOnFromTheHighest()
            Using p = NewProject()
                p.Exec("insert into pub_cpt_item values (2, 33, 'KZ1', '自定义截面', 1001, 3)")
                p.Exec("insert into pub_cpt_item values (2, 34, 'KZ1', '自定义截面4', 1001, 4)")
                p.Exec("insert into pub_cpt_item values (2, 35, 'KZ2', '自定义截面9', 1001, 5)")
                p.Exec("create table pub_cpt_ZDYgraphy_param (pid int, isline int, x1 int, y1 int, x2 int, y2 int, x3 int, y3 int)")
                Using w As New MessageBoxWatcher(), t = ComponentProject.Answer(Of ComponentProper.MapForm)(
                    Sub(m)
                        Dim tree = Find(Of TreeView)(m, "TreeView1")
                        tree.SelectedNode = tree.Nodes(2)
                        Find(Of Button)(m, "OK").PerformClick()
                    End Sub)
                    ShowProper(p, Sub(f)
                                      f.BtnMap.PerformClick()
                                      f.Close()
                                  End Sub)
                End Using
                Dim item As DataRow = p.Rows("select descript, graphytype from pub_cpt_item where id=31")(0)
                Assert.That({CStr(item("descript")), CStr(item("graphytype"))}, [Is].EqualTo({"自定义截面5", "1001"}))
            End Using
        End Sub
    End Class
End Namespace
