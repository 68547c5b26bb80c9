Imports CadLib
Imports ComponentLib
Imports NUnit.Framework

Namespace ComponentLibTests

    ''' <summary>
    ''' S1 (DALVONO) 梁: 绘制梁 (MainForm → ReckonFormClass.SetComponentMode(DrawGirder) → DrawGirderClass): the beam's
    ''' points are clicked on the structure plan, a right click lays the beam of the chosen library component along them.
    ''' </summary>
    <TestFixture>
    Public Class BeamTests

        <Test>
        Public Sub ABeamIsLaidAlongTheClickedPointsWithItsWidthLabelsAndHeights()
            Using p As New ComponentProject("结构平面图")
                p.Reckon.SetComponentMode(ComponentType.DrawGirder)
                Assert.That({p.Proper.ComboType.Text, p.Proper.ComboClass.Text}, [Is].EqualTo({"梁", "框架梁"}))
                ' the placing window offers 居中 (centred on the clicks) and the top height 随属性 (from the properties)
                Dim placing As GirderAttribute = OpenFormsNow().OfType(Of GirderAttribute)().Single()
                Assert.That({placing.ComboLeftWidth.Text, placing.ComboDBG.Text}, [Is].EqualTo({"居中", "随属性"}))

                Click(p.Reckon, New PointDouble(1000, 2000))
                Click(p.Reckon, New PointDouble(7000, 2000))
                RightClick(p.Cad)

                ' KL1 (300 wide) is entered on paper 3; the beam is its centre line along the clicks on the paper's first
                ' beam layer and its outline, 150 either side, on the second, both typed by the entry
                Dim entry As DataRow = p.Rows("select id, pid, pub_id from ins_cpt_item")(0)
                Assert.That({CInt(entry("pid")), CInt(entry("pub_id"))}, [Is].EqualTo({3, 41}))
                Dim centre = p.Objects(300301).Values.Single()
                Dim outline = p.Objects(300302).Values.Single()
                Assert.That(centre.Value.fid, [Is].EqualTo(outline.Value.fid))
                Assert.That({centre.Value.type, outline.Value.type}, [Is].EqualTo({CInt(entry("id")), CInt(entry("id"))}))
                Assert.That(CType(centre.Key, PolyLineBlock).ps, [Is].EqualTo({New PointDouble(1000, 2000), New PointDouble(7000, 2000)}))
                Dim box As MBRDoubleVar = outline.Key.DblMbr
                Assert.That({box.XMin, box.YMin, box.XMax, box.YMax}, [Is].EqualTo({1000.0, 1850.0, 7000.0, 2150.0}))
                ' its name label, and its heights kept as following the properties (isproper 1, no height entered)
                Assert.That(p.Objects(300303).Values.Single().Value.caption, [Is].EqualTo("KL1"))
                Dim heights = p.Rows("select isproper, upheight1 from lay_cpt_property where pid = (select id1 from lay_cpt_item where pid = " & centre.Value.status & ")")
                Assert.That({CInt(heights(0)("isproper")), CStr(heights(0)("upheight1"))}, [Is].EqualTo({1, ""}))
            End Using
        End Sub

        ''' <summary>
        ''' 梁: 设置梁标高 (SetTipGirderClass): a beam is picked, then text that is not a number is typed at the height
        ''' prompt; it is ignored, and the two heights typed next are kept on the beam.
        ''' </summary>
        <Test>
        Public Sub TextThatIsNotANumberAtTheBeamHeightPromptIsIgnored()
            Using p As New ComponentProject("结构平面图")
                p.Reckon.SetComponentMode(ComponentType.DrawGirder)
                Click(p.Reckon, New PointDouble(1000, 2000))
                Click(p.Reckon, New PointDouble(7000, 2000))
                RightClick(p.Cad)
                p.Reckon.SetComponentMode(ComponentType.SetTipGirder)
                Click(p.Reckon, New PointDouble(4000, 2000))
                Assert.DoesNotThrow(Sub() Type(p.Cad, "a"))
                Type(p.Cad, "500")
                Type(p.Cad, "800")
                Dim centre = p.Objects(300301).Values.Single()
                Dim heights = p.Rows("select upheight1, upheight2 from lay_cpt_property where pid = (select id1 from lay_cpt_item where pid = " & centre.Value.status & ")")
                Assert.That({CStr(heights(0)("upheight1")), CStr(heights(0)("upheight2"))}, [Is].EqualTo({"500", "800"}))
            End Using
        End Sub
    End Class
End Namespace
