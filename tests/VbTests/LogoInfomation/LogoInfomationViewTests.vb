Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports LogoInfomation
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 068 LogoInfomation's view jobs whose windows are written from their callers: element hide/show
''' (HideShowClass → ElemetHideFrm → HideClass), detail views bounded by grids (DetailViewExecute →
''' CreateDetailViewForm → SelectAxeFrm), and plan drawings by level (BeamPlaneDrawClass → SelectLevelFrm, run from
''' behind its licence check).
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class LogoInfomationViewTests
    Private Shared ReadOnly Model As XElement =
        <Model version="2019">
            <Level id="2" name="F1" elevation="0"/>
            <Level id="3" name="F2" elevation="3000"/>
            <ViewPlan id="22" name="一层结构平面" level="2"><Param name="视图比例" type="Integer" value="100"/></ViewPlan>
            <WallType id="4" name="墙200" width="200"/>
            <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="3000"><Param name="结构" type="Integer" value="1"/><Line from="0,0,0" to="6000,0,0"/></Wall>
            <Wall id="6" type="4" baseLevel="2" baseOffset="0" height="3000"><Param name="结构" type="Integer" value="1"/><Line from="0,4000,0" to="6000,4000,0"/></Wall>
            <Grid id="10" name="A" from="-1000,0,0" to="9000,0,0"/>
            <Grid id="11" name="B" from="-1000,4000,0" to="9000,4000,0"/>
            <Grid id="12" name="1" from="0,-1000,0" to="0,6000,0"/>
            <Grid id="13" name="2" from="6000,-1000,0" to="6000,6000,0"/>
        </Model>

    <TearDown>
    Public Sub CloseWindows()
        For Each f In OpenFormsNow()
            f.Close()
        Next
    End Sub

    Private Shared Function Find(Of T As Control)(owner As Control, name As String) As T
        Return CType(owner.Controls.Find(name, True).Single(), T)
    End Function

    Private Shared Function OpenForm(Of T As Form)() As T
        Return OpenFormsNow().OfType(Of T)().Single()
    End Function

    ''' <summary>构件显示/隐藏: clearing a category's line hides its elements in the active view, checking it shows
    ''' them again; the command opens one window only.</summary>
    <Test>
    Public Sub HideShowHidesAndShowsTheElementsOfACategoryInTheActiveView()
        Dim doc As Document = Open(Model)
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        Dim view As View = doc.ActiveView
        Assert.That(New HideShowClass().Execute(data, "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Dim frm = OpenForm(Of ElemetHideFrm)()
        Dim list = Find(Of CheckedListBox)(frm, "CheckedListBox1")
        Dim walls As Integer = list.Items.IndexOf(doc.GetElement(New ElementId(5)).Category.Name)
        Assert.That(list.GetItemChecked(walls), [Is].True)

        list.SetItemChecked(walls, False)
        Assert.That({5, 6}.Select(Function(i) doc.GetElement(New ElementId(i)).IsHidden(view)), [Is].All.True)
        Assert.That(doc.GetElement(New ElementId(10)).IsHidden(view), [Is].False, "the grids stay")

        list.SetItemChecked(walls, True)
        Assert.That(doc.GetElement(New ElementId(5)).IsHidden(view), [Is].False)

        Assert.That(New HideShowClass().Execute(data, "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Assert.That(OpenFormsNow().OfType(Of ElemetHideFrm)().Count(), [Is].EqualTo(1))
        frm.Close()
        Assert.That(ElemetHideFrm.IsOpen, [Is].False)
    End Sub

    ''' <summary>平面详图 by grids: the four picked grids bound the callout (widened by the 外扩值); a pair of the same
    ''' direction that is one grid twice is refused.</summary>
    <Test>
    Public Sub DetailViewByGridsMakesACalloutOverTheirCrossings()
        Dim doc As Document = Open(Model)
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        Dim viewsBefore = New FilteredElementCollector(doc).OfClass(GetType(View)).ToElementIds().ToList()
        Assert.That(New DetailViewExecute().Execute(data, "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Find(Of Button)(OpenForm(Of CreateDetailViewForm)(), "btnAxis").PerformClick()
        Dim axes = OpenForm(Of SelectAxeFrm)()
        Using watcher As New MessageBoxWatcher()
            Find(Of ComboBox)(axes, "ComboBox1").SelectedItem = "A"
            Find(Of ComboBox)(axes, "ComboBox2").SelectedItem = "A"
            Assert.That(watcher.Texts, [Is].EqualTo({"同向不可选择相同的轴网！"}))
            Assert.That(Find(Of ComboBox)(axes, "ComboBox2").SelectedIndex, [Is].EqualTo(-1))
        End Using
        Find(Of ComboBox)(axes, "ComboBox2").SelectedItem = "B"
        Find(Of ComboBox)(axes, "ComboBox3").SelectedItem = "1"
        Find(Of ComboBox)(axes, "ComboBox4").SelectedItem = "2"
        Find(Of ComboBox)(axes, "ComboBox5").Text = "100"
        ' the new view is named in the rename dialog that follows
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim rename = OpenFormsNow().OfType(Of ViewRenameForm)().FirstOrDefault()
                                   If rename Is Nothing OrElse Not rename.Visible Then Return
                                   timer.Stop()
                                   Find(Of TextBox)(rename, "txtNewName").Text = "A-B/1-2 详图"
                                   Find(Of Button)(rename, "btnOk").PerformClick()
                               End Sub
        timer.Start()
        Find(Of Button)(axes, "Button1").PerformClick()
        timer.Dispose()

        Dim callout = New FilteredElementCollector(doc).OfClass(GetType(View)).Cast(Of View)().Single(Function(v) Not viewsBefore.Contains(v.Id))
        Assert.That(callout.Name, [Is].EqualTo("A-B/1-2 详图"))
        Dim box = callout.CropBox
        Assert.That({box.Min.X * 304.8, box.Min.Y * 304.8, box.Max.X * 304.8, box.Max.Y * 304.8},
                    [Is].EqualTo({-100, -100, 6100, 4100}).Within(0.001))
    End Sub

    ''' <summary>梁平面图 by level (the command's dialog, behind its GJCheckDog): OK makes one plan drawing per picked
    ''' level, named after it.</summary>
    <Test>
    Public Sub PlanDrawingByLevelMakesADrawingForEachPickedLevel()
        Dim doc As Document = Open(Model)
        Dim uiDoc = New UIApplication(doc.Application).ActiveUIDocument
        Dim frm As New SelectLevelFrm With {.doc = doc, .uiDoc = uiDoc, .DrawingType = DrawingViewType.梁图, .DrawingName = "梁平面图"}
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   If Not frm.Visible Then Return
                                   timer.Stop()
                                   Dim tree = Find(Of DevExpress.XtraTreeList.TreeList)(frm, "TagTreeList")
                                   tree.Nodes(0).Nodes(0).Checked = True
                                   Find(Of Button)(frm, "Button1").PerformClick()
                               End Sub
        timer.Start()
        Assert.That(frm.ShowDialog(), [Is].EqualTo(DialogResult.OK))
        timer.Dispose()
        Dim names = New FilteredElementCollector(doc).OfClass(GetType(ViewPlan)).Select(Function(v) v.Name).ToList()
        Assert.That(names, Has.Member("F1 梁平面图"))
        Assert.That(names, Has.No.Member("F2 梁平面图"))
    End Sub
End Class
