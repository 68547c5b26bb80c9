Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NUnit.Framework

Namespace CADIntoLibTests

    ''' <summary>
    ''' 名称标记 (069 IndependentTagCreateCmd; its licence check refuses here, so the test runs what it runs once the check
    ''' has passed: the tag window, kept as the add-in's open window): ticking 结构柱 tags each structural column of the
    ''' plan's floor in the plan, at the column's centre (columns of other floors stay untagged); closing the window lets
    ''' the commands start again.
    ''' </summary>
    <TestFixture, Apartment(Threading.ApartmentState.STA)>
    Public Class IndependentTagTests
        <Test>
        Public Sub TickingStructuralColumnsTagsTheColumnsOfThePlansFloor()
            Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "tag-model-" & Guid.NewGuid().ToString("N") & ".xml")
            Call <Model version="2019">
                     <Level id="2" name="F1" elevation="0"/>
                     <Level id="3" name="F2" elevation="3000"/>
                     <Level id="4" name="F3" elevation="6000"/>
                     <ViewFamilyType id="13" name="楼层平面" family="FloorPlan"/>
                     <ViewPlan id="5" name="F1" level="2" type="13"/>
                     <Family id="6" name="矩形柱" category="OST_StructuralColumns">
                         <Symbol id="7" name="500x500"><Param name="b" type="Length" value="500"/><Param name="h" type="Length" value="500"/></Symbol>
                     </Family>
                     <Column id="8" symbol="7" at="0,0,0" baseLevel="2" topLevel="3"/>
                     <Column id="9" symbol="7" at="6000,0,0" baseLevel="2" topLevel="3"/>
                     <Column id="10" symbol="7" at="0,0,3000" baseLevel="3" topLevel="4"/>
                     <Family id="11" name="结构柱标记" category="OST_StructuralColumnTags">
                         <Symbol id="12" name="标记_框架柱"/>
                     </Family>
                 </Model>.Save(file)
            Dim app As New Application("2019")
            Dim ui As New UIApplication(app)
            RevitLibIxreVik.RevitVersion.Init(app)
            Dim doc = app.OpenDocumentFile(file)
            ' the add-in's per-document start, and what the command's start (RevitInit) hands the parts
            Call New FuncIxreVik.Init().Init(IO.Path.GetDirectoryName(file) & "\", doc)
            CADIntoLibIxreVik.PubModule.m_doc = doc

            ' what the command runs once its licence check has passed
            FuncIxreVik.RevitDwgClass.InitData(New ExternalCommandData(ui))
            Dim form As New CADIntoLibIxreVik.IndependentTagCreateFrm
            FuncIxreVik.Cache.SetCacheData("标记")
            form.Show()
            FuncIxreVik.PubModule.m_Handler.m_Form = form
            Try
                Dim columns = form.TreeList1.Nodes(0).Nodes.Cast(Of DevExpress.XtraTreeList.Nodes.TreeListNode)().Single(Function(n) n.GetDisplayText(form.TreeListColumn1) = "结构柱")
                ' the user ticks the node
                GetType(DevExpress.XtraTreeList.TreeList).GetMethod("ToggleCheckByUser", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form.TreeList1, {columns})
                ' while the window is open, the commands refuse to start
                Assert.That(CommandStart.Boxes(New CADIntoLibIxreVik.IndependentTagCreateCmd(), New ExternalCommandData(ui)), [Is].Empty)
            Finally
                form.Close()
            End Try
            ' the user has closed the window: the commands start again (as far as their licence check)
            Assert.That(CommandStart.Boxes(New CADIntoLibIxreVik.IndependentTagCreateCmd(), New ExternalCommandData(ui)), [Is].EqualTo({"没有检测到加密狗"}))

            Dim tags = New FilteredElementCollector(doc).OfClass(GetType(IndependentTag)).Cast(Of IndependentTag)().ToList()
            Assert.That(tags.Select(Function(t) t.TaggedLocalElementId.IntegerValue).OrderBy(Function(i) i), [Is].EqualTo({8, 9}))
            Assert.That(tags.Select(Function(t) t.OwnerViewId.IntegerValue).Distinct(), [Is].EqualTo({5}))
            Dim heads = tags.OrderBy(Function(t) t.TaggedLocalElementId.IntegerValue).Select(Function(t) {Math.Round(t.TagHeadPosition.X * 304.8), Math.Round(t.TagHeadPosition.Y * 304.8)})
            Assert.That(heads, [Is].EqualTo({New Double() {0, 0}, New Double() {6000, 0}}))
        End Sub
    End Class
End Namespace
