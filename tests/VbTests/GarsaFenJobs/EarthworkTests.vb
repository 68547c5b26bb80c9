Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 015's 土方 (BaseTF) and 基坑开挖 (BaseJKKW) (the commands hold no licence check): the command opens its window,
''' whose 自动布置 digs every listed foundation with the window's settings (dig level 0, work face 300 mm, no slope for
''' a dig shallower than 1500 mm): a family of its own, made from the add-in's earthwork family file, placed for each
''' foundation and recorded on it, its type carrying the settings.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class EarthworkTests
    ''' <summary>A 2 x 1.5 m pad footing 600 mm deep under F1, of the class 独立基础 (the earthwork family is the add-in's shipped RFA\2019\CX土方.rfa).</summary>
    Private Function Model() As Document
        ' (the footing's level parameter as the host's Chinese interface names it, which the jobs read by name)
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F1" level="2" type="25"/>
                <Family id="9" name="独立基础" category="OST_StructuralFoundation">
                    <Symbol id="10" name="J-1">
                        <Param name="b" type="Length" value="2000"/><Param name="h" type="Length" value="1500"/><Param name="H" type="Length" value="600"/>
                    </Symbol>
                </Family>
                <FamilyInstance id="11" symbol="10" level="2" at="3000,2000,-600" rotation="0"><Param name="标高" type="ElementId" value="2"/></FamilyInstance>
            </Model>)
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "revit-props-" & Guid.NewGuid().ToString("N") & ".xml")
        Call <Properties>
                 <%= From c In {({"独立基础", "土方ID集合", "垫层ID集合"}),
                                ({"土方", "基础工作面宽", "土方放坡系数", "放坡起点", "放坡起点深度", "土壤类别", "所属构件"}),
                                ({"基坑开挖", "基础工作面宽", "土方放坡系数", "放坡起点", "放坡起点深度", "土壤类别", "所属构件"})}
                     Select <Params GUID=<%= Guid.NewGuid().ToString() %> NewGuid=<%= Guid.NewGuid().ToString() %> Name=<%= c(0) %>>
                                <Param Name="构件类型" Value=<%= c(0) %>/>
                                <%= From n In c.Skip(1) Select <Param Name=<%= n %> Value=""/> %>
                            </Params> %>
             </Properties>.Save(file)
        RevitDBOClass.NewInitProPerties(doc, file)
        Change(doc, Sub() RevitDBOClass.AddProperty(doc.GetElement(New ElementId(11)), RevitDBOClass.GetEntity("独立基础", doc)))
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(22)), View)
        FuncIxreVik.PubModule.doc = doc
        Return doc
    End Function

    ''' <summary>Runs the command and its window's 自动布置 with the window's settings (the dig level in m as given).</summary>
    Private Shared Sub Dig(command As IExternalCommand, Optional digLevel As String = "0")
        Assert.That(command.Execute(New ExternalCommandData(UIApplication.Session), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Dim form = OpenFormsNow().OfType(Of BaseTFForm)().Single()
        form.ComboBox5.Text = digLevel
        Try
            Using boxes As New MessageBoxWatcher()
                form.BtnAuto.PerformClick()
                Assert.That(boxes.Texts, [Is].Empty)
            End Using
        Finally
            form.Close()
        End Try
    End Sub

    ''' <summary>The earthwork placed for the footing: its family's name and its type's settings.</summary>
    Private Shared Function Dug(doc As Document) As FamilyInstance
        Dim made = New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance)).Cast(Of FamilyInstance)().Where(Function(f) f.Id.IntegerValue <> 11).ToList()
        Assert.That(made.Count, [Is].EqualTo(1))
        ' at the footing's centre, at the dig level
        Dim at = CType(made(0).Location, LocationPoint).Point
        Assert.That({at.X, at.Y, at.Z}.Select(Function(v) Math.Round(v / Mm)), [Is].EqualTo({3000, 2000, 0}))
        Assert.That(RevitDBOClass.GetProperValue(doc.GetElement(New ElementId(11)), doc, "土方ID集合"), [Is].EqualTo(made(0).Id.ToString()))
        Assert.That({"基础工作面宽", "土方放坡系数", "放坡起点", "所属构件"}.Select(Function(n) RevitDBOClass.GetProperValue(made(0).Symbol, doc, n)),
                    [Is].EqualTo({"300", "1:0.5", "1500", "11"}))
        Return made(0)
    End Function

    <Test>
    Public Sub Earthwork_AutoDigsAroundTheFooting()
        Dim doc = Model()
        Dig(New BaseTF())
        Dim e = Dug(doc)
        Assert.That(e.Symbol.Family.Name, [Is].EqualTo("TF11独立基础"))
        Assert.That(RevitDBOClass.GetProperValue(e.Symbol, doc, "构件类型"), [Is].EqualTo("土方"))
    End Sub

    <Test>
    Public Sub PitExcavation_AutoDigsAPitForTheFooting()
        Dim doc = Model()
        Dig(New BaseJKKW())
        Dim e = Dug(doc)
        Assert.That(e.Symbol.Name, [Is].EqualTo("JKKW"))
        Assert.That(RevitDBOClass.GetProperValue(e.Symbol, doc, "构件类型"), [Is].EqualTo("基坑开挖"))
    End Sub

    <Test>
    Public Sub Earthwork_AFootingAboveTheDigLevelIsListedNotDug()
        Dim doc = Model()
        Dig(New BaseTF(), "-1")
        Assert.That(New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance)).ToElementIds().Select(Function(i) i.IntegerValue), [Is].EqualTo({11}))
        ' the footing's bottom (-0.6 m) lies above the dig level: listed in the misplacement window
        Dim listed = OpenFormsNow().OfType(Of ComponentFunctionLib.MisplacementForm)().Single()
        Try
            Assert.That(listed.TreeView1.Nodes.Cast(Of Windows.Forms.TreeNode)().Select(Function(n) n.Text), [Is].EqualTo({"坑槽土方开挖底面高于开挖面"}))
        Finally
            listed.Close()
        End Try
    End Sub
End Class
