Imports CadLib
Imports ComponentLib
Imports NUnit.Framework
Imports VbTests.ComponentLibTests.ToolInput

Namespace DalvonoTests

    ''' <summary>
    ''' S1 (DALVONO) CAD导入转换 (CAD import and conversion) from MainForm's menus: 导入CAD文件 opens the import window on
    ''' the project (a DXF the test writes, read through the CAD Import stand-in), 转化轴网 turns its axis lines and
    ''' their labels into the floor's axis grid.
    ''' </summary>
    <TestFixture>
    Public Class CadImportTests

        ''' <summary>
        ''' Two vertical axes (x = 0 and 6000, labelled 1 and 2 below) and two horizontal ones (y = 0 and 4500, A and B
        ''' on the left) on the layer AXIS, each label a circle with its text and a leader on AXIS_NUM.
        ''' </summary>
        Private Shared Function WriteDxf(file As String) As String
            Dim pairs As New List(Of String) From {
                "0", "SECTION", "2", "HEADER",
                "9", "$EXTMIN", "10", "-3000", "20", "-3000", "30", "0",
                "9", "$EXTMAX", "10", "9000", "20", "7000", "30", "0",
                "9", "$LIMMIN", "10", "0", "20", "0",
                "0", "ENDSEC",
                "0", "SECTION", "2", "TABLES", "0", "TABLE", "2", "LAYER", "70", "2",
                "0", "LAYER", "2", "AXIS", "70", "0", "62", "1", "6", "CONTINUOUS",
                "0", "LAYER", "2", "AXIS_NUM", "70", "0", "62", "3", "6", "CONTINUOUS",
                "0", "ENDTAB", "0", "ENDSEC",
                "0", "SECTION", "2", "BLOCKS",
                "0", "BLOCK", "8", "0", "2", "*Model_Space", "70", "0", "10", "0", "20", "0", "0", "ENDBLK", "8", "0",
                "0", "ENDSEC",
                "0", "SECTION", "2", "ENTITIES"}
            Dim line = Sub(layer As String, x1 As Double, y1 As Double, x2 As Double, y2 As Double)
                           pairs.AddRange({"0", "LINE", "8", layer, "10", CStr(x1), "20", CStr(y1), "11", CStr(x2), "21", CStr(y2)})
                       End Sub
            Dim bubble = Sub(label As String, cx As Double, cy As Double)
                             pairs.AddRange({"0", "CIRCLE", "8", "AXIS_NUM", "10", CStr(cx), "20", CStr(cy), "40", "400"})
                             pairs.AddRange({"0", "TEXT", "8", "AXIS_NUM", "10", CStr(cx - 100), "20", CStr(cy - 150), "40", "300", "1", label})
                         End Sub
            For Each x In {0, 6000}
                line("AXIS", x, -1000, x, 5500)
                bubble(CStr(x \ 6000 + 1), x, -1800)
                line("AXIS_NUM", x, -1400, x, -1000)
            Next
            For Each y In {0, 4500}
                line("AXIS", -1000, y, 7000, y)
                bubble(Chr(AscW("A"c) + y \ 4500), -1800, y)
                line("AXIS_NUM", -1400, y, -1000, y)
            Next
            pairs.AddRange({"0", "ENDSEC", "0", "EOF"})
            IO.File.WriteAllText(file, String.Join(vbCrLf, pairs) & vbCrLf)
            Return file
        End Function

        <Test>
        Public Sub AnImportedAxisDrawingBecomesTheFloorsAxisGrid()
            Using p As New DalvonoProject(settings:=AddressOf DalvonoProject.FillNewProject), watcher As New MessageBoxWatcher(),
                  files As New FileDialogDriver(WriteDxf(IO.Path.Combine(p.SysPath, "grid.dxf")))
                ' on a project made through 新建工程, 导入CAD文件: open the file, then put it in with its centre (3000, 2000)
                ' at (10000, 10000) of the drawing
                p.Main.导入CAD文件ToolStripMenuItem.PerformClick()
                Dim import As InForm = OpenFormsNow().OfType(Of InForm)().Single()
                Assert.That(import.Owner, [Is].SameAs(p.Main))
                import.srcCad.Lock()
                import.BtnOpen.PerformClick()
                import.BtnInto.PerformClick()
                Click(import.srcCad, New PointDouble(5000000, 5000000))
                Click(p.Cad, New PointDouble(10000, 10000))
                Assert.That(watcher.Texts, [Is].EqualTo({"导入完成"}))
                Dim axisLayer As Integer = 1100 + PubModule.CADpaperid * 100000
                Dim signLayer As Integer = axisLayer + 1
                Assert.That(p.Objects(axisLayer).Count, [Is].EqualTo(4))
                ' the main window's CAD layer tree lists the file's layers
                Assert.That(p.Main.TreeCADLayer.Nodes(0).Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text), [Is].EqualTo({"AXIS", "AXIS_NUM"}))
                import.Close()

                ' 转化轴网: the labels' layer and the lines' layer picked by a click on one object each (a bubble's leader, an axis line), then 转化
                p.Main.转化轴网ToolStripMenuItem.PerformClick()
                Dim convert As AxisFrom = OpenFormsNow().OfType(Of AxisFrom)().Single()
                convert.BtnGetZF.PerformClick()
                Click(p.Cad, New PointDouble(7000, 6800))
                RightClick(p.Cad)
                convert.BtnGetZL.PerformClick()
                Click(p.Cad, New PointDouble(7000, 10000))
                RightClick(p.Cad)
                convert.BtnChange.PerformClick()
                Assert.That(watcher.Texts.Last(), [Is].EqualTo("转化轴网完成"))
                convert.Close()

                ' one grid on the axis paper, its axes named from their labels, where the drawing put them; kept through
                ' 保存 and 打开工程
                Dim axisPaper As Integer = CInt(p.Rows("select id from prj_paper where pid=0")(0)(0))
                Assert.That(p.Rows("select id from prj_axes where pid=" & axisPaper).Count, [Is].EqualTo(1))
                p.Main.mniSave.PerformClick()
                p.OpenAgain()
                Dim axes = p.Objects(p.PaperLayer(0, 1)).Values.ToDictionary(Function(a) a.Value.caption, Function(a) CType(a.Key, PolyLineBlock).ps)
                Assert.That(axes.Keys, [Is].EquivalentTo({"1", "2", "A", "B"}))
                Assert.That(Math.Round(axes("2")(0).X), [Is].EqualTo(13000))
                Assert.That(Math.Round(axes("B")(0).Y), [Is].EqualTo(12500))
            End Using
        End Sub
    End Class
End Namespace
