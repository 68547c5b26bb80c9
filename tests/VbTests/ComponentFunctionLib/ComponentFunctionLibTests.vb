Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NUnit.Framework
Imports ComponentFunctionLib

''' <summary>
''' 056 ComponentFunctionLib: the curve rules that the slab, decoration and wall jobs of 015 and 058 rest on (trimming a
''' line to an outline, chaining loose sides into closed outlines, lengthening a line), and the element kinds that the
''' clash checks collect, on a small model in the Revit stand-in, and the misplacement report that those jobs end with.
''' Lengths are in feet, as the library takes them.
''' </summary>
<TestFixture>
Public Class ComponentFunctionLibTests
    Private Shared Function Pt(x As Double, y As Double) As XYZ
        Return New XYZ(x, y, 0)
    End Function

    Private Shared Function Square() As CurveArray
        Dim sq As New CurveArray
        sq.Append(Line.CreateBound(Pt(0, 0), Pt(10, 0)))
        sq.Append(Line.CreateBound(Pt(10, 0), Pt(10, 10)))
        sq.Append(Line.CreateBound(Pt(10, 10), Pt(0, 10)))
        sq.Append(Line.CreateBound(Pt(0, 10), Pt(0, 0)))
        Return sq
    End Function

    <Test>
    Public Sub LineIsTrimmedToTheOutline()
        ' a line across the square: the part inside comes back through the argument, the parts outside in the list
        Dim c As Curve = Line.CreateBound(Pt(-5, 4), Pt(15, 4))
        Dim outside As List(Of Curve) = GeometryMath.CutCurve(c, Square())
        Assert.That(c.GetEndPoint(0).IsAlmostEqualTo(Pt(0, 4)) AndAlso c.GetEndPoint(1).IsAlmostEqualTo(Pt(10, 4)), "inside piece " & c.GetEndPoint(0).ToString() & " " & c.GetEndPoint(1).ToString())
        Assert.That(outside.Select(Function(o) Math.Round(o.Length, 6)), [Is].EquivalentTo({5.0, 5.0}))

        ' through a corner: both sides that meet there report the same point, which is taken once
        c = Line.CreateBound(Pt(-2, -2), Pt(5, 5))
        outside = GeometryMath.CutCurve(c, Square())
        Assert.That(c.GetEndPoint(0).IsAlmostEqualTo(Pt(0, 0)) AndAlso c.GetEndPoint(1).IsAlmostEqualTo(Pt(5, 5)), "inside piece from the corner")
        Assert.That(outside.Count, [Is].EqualTo(1))

        ' a line wholly outside is dropped
        c = Line.CreateBound(Pt(20, 20), Pt(30, 20))
        outside = GeometryMath.CutCurve(c, Square())
        Assert.That(c, [Is].Null)
        Assert.That(outside, [Is].Empty)
    End Sub

    <Test>
    Public Sub LooseSidesAreChainedIntoAClosedOutline()
        ' the sides of a room, shuffled and some reversed, its bottom side drawn in two pieces
        Dim sides As New CurveArray
        sides.Append(Line.CreateBound(Pt(0, 0), Pt(4, 0)))
        sides.Append(Line.CreateBound(Pt(0, 10), Pt(0, 0)))
        sides.Append(Line.CreateBound(Pt(10, 10), Pt(10, 0)))
        sides.Append(Line.CreateBound(Pt(4, 0), Pt(10, 0)))
        sides.Append(Line.CreateBound(Pt(10, 10), Pt(0, 10)))
        Dim loops As CurveArrArray = GeometryMath.GetCloseCurveArr(sides)
        Assert.That(loops.Size, [Is].EqualTo(1))
        Dim lp As CurveArray = loops(0)
        ' the two pieces of a straight run become one side
        Assert.That(lp.Size, [Is].EqualTo(4))
        Assert.That(lp.Cast(Of Curve)().Sum(Function(c) c.Length), [Is].EqualTo(40.0).Within(0.000001))
        For i As Integer = 0 To lp.Size - 1
            Dim nextCurve As Curve = lp(If(i = lp.Size - 1, 0, i + 1))
            Assert.That(lp(i).GetEndPoint(1).IsAlmostEqualTo(nextCurve.GetEndPoint(0)), "side " & i & " runs on into the next")
        Next
        ' sides that don't close give no outline
        sides = New CurveArray
        sides.Append(Line.CreateBound(Pt(0, 0), Pt(10, 0)))
        sides.Append(Line.CreateBound(Pt(10, 0), Pt(10, 10)))
        sides.Append(Line.CreateBound(Pt(10, 10), Pt(5, 10)))
        Assert.That(GeometryMath.GetCloseCurveArr(sides).Size, [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub LinesAreLengthenedAtTheEndsAsked()
        Dim l As Line = Line.CreateBound(Pt(0, 0), Pt(10, 0))
        Dim both As Curve = GeometryMath.ExtendCurve(l, 1)
        Assert.That(both.GetEndPoint(0).IsAlmostEqualTo(Pt(-1, 0)) AndAlso both.GetEndPoint(1).IsAlmostEqualTo(Pt(11, 0)))
        Dim atEnd As Curve = GeometryMath.ExtendCurve(l, 1, 1)
        Assert.That(atEnd.GetEndPoint(0).IsAlmostEqualTo(Pt(0, 0)) AndAlso atEnd.GetEndPoint(1).IsAlmostEqualTo(Pt(11, 0)))
        ' shortening both ends by more than half the length leaves the line as it is
        Assert.That(GeometryMath.ExtendCurve(l, -6), [Is].SameAs(l))
        Assert.That(GeometryMath.ExtendCurve(l, -2).Length, [Is].EqualTo(6.0).Within(0.000001))
    End Sub

    <Test>
    Public Sub ArcsAreLengthenedAtTheirOwnHeight()
        ' no height given, as ScaleCurves and CurveIntersect call it
        Dim a As Arc = Arc.Create(New XYZ(0, 0, 3), 5, 0, Math.PI / 2, XYZ.BasisX, XYZ.BasisY)
        Dim longer As Curve = GeometryMath.ExtendCurve(a, 1)
        Assert.That(longer.GetEndPoint(0).Z, [Is].EqualTo(3.0).Within(0.000001))
        Assert.That(longer.Length, [Is].EqualTo(a.Length + 2).Within(0.000001))
    End Sub

    <Test>
    Public Sub HeightsOnASlopedLineFollowTheLine()
        Dim slope As Line = Line.CreateBound(New XYZ(0, 0, 0), New XYZ(10, 0, 10))
        Assert.That(GeometryMath.ChangePtOnCurve(Pt(2, 0), slope).Z, [Is].EqualTo(2.0).Within(0.000001))
        Assert.That(GeometryMath.ChangePtOnCurve(Pt(15, 0), slope).Z, [Is].EqualTo(15.0).Within(0.000001))
    End Sub

    <Test>
    Public Sub OnlyHolesWhollyInsideTheOutlineAreContained()
        Dim rect = Function(x0 As Double, x1 As Double)
                       Dim r As New CurveArray
                       r.Append(Line.CreateBound(Pt(x0, 2), Pt(x1, 2)))
                       r.Append(Line.CreateBound(Pt(x1, 2), Pt(x1, 8)))
                       r.Append(Line.CreateBound(Pt(x1, 8), Pt(x0, 8)))
                       r.Append(Line.CreateBound(Pt(x0, 8), Pt(x0, 2)))
                       Return r
                   End Function
        Assert.That(GeometryMath.IsCurveArrayFullContain(Square(), rect(2, 8)), [Is].True)
        ' two of its corners inside, two outside
        Assert.That(GeometryMath.IsCurveArrayFullContain(Square(), rect(5, 15)), [Is].False)
    End Sub

    Private Shared Function OpenModel() As Document
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "componentfunctionlib-" & Guid.NewGuid().ToString("N") & ".xml")
        Call <Model version="2019">
                 <Level id="2" name="F1" elevation="0"/>
                 <Level id="3" name="F2" elevation="3000"/>
                 <WallType id="4" name="200" width="200"/>
                 <FloorType id="5" name="120" thickness="120"/>
                 <Family id="6" name="矩形柱" category="OST_StructuralColumns">
                     <Symbol id="7" name="400x400"><Param name="b" type="Length" value="400"/><Param name="h" type="Length" value="400"/></Symbol>
                 </Family>
                 <Family id="8" name="CX圆柱" category="OST_StructuralColumns"/>
                 <Wall id="10" type="4" baseLevel="2" baseOffset="0" topLevel="3" topOffset="0" height="3000"><Line from="0,0,0" to="6000,0,0"/></Wall>
                 <Floor id="11" type="5" level="3" offset="0">
                     <Line from="0,0,3000" to="6000,0,3000"/><Line from="6000,0,3000" to="6000,6000,3000"/>
                     <Line from="6000,6000,3000" to="0,6000,3000"/><Line from="0,6000,3000" to="0,0,3000"/>
                 </Floor>
                 <Floor id="12" type="5" level="3" offset="0">
                     <Line from="20000,0,3000" to="26000,0,3000"/><Line from="26000,0,3000" to="26000,6000,3000"/>
                     <Line from="26000,6000,3000" to="20000,6000,3000"/><Line from="20000,6000,3000" to="20000,0,3000"/>
                 </Floor>
                 <Grid id="14" name="1" from="0,0,0" to="0,6000,0" bottom="0" top="3000"/>
                 <Grid id="15" name="2" from="3000,0,0" to="3000,6000,0" bottom="0" top="3000"/>
                 <ViewPlan id="16" name="F1" level="2"/>
                 <Column id="13" symbol="7" at="0,0,0" rotation="0" baseLevel="2" baseOffset="0" topLevel="3" topOffset="0"/>
             </Model>.Save(file)
        Return New Application("2019").OpenDocumentFile(file)
    End Function

    <Test>
    Public Sub SegmentsOfAClosedLoopAreChainedOnceEach()
        ' three sides of a triangle, end to end back to the start
        Dim side = Function(x1 As Double, y1 As Double, x2 As Double, y2 As Double) As CadLib.GraphicsBlock
                       Return New CadLib.PolyLineBlock With {.ps = {New CadLib.PointDouble(x1, y1), New CadLib.PointDouble(x2, y2)}}
                   End Function
        Dim sides() As CadLib.GraphicsBlock = {side(0, 0, 3000, 0), side(3000, 0, 3000, 2000), side(3000, 2000, 0, 0)}
        Dim chained() As CadLib.GraphicsBlock = Nothing
        Dim chainedTypes() As Integer = Nothing
        OrderGirderClass.OrderGrapy(sides, {1, 2, 3}, chained, chainedTypes)
        Assert.That(chained, [Is].EquivalentTo(sides))
        Assert.That(chainedTypes, [Is].EquivalentTo({1, 2, 3}))
        chained = Nothing
        OrderGirderClass.OrderGrapy(sides, chained)
        Assert.That(chained, [Is].EquivalentTo(sides))
    End Sub

    <Test>
    Public Sub ElementKindsAreCollectedByClassAndCategoryWithinABox()
        Dim doc As Document = OpenModel()
        FuncIxreVik.PubModule.doc = doc

        Assert.That(GetElementClass.GetElementIdList(GetElementClass.ElementType.楼板).Select(Function(i) i.IntegerValue), [Is].EquivalentTo({11, 12}))
        Assert.That(GetElementClass.GetElementIdList(GetElementClass.ElementType.墙).Select(Function(i) i.IntegerValue), [Is].EquivalentTo({10}))
        Assert.That(GetElementClass.GetElementIdList(GetElementClass.ElementType.柱).Select(Function(i) i.IntegerValue), [Is].EquivalentTo({13}))
        ' the slab check of a new board: the slabs whose box meets the board's box, not the one beside it
        Dim box As New BoundingBoxXYZ With {.Min = New XYZ(1, 1, 9), .Max = New XYZ(5, 5, 11)}
        Assert.That(GetElementClass.GetElementListByBox(GetElementClass.ElementType.楼板, box).Select(Function(e) e.Id.IntegerValue), [Is].EquivalentTo({11}))
        Assert.That(GetElementClass.GetElementIdListByBox(GetElementClass.ElementType.墙, box), [Is].Empty)
    End Sub

    <Test>
    Public Sub AColumnTypeIsMadeInAFamilyWithoutTypes()
        ' the family has no type yet: a first one is made in the family document and the family loaded back
        Dim doc As Document = OpenModel()
        Dim sym As FamilySymbol = GeometryClass.NewColumnType_R(doc, "CX圆柱", "Z1", 1)
        Assert.That(sym.Name, [Is].EqualTo("Z1"))
        Assert.That(sym.Family.Name, [Is].EqualTo("CX圆柱"))
    End Sub

    <Test>
    Public Sub GridDimensionLiesBeyondTheChosenEnds()
        Dim doc As Document = OpenModel()
        Dim t As New Transaction(doc, "dim")
        t.Start()
        ' both grids run up from y 0: from their start ends the line lies 5 ft below them, not inside
        Dim id As ElementId = GeometryClass.NewGridDim(doc, doc.GetElement(New ElementId(14)), doc.GetElement(New ElementId(15)), 0, 0)
        t.Commit()
        Dim ln As Curve = CType(doc.GetElement(id), Dimension).Curve
        Assert.That(ln.GetEndPoint(0).IsAlmostEqualTo(Pt(0, -5)) AndAlso ln.GetEndPoint(1).IsAlmostEqualTo(Pt(3000 / 304.8, -5)), ln.GetEndPoint(0).ToString())
    End Sub

    <Test>
    Public Sub DeletingAnIdWithNoElementLeavesNoTransactionOpen()
        ' as 015's type deletes do with the group id of a note in no group
        Dim doc As Document = OpenModel()
        GeometryClass.DeleteElement(doc, ElementId.InvalidElementId)
        GeometryClass.DeleteElement(doc, New ElementId(10))
        Assert.That(doc.GetElement(New ElementId(10)), [Is].Null)
    End Sub

    <Test>
    Public Sub AnUnconnectedWallTopIsSetAboveItsBaseLevel()
        Dim doc As Document = OpenModel()
        Dim t As New Transaction(doc, "wall")
        t.Start()
        ' on F2 (3000) with its top unconnected; its top set to 5000 leaves it 2000 high
        Dim w As Wall = Wall.Create(doc, Line.CreateBound(Pt(0, 30), Pt(20, 30)), New ElementId(4), New ElementId(3), 10, 0, False, False)
        RevitElemParamClass.SetElemHeightValue(doc, w, "顶标高", 5000)
        t.Commit()
        Assert.That(w.Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble() * 304.8, [Is].EqualTo(2000.0).Within(0.01))
    End Sub

    <Test>
    Public Sub BulkStrengthUpdateKeepsAClassWithoutAStoreySettingAsItIs()
        ' a cushion (no storey setting names its class) that follows the project, with its own strength, type and compactness
        Const OldGuid As String = "d1f2e3d4-0000-0000-0000-000000000561"
        Dim doc As Document = RevitModels.Open(
            <Model version="2019">
                <Schema guid=<%= OldGuid %> name="CXProperty"><Field name="数据集合" container="Map" key="System.String" type="System.String"/></Schema>
                <Level id="2" name="F1" elevation="0"/>
                <FloorType id="5" name="100" thickness="100"/>
                <Floor id="11" type="5" level="2" offset="0">
                    <Line from="0,0,0" to="6000,0,0"/><Line from="6000,0,0" to="6000,6000,0"/>
                    <Line from="6000,6000,0" to="0,6000,0"/><Line from="0,6000,0" to="0,0,0"/>
                    <Entity schema=<%= OldGuid %>><Item field="数据集合" key="构件类型">垫层</Item><Item field="数据集合" key="强度随工程">是</Item>
                        <Item field="数据集合" key="强度">C15</Item><Item field="数据集合" key="材质类型">商品砼</Item><Item field="数据集合" key="密实性">密实</Item></Entity>
                </Floor>
            </Model>)
        RevitLibIxreVik.RevitDBOClass.NewInitProPerties(doc, RevitModels.PropertyFile("垫层", OldGuid, "d1f2e3d4-0000-0000-0000-000000000562", "构件类型", "强度随工程", "强度", "材质类型", "密实性"))
        RevitElemParamClass.UpdateAllQDValue(doc)
        Dim cushion As Element = doc.GetElement(New ElementId(11))
        Assert.That({"强度", "材质类型", "密实性"}.Select(Function(n) RevitLibIxreVik.RevitDBOClass.GetPropertyValue(cushion, n, doc)), [Is].EqualTo({"C15", "商品砼", "密实"}))
    End Sub

    <Test>
    Public Sub MisplacementReportGroupsTheFindingsByReason()
        Dim doc As Document = OpenModel()
        Dim findings As New List(Of CheckResult) From {
            New CheckResult With {.ElemID = "10", .FailReason = "墙未到板底", .ProcessingMode = "随板调高"},
            New CheckResult With {.ElemID = "13", .FailReason = "柱未到板底", .ProcessingMode = "手动调整"},
            New CheckResult With {.ElemID = "", .FailReason = "墙未到板底", .ProcessingMode = "随板调高"},
            New CheckResult With {.ElemID = "99", .FailReason = "已删除", .ProcessingMode = "无"}}
        Using form As New MisplacementForm()
            form.InitTreeView(New UIDocument(doc), findings)
            form.Show()   ' as the commands do: filled, then shown modeless
            System.Windows.Forms.Application.DoEvents()
            Dim tree As TreeView = CType(form.Controls.Find("TreeView1", True)(0), TreeView)
            Assert.That(tree.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text), [Is].EqualTo({"墙未到板底", "柱未到板底", "已删除"}))
            ' each finding under its reason: the element by name and id, a finding without an element as a model line
            Assert.That(tree.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text), [Is].EqualTo({doc.GetElement(New ElementId(10)).Name & "(10)", "模型线"}))
            Assert.That(tree.Nodes(1).Nodes.Count, [Is].EqualTo(1))
            ' an element no longer in the model is left out, and its reason greyed
            Assert.That(tree.Nodes(2).Nodes.Count, [Is].EqualTo(0))
            Assert.That(tree.Nodes(2).ForeColor, [Is].EqualTo(Drawing.Color.Gray))
            ' the last reason with findings is selected and its way of handling shown
            Assert.That(tree.SelectedNode.Text, [Is].EqualTo("柱未到板底"))
            Dim grid As DataGridView = CType(form.Controls.Find("DataGridView1", True)(0), DataGridView)
            Assert.That(grid.Rows(0).Cells("TS").Value, [Is].EqualTo("手动调整"))
        End Using
    End Sub
End Class
