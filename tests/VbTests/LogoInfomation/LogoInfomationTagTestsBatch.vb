Imports System.Data.SqlServerCe
Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports LogoInfomation
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 068 LogoInfomation's rebar tags of the 其它/组合 kind (PublicClass's tag path) on a small model in the Revit stand-in,
''' with the project database the tag settings are kept in (Prj_TagInformation). The commands ask the rebar licence
''' first (GJCheckDog), which refuses here: the tests begin behind it, with what the command runs once it has passed.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class LogoInfomationTagBatchTests
    Private Shared ReadOnly Model As XElement =
        <Model version="2019">
            <Level id="2" name="F1" elevation="0"/>
            <Level id="3" name="F2" elevation="3000"/>
            <ViewPlan id="22" name="一层结构平面" level="2"/>
            <ViewFamilyType id="25" name="三维视图" family="ThreeDimensional"/>
            <TextNoteType id="21" name="3.5mm"/>
            <!-- the rebar tag family, found by its name (the stand-in has no rebar tag category) -->
            <Family id="30" name="钢筋标记1" category="OST_StructuralFramingTags"><Symbol id="31" name="数量类型和编号"/></Family>
            <WallType id="4" name="墙200" width="200"/>
            <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,0,0" to="6000,0,0"/></Wall>
            <Wall id="6" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,4000,0" to="6000,4000,0"/></Wall>
            <Wall id="7" type="4" baseLevel="3" baseOffset="0" height="3000"><Line from="0,0,3000" to="6000,0,3000"/></Wall>
            <Family id="8" name="矩形柱" category="OST_StructuralColumns">
                <Symbol id="9" name="500x500"><Param name="b" type="Length" value="500"/><Param name="h" type="Length" value="500"/></Symbol>
            </Family>
            <Column id="10" symbol="9" at="8000,0,0" rotation="0" baseLevel="2" baseOffset="0" topLevel="3" topOffset="0"/>
            <!-- four bars along the wall's foot and four up the column, each of its shape -->
            <RebarBarType id="40" name="16 HRB400" diameter="16"/>
            <RebarShape id="43" name="直"><Line from="0,0,0" to="6000,0,0"/></RebarShape>
            <RebarShape id="44" name="竖"><Line from="0,0,0" to="0,3000,0"/></RebarShape>
            <Rebar id="50" type="40" shape="43" host="5" at="0,0,100" count="4" spacing="100"/>
            <Rebar id="51" type="40" shape="44" host="10" at="-200,0,0" count="4" spacing="100"/>
        </Model>

    Private _folder As String
    Private _db As SqlDB.DbClass

    ''' <summary>The project database with the tables the tags and their cut list keep their settings, numbers and
    ''' sketches in, handed on as the add-in does (InitClass), the rebar standard in its system folder with the rebar
    ''' engine started on it, and the add-in's shared document (its start sets it to the active one, AddInStartTests).</summary>
    Private Function OpenProject() As Document
        Dim doc As Document = Open(Model)
        _folder = Path.Combine(Path.GetTempPath(), "logo-tagb-" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(Path.Combine(_folder, "GjConfig"))
        File.WriteAllText(Path.Combine(_folder, "GjConfig", "钢筋比重.xml"),
            <root><criterion><Params Classify="1" Caption="普通钢筋"><Param Name="16" default="1.578"/></Params></criterion></root>.ToString())
        Dim dbFile = Path.Combine(_folder, "MainDB.sdf")
        Using engine As New SqlCeEngine("Data Source=" & dbFile)
            engine.CreateDatabase()
        End Using
        _db = New SqlDB.DbClass()
        _db.DbLogin(dbFile, "")
        For Each table In LogoInfomationBarShapeCutListTests.CutListTables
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
        FuncIxreVik.PubModule.doc = Nothing
        SqlDbOperating.SqlPublicModule.g_db = Nothing
        If _db IsNot Nothing Then _db.Dispose()
        _db = Nothing
        If _folder IsNot Nothing Then Directory.Delete(_folder, True)
        _folder = Nothing
    End Sub

    Private Shared Function Find(Of T As Control)(owner As Control, name As String) As T
        Return CType(owner.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>Asserts the tag view: active, showing what is shown and hiding the rest, the bars solid and unobscured,
    ''' the group of bars tagged with the rebar tag type, its kind as the note and its number of bars as the mark.</summary>
    Private Shared Sub AssertTagView(doc As Document, view As View3D, shown As Integer(), hidden As Integer(), bar As Rebar, kind As String)
        Assert.That(New UIApplication(doc.Application).ActiveUIDocument.ActiveView.Id, [Is].EqualTo(view.Id))
        Assert.That(shown.Select(Function(i) doc.GetElement(New ElementId(i)).IsHidden(view)), [Is].All.False)
        Assert.That(hidden.Select(Function(i) doc.GetElement(New ElementId(i)).IsHidden(view)), [Is].All.True)
        Assert.That({bar.IsSolidInView(view), bar.IsUnobscuredInView(view)}, [Is].All.True)
        Dim tag = New FilteredElementCollector(doc).OfClass(GetType(IndependentTag)).Cast(Of IndependentTag)().Single()
        Assert.That({tag.TaggedLocalElementId, tag.OwnerViewId, tag.GetTypeId()}, [Is].EqualTo({bar.Id, view.Id, New ElementId(31)}))
        Assert.That({bar.LookupParameter("注释").AsString(), bar.LookupParameter("标记").AsString()}, [Is].EqualTo({kind, "4"}))
    End Sub

    ''' <summary>批量标注 by type (TagBathCompoundClass → CompoundTag → PublicClass.BathLogo → LogoFrm; 批量标注板 and
    ''' 其它 take the same path with their categories): for each chosen level a 3D view named after the level and the
    ''' set drawing name shows only that level's members of the chosen kind and their bars, each group of bars tagged.</summary>
    <Test>
    Public Sub BatchTagMakesAViewOfEachChosenLevelsMembersAndTheirBars()
        Dim doc = OpenProject()
        Dim bar = CType(doc.GetElement(New ElementId(50)), Rebar)
        _db.SqlParameters.Clear()
        _db.SqlParameters.Add("其它")
        _db.SqlParameters.Add("墙筋标注")
        Assert.That(_db.ExecSQLPara("insert into Prj_TagInformation values(?,?)", True, ""), [Is].True)
        Dim compound As New CompoundTag
        Using New ModalFormDriver(Of CompoundTag)(Sub(f)
                                                      f.CheckedListBox1.SetItemChecked(f.CheckedListBox1.Items.IndexOf("墙"), True)
                                                      f.AcceptButton.PerformClick()
                                                  End Sub)
            compound.ShowDialog()
        End Using
        Using levels As New ModalFormDriver(Of LogoFrm)(Sub(f)
                                                             Dim tree = Find(Of DevExpress.XtraTreeList.TreeList)(f, "TreeList1")
                                                             ' 全部 › F1 › 墙200: the first level and its walls, no drawing
                                                             tree.Nodes(0).Nodes(0).Checked = True
                                                             tree.Nodes(0).Nodes(0).Nodes(0).Checked = True
                                                             Find(Of RadioButton)(f, "RadioButton2").Checked = True
                                                             Find(Of Button)(f, "BtnOK").PerformClick()
                                                         End Sub),
              watcher As New MessageBoxWatcher()
            PublicClass.BathLogo(doc, New UIApplication(doc.Application).ActiveUIDocument, compound.typeIdList, "其它")
            If levels.Failure IsNot Nothing Then Throw levels.Failure
            Assert.That(watcher.Texts, [Is].Empty)
        End Using
        Dim view = New FilteredElementCollector(doc).OfClass(GetType(View3D)).Cast(Of View3D)().Single()
        Assert.That(view.Name, [Is].EqualTo("F1墙筋标注1"))
        AssertTagView(doc, view, {5, 6, bar.Id.IntegerValue}, {7, 10}, bar, "纵筋")
    End Sub

    ''' <summary>标注 of picked members (TagCompoundClass → PublicClass.GetSelectIdList, ViewNameFrm, GetRebarData,
    ''' CreateIntag; 标注其它 takes the same path with its categories, 标注板 the same without GetRebarData): the picked column and its bars in a 3D view named
    ''' as the settings propose (their defaults are written on first use), its bars tagged.</summary>
    <Test>
    Public Sub TagOfPickedMembersMakesAViewOfThemAndTheirBars()
        Dim doc = OpenProject()
        Dim bar = CType(doc.GetElement(New ElementId(51)), Rebar)
        Dim uiDoc = New UIApplication(doc.Application).ActiveUIDocument
        Dim isEditTag As Boolean = False
        Dim typeName As String = ""
        uiDoc.Selection.QueuePicks(New ElementId(10))
        Dim picked = PublicClass.GetSelectIdList(doc, uiDoc, New List(Of Integer) From {BuiltInCategory.OST_StructuralFraming, BuiltInCategory.OST_StructuralColumns, BuiltInCategory.OST_StructuralFoundation})
        Using naming As New ModalFormDriver(Of ViewNameFrm)(Sub(f) Find(Of Button)(f, "Button1").PerformClick())
            PublicClass.GetViewConfigure(doc, "其它", typeName, isEditTag)
            Assert.That(naming.Seen, [Is].True)
        End Using
        Assert.That(typeName, [Is].EqualTo("结构标注图1"))
        Using watcher As New MessageBoxWatcher()
            PublicClass.GetRebarData(picked.Select(Function(i) doc.GetElement(i)).ToList(), PublicClass.ThreeDViewData)
            PublicClass.CreateIntag(doc, uiDoc, picked, typeName, isEditTag, "", 0)
            Assert.That(watcher.Texts, [Is].Empty)
        End Using
        Dim view = New FilteredElementCollector(doc).OfClass(GetType(View3D)).Cast(Of View3D)().Single()
        Assert.That(view.Name, [Is].EqualTo("结构标注图1"))
        AssertTagView(doc, view, {10, bar.Id.IntegerValue}, {5, 6, 7}, bar, "纵筋")
    End Sub
End Class
