Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NUnit.Framework
Imports WelreMex
Imports P = VbTests.WelreMexProject

''' <summary>
''' 040 WelreMex, 构件拆分 (PolesSplitExecute → PolesSplitForm, behind its IsCheckMajor check) and 布置实例
''' (LayoutInstanceExecute → LayoutInstanceForm, with 030's ModelLineUpdater handing on the line the user draws).
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class SplitAndLayoutTests

    <TearDown>
    Public Sub CloseWindows()
        For Each f In OpenFormsNow()
            f.Close()
        Next
        FuncIxreVik.PubModule.m_Handler.m_Form = Nothing
    End Sub

    Private Shared Function Find(Of T As Control)(owner As Control, name As String) As T
        Return CType(owner.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>A column from F1 to F2 split at the checked level between them: a copy from F1 to the cut, and the
    ''' column itself from the cut to F2 (the parameters as a Chinese host names them).</summary>
    <Test>
    Public Sub AColumnIsSplitAtTheCheckedLevelsWithinIt()
        Dim p As New P(<Level id="4" name="F1.5" elevation="2000"/>,
                       <Family id="9" name="矩形柱" category="OST_StructuralColumns"><Symbol id="10" name="500x500"/></Family>,
                       <Column id="11" symbol="10" at="0,0,0" rotation="0" baseLevel="2" baseOffset="0" topLevel="3" topOffset="0">
                           <Param name="底部标高" type="ElementId" value="2"/><Param name="底部偏移" type="Length" value="0"/>
                           <Param name="顶部标高" type="ElementId" value="3"/><Param name="顶部偏移" type="Length" value="0"/>
                       </Column>)
        p.Pick(11)
        Dim form As New PolesSplitForm()
        form.Show()
        Using watcher As New MessageBoxWatcher()
            Find(Of Button)(form, "btnReSelect").PerformClick()
            Assert.That(watcher.Texts, Has.Member("拆分成功"))
        End Using
        Dim pieces = New FilteredElementCollector(p.Doc).OfCategory(BuiltInCategory.OST_StructuralColumns).OfClass(GetType(FamilyInstance)).ToElements() _
            .Select(Function(c) {c.LookupParameter("底部标高").AsElementId().IntegerValue, c.LookupParameter("顶部标高").AsElementId().IntegerValue}) _
            .OrderBy(Function(l) p.Doc.GetElement(New ElementId(l(0))).Name).ToList()
        Assert.That(pieces, [Is].EqualTo({New Integer() {2, 4}, New Integer() {4, 3}}))
        Assert.That(p.Element(11).LookupParameter("底部标高").AsElementId().IntegerValue, [Is].EqualTo(4), "the column itself is the top piece")
    End Sub

    ''' <summary>布置实例: the picked plane becomes the view's sketch plane and the host's model-line command is posted;
    ''' the line then drawn reaches the window through the updater, which stops listening.</summary>
    <Test>
    Public Sub LayoutTakesThePickedPlaneAndTheModelLineDrawnOnIt()
        Dim p As New P(<ViewPlan id="20" name="F1" level="2"/>)
        Assert.That(New LayoutInstanceExecute().Execute(p.CommandData, "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Dim form = OpenFormsNow().OfType(Of LayoutInstanceForm)().Single()
        p.Pick(2)
        Using watcher As New MessageBoxWatcher()
            Find(Of Button)(form, "btnStart").PerformClick()
            Assert.That(watcher.Texts, [Is].Empty)
        End Using
        Assert.That(p.Doc.ActiveView.SketchPlane, [Is].Not.Null)
        Assert.That(p.UIApp.PostedCommands.Single().Id, [Is].EqualTo(RevitCommandId.LookupPostableCommandId(PostableCommand.ModelLine).Id))
        Assert.That(RevitLibIxreVik.ModelLineUpdater.IsActive, [Is].True)

        Dim drawn As ModelCurve = Nothing
        Using t As New Transaction(p.Doc, "draw")
            t.Start()
            drawn = p.Doc.Create.NewModelCurve(Line.CreateBound(XYZ.Zero, New XYZ(10, 0, 0)), p.Doc.ActiveView.SketchPlane)
            t.Commit()
        End Using
        Using watcher As New MessageBoxWatcher()
            RevitLibIxreVik.ModelLineUpdater.elementUpdater.Execute(New UpdaterData(p.Doc, {drawn.Id}, Nothing, Nothing))
            Assert.That(watcher.Texts, [Is].EqualTo({"modelline created"}))
        End Using
        Assert.That(RevitLibIxreVik.ModelLineUpdater.IsActive, [Is].False)
    End Sub
End Class
