Imports CadLib
Imports ComponentLib
Imports NUnit.Framework

Namespace ComponentLibTests

    ''' <summary>
    ''' S1 (DALVONO) CAD tab: 导入CAD文件 (MainForm → InForm: the DXF is opened into the window's preview, then put into
    ''' the project drawing by a base point in the preview and a target point in the drawing) and 转化轴网
    ''' (ReckonFormClass.SetComponentMode(AxisChangle) → AxisFrom: the layers of the axis signs and of the axis lines are
    ''' picked in the drawing, then 转化 turns them into an axis grid of the floor's axis paper).
    ''' </summary>
    <TestFixture>
    Public Class CadAxesTests

        ''' <summary>
        ''' An axis grid as drawn in CAD: on AXIS the lines x = 0, 6000, 12000 and y = 0, 4500, 9000; on AXIS_NUM a
        ''' bubble for each (a circle of radius 400 with its number or letter and a leader to the line's end) below the
        ''' vertical lines (1, 2, 3) and left of the horizontal ones (A, B, C). Its extent is centred on (6000, 4000).
        ''' </summary>
        Private Shared Function WriteDxf(folder As String) As String
            Dim pairs As New List(Of String) From {
                "0", "SECTION", "2", "HEADER",
                "9", "$EXTMIN", "10", "-3000", "20", "-3000", "30", "0",
                "9", "$EXTMAX", "10", "15000", "20", "11000", "30", "0",
                "9", "$LIMMIN", "10", "0", "20", "0",
                "0", "ENDSEC",
                "0", "SECTION", "2", "TABLES",
                "0", "TABLE", "2", "LAYER", "70", "2",
                "0", "LAYER", "2", "AXIS", "70", "0", "62", "1", "6", "CONTINUOUS",
                "0", "LAYER", "2", "AXIS_NUM", "70", "0", "62", "3", "6", "CONTINUOUS",
                "0", "ENDTAB", "0", "ENDSEC",
                "0", "SECTION", "2", "BLOCKS",
                "0", "BLOCK", "8", "0", "2", "*Model_Space", "70", "0", "10", "0", "20", "0",
                "0", "ENDBLK", "8", "0",
                "0", "ENDSEC",
                "0", "SECTION", "2", "ENTITIES"}
            Dim line = Sub(layer As String, x1 As Double, y1 As Double, x2 As Double, y2 As Double)
                           pairs.AddRange({"0", "LINE", "8", layer, "10", CStr(x1), "20", CStr(y1), "11", CStr(x2), "21", CStr(y2)})
                       End Sub
            Dim bubble = Sub(label As String, cx As Double, cy As Double)
                             pairs.AddRange({"0", "CIRCLE", "8", "AXIS_NUM", "10", CStr(cx), "20", CStr(cy), "40", "400"})
                             pairs.AddRange({"0", "TEXT", "8", "AXIS_NUM", "10", CStr(cx - 100), "20", CStr(cy - 150), "40", "300", "1", label})
                         End Sub
            For Each x In {0, 6000, 12000}
                line("AXIS", x, -1000, x, 10000)
                bubble(CStr(x \ 6000 + 1), x, -1800)
                line("AXIS_NUM", x, -1400, x, -1000)
            Next
            For Each y In {0, 4500, 9000}
                line("AXIS", -1000, y, 13000, y)
                bubble(Chr(AscW("A"c) + y \ 4500), -1800, y)
                line("AXIS_NUM", -1400, y, -1000, y)
            Next
            pairs.AddRange({"0", "ENDSEC", "0", "EOF"})
            Dim file As String = folder & "grid.dxf"
            IO.File.WriteAllText(file, String.Join(vbCrLf, pairs) & vbCrLf)
            Return file
        End Function

        <Test>
        Public Sub AnAxisGridDrawnInCadBecomesTheFloorsAxisGridWithItsLabels()
            Using p As New ComponentProject("轴网"), watcher As New MessageBoxWatcher(), files As New FileDialogDriver(WriteDxf(p.Folder))
                ' 导入CAD文件: open the file into the window, then put it in with the CAD point (6000, 4000) (the
                ' centre of the preview) at (7000, 6000) of the drawing, i.e. CAD (0, 0) lands at (1000, 2000)
                p.Reckon.SetComponentMode(ComponentType.None)
                Dim cadLayers As New TreeView
                Dim import As New InForm
                import.init(p.Reckon, p.Cad, p.Db, cadLayers)
                import.Owner = p.Form
                import.Show()
                ' the preview drawing is bound like the main one; its periodic licence repeat is held as well
                import.srcCad.Lock()
                import.BtnOpen.PerformClick()
                import.BtnInto.PerformClick()
                Click(import.srcCad, New PointDouble(5000000, 5000000))
                Click(p.Cad, New PointDouble(7000, 6000))
                Assert.That(watcher.Texts, [Is].EqualTo({"导入完成"}))
                ' each CAD layer became a layer of the drawing, recorded with its file, and listed in the CAD tree
                Dim layers = p.Rows("select layername, fno from prj_layer_cad order by fno")
                Assert.That(layers.Cast(Of DataRow)().Select(Function(r) r(0) & ":" & r(1)), [Is].EqualTo({"AXIS:1100", "AXIS_NUM:1101"}))
                Dim axisLayer As Integer = 1100 + PubModule.CADpaperid * 100000
                Dim signLayer As Integer = axisLayer + 1
                Assert.That(p.Objects(axisLayer).Count, [Is].EqualTo(6))
                Assert.That(cadLayers.Nodes(0).Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text), [Is].EqualTo({"AXIS", "AXIS_NUM"}))
                import.Close()

                ' 转化轴网: pick the sign layer and the line layer by a click on one of their objects each (a bubble's leader, an axis line), then convert
                p.Reckon.SetComponentMode(ComponentType.AxisChangle)
                Dim convert As AxisFrom = OpenFormsNow().OfType(Of AxisFrom)().Single()
                convert.BtnGetZF.PerformClick()
                Click(p.Cad, New PointDouble(1000, 800))
                RightClick(p.Cad)
                convert.BtnGetZL.PerformClick()
                Click(p.Cad, New PointDouble(1000, 6000))
                RightClick(p.Cad)
                Assert.That(convert.ListZF.Items.Cast(Of String)(), [Is].EqualTo({"AXIS_NUM,1101"}))
                Assert.That(convert.ListZL.Items.Cast(Of String)(), [Is].EqualTo({"AXIS,1100"}))
                convert.BtnChange.PerformClick()
                Assert.That(watcher.Texts.Last(), [Is].EqualTo("转化轴网完成"))

                ' one grid on the axis paper (paper 1), its six axes each labelled from its bubble
                Dim grid = p.Rows("select id, pid from prj_axes")
                Assert.That(grid.Count, [Is].EqualTo(1))
                Assert.That(CInt(grid(0)("pid")), [Is].EqualTo(1))
                Dim axes = p.Objects(100001).Values.ToList()
                Assert.That(axes.Select(Function(a) a.Value.type).Distinct(), [Is].EqualTo({-CInt(grid(0)("id"))}))
                Dim byCaption = axes.ToDictionary(Function(a) a.Value.caption, Function(a) Ends(CType(a.Key, PolyLineBlock).ps))
                Assert.That(byCaption.Keys, [Is].EquivalentTo({"1", "2", "3", "A", "B", "C"}))
                Assert.That(byCaption("2"), [Is].EquivalentTo({New PointDouble(7000, 1000), New PointDouble(7000, 12000)}))
                Assert.That(byCaption("C"), [Is].EquivalentTo({New PointDouble(0, 11000), New PointDouble(14000, 11000)}))
                ' the bubbles (circle, number or letter, leader) are redrawn on the paper's layer of the rest (layer 8)
                Dim signs = p.Objects(100008).Values
                Assert.That(signs.Where(Function(s) TypeOf s.Key Is EllipseBlock).Count(), [Is].EqualTo(6))
                Assert.That(signs.Where(Function(s) TypeOf s.Key Is TextObjectBlock).Select(Function(s) s.Value.caption), [Is].EquivalentTo({"1", "2", "3", "A", "B", "C"}))
                Assert.That(signs.Where(Function(s) TypeOf s.Key Is PolyLineBlock).Count(), [Is].EqualTo(6))

                ' the picked layers are kept for the next conversion
                convert.Close()
                Dim kept = p.Rows("select name, isbz, isline from CAD_Save_fno where gj_name='轴网' order by isbz")
                Assert.That(kept.Cast(Of DataRow)().Select(Function(r) r(0) & ":" & r(1) & r(2)), [Is].EqualTo({"AXIS:01", "AXIS_NUM:10"}))
            End Using
        End Sub

        Private Shared Function Ends(ps As PointDouble()) As PointDouble()
            Return {New PointDouble(Math.Round(ps(0).X), Math.Round(ps(0).Y)), New PointDouble(Math.Round(ps(ps.Length - 1).X), Math.Round(ps(ps.Length - 1).Y))}
        End Function
    End Class
End Namespace
