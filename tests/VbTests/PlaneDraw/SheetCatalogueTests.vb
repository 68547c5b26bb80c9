Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NUnit.Framework
Imports PlaneDrawLib
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 055's 生成目录 (CreateDrawingCatalogue; no licence check of its own): the window lists the project's sheets in number
''' order (the number split into 图别 and 图号, the title block as 图幅, the issue date); 生成目录 draws the table's preview
''' into the shipped family CX-预览框, keeps each sheet's catalogue row on the sheet and asks the user to place the
''' preview; where it is placed on the sheet, AnnotationUpdater draws the catalogue: a row of text notes per ticked sheet
''' between the table's lines.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class SheetCatalogueTests
    <SetUp>
    Public Sub CreateDatabase()
        Dim dbFile = IO.Path.Combine(IO.Path.GetTempPath(), "catalogue-" & Guid.NewGuid().ToString("N") & ".sdf")
        Using engine As New System.Data.SqlServerCe.SqlCeEngine("Data Source=" & dbFile)
            engine.CreateDatabase()
        End Using
        Dim db As New SqlDB.DbClass()
        db.DbLogin(dbFile, "")
        Assert.That(db.ExecSQLPara("create table pub_cpt_class_HeaderSetting (orderId int, cataHeader nvarchar(50), titleMessage nvarchar(50), columnWidth nvarchar(20), widthScale nvarchar(20), textStyle nvarchar(50), textSizes nvarchar(20), columnHeight nvarchar(20), MaxRow int)", True, ""), [Is].True)
        SqlDbOperating.SqlPublicModule.g_db = db
    End Sub

    <TearDown>
    Public Sub DropDatabase()
        SqlDbOperating.SqlPublicModule.g_db = Nothing
    End Sub

    <Test>
    Public Sub Catalogue_ListsTheSheetsAndIsDrawnWhereThePreviewIsPlaced()
        Dim doc = Open(<Model version="2019">
                           <Family id="30" name="A1 公制" category="OST_TitleBlocks"><Symbol id="31" name="A1 公制"/></Family>
                           <TextNoteType id="21" name="仿宋 3.5mm">
                               <Param name="文字字体" type="Text" value="仿宋"/><Param name="文字大小" type="Length" value="3.5"/><Param name="宽度系数" type="Number" value="0.7"/>
                               <Param name="背景" type="Integer" value="1"/><Param name="引线/边界偏移量" type="Length" value="2"/><Param name="粗体" type="Integer" value="0"/>
                           </TextNoteType>
                           <ViewSheet id="41" name="二层平面图" number="JS-02"><Param builtIn="SHEET_ISSUE_DATE" value="2024.06"/></ViewSheet>
                           <ViewSheet id="40" name="一层平面图" number="JS-01"><Param builtIn="SHEET_ISSUE_DATE" value="2024.05"/></ViewSheet>
                           <FamilyInstance id="42" symbol="31" view="40" at="0,0,0"/>
                           <FamilyInstance id="43" symbol="31" view="41" at="0,0,0"/>
                       </Model>, "2019", Autodesk.Revit.ApplicationServices.LanguageType.Chinese_Simplified)
        ShippedPropertyClasses(doc)
        Dim ui As New UIApplication(doc.Application)
        Dim sheet = CType(doc.GetElement(New ElementId(40)), ViewSheet)
        ui.ActiveUIDocument.ActiveView = sheet
        Dim expected = {"1 JS 01 一层平面图 A1 公制 V1.0 2024.05 ", "2 JS 02 二层平面图 A1 公制 V1.0 2024.06 "}

        Assert.That(New CreateDrawingCatalogue().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Dim frm = OpenFormsNow().OfType(Of SheetCatalogue)().Single()
        Try
            Dim grid = CType(CType(frm.Controls.Find("GridControl1", True).Single(), DevExpress.XtraGrid.GridControl).MainView, DevExpress.XtraGrid.Views.Grid.GridView)
            Assert.That(Enumerable.Range(0, grid.RowCount).Select(Function(i) String.Join(" ", CType(grid.GetRow(i), DataRowView).Row.ItemArray.Skip(2))), [Is].EqualTo(expected))
            Using boxes As New MessageBoxWatcher()
                CType(frm.Controls.Find("GenerateDrawing", True).Single(), DevExpress.XtraEditors.SimpleButton).PerformClick()
                Assert.That(boxes.Texts, [Is].Empty)
            End Using
        Finally
            frm.Close()
        End Try
        ' each sheet keeps its row of the catalogue, in the catalogue's column order
        Dim kept = RevitDBOClass.GetPropertyDic(sheet, doc)
        Assert.That({kept("排序"), kept("图号"), kept("图纸名称"), kept("备注")}, [Is].EqualTo({"序号∷图别∷图号∷图纸名称∷图幅∷版本∷图纸发布日期∷备注∷", "01", "一层平面图", ""}))

        ' the user places the offered preview box on the sheet; the host runs the updater on its addition
        Dim box = CType(ui.ActiveUIDocument.PostedPlacementType, FamilySymbol)
        Assert.That(box.FamilyName, [Is].EqualTo("CX-预览框"))
        Change(doc, Sub()
                        Dim placed = doc.Create.NewFamilyInstance(New XYZ(100 * Mm, 500 * Mm, 0), box, sheet)
                        AnnotationUpdater.annotationUpdater.Execute(New UpdaterData(doc, {placed.Id}, Nothing, Nothing))
                    End Sub)

        Assert.That(New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance)).Cast(Of FamilyInstance)().Count(Function(f) f.Symbol.FamilyName = "CX-预览框"), [Is].EqualTo(0))
        Dim notes = New FilteredElementCollector(doc).OfClass(GetType(TextNote)).Cast(Of TextNote)().ToList()
        Assert.That(notes.All(Function(n) n.OwnerViewId = sheet.Id), [Is].True)
        Dim rows = notes.GroupBy(Function(n) Math.Round(n.Coord.Y, 6)).OrderByDescending(Function(g) g.Key).
            Select(Function(g) String.Join(" ", g.OrderBy(Function(n) n.Coord.X).Select(Function(n) n.Text)))
        Assert.That(rows, [Is].EqualTo(expected))
        ' the table's lines: one under the top and under each row, 8 columns between 9 upright lines
        Dim lines = New FilteredElementCollector(doc).OfClass(GetType(DetailCurve)).Cast(Of DetailCurve)().Where(Function(c) c.OwnerViewId = sheet.Id).ToList()
        Assert.That(lines.Where(Function(c) Math.Abs(c.GeometryCurve.GetEndPoint(0).Y - c.GeometryCurve.GetEndPoint(1).Y) < 0.000001).Count(), [Is].EqualTo(3))
        Assert.That(lines.Count, [Is].EqualTo(12))
    End Sub

    <Test>
    Public Sub UpdatingADrawnCatalogue_KeepsEachNoteOnItsSheetsValue()
        Dim doc = Open(<Model version="2019">
                           <Family id="30" name="A1 公制" category="OST_TitleBlocks"><Symbol id="31" name="A1 公制"/></Family>
                           <TextNoteType id="21" name="仿宋 3.5mm">
                               <Param name="文字字体" type="Text" value="仿宋"/><Param name="文字大小" type="Length" value="3.5"/><Param name="宽度系数" type="Number" value="0.7"/>
                               <Param name="背景" type="Integer" value="1"/><Param name="引线/边界偏移量" type="Length" value="2"/><Param name="粗体" type="Integer" value="0"/>
                           </TextNoteType>
                           <ViewSheet id="41" name="二层平面图" number="JS-02"><Param builtIn="SHEET_ISSUE_DATE" value="2024.06"/></ViewSheet>
                           <ViewSheet id="40" name="一层平面图" number="JS-01"><Param builtIn="SHEET_ISSUE_DATE" value="2024.05"/></ViewSheet>
                           <FamilyInstance id="42" symbol="31" view="40" at="0,0,0"/>
                           <FamilyInstance id="43" symbol="31" view="41" at="0,0,0"/>
                       </Model>, "2019", Autodesk.Revit.ApplicationServices.LanguageType.Chinese_Simplified)
        ShippedPropertyClasses(doc)
        Dim ui As New UIApplication(doc.Application)
        Dim sheet = CType(doc.GetElement(New ElementId(40)), ViewSheet)
        ui.ActiveUIDocument.ActiveView = sheet
        Dim expected = {"1 JS 01 一层平面图 A1 公制 V1.0 2024.05 ", "2 JS 02 二层平面图 A1 公制 V1.0 2024.06 "}
        SheetCatalogue.fontstyle = Nothing   ' a new session: the default columns, not an earlier test's layout
        Dim rows = Function() New FilteredElementCollector(doc).OfClass(GetType(TextNote)).Cast(Of TextNote)().
            GroupBy(Function(n) Math.Round(n.Coord.Y, 6)).OrderByDescending(Function(g) g.Key).
            Select(Function(g) String.Join(" ", g.OrderBy(Function(n) n.Coord.X).Select(Function(n) n.Text))).ToList()

        Assert.That(New CreateDrawingCatalogue().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Dim frm = OpenFormsNow().OfType(Of SheetCatalogue)().Single()
        Try
            Using boxes As New MessageBoxWatcher()
                CType(frm.Controls.Find("GenerateDrawing", True).Single(), DevExpress.XtraEditors.SimpleButton).PerformClick()
                Dim box = CType(ui.ActiveUIDocument.PostedPlacementType, FamilySymbol)
                Change(doc, Sub()
                                Dim placed = doc.Create.NewFamilyInstance(New XYZ(100 * Mm, 500 * Mm, 0), box, sheet)
                                AnnotationUpdater.annotationUpdater.Execute(New UpdaterData(doc, {placed.Id}, Nothing, Nothing))
                            End Sub)
                Assert.That(rows(), [Is].EqualTo(expected))
                ' 更新目录 on the drawn catalogue: each note takes its sheet's value of its column again
                CType(frm.Controls.Find("RefreshCata", True).Single(), DevExpress.XtraEditors.SimpleButton).PerformClick()
                Assert.That(boxes.Texts, [Is].Empty)
            End Using
        Finally
            frm.Close()
        End Try
        Assert.That(rows(), [Is].EqualTo(expected))
    End Sub

    <Test>
    Public Sub SheetWithoutACatalogueRow_JoinsTheListOnceUnderTheSavedColumns()
        Dim doc = Open(<Model version="2019">
                           <ViewSheet id="41" name="二层平面图" number="JS-02"><Param builtIn="SHEET_ISSUE_DATE" value="2024.06"/></ViewSheet>
                           <ViewSheet id="40" name="一层平面图" number="JS-01"><Param builtIn="SHEET_ISSUE_DATE" value="2024.05"/></ViewSheet>
                       </Model>, "2019", Autodesk.Revit.ApplicationServices.LanguageType.Chinese_Simplified)
        ShippedPropertyClasses(doc)
        ' the saved column layout, and the row an earlier catalogue kept on 一层平面图; 二层平面图 is new
        Dim db = SqlDbOperating.SqlPublicModule.g_db
        For Each h In {({1, "序号", ""}), ({2, "图纸名称", "图纸名称"})}
            db.SqlParameters.Clear()
            For Each v In {h(0), h(1), h(2), "1000", "0.7", "仿宋", "3.5", "1000", 20}
                db.SqlParameters.Add(v, Nothing, Nothing, Nothing)
            Next
            Assert.That(db.ExecSQLPara("insert into pub_cpt_class_HeaderSetting values(?,?,?,?,?,?,?,?,?)", True, ""), [Is].True)
        Next
        Dim kept = doc.GetElement(New ElementId(40))
        Change(doc, Sub()
                        RevitDBOClass.AddProperty(kept, RevitDBOClass.GetEntity("图纸设置", doc))
                        RevitDBOClass.SetPropertyValue(kept, "序号", "1", doc)
                        RevitDBOClass.SetPropertyValue(kept, "图纸名称", "一层平面图", doc)
                        RevitDBOClass.SetPropertyValue(kept, "排序", "序号∷图纸名称∷", doc)
                    End Sub)
        Dim ui As New UIApplication(doc.Application)

        Assert.That(New CreateDrawingCatalogue().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Dim frm = OpenFormsNow().OfType(Of SheetCatalogue)().Single()
        Try
            Dim grid = CType(CType(frm.Controls.Find("GridControl1", True).Single(), DevExpress.XtraGrid.GridControl).MainView, DevExpress.XtraGrid.Views.Grid.GridView)
            ' ticked, then the sheet's id, then the saved columns
            Assert.That(Enumerable.Range(0, grid.RowCount).Select(Function(i) String.Join(" ", CType(grid.GetRow(i), DataRowView).Row.ItemArray)),
                        [Is].EqualTo({"True 40 1 一层平面图", "True 41 2 二层平面图"}))
        Finally
            frm.Close()
        End Try
    End Sub
End Class
