Imports CadLib
Imports ComponentLib
Imports NUnit.Framework
Imports VbTests.ComponentLibTests.ToolInput

Namespace DalvonoTests

    ''' <summary>
    ''' S1 (DALVONO) 杂项 → 绘制建筑面积 (decoration and building area) on the paper 建筑平面图 (paper 4), whose library holds
    ''' the class 建筑面积 (type 杂项) with JZMJ1: the dialog's 绘制 mode, four clicked corners and a right click make the
    ''' floor's building-area outline (layer 703) and its label (layer 704).
    ''' </summary>
    <TestFixture>
    Public Class AreaTests

        <Test>
        Public Sub ABuildingAreaDrawnFromTheMenuIsKeptWithItsLabel()
            Using p As New DalvonoProject(), watcher As New MessageBoxWatcher()
                Dim id As Integer = 20
                For Each fno As Integer In {703, 704}
                    p.Exec("insert into prj_layer_fno (id, fno, name) values (" & id & ", " & fno & ", '建筑面积')")
                    p.Exec("insert into prj_layer_style (fno, selected, usestyle, penwidth, pencolor, brushpattern, brushforecolor, brushbackcolor, GraphySize, GraphyFontColor, labelneed, LabelColor, LabelFont, LabelSize) values (" & fno & ", 1, 0, 1, 0, 0, 0, 0, 0, 0, 0, 0, '', 0)")
                    p.Exec("insert into prj_layer_pen (fno, id, pencolorr, pencolorg, pencolorb, penwidth) values (" & fno & ", 1, 255, 255, 255, 1)")
                    id += 1
                Next
                p.Exec("insert into prj_layer_sub (id, name, pencode, layername) values (1, '建筑面积', 1, '建筑面积')")
                p.Exec("insert into pub_cpt_type (id, cpttype, offerstuff) values (9, '杂项', 0)")
                p.Exec("insert into pub_cpt_class (pid, id, typename, prename, descript) values (9, 90, '建筑面积', 'JZMJ', '')")
                p.Exec("insert into pub_cpt_item (pid, id, name, descript, graphytype, orderid) values (90, 91, 'JZMJ1', '', 0, 1)")
                p.Exec("insert into prj_papertype_classname (pid, Classtypename) values (3, '杂项')")

                p.Main.ComboPaperType.SelectedIndex = 3
                Using t = DalvonoProject.Answer(Of JZMJDialog)(Sub(f)
                                                                    f.RadioBtnDraw.Checked = True
                                                                    f.OK_Button.PerformClick()
                                                                End Sub)
                    p.Main.绘制建筑面积ToolStripMenuItem.PerformClick()
                End Using
                Assert.That(ReckonFormClass.CurComponentType, [Is].EqualTo(ComponentType.JZMJ))
                Dim corners = {New PointDouble(0, 0), New PointDouble(12000, 0), New PointDouble(12000, 9000), New PointDouble(0, 9000)}
                For Each corner In corners
                    Click(p.Cad, corner)
                Next
                RightClick(p.Cad)

                Dim outlines = p.Objects(400703).Values.ToList()
                Assert.That(outlines.Count, [Is].EqualTo(1))
                Dim mbr As MBRDoubleVar = outlines(0).Key.DblMbr
                Assert.That({mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax}, [Is].EqualTo({0.0, 0.0, 12000.0, 9000.0}).Within(0.001))
                Dim labels = p.Objects(400704)
                Assert.That(labels.Keys, [Is].EqualTo({outlines(0).Value.fid}))
                Assert.That(labels.Values.Single().Value.caption, [Is].EqualTo("JZMJ1"))
                Assert.That(watcher.Texts, [Is].Empty)
            End Using
        End Sub
    End Class
End Namespace
