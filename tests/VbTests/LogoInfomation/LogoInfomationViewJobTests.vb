Imports System.Data.SqlServerCe
Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports LogoInfomation
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 068 LogoInfomation's rebar drawing views (钢筋出图: 梁, 柱, 墙, 板 → logoViewClass) and member dimensions (构件尺寸) on a
''' small model in the Revit stand-in that holds the linear dimension type they draw with, and the project database the
''' tag settings are kept in (Prj_TagInformation). The commands ask the rebar licence first (GJCheckDog), which refuses
''' here: the tests begin behind it, with what the command runs once it has passed.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class LogoInfomationViewJobTests
    Private Shared ReadOnly Model As XElement =
        <Model version="2019">
            <Level id="2" name="F1" elevation="0"/>
            <Level id="3" name="F2" elevation="3000"/>
            <ViewPlan id="22" name="一层结构平面" level="2"/>
            <TextNoteType id="21" name="3.5mm"/>
            <DimensionType id="26" name="对角线 - 3mm" family="线性尺寸标注样式">
                <Param name="记号线宽" type="Integer" value="4"/><Param name="尺寸界线控制点" type="Integer" value="0"/>
                <Param name="尺寸标注线延长" type="Length" value="0"/><Param name="文字偏移" type="Length" value="1"/>
                <Param name="文字背景" type="Integer" value="0"/><Param name="颜色" type="Integer" value="255"/>
                <Param name="宽度系数" type="Number" value="1"/><Param name="尺寸界线长度" type="Length" value="12"/>
                <Param name="尺寸界线延伸" type="Length" value="2"/><Param name="读取规则" type="Integer" value="0"/>
                <Param name="文字字体" type="Text" value="宋体"/><Param name="文字大小" type="Length" value="3"/><Param name="粗体" type="Integer" value="1"/>
            </DimensionType>
            <!-- the plan drawing's own families (板图): number tags of its members and the slab's bar symbols -->
            <Family id="40" name="楼板编号标记" category="OST_FloorTags"><Symbol id="41" name="板编号"/></Family>
            <Family id="42" name="柱编号标记" category="OST_StructuralColumnTags"><Symbol id="43" name="柱编号"/></Family>
            <Family id="44" name="墙编号标记" category="OST_WallTags"><Symbol id="45" name="墙编号"/></Family>
            <Family id="46" name="梁编号标记" category="OST_StructuralFramingTags"><Symbol id="47" name="梁编号"/></Family>
            <Family id="48" name="板平法底筋" category="OST_DetailComponents"><Param name="钢筋型号（类型）" type="Text" value=""/><Symbol id="49" name="底筋"/></Family>
            <Family id="50" name="板平法面筋" category="OST_DetailComponents"><Param name="钢筋型号（类型）" type="Text" value=""/><Symbol id="51" name="面筋"/></Family>
            <WallType id="4" name="墙200" width="200"/>
            <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="3000"><Param name="结构" type="Integer" value="1"/><Line from="0,0,0" to="6000,0,0"/></Wall>
            <Wall id="6" type="4" baseLevel="2" baseOffset="0" height="3000"><Param name="结构" type="Integer" value="1"/><Line from="0,4000,0" to="6000,4000,0"/></Wall>
            <Family id="8" name="矩形柱" category="OST_StructuralColumns">
                <Symbol id="9" name="500x500"><Param name="b" type="Length" value="500"/><Param name="h" type="Length" value="500"/></Symbol>
            </Family>
            <Column id="10" symbol="9" at="8000,0,0" rotation="0" baseLevel="2" baseOffset="0" topLevel="3" topOffset="0"/>
            <Family id="11" name="矩形梁" category="OST_StructuralFraming">
                <Symbol id="12" name="300x600"><Param name="b" type="Length" value="300"/><Param name="h" type="Length" value="600"/></Symbol>
            </Family>
            <Beam id="13" symbol="12" level="3" from="0,2000,3000" to="6000,2000,3000"><Param name="参照标高" type="ElementId" value="3"/></Beam>
            <FloorType id="14" name="板120" thickness="120"/>
            <Floor id="15" type="14" level="2" offset="0"><Param name="结构" type="Integer" value="1"/><Line from="0,0,0" to="6000,0,0"/><Line from="6000,0,0" to="6000,4000,0"/><Line from="6000,4000,0" to="0,4000,0"/><Line from="0,4000,0" to="0,0,0"/></Floor>
        </Model>

    Private _folder As String
    Private _db As SqlDB.DbClass

    ''' <summary>The project database with the tag settings' table, handed on as the add-in does (InitClass).</summary>
    Private Function OpenProject() As Document
        Dim doc As Document = Open(Model)
        _folder = Path.Combine(Path.GetTempPath(), "logo-view-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(_folder)
        Dim dbFile = Path.Combine(_folder, "MainDB.sdf")
        Using engine As New SqlCeEngine("Data Source=" & dbFile)
            engine.CreateDatabase()
        End Using
        _db = New SqlDB.DbClass()
        _db.DbLogin(dbFile, "")
        Assert.That(_db.ExecSQLPara("create table Prj_TagInformation (prjname nvarchar(50), prjvalue nvarchar(50))", True, ""), [Is].True)
        Call New SqlDbOperating.InitClass().Init(_db)
        FuncIxreVik.PubModule.doc = doc
        ' the program's property classes, as the add-in reads them at start: drawn lines are filed under 板标记,
        ' dimensions under 尺寸标记
        RevitModels.ShippedPropertyClasses(doc)
        Return doc
    End Function

    <TearDown>
    Public Sub CloseProject()
        For Each f In OpenFormsNow()
            f.Close()
        Next
        FuncIxreVik.PubModule.doc = Nothing
        SqlDbOperating.SqlPublicModule.g_db = Nothing
        If _db IsNot Nothing Then _db.Dispose()
        _db = Nothing
        If _folder IsNot Nothing Then Directory.Delete(_folder, True)
        _folder = Nothing
    End Sub

    ''' <summary>Four bars along the host (inside a transaction).</summary>
    Private Shared Function Bars(doc As Document, hostId As Integer, from As XYZ, [to] As XYZ) As Rebar
        Dim bar As Rebar = Nothing
        Change(doc, Sub()
                        Dim barType = RebarBarType.Create(doc)
                        barType.Name = "12 HRB400"
                        barType.BarDiameter = 12 * Mm
                        bar = Rebar.CreateFromCurves(doc, RebarStyle.Standard, barType, Nothing, Nothing,
                            doc.GetElement(New ElementId(hostId)), XYZ.BasisZ, New List(Of Curve) From {Line.CreateBound(from, [to])},
                            RebarHookOrientation.Left, RebarHookOrientation.Left, True, False)
                        bar.SetLayoutAsNumberWithSpacing(4, 100 * Mm, True, True, True)
                    End Sub)
        Return bar
    End Function

    Private Shared Function Find(Of T As Control)(owner As Control, name As String) As T
        Return CType(owner.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>The pick and the naming window the command runs first (GetrebarSelectIdList), then the drawing view
    ''' (CalcNewVt), as WalllogoViewClass, BeamlogoViewClass and ColumnslogoViewClass run them.</summary>
    Private Shared Function Draw(doc As Document, key As String, category As BuiltInCategory, viewName As String, pick As Integer) As View
        Dim uiDoc = New UIApplication(doc.Application).ActiveUIDocument
        Dim before = New FilteredElementCollector(doc).OfClass(GetType(View)).ToElementIds().ToList()
        uiDoc.Selection.QueuePicks(New ElementId(pick))
        Dim text = ""
        Dim refs As List(Of Reference)
        Using naming As New ModalFormDriver(Of ViewNameFrm)(Sub(f)
                                                                f.TextBox1.Text = viewName
                                                                Find(Of Button)(f, "Button1").PerformClick()
                                                            End Sub)
            refs = logoViewClass.GetrebarSelectIdList(doc, uiDoc, key, New List(Of Integer) From {category}, text)
            If naming.Failure IsNot Nothing Then Throw naming.Failure
        End Using
        Assert.That(text, [Is].EqualTo(viewName))
        Using watcher As New MessageBoxWatcher()
            Call New logoViewClass().CalcNewVt(doc, uiDoc, refs, text, key)
            Assert.That(watcher.Texts, [Is].Empty)
        End Using
        Dim made = New FilteredElementCollector(doc).OfClass(GetType(View)).Cast(Of View)().Single(Function(v) Not before.Contains(v.Id))
        Assert.That(uiDoc.ActiveView.Id, [Is].EqualTo(made.Id))
        Return made
    End Function

    ''' <summary>The texts drawn in the view, each with the name of its text type.</summary>
    Private Shared Function Notes(doc As Document, view As View) As String()
        Return New FilteredElementCollector(doc).OfClass(GetType(TextNote)).Cast(Of TextNote)().Where(Function(t) t.OwnerViewId = view.Id).
            Select(Function(t) t.Text & " | " & doc.GetElement(t.GetTypeId()).Name).ToArray()
    End Function

    ''' <summary>钢筋出图 墙 (WalllogoViewClass): a wireframe copy of the plan, named as entered, shows the picked wall
    ''' and its bars only (the plan it was made from keeps showing the other wall); the wall is tagged, its bars are
    ''' drawn as a line with their label (number, count, grade and diameter, length, kind) and length, in the drawing
    ''' text types made beside the linear dimension type.</summary>
    <Test>
    Public Sub WallLogoViewDrawsThePickedWallAndItsBars()
        Dim doc = OpenProject()
        Dim plan As View = doc.ActiveView
        Dim bar = Bars(doc, 5, New XYZ(0, 0, 100 * Mm), New XYZ(6000 * Mm, 0, 100 * Mm))
        Dim view = Draw(doc, "墙", BuiltInCategory.OST_Walls, "墙筋图", 5)
        Assert.That({view.Name, view.DisplayStyle.ToString()}, [Is].EqualTo({"墙筋图", "Wireframe"}))
        Assert.That({doc.GetElement(New ElementId(5)).IsHidden(view), bar.IsHidden(view)}, [Is].All.False)
        Assert.That({doc.GetElement(New ElementId(6)).IsHidden(view), doc.GetElement(New ElementId(6)).IsHidden(plan)}, [Is].EqualTo({True, False}))
        Dim tag = New FilteredElementCollector(doc).OfClass(GetType(IndependentTag)).Cast(Of IndependentTag)().Single()
        Assert.That({tag.TaggedLocalElementId, tag.OwnerViewId}, [Is].EqualTo({New ElementId(5), view.Id}))
        ' of the wall tag family the add-in ships (RFA\2019\标记_墙.rfa)
        Assert.That(doc.GetElement(tag.GetTypeId()).Name, [Is].EqualTo("标记_墙"))
        Assert.That(Notes(doc, view), [Is].EqualTo({"N-1-C12-6000mm -纵筋 | 标注出图文字2", "6000 | 标注出图文字1"}))
        Dim line = New FilteredElementCollector(doc).OfClass(GetType(CurveElement)).Cast(Of CurveElement)().Single(Function(c) c.OwnerViewId = view.Id)
        Assert.That(line.GeometryCurve.Length / Mm, [Is].EqualTo(6000).Within(0.001))
    End Sub
    ''' <summary>钢筋出图 柱 (ColumnslogoViewClass): the picked column's drawing shows it and its bars only; it is tagged,
    ''' and its bars are drawn as a line of their length with their label and length.</summary>
    <Test>
    Public Sub ColumnLogoViewDrawsThePickedColumnAndItsBars()
        Dim doc = OpenProject()
        Dim bar = Bars(doc, 10, New XYZ(8000 * Mm, 0, 50 * Mm), New XYZ(8000 * Mm, 0, 2950 * Mm))
        Dim view = Draw(doc, "柱", BuiltInCategory.OST_StructuralColumns, "柱筋图", 10)
        Assert.That({doc.GetElement(New ElementId(10)).IsHidden(view), bar.IsHidden(view)}, [Is].All.False)
        Assert.That({5, 6, 13, 15}.Select(Function(i) doc.GetElement(New ElementId(i)).IsHidden(view)), [Is].All.True)
        Dim tag = New FilteredElementCollector(doc).OfClass(GetType(IndependentTag)).Cast(Of IndependentTag)().Single()
        Assert.That(tag.TaggedLocalElementId, [Is].EqualTo(New ElementId(10)))
        Assert.That(doc.GetElement(tag.GetTypeId()).Name, [Is].EqualTo("标记_结构柱"))
        Assert.That(Notes(doc, view), [Is].EqualTo({"N-1-C12-2900mm -纵筋 | 标注出图文字2", "2900 | 标注出图文字1"}))
        Dim line = New FilteredElementCollector(doc).OfClass(GetType(CurveElement)).Cast(Of CurveElement)().Single(Function(c) c.OwnerViewId = view.Id)
        Assert.That(line.GeometryCurve.Length / Mm, [Is].EqualTo(2900).Within(0.001))
    End Sub

    ''' <summary>钢筋出图 梁 (BeamlogoViewClass): the picked beam's drawing shows it and its bars only; it is tagged, and
    ''' its bars, lying at the beam's top, are labelled as top bars (面筋).</summary>
    <Test>
    Public Sub BeamLogoViewDrawsThePickedBeamAndItsBars()
        Dim doc = OpenProject()
        Dim bar = Bars(doc, 13, New XYZ(0, 2000 * Mm, 2950 * Mm), New XYZ(6000 * Mm, 2000 * Mm, 2950 * Mm))
        Dim view = Draw(doc, "梁", BuiltInCategory.OST_StructuralFraming, "梁筋图", 13)
        Assert.That({doc.GetElement(New ElementId(13)).IsHidden(view), bar.IsHidden(view)}, [Is].All.False)
        Assert.That({5, 6, 10, 15}.Select(Function(i) doc.GetElement(New ElementId(i)).IsHidden(view)), [Is].All.True)
        Dim tag = New FilteredElementCollector(doc).OfClass(GetType(IndependentTag)).Cast(Of IndependentTag)().Single()
        Assert.That(tag.TaggedLocalElementId, [Is].EqualTo(New ElementId(13)))
        Assert.That(doc.GetElement(tag.GetTypeId()).Name, [Is].EqualTo("标记_结构梁"))
        Assert.That(Notes(doc, view), [Is].EqualTo({"N-1-C12-6000mm -面筋 | 标注出图文字2", "6000 | 标注出图文字1"}))
    End Sub

    ''' <summary>钢筋出图 板 (FloorlogoViewClass, from its level window on): the picked level's floors get a shaded plan
    ''' drawing named after the level, showing the floor and its bars only; the floor gets the drawing's number tag, its bars the
    ''' slab's bar symbol (bottom or top bars, by their height in the slab) along their line through the slab's middle,
    ''' labelled with grade and diameter, spacing and number.</summary>
    <Test>
    Public Sub FloorLogoViewDrawsTheFloorsOfThePickedLevel()
        Dim doc = OpenProject()
        Dim bar = Bars(doc, 15, New XYZ(0, 1000 * Mm, -100 * Mm), New XYZ(6000 * Mm, 1000 * Mm, -100 * Mm))
        Dim uiDoc = New UIApplication(doc.Application).ActiveUIDocument
        Dim before = New FilteredElementCollector(doc).OfClass(GetType(View)).ToElementIds().ToList()
        Dim frm As New TagSelectLevelFrm With {.doc = doc, .uiDoc = uiDoc, .DrawingType = DrawingViewType.板图, .DrawingName = "板平面图"}
        Using levels As New ModalFormDriver(Of TagSelectLevelFrm)(Sub(f)
                                                                       Find(Of DevExpress.XtraTreeList.TreeList)(f, "TagTreeList").Nodes(0).Nodes(0).Checked = True
                                                                       Find(Of Button)(f, "Button1").PerformClick()
                                                                   End Sub)
            Assert.That(frm.ShowDialog(), [Is].EqualTo(DialogResult.OK))
            If levels.Failure IsNot Nothing Then Throw levels.Failure
        End Using
        Assert.That(frm.SelectLevelList, [Is].EqualTo({New ElementId(2)}))
        ' the command's next step: the floors of each picked level, in a drawing named after the level
        Using watcher As New MessageBoxWatcher()
            Call New logoViewClass().CalcNewVt(doc, uiDoc, New List(Of Reference) From {New Reference(doc.GetElement(New ElementId(15)))},
                                               "F1 板平法标注图", "板", Not frm.iscreatetag, frm.SelectLevelList(0))
            Assert.That(watcher.Texts, [Is].Empty)
        End Using
        Dim view = New FilteredElementCollector(doc).OfClass(GetType(View)).Cast(Of View)().Single(Function(v) Not before.Contains(v.Id))
        Assert.That({view.Name, view.DisplayStyle.ToString()}, [Is].EqualTo({"F1 板平法标注图", "Shading"}))
        Assert.That(uiDoc.ActiveView.Id, [Is].EqualTo(view.Id))
        Assert.That({doc.GetElement(New ElementId(15)).IsHidden(view), bar.IsHidden(view)}, [Is].All.False)
        Assert.That({5, 6, 10, 13}.Select(Function(i) doc.GetElement(New ElementId(i)).IsHidden(view)), [Is].All.True)
        Dim tag = New FilteredElementCollector(doc).OfClass(GetType(IndependentTag)).Cast(Of IndependentTag)().Single()
        Assert.That({tag.TaggedLocalElementId, tag.GetTypeId()}, [Is].EqualTo({New ElementId(15), New ElementId(41)}), "the plan drawing's floor number tag")
        Dim symbol = New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance)).Cast(Of FamilyInstance)().Single(Function(i) i.Symbol.Family.Name.StartsWith("板平法"))
        Assert.That({symbol.Symbol.Name, symbol.LookupParameter("钢筋型号（类型）").AsString()}, [Is].EqualTo({"底筋", "C12@0 (1根)"}))
        Dim along = CType(symbol.Location, LocationCurve).Curve
        Assert.That({along.GetEndPoint(0).Y / Mm, along.GetEndPoint(1).Y / Mm, along.Length / Mm}, [Is].EqualTo({2000, 2000, 6000}).Within(0.001))
    End Sub

    ''' <summary>构件尺寸 (ElementDimensionClass → DrawDimensions → DrawDimensionsProlife): with the window's defaults the
    ''' picked wall gets its length below it and its thickness at its left, in the project's linear dimension type,
    ''' restyled for drawings (对角线_1.4mm_RomanD: RomanD text of 2.5 mm, 1 mm extension); a copy keeps the old style.</summary>
    <Test>
    Public Sub ElementDimensionDimensionsThePickedWallInTheRestyledLinearType()
        Dim doc = OpenProject()
        Dim uiDoc = New UIApplication(doc.Application).ActiveUIDocument
        ' the window as the command shows it; its closing sends the host keystrokes (user32), so it is only disposed
        Dim dialog As New DrawDimensions With {.uidoc = uiDoc}
        Try
            dialog.Show()
            uiDoc.Selection.QueuePicks(New ElementId(5))
            Using watcher As New MessageBoxWatcher()
                Find(Of Button)(dialog, "SimpleButton1").PerformClick()
                Assert.That(watcher.Texts, [Is].Empty)
            End Using
        Finally
            dialog.Dispose()
        End Try
        Dim dims = New FilteredElementCollector(doc).OfClass(GetType(Dimension)).Cast(Of Dimension)().OrderBy(Function(d) d.Value).ToList()
        Assert.That(dims.Select(Function(d) d.ValueString), [Is].EqualTo({"200", "6000"}))
        Assert.That(dims.Select(Function(d) d.GetTypeId().IntegerValue), [Is].All.EqualTo(26))
        Assert.That(CType(dims(1).Curve, Line).Origin.Y / Mm, [Is].LessThan(-100), "the length runs below the wall")
        Dim type = doc.GetElement(New ElementId(26))
        Assert.That({type.Name, type.LookupParameter("文字字体").AsString(), type.LookupParameter("文字大小").AsValueString(),
                     type.LookupParameter("尺寸界线延伸").AsValueString()}, [Is].EqualTo({"对角线_1.4mm_RomanD", "RomanD", "2.5 mm", "1 mm"}))
        Assert.That(New FilteredElementCollector(doc).OfClass(GetType(DimensionType)).Select(Function(t) t.Name), Has.Member("对角线 - 3mm"))
    End Sub
End Class
