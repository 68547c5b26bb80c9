Imports System.Reflection
Imports Autodesk.Revit.DB
Imports NUnit.Framework

Namespace CADIntoLibTests

    ''' <summary>
    ''' 柱表转化, 梁表转化 and 门窗洞表转化 (069 TableChangeForm, opened by PoleTableChangeCmd, GirderTableChangeCmd and
    ''' DoorAndWindownTableChangeCmd once their licence check has passed): the table boxed in the linked drawing is split
    ''' into its cells (RebarChange.ComTableServer), laid out in the upper grid, its columns matched by their header texts
    ''' to the table's fields (名称, 尺寸 ...) in the lower grid, and 转化 (ChangZD) makes a family type per row with the
    ''' row's sizes (TablePoleChangeClass, TableGriderChangeClass, TableMCDChangeClass).
    ''' </summary>
    <TestFixture, Apartment(Threading.ApartmentState.STA)>
    Public Class TableChangeFormTests

        ''' <summary>A table as the linked drawing holds it (layer TABLE, mm): one row per entry of rows, the first the
        ''' header, cells 3000 wide and 1000 high from (0, top) down; its grid lines, then the texts of its cells that
        ''' are not empty.</summary>
        Private Shared Function TableEntities(rows As String()(), Optional top As Double = 0) As List(Of String)
            Dim entities As New List(Of String)
            Dim columns As Integer = rows(0).Length
            For r As Integer = 0 To rows.Length
                entities.Add(MepDrawing.DxfLine("TABLE", 0, top - 1000 * r, 3000 * columns, top - 1000 * r))
            Next
            For c As Integer = 0 To columns
                entities.Add(MepDrawing.DxfLine("TABLE", 3000 * c, top, 3000 * c, top - 1000 * rows.Length))
            Next
            For r As Integer = 0 To rows.Length - 1
                For c As Integer = 0 To columns - 1
                    If rows(r)(c) <> "" Then entities.Add(MepDrawing.DxfText("TABLE", 3000 * c + 300, top - 1000 * r - 650, rows(r)(c)))
                Next
            Next
            Return entities
        End Function

        ''' <summary>The plan with the families given and a table drawn in the linked drawing (TableEntities). The window
        ''' opened as the command opens it (its InitTableForm), the table boxed (PickBoxChange) and converted (ChangZD);
        ''' gives the window's result rows and the messages shown.</summary>
        Private Shared Function Convert(Of TCommand)(drawing As MepDrawing, rows As String()(), ByRef messages As List(Of String)) As List(Of String)
            Dim columns As Integer = rows(0).Length
            drawing.Link(TableEntities(rows).ToArray())
            Using boxes As New MessageBoxWatcher()
                GetType(TCommand).GetMethod("InitTableForm", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Activator.CreateInstance(GetType(TCommand)), Nothing)
                Dim form = CType(FuncIxreVik.PubModule.m_Handler.m_Form, CADIntoLibIxreVik.TableChangeForm)
                Try
                    form.PickBoxChange(New Autodesk.Revit.UI.Selection.PickedBox With {
                                       .Min = New XYZ(-500 / 304.8, (-1000 * rows.Length - 500) / 304.8, 0), .Max = New XYZ((3000 * columns + 500) / 304.8, 500 / 304.8, 0)})
                    form.ChangZD()
                    messages = boxes.Texts.ToList()
                    Return form.grddestData.Rows.Cast(Of DataGridViewRow)().Select(
                        Function(row) String.Join("|", row.Cells.Cast(Of DataGridViewCell)().Skip(1).Select(Function(cell) CStr(cell.Value)))).ToList()
                Finally
                    FuncIxreVik.PubModule.m_Handler.RestoreData()
                    form.Dispose()
                End Try
            End Using
        End Function

        ''' <summary>The types of the family made by the conversion (not the family's own: 默认 in a model here, the
        ''' family's name in a shipped one), as "name: b x h (mm)".</summary>
        Private Shared Function Types(drawing As MepDrawing, family As String, ParamArray sizes As String()) As List(Of String)
            Return New FilteredElementCollector(drawing.Doc).OfClass(GetType(FamilySymbol)).Cast(Of FamilySymbol)().
                Where(Function(s) s.FamilyName = family AndAlso s.Name <> "默认" AndAlso s.Name <> family).
                Select(Function(s) s.Name & ": " & String.Join("x", sizes.Select(Function(n) Math.Round(s.LookupParameter(n).AsDouble() * 304.8)))).
                OrderBy(Function(s) s).ToList()
        End Function

        <Test>
        Public Sub AColumnTableBecomesAColumnTypePerRowWithTheTablesSizes()
            Dim drawing As New MepDrawing({
                <Family id="30" name="CX矩形柱" category="OST_StructuralColumns">
                    <Symbol id="31" name="默认"><Param name="b" type="Length" value="500"/><Param name="h" type="Length" value="500"/></Symbol>
                </Family>})
            Dim messages As List(Of String) = Nothing
            Dim rows = Convert(Of CADIntoLibIxreVik.PoleTableChangeCmd)(drawing, {({"柱号", "截面尺寸"}), ({"KZ1", "400x600"}), ({"GZ2", "250x250"}), ({"YZ3", "D600"})}, messages)
            ' the header row names the columns, the sizes come as the table writes them ("x" shown as "X"); a size that
            ' is no width x height (a round column's diameter) makes no type
            Assert.That(rows, [Is].EqualTo({"KZ1|400X600", "GZ2|250X250", "YZ3|D600"}))
            Assert.That(Types(drawing, "CX矩形柱", "b", "h"), [Is].EqualTo({"GZ2(250X250): 250x250", "KZ1(400X600): 400x600"}))
            Assert.That(messages.Last(), [Is].EqualTo("成功识别2个柱类型"))
        End Sub

        <Test>
        Public Sub ABeamTableBecomesABeamTypePerRowWithTheTablesSizes()
            Dim drawing As New MepDrawing({
                <Family id="30" name="CX矩形梁" category="OST_StructuralFraming">
                    <Symbol id="31" name="默认"><Param name="b" type="Length" value="200"/><Param name="h" type="Length" value="400"/></Symbol>
                </Family>})
            Dim messages As List(Of String) = Nothing
            Dim rows = Convert(Of CADIntoLibIxreVik.GirderTableChangeCmd)(drawing, {({"梁号", "截面尺寸"}), ({"KL1", "300x600"}), ({"L2", "250x500"})}, messages)
            Assert.That(rows, [Is].EqualTo({"KL1|300X600", "L2|250X500"}))
            ' the beam types are named by the name and the size in whole millimetres
            Assert.That(Types(drawing, "CX矩形梁", "b", "h"), [Is].EqualTo({"KL1(300x600): 300x600", "L2(250x500): 250x500"}))
            Assert.That(messages.Last(), [Is].EqualTo("成功识别2个梁类型"))
        End Sub

        <Test>
        Public Sub ADoorAndWindowTableBecomesATypePerRowWithTheTablesSizes()
            ' the door and window families are the ones the add-in ships (RFA\2019\CX门.rfa, CX窗.rfa)
            Dim drawing As New MepDrawing({})
            ' the program's property classes of doors and windows, which the types made are given
            Dim props As String = IO.Path.Combine(IO.Path.GetTempPath(), "mcd-props-" & Guid.NewGuid().ToString("N") & ".xml")
            Call <Properties>
                     <%= From name In {"门", "窗"} Select <Params GUID=<%= Guid.NewGuid().ToString() %> NewGuid=<%= Guid.NewGuid().ToString() %> Name=<%= name %>>
                                                          <Param Name="构件名称" Value=""/>
                                                      </Params> %>
                 </Properties>.Save(props)
            RevitLibIxreVik.RevitDBOClass.NewInitProPerties(drawing.Doc, props)
            Dim messages As List(Of String) = Nothing
            Dim rows = Convert(Of CADIntoLibIxreVik.DoorAndWindownTableChangeCmd)(drawing, {({"编号", "洞口尺寸", "窗台高度"}), ({"M1021", "1000x2100", ""}), ({"C1515", "1500x1500", "900"})}, messages)
            ' the size column fills the size; a door without a sill height in the table stands on the floor (0)
            Assert.That(rows, [Is].EqualTo({"M1021|1000x2100|0|门", "C1515|1500x1500|900|窗"}))
            Assert.That(Types(drawing, "CX门", "宽度", "高度", "默认底高度"), [Is].EqualTo({"M1021(1000x2100): 1000x2100x0"}))
            Assert.That(Types(drawing, "CX窗", "宽度", "高度", "默认窗台高度"), [Is].EqualTo({"C1515(1500x1500): 1500x1500x900"}))
            Assert.That(messages.Last(), [Is].EqualTo("成功识别2个门窗洞类型"))
        End Sub

        <Test>
        Public Sub AWiderTableBoxedAfterANarrowerOneKeepsAllItsColumns()
            ' two tables in one drawing, the second 10 m below the first and one column wider
            Dim tables As String()()() = {New String()() {({"柱号", "截面尺寸"}), ({"KZ1", "400x600"})},
                                          New String()() {({"柱号", "截面尺寸", "备注"}), ({"KZ2", "500x500", "角柱"})}}
            Dim drawing As New MepDrawing({})
            drawing.Link(TableEntities(tables(0)).Concat(TableEntities(tables(1), -10000)).ToArray())
            Using boxes As New MessageBoxWatcher()
                GetType(CADIntoLibIxreVik.PoleTableChangeCmd).GetMethod("InitTableForm", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(New CADIntoLibIxreVik.PoleTableChangeCmd(), Nothing)
                Dim form = CType(FuncIxreVik.PubModule.m_Handler.m_Form, CADIntoLibIxreVik.TableChangeForm)
                Try
                    For t As Integer = 0 To 1
                        form.PickBoxChange(New Autodesk.Revit.UI.Selection.PickedBox With {
                                           .Min = New XYZ(-500 / 304.8, (-10000 * t - 2500) / 304.8, 0), .Max = New XYZ(9500 / 304.8, (-10000 * t + 500) / 304.8, 0)})
                    Next
                    ' the rows of both boxes are in the upper grid, the second one's third column too
                    Dim values = form.grdSrcData.Rows.Cast(Of DataGridViewRow)().SelectMany(Function(row) row.Cells.Cast(Of DataGridViewCell)()).Select(Function(cell) CStr(cell.Value))
                    Assert.That(values, Has.Member("KZ1").And.Member("KZ2").And.Member("角柱"))
                Finally
                    FuncIxreVik.PubModule.m_Handler.RestoreData()
                    form.Dispose()
                End Try
            End Using
        End Sub
    End Class
End Namespace
