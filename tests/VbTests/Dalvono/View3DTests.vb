Imports CadLib
Imports ComponentLib
Imports NUnit.Framework

Namespace DalvonoTests

    ''' <summary>
    ''' S1 (DALVONO) 三维显示 (3D views) on a project with a column placed from the column menu: what 三维显示 runs once
    ''' the dongle is found (MainForm.Btn3DView_Click after CadObj.IsRunning: MainForm's CPT3DClass opens the floor in
    ''' 3D, the program enters its 3D state), then 轴线显示 and 平面显示 from the menu.
    ''' </summary>
    <TestFixture>
    Public Class View3DTests

        <Test>
        Public Sub The3DViewShowsTheFloorsColumnAndThePlanViewComesBack()
            Using p As New DalvonoProject(), watcher As New MessageBoxWatcher()
                Dim fid As Integer = p.PlaceColumn(5000, 5000)
                ' the kinds that the 3D view offers (ViewComponent, Layer3DClass1): the column paper holds 柱 with 框架柱
                p.Exec("insert into prj_papertype_classname (pid, Classtypename) values (1, '柱')")
                p.Exec("insert into prj_layer (id, name, layername, parentname) values (1, '柱', '柱', null)")
                p.Exec("insert into prj_layer (id, name, layername, parentname) values (2, '框架柱', '柱', '柱')")
                p.Exec("insert into prj_layer3D select * from prj_layer")

                ' 三维显示 behind the dongle check: floor 1 of combofloor, the project database (g_Projectdb, the
                ' connection MainForm holds as dbData), the kinds dialog answered with OK
                For Each handler As String In {"ComponentGJChange", "ComponentGJDelete", "ComponentReShow3D"}
                    Dim ev = GetType(CadCore).GetEvent(handler)
                    ev.AddEventHandler(p.Cad, [Delegate].CreateDelegate(ev.EventHandlerType, p.Main, handler))
                Next
                Dim view = CType(p.Field("CPT3D"), CPT3D.CPT3DClass)
                view.floornum = Func.PaperClass.Getlayerfrom(p.Main.combofloor.Text)
                view.Init3D(p.Cad, p.Db)
                Using t = DalvonoProject.Answer(Of CPT3D.ViewComponent)(Sub(f) f.OK_Button.PerformClick())
                    Assert.That(view.CPT3DView(), [Is].True)
                End Using
                p.Invoke("SetIn3DState")
                view.SetPickRestrict(0)

                Assert.That(ReckonFormClass.CurComponentType, [Is].EqualTo(ComponentType.CAD3D))
                Assert.That(p.Cad.in3DState, [Is].True)
                Dim core As Cad3DLib.Core3D = view.GetCad3D()
                ' the column is drawn, centred in the view (the drawing panel's middle)
                Assert.That(core.IsCache(DalvonoProject.ColumnLayer, fid * 1000 + 1), [Is].True)
                core.SetPickRestrict(DalvonoProject.ColumnLayer)
                Assert.That(core.Pick(p.Main.pnlDraw.ClientSize.Width \ 2, p.Main.pnlDraw.ClientSize.Height \ 2), [Is].EqualTo(fid))

                ' 轴线显示 turns the view's axes over
                Dim axes As Boolean = core.axesShow
                p.Main.轴线显示ToolStripMenuItem.PerformClick()
                Assert.That(core.axesShow, [Is].EqualTo(Not axes))

                ' 平面显示: back to the plan
                p.Main.三维退出ToolStripMenuItem.PerformClick()
                Assert.That(view.in3D, [Is].False)
                Assert.That(p.Cad.in3DState, [Is].False)
                Assert.That(ReckonFormClass.CurComponentType, [Is].EqualTo(ComponentType.CAD2D))
                Assert.That(watcher.Texts, [Is].Empty)
            End Using
        End Sub
    End Class
End Namespace
