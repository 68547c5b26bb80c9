Imports System.Data.SqlServerCe
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports NewUserControlProjectGongJinag

''' <summary>
''' 015's 构件分类 commands (ChangeElemTypeClass for the civil components, ChangeElemTypeJZClass for the home-finishing
''' ones): the one preselected component of the command's categories opens 045's classification window, whose
''' 应用 gives the component's type and its instances the class chosen from the project database's groups.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ChangeElemTypeCommandTests
    Private _folder As String
    Private _db As SqlDB.DbClass
    Private _sysPath As String

    <SetUp>
    Public Sub ProjectDatabase()
        _folder = IO.Path.Combine(IO.Path.GetTempPath(), "gf-class-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(_folder)
        Dim file = IO.Path.Combine(_folder, "MainDB.sdf")
        Using engine As New SqlCeEngine("Data Source=" & file)
            engine.CreateDatabase()
        End Using
        _db = New SqlDB.DbClass()
        _db.DbLogin(file, "")
        For Each stmt In {"create table pub_cpt_type (id int, cpttype nvarchar(50))",
                          "insert into pub_cpt_type values (2, '柱')", "insert into pub_cpt_type values (5, '家具')",
                          "create table pub_cpt_class (id int, pid int, typename nvarchar(50))",
                          "insert into pub_cpt_class values (20, 2, '框架柱')", "insert into pub_cpt_class values (21, 2, '构造柱')",
                          "insert into pub_cpt_class values (50, 5, '柜')"}
            _db.SqlParameters.Clear()
            If Not _db.ExecSQLPara(stmt, True, "") Then Throw New InvalidOperationException(stmt)
        Next
        SqlDbOperating.SqlPublicModule.g_db = _db
        _sysPath = PubModule.SysPath
        Call New NewUserControlProjectGongJinag.InitClass().Init(_folder & "\")
    End Sub

    <TearDown>
    Public Sub Close()
        PubModule.TJElem.Clear()
        PubModule.JZElem.Clear()
        SqlDbOperating.SqlPublicModule.g_db = Nothing
        _db.Dispose()
        Call New NewUserControlProjectGongJinag.InitClass().Init(_sysPath)
    End Sub

    ''' <summary>Runs the command on the preselected element and applies group and class in the window it opens.</summary>
    Private Shared Sub Classify(command As IExternalCommand, doc As Document, id As Integer, group As String, className As String)
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        data.Application.ActiveUIDocument.Selection.SetElementIds(New List(Of ElementId) From {New ElementId(id)})
        Using boxes As New MessageBoxWatcher()
            Assert.That(command.Execute(data, "", Nothing), [Is].EqualTo(Result.Succeeded))
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
        Dim form = OpenFormsNow().OfType(Of ChangeElemTypeFrm)().Single()
        Try
            form.ComboBox1.SelectedItem = group
            form.ComboBox2.SelectedItem = className
            form.Button1.PerformClick()
            Assert.That(form.Label5.Text, [Is].EqualTo("分类成功"))
        Finally
            form.Close()
            form.Dispose()
        End Try
    End Sub

    <Test>
    Public Sub ChangeElemType_ClassifiesThePreselectedColumnAndItsType()
        Dim doc As Document = NewUserControlModels.Open()
        PubModule.TJElem.Add(CInt(BuiltInCategory.OST_StructuralColumns))
        Classify(New ChangeElemTypeClass(), doc, NewUserControlModels.Column, "柱", "框架柱")
        Dim col As Element = doc.GetElement(New ElementId(NewUserControlModels.Column))
        Assert.That({RevitDBOClass.GetProperValue(doc.GetElement(col.GetTypeId()), doc, "构件类型"), RevitDBOClass.GetProperValue(col, doc, "构件类型")},
                    [Is].EqualTo({"框架柱", "框架柱"}))
    End Sub

    <Test>
    Public Sub ChangeElemTypeJZ_ClassifiesThePreselectedFurnitureInTheHomeGroups()
        Dim doc As Document = RevitModels.Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <Family id="3" name="柜子" category="OST_Furniture"><Symbol id="4" name="1200"/></Family>
                <FamilyInstance id="5" symbol="4" level="2" at="0,0,0"/>
                <TextNoteType id="21" name="明细表默认">
                    <Param builtIn="TEXT_SIZE" type="Length" value="3.5"/>
                    <Param builtIn="TEXT_FONT" type="Text" value="仿宋"/>
                    <Param builtIn="TEXT_BOX_VISIBILITY" type="Integer" value="0"/>
                    <Param builtIn="TEXT_STYLE_ITALIC" type="Integer" value="0"/>
                    <Param builtIn="TEXT_WIDTH_SCALE" type="Number" value="1"/>
                </TextNoteType>
            </Model>)
        Dim props As String = IO.Path.Combine(_folder, "props.xml")
        Call <Properties>
                 <Params GUID="d4f2e3d4-0000-0000-0000-000000000101" NewGuid="d4f2e3d4-0000-0000-0000-000000000102" Name="柜">
                     <Param Name="构件类型" Value="柜"/>
                 </Params>
                 <Params GUID="d4f2e3d4-0000-0000-0000-000000000103" NewGuid="d4f2e3d4-0000-0000-0000-000000000104" Name="墙体材质类型">
                     <Param Name="构件类型" Value="墙体材质类型"/><Param Name="砼墙材质" Value=""/><Param Name="砌体墙材质" Value=""/><Param Name="栏板材质" Value=""/>
                 </Params>
             </Properties>.Save(props)
        RevitDBOClass.NewInitProPerties(doc, props)
        PubModule.JZElem.Add(CInt(BuiltInCategory.OST_Furniture))
        Classify(New ChangeElemTypeJZClass(), doc, 5, "家具", "柜")
        Dim item As Element = doc.GetElement(New ElementId(5))
        Assert.That({RevitDBOClass.GetProperValue(doc.GetElement(New ElementId(4)), doc, "构件类型"), RevitDBOClass.GetProperValue(item, doc, "构件类型")},
                    [Is].EqualTo({"柜", "柜"}))
    End Sub
End Class
