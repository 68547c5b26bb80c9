Imports Autodesk.Revit.DB
Imports NUnit.Framework

Namespace CADIntoLibTests

    ''' <summary>
    ''' 柱转化 (069 PoleForm, opened by PoleChangeCmd once its licence check has passed): 一键转化 (ChangZD) takes the closed
    ''' outlines of the outline layers, names each by the label near it whose key (标识符) is listed (ComPoleClass with
    ''' RebarChange.PoleChangeClass) and draws a column per outline, from the bottom level to the top level chosen, of a
    ''' type per name and size (ComPoleChangeClass).
    ''' </summary>
    <TestFixture, Apartment(Threading.ApartmentState.STA)>
    Public Class PoleFormTests

        ''' <summary>The plan (levels F1 and F2) with the column family CX矩形柱 and the drawing linked (outlines on COLU, labels
        ''' on COLU_TEXT).</summary>
        Private Shared Function ColumnDrawing(ParamArray entities As String()) As MepDrawing
            Dim drawing As New MepDrawing({
                <Family id="30" name="CX矩形柱" category="OST_StructuralColumns">
                    <Symbol id="31" name="默认"><Param name="b" type="Length" value="500"/><Param name="h" type="Length" value="500"/></Symbol>
                </Family>})
            ' the plan's detail level and discipline, which a Revit plan has and the conversion sets
            drawing.Doc.ActiveView.AddBuiltIn(BuiltInParameter.VIEW_DETAIL_LEVEL, StorageType.Integer, ParameterType.Integer, 1)
            drawing.Doc.ActiveView.AddBuiltIn(BuiltInParameter.VIEW_DISCIPLINE, StorageType.Integer, ParameterType.Integer, 1)
            drawing.Link(entities)
            Return drawing
        End Function

        ''' <summary>The window opened as the command opens it on the layers given, with the model's data set (a new one
        ''' unless given).</summary>
        Private Shared Function Open(drawing As MepDrawing, labels As Collection, outlines As Collection, layers As Collection,
                                     Optional data As RevitLibIxreVik.DataSaveInDataStorage = Nothing) As CADIntoLibIxreVik.PoleForm
            FuncIxreVik.RevitDwgClass.m_commandData = CADIntoLibIxreVik.PubModule.commandData
            Dim form As New CADIntoLibIxreVik.PoleForm()
            form.Init(labels, outlines, layers)
            If data Is Nothing Then
                Using t As New Transaction(drawing.Doc, "生成数据集")
                    t.Start()
                    data = New RevitLibIxreVik.DataSaveInDataStorage(drawing.Doc)
                    t.Commit()
                End Using
            End If
            form.DataSaveClass = data
            form.Show()
            Return form
        End Function

        ''' <summary>The form opened on the label layer COLU_TEXT and the outline layer COLU with its default settings,
        ''' converting (一键转化); gives each column as "type: b x h (mm) at (x,y) base level-top level", the message shown
        ''' and the problems of the check list (核查列表) that the conversion opens, as "name|problem".</summary>
        Private Shared Function Convert(ByRef message As String, ByRef problems As List(Of String), ParamArray entities As String()) As List(Of String)
            Dim drawing = ColumnDrawing(entities)
            Dim form = Open(drawing, New Collection From {drawing.Layer("COLU_TEXT")}, New Collection From {drawing.Layer("COLU")}, drawing.Layers)
            Try
                Using boxes As New MessageBoxWatcher()
                    Assert.That(form.ChangZD(), [Is].True)
                    message = String.Join(" | ", boxes.Texts)
                End Using
                problems = New List(Of String)
                Dim inspect = CType(Application.OpenForms("InspectForm"), CADIntoLibIxreVik.InspectForm)
                If inspect IsNot Nothing Then
                    Dim grid = CType(inspect.Controls.Find("gvInspect", True)(0), DevExpress.XtraGrid.GridControl)
                    problems = CType(grid.DataSource, IEnumerable(Of CADIntoLibIxreVik.InspectForm.InspectRowClass)).Select(Function(r) r.Name & "|" & r.Issue).ToList()
                    inspect.Dispose()
                End If
            Finally
                form.Dispose()
            End Try
            Return drawing.Elements(Of FamilyInstance)().Select(
                Function(e)
                    Dim type As FamilySymbol = drawing.Doc.GetElement(e.GetTypeId())
                    Dim place As XYZ = CType(e.Location, LocationPoint).Point
                    Return type.Name & ": " & String.Join("x", {"b", "h"}.Select(Function(n) Math.Round(type.LookupParameter(n).AsDouble() * 304.8))) &
                           $" at ({Math.Round(place.X * 304.8)},{Math.Round(place.Y * 304.8)}) " &
                           drawing.Doc.GetElement(e.get_Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM).AsElementId()).Name & "-" &
                           drawing.Doc.GetElement(e.get_Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_PARAM).AsElementId()).Name
                End Function).OrderBy(Function(s) s).ToList()
        End Function

        Private Shared Function Outline(x As Double, y As Double, w As Double, h As Double) As String()
            Return {MepDrawing.DxfLine("COLU", x, y, x + w, y), MepDrawing.DxfLine("COLU", x + w, y, x + w, y + h),
                    MepDrawing.DxfLine("COLU", x + w, y + h, x, y + h), MepDrawing.DxfLine("COLU", x, y + h, x, y)}
        End Function

        <Test>
        Public Sub EachLabelledOutlineBecomesAColumnOfItsNameAndSizeFromTheBottomToTheTopLevel()
            Dim message As String = Nothing, problems As List(Of String) = Nothing
            ' a 400 x 600 outline labelled KZ1 beside it
            Dim columns = Convert(message, problems, Outline(1000, 2000, 400, 600).Concat({MepDrawing.DxfText("COLU_TEXT", 1500, 2300, "KZ1")}).ToArray())
            Assert.That(columns, [Is].EqualTo({"KZ1(400x600): 400x600 at (1200,2300) F1-F2"}))
            Assert.That(message, Does.StartWith("成功识别1个柱"))
            Assert.That(problems, [Is].Empty)
        End Sub

        ''' <summary>With 无名转化 on (the default), unlabelled outlines of one size share one type under the default name
        ''' (KZ1); an outline whose perimeter is under the minimum (1200) is left and listed; a label whose key is not listed
        ''' (QL) names nothing.</summary>
        <Test>
        Public Sub UnlabelledOutlinesTakeTheDefaultNameAndTooSmallOnesAreListed()
            Dim message As String = Nothing, problems As List(Of String) = Nothing
            Dim columns = Convert(message, problems, Outline(0, 0, 400, 600).Concat(Outline(3000, 0, 400, 600)).Concat(Outline(9000, 0, 100, 100)).
                                  Concat({MepDrawing.DxfText("COLU_TEXT", 3500, 300, "QL1")}).ToArray())
            ' one type for both (the order of width and height in its name follows the outline's sides)
            Assert.That(columns.Select(Function(c) c.Substring(0, c.IndexOf(":"))).Distinct().Single(), Does.StartWith("KZ1("))
            Assert.That(columns.Select(Function(c) c.Substring(c.IndexOf(":") + 2)), [Is].EqualTo({"400x600 at (200,300) F1-F2", "400x600 at (3200,300) F1-F2"}))
            Assert.That(message, Does.StartWith("成功识别2个柱"))
            Assert.That(problems, [Is].EqualTo({"柱边线1|小于可生成周长", "QL1|未使用名称"}))
        End Sub

        ''' <summary>一键转化 as the user starts it: the button goes through the conversion handler (the window registered as
        ''' the command registers it) to the conversion; with the top level the same as the bottom one it says so and
        ''' converts nothing.</summary>
        <Test>
        Public Sub TheConvertButtonConvertsThroughTheHandlerButNotBetweenOneLevel()
            Dim drawing = ColumnDrawing(Outline(0, 0, 400, 600).Concat({MepDrawing.DxfText("COLU_TEXT", 500, 300, "KZ1")}).ToArray())
            Using boxes As New MessageBoxWatcher(),
                  form = Open(drawing, New Collection From {drawing.Layer("COLU_TEXT")}, New Collection From {drawing.Layer("COLU")}, drawing.Layers)
                FuncIxreVik.PubModule.m_Handler.m_Form = form
                Dim convert = CType(form.Controls.Find("BtnChange", True)(0), Button)
                Dim top = CType(form.Controls.Find("cbLevelTop", True)(0), ComboBox)
                top.SelectedIndex = 0
                convert.PerformClick()
                Assert.That(boxes.Texts, [Is].EqualTo({"顶标高与底标高相同，请设置顶底标高！"}))
                Assert.That(drawing.Elements(Of FamilyInstance)(), [Is].Empty)
                top.SelectedIndex = 1
                convert.PerformClick()
                Assert.That(boxes.Texts.Last(), Does.StartWith("成功识别1个柱"))
                Assert.That(drawing.Elements(Of FamilyInstance)().Count, [Is].EqualTo(1))
                FuncIxreVik.PubModule.m_Handler.RestoreData()
            End Using
        End Sub

        ''' <summary>The window's settings (name prefix, default name, limits of perimeter and area, label keys, 无名转化 and
        ''' the choice of perimeter or area) are kept in the model's data set when it closes and come back when it opens
        ''' again.</summary>
        <Test>
        Public Sub TheSettingsAreKeptInTheModelWhenTheWindowClosesAndComeBackWhenItOpens()
            Dim drawing As New MepDrawing({})
            Dim boxes = {"TextNameBefore", "tbName", "txtMinPeri", "txtMaxPeri", "txtMinArea", "txtMaxArea", "txtBSF"}
            Dim entered = {"1F-", "KZ9", "1500", "9000", "0.1", "10", "KZ,GZ"}
            Dim data As RevitLibIxreVik.DataSaveInDataStorage
            Using form = Open(drawing, New Collection, New Collection, New Collection)
                data = form.DataSaveClass
                For i As Integer = 0 To boxes.Length - 1
                    form.Controls.Find(boxes(i), True)(0).Text = entered(i)
                Next
                CType(form.Controls.Find("rbArea", True)(0), RadioButton).Checked = True
                CType(form.Controls.Find("BtnIsNeedChangle", True)(0), CheckBox).Checked = False
                form.Close()
            End Using
            Using form = Open(drawing, New Collection, New Collection, New Collection, data)
                Assert.That(boxes.Select(Function(b) form.Controls.Find(b, True)(0).Text), [Is].EqualTo(entered))
                Assert.That(CType(form.Controls.Find("rbArea", True)(0), RadioButton).Checked, [Is].True)
                Assert.That(CType(form.Controls.Find("BtnIsNeedChangle", True)(0), CheckBox).Checked, [Is].False)
            End Using
        End Sub

        ''' <summary>柱表 from the window (its 柱表 button): the window hides and hands the handler to the column table, which
        ''' opens on 柱表 with the drawing's layers cleared; closing the table gives the window its layers back and shows
        ''' it again.</summary>
        <Test>
        Public Sub TheColumnTableOpensFromTheWindowAndGivesItsLayersBackWhenItCloses()
            Dim drawing = ColumnDrawing(Outline(0, 0, 400, 600).Concat({MepDrawing.DxfText("COLU_TEXT", 500, 300, "KZ1")}).ToArray())
            ' the layers picked as the extraction keeps them
            FuncIxreVik.RevitDwgClass.InitData(CADIntoLibIxreVik.PubModule.commandData)
            For Each name In {"COLU_TEXT", "COLU"}
                FuncIxreVik.RevitDwgClass.AllLayerCol.Add(drawing.Layers(drawing.Layer(name)), drawing.Layer(name))
            Next
            FuncIxreVik.RevitDwgClass.ZFCol.Add(drawing.Layer("COLU_TEXT"), drawing.Layer("COLU_TEXT"))
            FuncIxreVik.RevitDwgClass.ZLCol.Add(drawing.Layer("COLU"), drawing.Layer("COLU"))
            Using boxes As New MessageBoxWatcher(),
                  form = Open(drawing, FuncIxreVik.RevitDwgClass.ZFCol, FuncIxreVik.RevitDwgClass.ZLCol, FuncIxreVik.RevitDwgClass.AllLayerCol)
                CType(form.Controls.Find("btnTable", True)(0), Button).PerformClick()
                Dim table = TryCast(FuncIxreVik.PubModule.m_Handler.m_Form, CADIntoLibIxreVik.TableChangeForm)
                Assert.That(table, [Is].Not.Null)
                Assert.That(form.Visible, [Is].False)
                Assert.That(table.ComboBoxLX.Text, [Is].EqualTo("柱表"))
                Assert.That(FuncIxreVik.RevitDwgClass.ZLCol.Count, [Is].EqualTo(0))
                table.Close()
                Assert.That(form.Visible, [Is].True)
                Assert.That(FuncIxreVik.PubModule.m_Handler.m_Form, [Is].SameAs(form))
                Assert.That(CType(form.Controls.Find("ListZL", True)(0), ListBox).Items.Cast(Of String)(), [Is].EqualTo({drawing.Layer("COLU")}))
                Assert.That(CType(form.Controls.Find("ListZF", True)(0), ListBox).Items.Cast(Of String)(), [Is].EqualTo({drawing.Layer("COLU_TEXT")}))
                FuncIxreVik.PubModule.m_Handler.RestoreData()
            End Using
        End Sub
    End Class
End Namespace
