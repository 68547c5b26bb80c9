Imports NUnit.Framework

Namespace DalvonoTests

    ''' <summary>S1 (DALVONO) 工程: opening a project (FormBegin → ProjClass.OpenProj) and 工程设置 (FormProj).</summary>
    <TestFixture>
    Public Class ProjectTests

        <Test>
        Public Sub OpeningAProjectShowsItAndItsPapers()
            Using p As New DalvonoProject()
                Assert.That(DALVONO.PubProc.g_lastMainFile, [Is].EqualTo(p.ProjectFile))
                Assert.That(p.Main.ComboPaperType.Items.Cast(Of Object).Select(Function(o) CStr(o)),
                            [Is].EqualTo({"轴网", "柱网平面图", "结构平面图", "建筑平面图"}))
                Assert.That(p.Main.Text, Does.Contain("楼1"))
            End Using
        End Sub

        <Test>
        Public Sub ProjectSettingsOpenOnTheProjectsOwnData()
            Using p As New DalvonoProject(), watcher As New MessageBoxWatcher()
                p.Exec("update prj_project set name='楼1', createunit='甲', mode=1")
                Dim loaded As New List(Of String)
                Using t = DalvonoProject.Answer(Of DALVONO.FormProj)(
                    Sub(f)
                        ' 工程设置 opens on the project (FormProj's Load): its name and units, its floors and the
                        ' calculation mode (1: 定额)
                        loaded.Add(f.txtGCMC.Text)
                        loaded.Add(f.txtJSDW.Text)
                        loaded.Add(CStr(f.grdfloor.Rows(0).Cells(0).Value) & "/" & CStr(f.grdfloor.Rows(0).Cells(2).Value))
                        loaded.Add(f.grdPaper.Rows(0).Cells(0).Value & ":" & f.grdPaper.Rows(0).Cells(1).Value & "-" & f.grdPaper.Rows(0).Cells(2).Value)
                        loaded.Add(CStr(f.Radiode.Checked))
                        f.DialogResult = DialogResult.Cancel
                    End Sub)
                    p.Main.mniProjInfo.PerformClick()
                End Using
                Assert.That(loaded, [Is].EqualTo({"楼1", "甲", "1/3000", "1:1-1", "True"}))
                Assert.That(watcher.Texts, [Is].Empty)
            End Using
        End Sub

        <Test>
        Public Sub OpeningAnOlderProjectUpgradesItToTheProgramsVersion()
            ' a project saved by the program at version 0241: without the tables that later versions add, nor the
            ' library rows that they add to the tables checked here, with the beam-end conditions its 工程设置 saved
            Using watcher As New MessageBoxWatcher(),
                  p As New DalvonoProject(Sub(db)
                                              DalvonoProject.Exec(db, "update prj_project set no='0241', name='楼1'")
                                              DalvonoProject.Exec(db, "insert into prj_cpt_GirderTJ (hntqd, xs, pj, bjcs) values (30, 1.5, 45, 0)")
                                              ' two imported CAD files of two layers each, one shown and one hidden
                                              DalvonoProject.Exec(db, "insert into prj_layerCAD_set (fileName, layername, layershow) values ('b.dxf', 'L1', 1), ('a.dxf', 'L1', 0), ('a.dxf', 'L2', 1), ('b.dxf', 'L2', 0)")
                                              For Each added As String In {"lay_Param", "prj_cpt_TQD2", "sys_tipmsg"}
                                                  DalvonoProject.Exec(db, "drop table " & added)
                                              Next
                                              For Each added As String In {"prj_layer where id in (76, 77)", "prj_layer_sub where id=65", "pub_cpt_property where pid=66", "pub_class_fno where pid=66", "prj_type_dict where type_no=21"}
                                                  DalvonoProject.Exec(db, "delete from " & added)
                                              Next
                                          End Sub)
                ' opening it runs every upgrade step from 0241 up to the program's 0267 (ProjectSJClass)
                Assert.That(DALVONO.PubProc.g_lastMainFile, [Is].EqualTo(p.ProjectFile))
                Dim project As DataRow = p.Rows("select no, name from prj_project")(0)
                Assert.That({CStr(project("no")), CStr(project("name"))}, [Is].EqualTo({"0267", "楼1"}))
                Dim girder As DataRow = p.Rows("select hntqd, xs, pj, bjcs from prj_cpt_GirderTJ")(0)
                Assert.That({CDbl(girder("hntqd")), CDbl(girder("xs")), CDbl(girder("pj")), CDbl(girder("bjcs"))}, [Is].EqualTo({30, 1.5, 45, 500}))
                ' the steps' rows: the 门联窗 layer, its class's layers and properties, the 腰线 layer, the concrete grades
                Assert.That(p.Rows("select parentname, layername from prj_layer where id=77")(0).ItemArray, [Is].EqualTo({"门窗洞", "门窗洞"}))
                Assert.That(p.Rows("select parentname from prj_layer where id=76")(0)(0), [Is].EqualTo("杂项"))
                Assert.That(p.Rows("select pencode from prj_layer_sub where id=65")(0)(0), [Is].EqualTo(11))
                Assert.That(p.Rows("select name, value, ispublic from pub_cpt_property where pid=66 and id=258")(0).ItemArray, [Is].EqualTo({"门宽(mm)", "800", 1}))
                Assert.That(p.Rows("select fno from pub_class_fno where pid=66 order by fno").Cast(Of DataRow).Select(Function(r) CInt(r(0))), [Is].EqualTo({501, 502, 503}))
                ' 平整场地's 楼层 底标高 (取满堂基底) offers the choices of dictionary type 22 and is copied to new items (ispublic 0)
                Assert.That(p.Rows("select typedictid, ispublic from pub_cpt_property where id=119")(0).ItemArray, [Is].EqualTo({22, 0}))
                ' each CAD file's layers share one place in the file order (上移/下移 move a file by its orderid)
                Assert.That(p.Rows("select fileName, orderid from prj_layerCAD_set order by fileName, layername").Cast(Of DataRow).Select(Function(r) r(0) & ":" & CStr(r(1))),
                            [Is].EqualTo({"a.dxf:1", "a.dxf:1", "b.dxf:2", "b.dxf:2"}))
                Assert.That(p.Rows("select type_value from prj_type_dict where id=116")(0)(0), [Is].EqualTo("随工程设置"))
                Assert.That(p.Rows("select tqd from prj_cpt_TQD2 where cptclass='基础梁'")(0)(0), [Is].EqualTo("C30"))
                Assert.That(watcher.Texts, [Is].Empty)
            End Using
        End Sub

        <Test>
        Public Sub OpeningAProjectWithLayersAndNoLayerKeysShowsItsLayerTree()
            ' the layer 柱 with its class 框架柱, and no keys for them (prj_layer_keyWord empty, as in the blank project)
            Using p As New DalvonoProject(Sub(db)
                                              DalvonoProject.Exec(db, "insert into prj_layer (id, name, parentname, layername) values (1, '柱', null, '柱')")
                                              DalvonoProject.Exec(db, "insert into prj_layer (id, name, parentname, layername) values (2, '框架柱', '柱', '柱')")
                                          End Sub)
                ' the layer panel (open at the start) shows the tree of the floor's layers, all shown
                Dim root As TreeNode = p.Main.TreeLayer.Nodes(0)
                Assert.That({root.Text, root.Nodes(0).Text, root.Nodes(0).Nodes(0).Text}, [Is].EqualTo({"全部", "柱", "框架柱"}))
                Assert.That(root.Nodes(0).Nodes(0).Checked, [Is].True)
            End Using
        End Sub

        <Test>
        Public Sub SavingProjectSettingsWritesTheProjectAndItsBeamEndConditions()
            ' the project's floors as 工程设置 saves them: floor 1 above the foundation floor (基础层), each with its
            ' concrete grade
            Using p As New DalvonoProject(Sub(db)
                                              DalvonoProject.Exec(db, "update prj_floor set tqd='C30'")
                                              DalvonoProject.Exec(db, "insert into prj_floor (floorNum, floorheight, ldm_height, tqd) values ('基础层', 1000, 0, 'C30')")
                                          End Sub),
                  watcher As New MessageBoxWatcher()
                Using t = DalvonoProject.Answer(Of DALVONO.FormProj)(
                    Sub(f)
                        ' 工程设置: a new name, the beam-end conditions (梁头计算条件), then 保存
                        f.txtGCMC.Text = "楼2"
                        f.txtSWBG.Text = "-300"
                        f.txtZRBG.Text = "-450"
                        f.txthntqd.Text = "30"
                        f.txtxs.Text = "1.5"
                        f.txtpj.Text = "45"
                        f.txtbjcs.Text = "500"
                        f.btnSave.PerformClick()
                        ' a check that refused leaves the dialog open
                        If Not f.IsDisposed Then f.DialogResult = DialogResult.Cancel
                    End Sub)
                    p.Main.mniProjInfo.PerformClick()
                End Using
                ' (closing the window validates its controls under Mono, also the hidden cell editors of its grids)
                Assert.That(watcher.Texts, [Is].Empty)
                Dim project As DataRow = p.Rows("select name, swsj_height, zrsj_height, IsStudy from prj_project")(0)
                Assert.That({CStr(project("name")), CDbl(project("swsj_height")), CDbl(project("zrsj_height")), CInt(project("IsStudy"))}, [Is].EqualTo({"楼2", -300, -450, 0}))
                Dim girder As DataRow = p.Rows("select hntqd, xs, pj, bjcs from prj_cpt_GirderTJ")(0)
                Assert.That({CDbl(girder("hntqd")), CDbl(girder("xs")), CDbl(girder("pj")), CDbl(girder("bjcs"))}, [Is].EqualTo({30, 1.5, 45, 500}))
            End Using
        End Sub

        <Test>
        Public Sub AutoSaveSettingsRefuseZeroMinutes()
            ' 自动保存备份设置: 0 minutes typed for 自动保存时间间隔, then 确定
            Using p As New DalvonoProject(), watcher As New MessageBoxWatcher()
                Dim failed As Exception = Nothing
                Using t = DalvonoProject.Answer(Of DALVONO.SetSaveTimeDlg)(Sub(f)
                                                                               f.txtSave.Text = "0"
                                                                               Try
                                                                                   f.OK_Button.PerformClick()
                                                                               Catch ex As Exception
                                                                                   failed = ex
                                                                               End Try
                                                                               If Not f.IsDisposed Then f.DialogResult = DialogResult.Cancel
                                                                           End Sub)
                    p.Main.自动保存备份设置ToolStripMenuItem.PerformClick()
                End Using
                Assert.That(failed, [Is].Null)
                Assert.That(watcher.Texts, [Is].EqualTo({"请输入大于零的分钟数！"}))
            End Using
        End Sub

        <Test>
        Public Sub RenamingWithNoProjectPickedAsksForOne()
            ' 打开工程 → the welcome window: its first entry (打开更多工程...) picked, 重命名 from the list's menu; then the
            ' project picked again
            Using p As New DalvonoProject(), watcher As New MessageBoxWatcher()
                Dim failed As Exception = Nothing
                Dim begin As DALVONO.FormBegin = Nothing
                Using t = DalvonoProject.Answer(Of DALVONO.FormBegin)(Sub(f)
                                                                          begin = f
                                                                          f.ListProj.SelectedIndex = 0
                                                                          Try
                                                                              f.reName.PerformClick()
                                                                          Catch ex As Exception
                                                                              failed = ex
                                                                          End Try
                                                                          f.projpathName = p.ProjectFile
                                                                          f.reValue = 1
                                                                          f.DialogResult = DialogResult.OK
                                                                      End Sub)
                    p.Main.mniOpenProj.PerformClick()
                End Using
                ' (the closed window and the message box it owned let go: Mono fails on them when finalized at exit)
                begin.Dispose()
                Assert.That(failed, [Is].Null)
                Assert.That(watcher.Texts, [Is].EqualTo({"选择工程！"}))
            End Using
        End Sub

        <Test>
        Public Sub ANewProjectIsMadeFromTheWelcomeWindowAndOpensAgain()
            ' 欢迎 → 新建工程 → 楼1.sdf → 工程设置 on the new project: floor 1 (增加楼层), a paper on each of the four
            ' tabs (增加图纸), the beam-end conditions (which the blank project leaves empty), then 保存
            Using watcher As New MessageBoxWatcher(),
                  p As New DalvonoProject(settings:=AddressOf DalvonoProject.FillNewProject)
                Assert.That(watcher.Texts, [Is].Empty)
                ' the project file made, named, with its floor and papers; MainForm open on it
                Assert.That(IO.File.Exists(p.ProjectFile), [Is].True)
                Assert.That(p.Rows("select name from prj_project")(0)(0), [Is].EqualTo("楼1"))
                Assert.That(p.Rows("select floorNum, floorheight from prj_floor")(0).ItemArray, [Is].EqualTo({"1", 3000}))
                Assert.That(p.Rows("select pid from prj_paper order by pid").Cast(Of DataRow).Select(Function(r) CInt(r(0))), [Is].EqualTo({0, 1, 2, 3}))
                Assert.That(IO.Path.GetFullPath(DALVONO.PubProc.g_lastMainFile.Replace("\", "/")), [Is].EqualTo(p.ProjectFile))
                Assert.That(p.Main.Text, Does.Contain("楼1"))
                Assert.That(p.Main.ComboPaperType.Text, [Is].EqualTo("轴网"))

                ' 保存, then 打开工程: the welcome window lists it first, 确认 opens it again
                p.Main.mniSave.PerformClick()
                Using t = DalvonoProject.Answer(Of DALVONO.FormBegin)(Sub(f) f.ButtonYes.PerformClick())
                    p.Main.mniOpenProj.PerformClick()
                End Using
                Assert.That(IO.Path.GetFullPath(DALVONO.PubProc.g_lastMainFile.Replace("\", "/")), [Is].EqualTo(p.ProjectFile))
                Assert.That(p.Main.ComboPaperType.Text, [Is].EqualTo("轴网"))
                Assert.That(watcher.Texts, [Is].Empty)
            End Using
        End Sub

        <Test>
        Public Sub MergingAProjectOpensItAgainAfterAFailedOpenAndPutsItsGridAtTheTarget()
            ' the project to merge: a copy of this one with its grid (axes 1 and 2 at x 1000 and 7000, A and B at y 2000
            ' and 6500), saved; its empty drawing (CadEmpty.DAM) is missing at first
            Using p As New DalvonoProject(), watcher As New MessageBoxWatcher()
                p.DrawAxes()
                p.Main.mniSave.PerformClick()
                ' (a write that commits the project database, as 工程设置's makes)
                p.Exec("update prj_project set name=name")
                Dim source As String = IO.Path.Combine(p.SysPath, "Project", "源")
                IO.Directory.CreateDirectory(source)
                For Each f In IO.Directory.GetFiles(IO.Path.GetDirectoryName(p.ProjectFile))
                    If Not f.EndsWith("-journal") Then IO.File.Copy(f, IO.Path.Combine(source, If(f.EndsWith(".sdf"), "源.sdf", IO.Path.GetFileName(f))))
                Next
                IO.File.Move(IO.Path.Combine(source, "CadEmpty.DAM"), IO.Path.Combine(p.SysPath, "CadEmpty.DAM"))
                Dim opened As New List(Of Boolean)
                Dim failed As Exception = Nothing
                ' 工程合并: 打开工程 on it (named with a backslash before the file, as the program splits it), which fails;
                ' the file put back, 打开工程 on it again; then the grid (轴网) ticked, 选择基准点: its point (1000, 2000), then
                ' the target (21000, 2000) in this project
                Using files As New FileDialogDriver(source & "\源.sdf", source & "\源.sdf"),
                      t = DalvonoProject.Answer(Of DALVONO.FormImpProj)(
                          Sub(f)
                              Try
                                  f.ButtonOpen.PerformClick()
                                  opened.Add(f.ButtonPoint.Enabled)
                                  IO.File.Move(IO.Path.Combine(p.SysPath, "CadEmpty.DAM"), IO.Path.Combine(source, "CadEmpty.DAM"))
                                  f.ButtonOpen.PerformClick()
                                  opened.Add(f.ButtonPoint.Enabled)
                                  Dim src = CType(GetType(DALVONO.FormImpProj).GetField("srcCad", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), CadLib.CadCore)
                                  src.Lock()
                                  f.TreeViewCom.Nodes(0).Nodes(0).Checked = True
                                  f.ButtonPoint.PerformClick()
                                  ComponentLibTests.ToolInput.Click(src, New CadLib.PointDouble(1000, 2000))
                                  ComponentLibTests.ToolInput.Click(p.Cad, New CadLib.PointDouble(21000, 2000))
                              Catch ex As Exception
                                  failed = ex
                              End Try
                              f.Close()
                          End Sub)
                    p.Main.BtnPrjUnion.PerformClick()
                End Using
                Assert.That(failed, [Is].Null)
                Assert.That(opened, [Is].EqualTo({False, True}))
                Assert.That(watcher.Texts, [Is].EqualTo({"载入图层数据不成功", "导入成功!"}))
                ' the copied grid moved by (20000, 0): beside this project's own
                Dim starts = p.Objects(p.PaperLayer(0, 1)).Values.Select(Function(a) a.Value.caption & "@" & CType(a.Key, CadLib.PolyLineBlock).ps(0).X & "," & CType(a.Key, CadLib.PolyLineBlock).ps(0).Y)
                Assert.That(starts, [Is].EquivalentTo({"1@1000,2000", "2@7000,2000", "A@1000,2000", "B@1000,6500", "1@21000,2000", "2@27000,2000", "A@21000,2000", "B@21000,6500"}))
            End Using
        End Sub

        <Test>
        Public Sub ACopyUnderANewNameThatFailsIsReportedAndNotListed()
            ' 打开工程 → the welcome window: the project picked, 更名复制 to 楼2 while one of its files is held by another
            ' program, so that it can't be read
            Using p As New DalvonoProject(), watcher As New MessageBoxWatcher()
                Dim listed As List(Of String) = Nothing
                Dim begin As DALVONO.FormBegin = Nothing
                Using t = DalvonoProject.Answer(Of DALVONO.FormBegin)(Sub(f)
                                                                          begin = f
                                                                          f.ListProj.SelectedIndex = 1
                                                                          ' (its path as the program keeps it on Windows: 更名复制 splits it at backslashes)
                                                                          f.txtPath.Text = p.ProjectFile.Replace("/", "\")
                                                                          Using t2 = DalvonoProject.Answer(Of DALVONO.ChangNameProjectDlg)(Sub(d)
                                                                                                                                                d.txtPath.Text = "楼2"
                                                                                                                                                d.DialogResult = DialogResult.OK
                                                                                                                                            End Sub)
                                                                              Using held As New IO.FileStream(IO.Path.Combine(IO.Path.GetDirectoryName(p.ProjectFile), "CadEmpty.DAX"), IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None)
                                                                                  f.BtnChangName.PerformClick()
                                                                              End Using
                                                                          End Using
                                                                          listed = f.ListProj.Items.Cast(Of Object).Select(Function(o) CStr(o)).ToList()
                                                                          f.projpathName = p.ProjectFile
                                                                          f.reValue = 1
                                                                          f.DialogResult = DialogResult.OK
                                                                      End Sub)
                    p.Main.mniOpenProj.PerformClick()
                End Using
                begin.Dispose()
                ' the copy that failed is told, and not listed as a project
                Assert.That(watcher.Texts.Count, [Is].EqualTo(1))
                Assert.That(watcher.Texts(0), Does.Contain("CadEmpty.DAX"))
                Assert.That(listed, [Is].EqualTo({"打开更多工程...", "楼1"}))
            End Using
        End Sub

        <Test>
        Public Sub SaveAsThatFailsIsReported()
            ' 工程 → 另存为 to 楼3 while one of the project's files is held by another program, so that it can't be read
            Using p As New DalvonoProject(), watcher As New MessageBoxWatcher(),
                  held As New IO.FileStream(IO.Path.Combine(IO.Path.GetDirectoryName(p.ProjectFile), "CadEmpty.DAX"), IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None),
                  files As New FileDialogDriver(IO.Path.Combine(p.SysPath, "Project", "楼3"))
                Dim title As String = p.Main.Text
                p.Main.mniSaveAs.PerformClick()
                Assert.That(watcher.Texts.Count, [Is].EqualTo(1))
                Assert.That(watcher.Texts(0), Does.Contain("CadEmpty.DAX"))
                Assert.That(p.Main.Text, [Is].EqualTo(title))
            End Using
        End Sub

        <Test>
        Public Sub DeletingTheFloorRangeThatStartsAtFloor1IsRefused()
            ' floors 1 and 2 set as one row (1~2): floor 1 gives the base level of every elevation
            Using p As New DalvonoProject(Sub(db) DalvonoProject.Exec(db, "update prj_floor set floorNum='1~2'")),
                  watcher As New MessageBoxWatcher()
                Dim floors As New List(Of String)
                Using t = DalvonoProject.Answer(Of DALVONO.FormProj)(
                    Sub(f)
                        ' 楼层设置: the row 1~2 picked, 删除楼层
                        f.TabControl1.SelectedTab = f.TabPage4
                        f.grdfloor.CurrentCell = f.grdfloor.Rows(0).Cells(0)
                        f.BtnDelFloor.PerformClick()
                        floors.AddRange(f.grdfloor.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)))
                        f.DialogResult = DialogResult.Cancel
                    End Sub)
                    p.Main.mniProjInfo.PerformClick()
                End Using
                Assert.That(watcher.Texts, [Is].EqualTo({"不能删除1层！"}))
                Assert.That(floors, [Is].EqualTo({"1~2"}))
            End Using
        End Sub

        <Test>
        Public Sub SavingWithTheBoundaryParameterEmptyIsRefused()
            ' a project whose 工程设置 saved its floors (floor 1 above the foundation floor) and beam-end conditions
            Using p As New DalvonoProject(Sub(db)
                                              DalvonoProject.Exec(db, "update prj_floor set tqd='C30'")
                                              DalvonoProject.Exec(db, "insert into prj_floor (floorNum, floorheight, ldm_height, tqd) values ('基础层', 1000, 0, 'C30')")
                                              DalvonoProject.Exec(db, "insert into prj_cpt_GirderTJ (hntqd, xs, pj, bjcs) values (30, 1.5, 45, 500)")
                                          End Sub),
                  watcher As New MessageBoxWatcher()
                Dim failed As Exception = Nothing
                Using t = DalvonoProject.Answer(Of DALVONO.FormProj)(
                    Sub(f)
                        ' 梁头计算条件: 边界参数 cleared, then 保存
                        f.txtbjcs.Text = ""
                        Try
                            f.btnSave.PerformClick()
                        Catch ex As Exception
                            failed = ex
                        End Try
                        If Not f.IsDisposed Then f.DialogResult = DialogResult.Cancel
                    End Sub)
                    p.Main.mniProjInfo.PerformClick()
                End Using
                Assert.That(failed, [Is].Null)
                Assert.That(watcher.Texts, [Is].EqualTo({"边界参数不对"}))
                Dim girder As DataRow = p.Rows("select hntqd, xs, pj, bjcs from prj_cpt_GirderTJ")(0)
                Assert.That({CDbl(girder("hntqd")), CDbl(girder("xs")), CDbl(girder("pj")), CDbl(girder("bjcs"))}, [Is].EqualTo({30, 1.5, 45, 500}))
            End Using
        End Sub

        <Test>
        Public Sub AFloorNumberTakenByALaterRowIsRefused()
            ' floors 4 to 1 above the foundation floor, each its own row
            Using p As New DalvonoProject(Sub(db)
                                              DalvonoProject.Exec(db, "delete from prj_floor")
                                              For Each floor As String In {"4", "3", "2", "1", "基础层"}
                                                  DalvonoProject.Exec(db, "insert into prj_floor (floorNum, floorheight, ldm_height, tqd) values ('" & floor & "', 3000, 0, 'C30')")
                                              Next
                                          End Sub),
                  watcher As New MessageBoxWatcher()
                Dim floors As New List(Of String)
                Using t = DalvonoProject.Answer(Of DALVONO.FormProj)(
                    Sub(f)
                        ' 楼层设置: floor 4's number typed over as 2, which the row of floor 2 holds
                        f.TabControl1.SelectedTab = f.TabPage4
                        f.grdfloor.CurrentCell = f.grdfloor.Rows(0).Cells(0)
                        f.grdfloor.BeginEdit(True)
                        f.grdfloor.EditingControl.Text = "2"
                        f.grdfloor.EndEdit()
                        floors.AddRange(f.grdfloor.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)))
                        f.DialogResult = DialogResult.Cancel
                    End Sub)
                    p.Main.mniProjInfo.PerformClick()
                End Using
                Assert.That(watcher.Texts, [Is].EqualTo({"有楼层交叉"}))
                Assert.That(floors, [Is].EqualTo({"4", "3", "2", "1", "基础层"}))
            End Using
        End Sub

        <Test>
        Public Sub APaperRangeOverTheFloorOfAnotherPaperIsNotSaved()
            ' floors 3 to 1 above the foundation floor; the 轴网 paper on floor 2
            Using p As New DalvonoProject(Sub(db)
                                              DalvonoProject.Exec(db, "delete from prj_floor")
                                              For Each floor As String In {"3", "2", "1", "基础层"}
                                                  DalvonoProject.Exec(db, "insert into prj_floor (floorNum, floorheight, ldm_height, tqd) values ('" & floor & "', 3000, 0, 'C30')")
                                              Next
                                              DalvonoProject.Exec(db, "update prj_paper set layerfrom=2, layerto=2 where pid=0")
                                              DalvonoProject.Exec(db, "insert into prj_cpt_GirderTJ (hntqd, xs, pj, bjcs) values (30, 1.5, 45, 500)")
                                          End Sub),
                  watcher As New MessageBoxWatcher()
                Using t = DalvonoProject.Answer(Of DALVONO.FormProj)(
                    Sub(f)
                        ' 图纸设置 → 轴网: 增加图纸 (it starts at 基础层), its end floor picked as 3 from the list, then 保存
                        f.TabControl1.SelectedTab = f.TabPage2
                        f.tabPaper.SelectedTab = f.TabPage9
                        f.BtnPaperAdd.PerformClick()
                        ' (the grid keeps its rows by floor, highest first)
                        Dim added As Integer = f.grdPaper.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells(1).Value) = "基础层").Index
                        f.grdPaper.CurrentCell = f.grdPaper.Rows(added).Cells(2)
                        GetType(DALVONO.FormProj).GetMethod("ComboVisible", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {f.grdPaper, added})
                        f.ComboFloor.SelectedItem = "3"
                        f.btnSave.PerformClick()
                        If Not f.IsDisposed Then f.DialogResult = DialogResult.Cancel
                    End Sub)
                    p.Main.mniProjInfo.PerformClick()
                End Using
                Assert.That(watcher.Texts, [Is].EqualTo({"起始楼层不能大于终止楼层 或者 楼层交叉 "}))
                Assert.That(p.Rows("select layerfrom, layerto from prj_paper where pid=0").Cast(Of DataRow).Select(Function(r) CInt(r(0)) & "~" & CInt(r(1))), [Is].EqualTo({"2~2"}))
            End Using
        End Sub
    End Class
End Namespace
