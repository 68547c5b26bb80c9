Imports System.Data.SqlServerCe
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports NewUserControlProjectGongJinag
Imports NewUserControlProjectLorleRel
Imports VbTests.NewUserControlModels

''' <summary>
''' 045 ChangeElemTypeFrm, the 构件分类 dialog that 015's ChangeElemTypeClass opens for one picked component: it offers
''' the component groups and their classes of the project database (pub_cpt_type / pub_cpt_class), and 应用 gives the
''' component's type and every instance of it the chosen class through its external event.
''' </summary>
<TestFixture>
Public Class ChangeElemTypeTests
    Private _folder As String
    Private _db As SqlDB.DbClass
    Private _sysPath As String

    <SetUp>
    Public Sub ProjectDatabase()
        _folder = IO.Path.Combine(IO.Path.GetTempPath(), "nuc-class-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(_folder)
        Dim file = IO.Path.Combine(_folder, "MainDB.sdf")
        Using engine As New SqlCeEngine("Data Source=" & file)
            engine.CreateDatabase()
        End Using
        _db = New SqlDB.DbClass()
        _db.DbLogin(file, "")
        For Each stmt In {"create table pub_cpt_type (id int, cpttype nvarchar(50))",
                         "insert into pub_cpt_type values (1, '基础')", "insert into pub_cpt_type values (2, '柱')", "insert into pub_cpt_type values (3, '梁')",
                         "insert into pub_cpt_type values (4, '墙,栏板(杆)')",
                         "create table pub_cpt_class (id int, pid int, typename nvarchar(50))",
                         "insert into pub_cpt_class values (10, 1, '独立基础')", "insert into pub_cpt_class values (20, 2, '框架柱')",
                         "insert into pub_cpt_class values (21, 2, '构造柱')", "insert into pub_cpt_class values (30, 3, '框架梁')",
                         "insert into pub_cpt_class values (40, 4, '砌体内墙')", "insert into pub_cpt_class values (41, 4, '栏板')"}
            _db.SqlParameters.Clear()
            If Not _db.ExecSQLPara(stmt, True, "") Then Throw New InvalidOperationException(stmt)
        Next
        SqlDbOperating.SqlPublicModule.g_db = _db
        ChangeElemTypeFrm.m_WallMaterial = Nothing   ' the dialog keeps the last material chosen in the session
        ' the add-in's per-project start: the part reads the connected project's classes afresh
        _sysPath = PubModule.SysPath
        Call New NewUserControlProjectGongJinag.InitClass().Init(_folder & "\")
    End Sub

    <TearDown>
    Public Sub Close()
        PubModule.TJElem.Clear()
        SqlDbOperating.SqlPublicModule.g_db = Nothing
        _db.Dispose()
        Call New NewUserControlProjectGongJinag.InitClass().Init(_sysPath)
    End Sub

    <Test>
    Public Sub ApplyingAClass_ClassifiesTheTypeAndItsInstances()
        Dim doc As Document = Open()
        Dim ui As New UIApplication(doc.Application)
        Dim col As Element = doc.GetElement(New ElementId(Column))
        Dim type = DirectCast(doc.GetElement(col.GetTypeId()), ElementType)
        Using form As New ChangeElemTypeFrm()
            form.ints = New List(Of Integer) From {CInt(BuiltInCategory.OST_StructuralColumns)}
            form.init(ChangeElemTypeFrm.GetTypeName(""), doc, "", col, New Collection(), Nothing, New ExternalCommandData(ui), type, ui)
            form.ComboBox1.SelectedItem = "柱"
            Assert.That(form.ComboBox2.Items.Cast(Of String), [Is].EqualTo({"", "框架柱", "构造柱"}))
            Assert.That(ChangeElemTypeFrm.GetTypeName("构造柱"), [Is].EqualTo("柱"))
            form.ComboBox2.SelectedItem = "框架柱"
            form.Show()
            form.Button1.PerformClick()
            Assert.That({RevitDBOClass.GetProperValue(type, doc, "构件类型"), RevitDBOClass.GetProperValue(col, doc, "构件类型")},
                        [Is].EqualTo({"框架柱", "框架柱"}))
            Assert.That(form.Label5.Text, [Is].EqualTo("分类成功"))
        End Using
    End Sub

    ''' <summary>
    ''' A wall class takes the material chosen from the model's wall-material lists (made with the defaults when the
    ''' model has none); with none chosen the class's default material is stored, as "prefix-material".
    ''' </summary>
    <Test>
    Public Sub WallClasses_StoreTheChosenMaterialOrTheClassDefault()
        Dim doc As Document = RevitModels.Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/><Level id="3" name="F2" elevation="3000"/>
                <WallType id="7" name="200" width="200"/>
                <Wall id="8" type="7" baseLevel="2" topLevel="3" from="0,0,0" to="6000,0,0"/>
                <Wall id="9" type="7" baseLevel="2" topLevel="3" from="0,4000,0" to="6000,4000,0"/>
                <TextNoteType id="21" name="明细表默认">
                    <Param builtIn="TEXT_SIZE" type="Length" value="3.5"/>
                    <Param builtIn="TEXT_FONT" type="Text" value="仿宋"/>
                    <Param builtIn="TEXT_BOX_VISIBILITY" type="Integer" value="0"/>
                    <Param builtIn="TEXT_STYLE_ITALIC" type="Integer" value="0"/>
                    <Param builtIn="TEXT_WIDTH_SCALE" type="Number" value="1"/>
                </TextNoteType>
            </Model>)
        RevitModels.ShippedPropertyClasses(doc)
        Dim ui As New UIApplication(doc.Application)
        Dim wall As Element = doc.GetElement(New ElementId(8))
        Dim type = DirectCast(doc.GetElement(New ElementId(7)), ElementType)
        Dim materials = Function() {type, wall, doc.GetElement(New ElementId(9))}.Select(Function(e) RevitDBOClass.GetPropertyValue(e, "墙体材质", doc))
        Using boxes As New MessageBoxWatcher(), form As New ChangeElemTypeFrm()
            form.init("墙,栏板(杆)", doc, "", wall, New Collection(), Nothing, New ExternalCommandData(ui), type, ui)
            form.Show()
            form.ComboBox2.SelectedItem = "砌体内墙"
            Assert.That(form.ComboBox3.Items.Cast(Of String), [Is].EqualTo({"普通砖", "加气砼"}))
            form.Button1.PerformClick()
            Assert.That(materials(), [Is].EqualTo({"砌体墙-普通砖", "砌体墙-普通砖", "砌体墙-普通砖"}))
            form.ComboBox3.SelectedItem = "加气砼"
            form.Button1.PerformClick()
            Assert.That(materials(), [Is].EqualTo({"砌体墙-加气砼", "砌体墙-加气砼", "砌体墙-加气砼"}))
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
    End Sub

    ''' <summary>
    ''' A wall without a stored material is shown without a material list: 应用 stores its class's default, not the
    ''' material chosen for another wall earlier in the session.
    ''' </summary>
    <Test>
    Public Sub AWallWithoutMaterial_TakesTheClassDefaultNotTheLastChosenMaterial()
        Dim doc As Document = RevitModels.Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/><Level id="3" name="F2" elevation="3000"/>
                <WallType id="7" name="200" width="200"/><WallType id="17" name="100" width="100"/>
                <Wall id="8" type="7" baseLevel="2" topLevel="3" from="0,0,0" to="6000,0,0"/>
                <Wall id="18" type="17" baseLevel="2" topLevel="3" from="0,4000,0" to="6000,4000,0"/>
                <TextNoteType id="21" name="明细表默认">
                    <Param builtIn="TEXT_SIZE" type="Length" value="3.5"/>
                    <Param builtIn="TEXT_FONT" type="Text" value="仿宋"/>
                    <Param builtIn="TEXT_BOX_VISIBILITY" type="Integer" value="0"/>
                    <Param builtIn="TEXT_STYLE_ITALIC" type="Integer" value="0"/>
                    <Param builtIn="TEXT_WIDTH_SCALE" type="Number" value="1"/>
                </TextNoteType>
            </Model>)
        RevitModels.ShippedPropertyClasses(doc)
        Dim ui As New UIApplication(doc.Application)
        Dim parapet As Element = doc.GetElement(New ElementId(18))
        Using boxes As New MessageBoxWatcher()
            Using form As New ChangeElemTypeFrm()
                form.init("墙,栏板(杆)", doc, "", doc.GetElement(New ElementId(8)), New Collection(), Nothing, New ExternalCommandData(ui), DirectCast(doc.GetElement(New ElementId(7)), ElementType), ui)
                form.Show()
                form.ComboBox2.SelectedItem = "砌体内墙"
                form.ComboBox3.SelectedItem = "加气砼"
                form.Button1.PerformClick()
            End Using
            Using form As New ChangeElemTypeFrm()
                form.init("墙,栏板(杆)", doc, "栏板", parapet, New Collection(), Nothing, New ExternalCommandData(ui), DirectCast(doc.GetElement(New ElementId(17)), ElementType), ui)
                form.Show()
                Assert.That(form.ComboBox3.Enabled, [Is].False)
                form.Button1.PerformClick()
            End Using
            Assert.That(RevitDBOClass.GetPropertyValue(parapet, "墙体材质", doc), [Is].EqualTo("栏板-栏板"))
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
    End Sub

    ''' <summary>
    ''' The classification window (what PromptWindow.ComponentTip opens when the calculation commands meet unclassified
    ''' components): its tree holds the groups and classes of the project database, classified types are listed under
    ''' their group and the rest wait in the project's unclassified list, where 未分类构件 gives them a class.
    ''' </summary>
    <Test>
    Public Sub ComponentTip_OpensTheWindowWithTheDatabaseClassesAndTheProjectsComponents()
        Dim doc As Document = Open()
        IO.Directory.CreateDirectory(IO.Path.Combine(_folder, "PropertyConfig"))
        Call <规则><Item name="柱"><Rule name="构造柱" tag=""/></Item></规则>.Save(IO.Path.Combine(_folder, "PropertyConfig", "GJXY.xml"))
        For Each stmt In {"create table prj_project (qdkname nvarchar(50))", "insert into prj_project values ('国标清单')"}
            _db.SqlParameters.Clear()
            _db.ExecSQLPara(stmt, True, "")
        Next
        Classify(doc, 9, "框架柱")
        ' the civil-works categories (017's CheckClassNameFrm fills them); components of any other category belong to
        ' the installation product and are listed nowhere
        PubModule.TJElem.AddRange({CInt(BuiltInCategory.OST_StructuralFraming), CInt(BuiltInCategory.OST_StructuralColumns)})
        RevitModels.Change(doc, Sub() doc.Add(New ViewFamilyType(ViewFamily.ThreeDimensional)))   ' the window looks through a 3D view
        ' ComponentTip's steps (New MainForm, InitData, Show). Mono's TreeView makes its handle when InitData expands the
        ' tree, and then selects the first node at once (Windows waits for Show), before the window has its data; the
        ' tree is held in an update while InitData runs so that the selection comes when Windows makes it.
        Using window As New MainForm()
            window.TreeView1.BeginUpdate()
            window.InitData(doc)
            window.TreeView1.EndUpdate()
            window.Show()
            Dim groups = window.TreeView1.Nodes(0).Nodes.Cast(Of TreeNode)()
            Assert.That(groups.Select(Function(g) g.Text), [Is].EqualTo({"基础", "柱", "梁", "墙,栏板(杆)"}))
            Assert.That(groups(1).Nodes.Cast(Of TreeNode)().Select(Function(c) c.Text), [Is].EqualTo({"框架柱", "构造柱"}))
            Assert.That(DirectCast(window.m_DataList("柱"), Collection).Cast(Of ElemInfo)().Select(Function(i) i.ElemId.IntegerValue & i.ClassName),
                        [Is].EqualTo({"9框架柱"}))
            Assert.That(window.m_NoDataList.Single().m_DataListId.Select(Function(i) i.IntegerValue), [Is].EqualTo({7}))

            Using dialog As New ModalFormDriver(Of NoDataListForm)(Sub(f)
                                                                        Assert.That(f.DataGridView1.Rows.Count, [Is].EqualTo(1))
                                                                        f.DataGridView1.Rows(0).Selected = True
                                                                        f.ComboBox1.SelectedItem = "梁"
                                                                        f.ComboBox2.SelectedItem = "框架梁"
                                                                        f.Button1.PerformClick()
                                                                        Assert.That(f.DataGridView1.Rows.Count, [Is].EqualTo(0))
                                                                    End Sub)
                window.Button7.PerformClick()
                If dialog.Failure IsNot Nothing Then Throw dialog.Failure
                Assert.That(dialog.Seen)
            End Using
            Assert.That(window.m_NoDataList.Single().m_DataListId, [Is].Empty)
            Assert.That(DirectCast(window.m_DataList("梁"), Collection).Cast(Of ElemInfo)().Select(Function(i) i.ElemId.IntegerValue & i.ClassName),
                        [Is].EqualTo({"7框架梁"}))
        End Using
    End Sub

    ''' <summary>
    ''' On a host model with a loaded link the window also collects the link's components, from the link's file opened on
    ''' its own while the link is unloaded; the link is loaded again afterwards, so it still shows its model and the window
    ''' lists it among the linked models. 确定, which refreshes the data through the external event, leaves it loaded too.
    ''' </summary>
    <Test>
    Public Sub ComponentTip_OnAModelWithALink_LeavesTheLinkLoaded()
        IO.Directory.CreateDirectory(IO.Path.Combine(_folder, "PropertyConfig"))
        Call <规则><Item name="柱"><Rule name="构造柱" tag=""/></Item></规则>.Save(IO.Path.Combine(_folder, "PropertyConfig", "GJXY.xml"))
        For Each stmt In {"create table prj_project (qdkname nvarchar(50))", "insert into prj_project values ('国标清单')"}
            _db.SqlParameters.Clear()
            _db.ExecSQLPara(stmt, True, "")
        Next
        Dim linked As String = IO.Path.Combine(_folder, "linked.xml")
        Call <Model version="2019"><Level id="2" name="F1" elevation="0"/><ViewFamilyType id="3" family="ThreeDimensional"/></Model>.Save(linked)
        Dim doc As Document = RevitModels.Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <ViewFamilyType id="3" family="ThreeDimensional"/>
                <RevitLinkType id="20" name="linked.xml" path=<%= linked %>/>
                <RevitLinkInstance id="21" type="20"/>
            </Model>)
        Dim link = DirectCast(doc.GetElement(New ElementId(21)), RevitLinkInstance)
        Using window As New MainForm()
            window.TreeView1.BeginUpdate()
            window.InitData(doc)
            window.TreeView1.EndUpdate()
            window.Show()
            Assert.That(link.GetLinkDocument(), [Is].Not.Null)
            Assert.That(window.ClassLinkDocs.Select(Function(l) l.linkDoc.PathName), [Is].EqualTo({link.GetLinkDocument().PathName}))
            Assert.That(MainForm.m_AllElems.Contains(linked.Replace("/", "\")))
            window.Button3.PerformClick()
            Assert.That(link.GetLinkDocument(), [Is].Not.Null)
        End Using
    End Sub
End Class
