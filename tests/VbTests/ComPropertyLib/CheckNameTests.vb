Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NUnit.Framework

''' <summary>
''' 017's 构件名称检查 (CheckNameCmd, civil; AZCheckNameCmd, installation; no licence check) on a model of the Revit
''' stand-in: the window loads the naming rules (civil: PropertyConfig\GJXY.xml; installation: the encrypted
''' 晨曦安装属性设置new.xml), the civil and decoration category lists (TJOST.xml, JZOST.xml) into 045's PubModule,
''' and finds the placed types through a temporary 3D view that it deletes again. The add-in ships these files (045,
''' 010, 017: no rule and no category in them); a test that needs rules writes its own over them and puts the shipped
''' ones back. The rows it lists are filtered by the host's (Chinese) category names.
''' </summary>
<TestFixture>
Public Class CheckNameTests
    Private _doc As Document
    Private _data As ExternalCommandData
    Private _dir As String
    Private _written As New List(Of String)
    Private _shipped As New Dictionary(Of String, Byte())

    <SetUp>
    Public Sub OpenModel()
        _dir = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(ComPropertyLib.CheckClassNameFrm).Assembly.Location), "PropertyConfig")
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "chk-" & Guid.NewGuid().ToString("N") & ".xml")
        _written.Add(file)
        Call <Model version="2019">
                 <Level id="2" name="F1" elevation="0"/><Level id="3" name="F2" elevation="3000"/>
                 <ViewFamilyType id="9" name="三维视图" family="ThreeDimensional"/>
                 <WallType id="4" name="砖墙200" width="200"/>
                 <Wall id="5" type="4" baseLevel="2" topLevel="3" baseOffset="0" topOffset="0"><Line from="0,0,0" to="6000,0,0"/></Wall>
             </Model>.Save(file)
        Dim app As New Application("2019")
        _doc = app.OpenDocumentFile(file)
        _data = New ExternalCommandData(New UIApplication(app))
        FuncIxreVik.PubModule.doc = _doc
    End Sub

    <TearDown>
    Public Sub CloseAll()
        For Each f In OpenFormsNow().OfType(Of ComPropertyLib.CheckClassNameFrm)().ToList()
            f.Close()
        Next
        For Each f In _written
            If IO.File.Exists(f) Then IO.File.Delete(f)
        Next
        For Each kv In _shipped
            IO.File.WriteAllBytes(kv.Key, kv.Value)
        Next
        _shipped.Clear()
    End Sub

    ''' <summary>The path of a file the add-in ships beside it, which the test then writes its own over (put back after).</summary>
    Private Function Own(name As String) As String
        Dim path As String = IO.Path.Combine(_dir, name)
        _shipped.Add(path, IO.File.ReadAllBytes(path))
        Return path
    End Function

    Private Sub Write(name As String, xml As XElement)
        xml.Save(Own(name))
    End Sub

    Private Function Run(cmd As IExternalCommand) As ComPropertyLib.CheckClassNameFrm
        Dim views = New FilteredElementCollector(_doc).OfClass(GetType(View3D)).Count()
        Using boxes As New MessageBoxWatcher()
            Assert.That(cmd.Execute(_data, "", Nothing), [Is].EqualTo(Result.Succeeded))
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
        ' the temporary 3D view is gone again
        Assert.That(New FilteredElementCollector(_doc).OfClass(GetType(View3D)).Count(), [Is].EqualTo(views))
        Return OpenFormsNow().OfType(Of ComPropertyLib.CheckClassNameFrm)().Single()
    End Function

    <Test>
    Public Sub CivilCheckOpensOnTheShippedFilesWithThePlacedTypes()
        Dim frm = Run(New ComPropertyLib.CheckNameCmd())
        Assert.That(frm.CheckType, [Is].EqualTo("土建"))
        Assert.That(frm.m_dicXmlKeyRule, [Is].Empty)
        Assert.That(NewUserControlProjectGongJinag.PubModule.TJElem, [Is].Empty)
        Assert.That(frm.TaesList.Select(Function(t) t.TypeId.IntegerValue), [Is].EqualTo({4}))
    End Sub

    <Test>
    Public Sub InstallationCheckOpensOnTheShippedKeywordTable()
        Dim frm = Run(New ComPropertyLib.AZCheckNameCmd())
        Assert.That(frm.CheckType, [Is].EqualTo("安装"))
        Assert.That(frm.m_dicXmlKeyRule, [Is].Empty)
        Assert.That(frm.AllClassNames, [Is].Empty)
    End Sub

    <Test>
    Public Sub CivilCheckLoadsTheRulesAndCategoryListsAndFindsThePlacedTypes()
        Write("GJXY.xml", <Rules>
                              <Rule name="墙"><Item name="砖墙" tag="砖,墙"/><Item name="砼墙" tag="砼,墙;混凝土,墙"/></Rule>
                          </Rules>)
        ' a number that names no category is dropped; names and numbers that do are kept
        Write("TJOST.xml", <Osts><Ost value="OST_Walls"/><Ost value=<%= CInt(BuiltInCategory.OST_Floors).ToString() %>/><Ost value="12345"/></Osts>)
        Write("JZOST.xml", <Osts><Ost value="OST_Doors"/></Osts>)
        Dim frm = Run(New ComPropertyLib.CheckNameCmd())
        Assert.That(frm.CheckType, [Is].EqualTo("土建"))
        Assert.That(frm.m_dicXmlKeyRule("墙")("砼墙"), [Is].EqualTo("砼,墙;混凝土,墙"))
        Assert.That(frm.AllClassNames, [Is].EqualTo({"砖墙", "砼墙"}))
        Assert.That(NewUserControlProjectGongJinag.PubModule.TJElem, [Is].EqualTo({CInt(BuiltInCategory.OST_Walls), CInt(BuiltInCategory.OST_Floors)}))
        Assert.That(NewUserControlProjectGongJinag.PubModule.JZElem, [Is].EqualTo({CInt(BuiltInCategory.OST_Doors)}))
        Assert.That(frm.TaesList.Select(Function(t) t.TypeId.IntegerValue), [Is].EqualTo({4}))
        Assert.That(frm.TaesList.Single().Elems.Count, [Is].EqualTo(1))
    End Sub

    <Test>
    Public Sub InstallationCheckReadsTheEncryptedKeywordTableWithTheLaterOfTwoNamesKept()
        Dim conv = <AZConfig><ClassificationKeyConvert>
                                 <Item Speciality="给排水" Name="镀锌钢管" KeyWord="镀锌"/>
                                 <Item Speciality="给排水" Name="镀锌钢管" KeyWord="镀锌,钢管"/>
                                 <Item Speciality="电气" Name="桥架" KeyWord="桥架"/>
                             </ClassificationKeyConvert></AZConfig>
        Dim xml As New Xml.XmlDocument()
        xml.LoadXml(conv.ToString())
        PeltaTia.XmlHelp.SaveEncryptContent(Own("晨曦安装属性设置new.xml"), xml)
        Dim frm = Run(New ComPropertyLib.AZCheckNameCmd())
        Assert.That(frm.CheckType, [Is].EqualTo("安装"))
        Assert.That(frm.m_dicXmlKeyRule.Keys, [Is].EqualTo({"给排水", "电气"}))
        Assert.That(frm.m_dicXmlKeyRule("给排水")("镀锌钢管"), [Is].EqualTo("镀锌,钢管"))
        Assert.That(frm.AllClassNames, [Is].EqualTo({"镀锌钢管", "桥架"}))
    End Sub
End Class
