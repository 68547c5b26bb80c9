Imports System.Data.SqlServerCe
Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports LogoInfomation
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 068 LogoInfomation's cut lists (下料表) and the tags that end in one, on bars that a model file holds with their type,
''' hook and shape, in a project with its rebar standard. The commands ask the rebar licence first (GJCheckDog), which
''' refuses here (LogoInfomationCutListTests): the tests begin behind it, with what the command runs once it has passed.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class LogoInfomationBarShapeCutListTests
    ''' <summary>Two walls and a column on F1, each with bars of a shape: an L bar (2700 up, 5000 along, a 90° hook at
    ''' its start) four times in wall 5, a straight bar (3000) twice in wall 6, and a straight bar (2900) eight times in
    ''' the column.</summary>
    Private Shared ReadOnly Model As XElement =
        <Model version="2019">
            <Level id="2" name="F1" elevation="0"/>
            <Level id="3" name="F2" elevation="3000"/>
            <ViewPlan id="22" name="一层结构平面" level="2"/>
            <ViewFamilyType id="25" name="三维视图" family="ThreeDimensional"/>
            <TextNoteType id="21" name="3.5mm"/>
            <TextNoteType id="24" name="5mm"/>
            <Family id="30" name="钢筋标记1" category="OST_StructuralFramingTags"><Symbol id="31" name="数量类型和编号"/></Family>
            <WallType id="4" name="墙200" width="200"/>
            <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,0,0" to="6000,0,0"/></Wall>
            <Wall id="6" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,4000,0" to="6000,4000,0"/></Wall>
            <Family id="8" name="矩形柱" category="OST_StructuralColumns">
                <Symbol id="9" name="500x500"><Param name="b" type="Length" value="500"/><Param name="h" type="Length" value="500"/></Symbol>
            </Family>
            <Column id="10" symbol="9" at="8000,0,0" rotation="0" baseLevel="2" baseOffset="0" topLevel="3" topOffset="0"/>
            <RebarBarType id="40" name="16 HRB400" diameter="16"><Param name="标准弯钩弯曲直径" type="Length" value="64"/></RebarBarType>
            <RebarHookType id="41" name="标准 - 90 度" angle="90" multiplier="12"/>
            <RebarShape id="42" name="L"><Line from="0,2700,0" to="0,0,0"/><Line from="0,0,0" to="5000,0,0"/></RebarShape>
            <RebarShape id="43" name="直"><Line from="0,0,0" to="3000,0,0"/></RebarShape>
            <RebarShape id="44" name="竖"><Line from="0,50,0" to="0,2950,0"/></RebarShape>
            <Rebar id="50" type="40" shape="42" host="5" at="100,100,0" startHook="41" count="4" spacing="100"><Param name="钢筋编号" type="Text" value="1"/></Rebar>
            <Rebar id="51" type="40" shape="43" host="6" at="500,1500,0" count="2" spacing="100"><Param name="钢筋编号" type="Text" value="2"/></Rebar>
            <Rebar id="52" type="40" shape="44" host="10" at="-200,0,-200" count="8" spacing="50"><Param name="钢筋编号" type="Text" value="1"/></Rebar>
        </Model>

    ''' <summary>The tables the tags and cut lists keep their settings, numbers and sketches in.</summary>
    Friend Shared ReadOnly CutListTables As String() = {"Prj_TagInformation (prjname nvarchar(50), prjvalue nvarchar(50))",
        "pub_Rebar_Info (id int, rebarId nvarchar(50), th nvarchar(50), tableid nvarchar(50), bz nvarchar(255))",
        "pub_cpt_zdygjname (id int, name nvarchar(255), bz nvarchar(255))",
        "pub_cpt_ZDYgjgraphy (pid int, isLine int, x1 int, y1 int, x2 int, y2 int, x3 int, y3 int)",
        "pub_cpt_ZDYgjccline (pid int, isLine int, x1 int, y1 int, x2 int, y2 int, x3 int, y3 int)",
        "gj_dg_item_param (id int, pid int, name nvarchar(255), value nvarchar(255))",
        "RebarTableStteing (visibleColumn nvarchar(255), lengchange nvarchar(50), Imglengdw nvarchar(50), imgqz nvarchar(50), xlLengdw nvarchar(50), xlqz nvarchar(50))"}

    Private _folder As String
    Private _db As SqlDB.DbClass

    ''' <summary>The project as the add-in opens it: its database with the tables the tags and cut lists keep their
    ''' settings, numbers and sketches in, the rebar standard (16: 1.578 kg/m) in its system folder, and the add-in's
    ''' shared document.</summary>
    Private Function OpenProject(Optional model As XElement = Nothing) As Document
        Dim doc As Document = Open(If(model, LogoInfomationBarShapeCutListTests.Model))
        _folder = Path.Combine(Path.GetTempPath(), "logo-s6-" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(Path.Combine(_folder, "GjConfig"))
        File.WriteAllText(Path.Combine(_folder, "GjConfig", "钢筋比重.xml"),
            <root><criterion><Params Classify="1" Caption="普通钢筋"><Param Name="16" default="1.578"/></Params></criterion></root>.ToString())
        Dim dbFile = Path.Combine(_folder, "MainDB.sdf")
        Using engine As New SqlCeEngine("Data Source=" & dbFile)
            engine.CreateDatabase()
        End Using
        _db = New SqlDB.DbClass()
        _db.DbLogin(dbFile, "")
        For Each table In CutListTables
            Assert.That(_db.ExecSQLPara("create table " & table, True, ""), [Is].True, table)
        Next
        Call New SqlDbOperating.InitClass().Init(_db)
        RebarEngine.InitRebarEngine(New RebarSettingsTests.ProjectDocument(RebarEngine.ProjectFileInfo.Create(_folder, Path.Combine(_folder, "工程1.rvt"))))
        PublicClass.RebarTableStteingDic = New Dictionary(Of String, String)
        FuncIxreVik.PubModule.doc = doc
        Return doc
    End Function

    <TearDown>
    Public Sub CloseProject()
        For Each f In OpenFormsNow()
            f.Close()
        Next
        FuncIxreVik.PubModule.doc = Nothing
        PublicClass.RebarTableStteingDic = New Dictionary(Of String, String)
        SqlDbOperating.SqlPublicModule.g_db = Nothing
        If _db IsNot Nothing Then _db.Dispose()
        _db = Nothing
        If _folder IsNot Nothing Then Directory.Delete(_folder, True)
        _folder = Nothing
    End Sub

    Private Shared Function Find(Of T As Control)(owner As Control, name As String) As T
        Return CType(owner.Controls.Find(name, True).Single(), T)
    End Function

    Private Shared Function Notes(doc As Document, view As View) As List(Of String)
        Return New FilteredElementCollector(doc).OfClass(GetType(TextNote)).Cast(Of TextNote)().
            Where(Function(n) n.OwnerViewId = view.Id).Select(Function(n) n.Text).ToList()
    End Function

    ''' <summary>标注墙 (TagWallClass → BasePublicClass.PoleTag; 标注柱/梁 take the same path with their host classes):
    ''' the picked wall and its bars in a 3D view, its group of bars tagged with their count, and a plan copy holding
    ''' the cut list: one row of the wall, its bar number, diameter, the sketch's legs (2700, 5000), the cut length,
    ''' the count and the weight (1.578 kg/m x 7.7 m x 4).</summary>
    <Test>
    Public Sub TagWallMakesItsTagsAndItsCutListTable()
        Dim doc = OpenProject()
        Dim uiDoc = New UIApplication(doc.Application).ActiveUIDocument
        uiDoc.Selection.QueuePicks(New ElementId(5))
        Using watcher As New MessageBoxWatcher(),
              naming As New ModalFormDriver(Of ViewNameFrm)(Sub(f) Find(Of Button)(f, "Button1").PerformClick())
            BasePublicClass.PoleTag(doc, uiDoc, New List(Of Integer) From {BuiltInCategory.OST_Walls}, "墙")
            Assert.That(watcher.Texts, [Is].Empty)
        End Using
        Dim view = New FilteredElementCollector(doc).OfClass(GetType(View3D)).Cast(Of View3D)().Single()
        Dim tag = New FilteredElementCollector(doc).OfClass(GetType(IndependentTag)).Cast(Of IndependentTag)().Single()
        Assert.That({tag.TaggedLocalElementId, tag.OwnerViewId, tag.GetTypeId()}, [Is].EqualTo({New ElementId(50), view.Id, New ElementId(31)}))
        Assert.That(doc.GetElement(New ElementId(50)).LookupParameter("标记").AsString(), [Is].EqualTo("4"))
        Dim table = New FilteredElementCollector(doc).OfClass(GetType(ViewPlan)).Cast(Of View)().Single(Function(v) v.Id.IntegerValue <> 22)
        Assert.That(Notes(doc, table), [Is].EqualTo({"钢筋明细表", "构件名称", "钢筋编号", "规格", "钢筋简图(mm)", "下料长度(mm)", "根数", "总重(Kg)",
                                                    "墙200", "1", "16", "2700", "5000", "7700", "4", "48.6"}))
    End Sub

    ''' <summary>下料表 (LogoRebarInfomationPClass1 → RebarTable): the window opens on the columns of the first level,
    ''' a row for each numbered group of bars with its count, cut length and weights, and their total weight; 墙 lists
    ''' the walls' groups.</summary>
    <Test>
    Public Sub CutListListsTheBarsOfTheChosenKindOnTheLevel()
        Dim doc = OpenProject()
        Dim frm As New RebarTable With {.doc = doc, .uidoc = New UIApplication(doc.Application).ActiveUIDocument}
        Using watcher As New MessageBoxWatcher()
            frm.Show()
            Assert.That(watcher.Texts, [Is].Empty)
        End Using
        Dim rows = frm.listDataForExcel
        Assert.That(rows.Select(Function(r) {r.GJBH, r.REbarID, r.RebarType, CStr(r.RebarLen), CStr(r.NumberL), CStr(r.Hjzl)}),
                    [Is].EqualTo({New String() {"500x500", "1", "16", "2900", "8", "36.64"}}))
        Assert.That(frm.Label3.Text, [Is].EqualTo("36.64"))
        frm.ComboBoxClass.SelectedItem = "墙"
        Assert.That(frm.listDataForExcel.Select(Function(r) r.REbarID & ":" & r.NumberL), [Is].EquivalentTo({"1:4", "2:2"}))
    End Sub

    ''' <summary>下料表's 批量修改 on a kind with no bars on the level (梁 here): the empty table says so and opens no
    ''' restyle window.</summary>
    <Test>
    Public Sub CutListBatchModifyOfAnEmptyTableSaysItIsEmpty()
        Dim doc = OpenProject()
        Dim frm As New RebarTable With {.doc = doc, .uidoc = New UIApplication(doc.Application).ActiveUIDocument}
        Using watcher As New MessageBoxWatcher()
            frm.Show()
            frm.ComboBoxClass.SelectedItem = "梁"
            Assert.That(frm.GridView2.RowCount, [Is].EqualTo(0))
            Find(Of Button)(frm, "ModifyStyle").PerformClick()
            Assert.That(watcher.Texts, [Is].EqualTo({"当前表格无数据！"}))
        End Using
    End Sub

    ''' <summary>区域下料表 (LogoRebarInfomationSelectClass → RebarTable of the selection): only the selected wall's bars
    ''' are listed, under 墙 (the selection's kind) and its level.</summary>
    <Test>
    Public Sub RegionCutListListsOnlyTheSelectedMembers()
        Dim doc = OpenProject()
        Dim frm As New RebarTable With {.doc = doc, .uidoc = New UIApplication(doc.Application).ActiveUIDocument, .Text = "区域下料表",
                                        .IsSelect = True, .selectEleId = New HashSet(Of ElementId) From {New ElementId(6)}, .getLevelName = "F1"}
        Try
            Using watcher As New MessageBoxWatcher()
                frm.Show()
                frm.ComboBoxClass.SelectedItem = "墙"
                Assert.That(watcher.Texts, [Is].Empty)
            End Using
            Assert.That(frm.listDataForExcel.Select(Function(r) r.REbarID & ":" & r.NumberL & ":" & r.RebarLen), [Is].EqualTo({"2:2:3000"}))
        Finally
            RebarTable.IsSelectOpen = False
        End Try
    End Sub

    ''' <summary>查找下料单 (LogoRebarInfomationPClass2 → rebartablej of the selected members): the selected column's
    ''' bars, grouped by number, with their cut length, count and weight, and their total weight.</summary>
    <Test>
    Public Sub FindCutListListsTheSelectedColumnsBars()
        Dim doc = OpenProject()
        Dim frm As New rebartablej With {.doc = doc, .uidoc = New UIApplication(doc.Application).ActiveUIDocument, .getTypeName = "柱",
                                         .selectEleId = New HashSet(Of ElementId) From {New ElementId(10)}, .IsSelect = True}
        Try
            Using watcher As New MessageBoxWatcher()
                frm.Show()
                Assert.That(watcher.Texts, [Is].Empty)
            End Using
            Assert.That(frm.listDataForExcel.Select(Function(r) {r.GJBH, r.REbarID, CStr(r.RebarLen), CStr(r.NumberL), CStr(r.Hjzl)}),
                        [Is].EqualTo({New String() {"500x500", "1", "2900", "8", "36.64"}}))
            Assert.That(frm.Label3.Text, [Is].EqualTo("36.64"))
        Finally
            rebartablej.IsSelectOpen = False
        End Try
    End Sub

    ''' <summary>标注 of picked members (TagCompoundClass → PublicClass.GetSelectIdList, ViewNameFrm, GetRebarData,
    ''' CreateIntag; 标注其它 and 标注板 take the same path with their categories): besides the view and its tags, a plan
    ''' copy holds the cut list of the picked column: its bar number, diameter, sketch, cut length, count and weight.</summary>
    <Test>
    Public Sub TagOfPickedMembersDrawsTheirCutListTable()
        Dim doc = OpenProject()
        Dim uiDoc = New UIApplication(doc.Application).ActiveUIDocument
        Dim isEditTag As Boolean = False
        Dim typeName As String = ""
        uiDoc.Selection.QueuePicks(New ElementId(10))
        Dim picked = PublicClass.GetSelectIdList(doc, uiDoc, New List(Of Integer) From {BuiltInCategory.OST_StructuralFraming, BuiltInCategory.OST_StructuralColumns, BuiltInCategory.OST_StructuralFoundation})
        Using naming As New ModalFormDriver(Of ViewNameFrm)(Sub(f) Find(Of Button)(f, "Button1").PerformClick())
            PublicClass.GetViewConfigure(doc, "其它", typeName, isEditTag)
        End Using
        Using watcher As New MessageBoxWatcher()
            PublicClass.GetRebarData(picked.Select(Function(i) doc.GetElement(i)).ToList(), PublicClass.ThreeDViewData)
            PublicClass.CreateIntag(doc, uiDoc, picked, typeName, isEditTag, "", 0)
            Assert.That(watcher.Texts, [Is].Empty)
        End Using
        Assert.That(New FilteredElementCollector(doc).OfClass(GetType(IndependentTag)).GetElementCount(), [Is].EqualTo(1))
        Dim table = New FilteredElementCollector(doc).OfClass(GetType(ViewPlan)).Cast(Of View)().Single(Function(v) v.Id.IntegerValue <> 22)
        Assert.That(Notes(doc, table), [Is].EqualTo({"钢筋明细表", "构件名称", "钢筋编号", "规格", "钢筋简图(mm)", "下料长度(mm)", "根数", "总重(Kg)",
                                                    "500x500", "1", "16", "2900", "2900", "8", "36.64"}))
    End Sub

    ''' <summary>下料表's 导出DWG (RebarTable → ExportDWGEventHandlerClass, enumDwg 2) of the walls on F1: their cut list
    ''' is drawn on a plan view of its own, placed on a sheet and written into the chosen file's folder; then the plan
    ''' view is removed and a view that already held such a name (F1墙下料表) gets its name back, as it does when the
    ''' chosen level holds no such bars (F2) and nothing is exported.</summary>
    <Test>
    Public Sub CutListExportDwgRemovesItsViewsAndGivesBackTheNamesItMoved()
        Dim withPlans As New XElement(Model)
        withPlans.Add(<ViewFamilyType id="26" name="楼层平面" family="FloorPlan"/>, <TextNoteType id="27" name="2.5mm"/>,
                      <TextNoteType id="28" name="7mm"/>, <ViewPlan id="23" name="F1墙下料表" level="2"/>)
        Dim doc = OpenProject(withPlans)
        Dim frm As New RebarTable With {.doc = doc, .uidoc = New UIApplication(doc.Application).ActiveUIDocument}
        Using watcher As New MessageBoxWatcher()
            frm.Show()
        End Using
        frm.m_Handler.enumDwg = 2
        frm.m_Handler.titleList = New List(Of String) From {"构件名称", "钢筋编号", "规格", "下料长度(mm)", "根数", "总重(Kg)"}
        frm.m_Handler.getStyeList = New Dictionary(Of String, List(Of String)) From {{"F2", New List(Of String) From {"墙"}}}
        Using watcher As New MessageBoxWatcher()
            frm.m_Handler.Execute(New UIApplication(doc.Application))
            Assert.That(watcher.Texts, [Is].EqualTo({"当前表格无数据！"}))
        End Using
        Assert.That(doc.GetElement(New ElementId(23)).Name, [Is].EqualTo("F1墙下料表"), "no walls on F2: nothing to export")
        frm.m_Handler.getStyeList = New Dictionary(Of String, List(Of String)) From {{"F1", New List(Of String) From {"墙"}}}
        Dim target = Path.Combine(_folder, "图纸")
        Using watcher As New MessageBoxWatcher(), dialogs As New FileDialogDriver(target)
            frm.m_Handler.Execute(New UIApplication(doc.Application))
            Assert.That(watcher.Texts, [Is].Empty)
        End Using
        Assert.That(Directory.GetFiles(target, "*.dwg"), Has.Length.EqualTo(1))
        Assert.That(New FilteredElementCollector(doc).OfClass(GetType(ViewPlan)).Select(Function(v) v.Name), [Is].EquivalentTo({"一层结构平面", "F1墙下料表"}))
    End Sub

    ''' <summary>批量标注墙 (TagBathWallClass → BasePublicClass.BathLogo → LogoFrm; 批量标注柱/梁 take the same path with
    ''' their host classes): for the chosen level a 3D view named after it shows the walls of the chosen type and their
    ''' bars, each group of bars tagged, and a plan copy holds the cut list of both walls.</summary>
    <Test>
    Public Sub BatchTagWallsMakesTheLevelsViewTagsAndCutList()
        Dim doc = OpenProject()
        Using levels As New ModalFormDriver(Of LogoFrm)(Sub(f)
                                                             Dim tree = Find(Of DevExpress.XtraTreeList.TreeList)(f, "TreeList1")
                                                             ' 全部 › F1 › 墙200: the first level and its walls, no drawing
                                                             tree.Nodes(0).Nodes(0).Checked = True
                                                             tree.Nodes(0).Nodes(0).Nodes(0).Checked = True
                                                             Find(Of RadioButton)(f, "RadioButton2").Checked = True
                                                             Find(Of Button)(f, "BtnOK").PerformClick()
                                                         End Sub),
              watcher As New MessageBoxWatcher()
            BasePublicClass.BathLogo(doc, New UIApplication(doc.Application).ActiveUIDocument, New List(Of Integer) From {BuiltInCategory.OST_Walls}, "墙")
            If levels.Failure IsNot Nothing Then Throw levels.Failure
            Assert.That(watcher.Texts, [Is].Empty)
        End Using
        Dim view = New FilteredElementCollector(doc).OfClass(GetType(View3D)).Cast(Of View3D)().Single()
        Assert.That(view.Name, Does.StartWith("F1"))
        Assert.That({5, 6, 50, 51}.Select(Function(i) doc.GetElement(New ElementId(i)).IsHidden(view)), [Is].All.False)
        Assert.That({10, 52}.Select(Function(i) doc.GetElement(New ElementId(i)).IsHidden(view)), [Is].All.True)
        Dim tags = New FilteredElementCollector(doc).OfClass(GetType(IndependentTag)).Cast(Of IndependentTag)()
        Assert.That(tags.Select(Function(t) t.TaggedLocalElementId.IntegerValue), [Is].EquivalentTo({50, 51}))
        Dim table = New FilteredElementCollector(doc).OfClass(GetType(ViewPlan)).Cast(Of View)().Single(Function(v) v.Id.IntegerValue <> 22)
        Assert.That(Notes(doc, table).Skip(8), [Is].EqualTo({"墙200", "1", "16", "2700", "5000", "7700", "4", "48.6",
                                                            "墙200", "2", "16", "3000", "3000", "2", "9.46"}))
    End Sub
End Class
