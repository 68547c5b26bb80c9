Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection
Imports NUnit.Framework

Namespace CADIntoLibTests

    ''' <summary>
    ''' 独立基础表转化 (069 DLJCTableChangeFrm, opened by DLJCTableChangeCmd once its licence check has passed): 框选表格
    ''' (PickBoxChange) reads the foundation table drawn in the linked drawing (its lines and texts) into the grid and
    ''' names each column by the table's header (基础编号, A1, B1, H1 ...); 转化 (ChangZD) makes a foundation type of each
    ''' row (TableDLJCChangeClass) in the family of its steps (CX独基一阶, CX独基二阶 ...) with the sizes of the row.
    ''' </summary>
    <TestFixture, Apartment(Threading.ApartmentState.STA)>
    Public Class DLJTableChangeTests

        Private Shared Function StepFamily(id As Integer, name As String, ParamArray sizes As String()) As XElement
            Return <Family id=<%= id %> name=<%= name %> category="OST_StructuralFoundation">
                       <Symbol id=<%= id + 1 %> name="默认"><%= From s In sizes Select <Param name=<%= s %> type="Length" value="500"/> %></Symbol>
                   </Family>
        End Function

        ''' <summary>The plan with the one- and two-step families and a drawing of the table given (a cell 2000 x 1000 a
        ''' text, the first row the header) linked; the table window picks the table (框选表格) and converts (转化). Gives
        ''' the window's message, the rows painted red (by their 基础编号) and the types made, as "family type A1 B1 H1
        ''' [A2 B2 H2]" in mm.</summary>
        Private Shared Function Convert(rows As String()(), ByRef message As String, ByRef redRows As List(Of String)) As List(Of String)
            Dim drawing As New MepDrawing({StepFamily(40, "CX独基一阶", "A1", "B1", "H1"), StepFamily(42, "CX独基二阶", "A1", "B1", "H1", "A2", "B2", "H2")})
            Dim width As Integer = rows(0).Length * 2000, height As Integer = rows.Length * 1000
            Dim entities As New List(Of String)
            For y As Integer = 0 To rows.Length
                entities.Add(MepDrawing.DxfLine("TABLE", 0, y * 1000, width, y * 1000))
            Next
            For x As Integer = 0 To rows(0).Length
                entities.Add(MepDrawing.DxfLine("TABLE", x * 2000, 0, x * 2000, height))
            Next
            For r As Integer = 0 To rows.Length - 1
                For c As Integer = 0 To rows(r).Length - 1
                    If rows(r)(c) <> "" Then entities.Add(MepDrawing.DxfText("TABLE_TEXT", c * 2000 + 300, height - (r + 1) * 1000 + 350, rows(r)(c)))
                Next
            Next
            drawing.Link(entities.ToArray())
            ' what the command does before it opens the window: the extraction's state reset
            FuncIxreVik.RevitDwgClass.InitData(CADIntoLibIxreVik.PubModule.commandData)
            Using form As New CADIntoLibIxreVik.DLJCTableChangeFrm(), boxes As New MessageBoxWatcher()
                form.Show()
                form.PickBoxChange(New PickedBox With {.Min = New XYZ(-100, -100, 0) / 304.8, .Max = New XYZ(width + 100, height + 100, 0) / 304.8})
                form.ChangZD()
                message = boxes.Texts.Last()
                redRows = form.grddestData.Rows.Cast(Of DataGridViewRow)().Where(Function(r) r.Cells(0).Style.BackColor = System.Drawing.Color.Red).
                    Select(Function(r) CStr(r.Cells(2).Value)).ToList()
            End Using
            Return New FilteredElementCollector(drawing.Doc).OfClass(GetType(FamilySymbol)).Cast(Of FamilySymbol)().Where(Function(s) s.Name <> "默认").
                Select(Function(s) s.Family.Name & " " & s.Name & " " & String.Join(" ", {"A1", "B1", "H1", "A2", "B2", "H2"}.Where(Function(p) s.LookupParameter(p) IsNot Nothing).
                                                                                 Select(Function(p) Math.Round(s.LookupParameter(p).AsDouble() * 304.8).ToString()))).
                OrderBy(Function(s) s).ToList()
        End Function

        <Test>
        Public Sub EachRowOfTheDrawnTableBecomesAFoundationTypeOfItsSizes()
            Dim message As String = Nothing, red As List(Of String) = Nothing
            Dim types = Convert({New String() {"基础编号", "A1", "B1", "H1"}, New String() {"J-1", "2000", "2000", "600"}, New String() {"J-2", "2400", "1600", "500"}}, message, red)
            Assert.That(message, Does.StartWith("成功识别2个独立基础类型"))
            Assert.That(types, [Is].EqualTo({"CX独基一阶 J-1(2000x2000) 2000 2000 600", "CX独基一阶 J-2(2400x1600) 2400 1600 500"}))
        End Sub

        ''' <summary>自动判断阶形: a row with a full second step is a two-step type; a row that lacks a size of its first step
        ''' makes no type and is painted red (as is the header row, which holds no sizes).</summary>
        <Test>
        Public Sub TheStepsOfARowChooseItsFamilyAndARowLackingASizeIsMarkedRed()
            Dim message As String = Nothing, red As List(Of String) = Nothing
            Dim types = Convert({New String() {"基础编号", "A1", "B1", "H1", "A2", "B2", "H2"},
                                 New String() {"J-1", "2000", "2000", "600", "", "", ""},
                                 New String() {"J-2", "3000", "2800", "400", "1600", "1500", "300"},
                                 New String() {"J-3", "2400", "1600", "", "", "", ""}}, message, red)
            Assert.That(message, [Is].EqualTo("成功识别2个独立基础类型，请核对标红位置的信息"))
            Assert.That(types, [Is].EqualTo({"CX独基一阶 J-1(2000x2000) 2000 2000 600", "CX独基二阶 J-2(3000x2800) 3000 2800 400 1600 1500 300"}))
            Assert.That(red, [Is].EqualTo({"基础编号", "J-3"}))
        End Sub
    End Class
End Namespace
