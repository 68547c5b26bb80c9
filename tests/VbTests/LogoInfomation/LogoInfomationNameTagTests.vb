Imports System.Reflection
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports LogoInfomation
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 068 LogoInfomation's 名称标记 (ElementNameTagExecute → ElementNameTagForm, no licence check) in a host that names
''' categories as a Chinese host does: the window groups the active view's elements by category and type, and checking
''' a type tags its elements with the name tag of their category.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class LogoInfomationNameTagTests
    Private Shared ReadOnly Model As XElement =
        <Model version="2019">
            <Level id="2" name="F1" elevation="0"/>
            <ViewPlan id="3" name="F1" level="2"/>
            <WallType id="4" name="墙200" width="200"/>
            <WallType id="7" name="墙300" width="300"/>
            <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,0,0" to="6000,0,0"/></Wall>
            <Wall id="6" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,4000,0" to="6000,4000,0"/></Wall>
            <Wall id="8" type="7" baseLevel="2" baseOffset="0" height="3000"><Line from="0,8000,0" to="6000,8000,0"/></Wall>
        </Model>

    <TearDown>
    Public Sub CloseWindows()
        For Each f In OpenFormsNow().OfType(Of ElementNameTagForm)().ToList()
            f.Close()
        Next
    End Sub

    ''' <summary>名称标记: the window lists 墙 with its two types; checking 墙200 tags its two walls (not the 墙300 one)
    ''' with the 3mm name tag of walls, each head 5 mm of paper (at the view's scale) beside the wall's middle.</summary>
    <Test>
    Public Sub NameTagTagsTheCheckedTypesElementsWithTheirCategorysNameTag()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "revit-model-" & Guid.NewGuid().ToString("N") & ".xml")
        Model.Save(path)
        Dim app As New Autodesk.Revit.ApplicationServices.Application("2019", LanguageType.Chinese_Simplified)
        Dim uiApp As New UIApplication(app)
        RevitLibIxreVik.RevitVersion.Init(app)
        Dim doc = app.OpenDocumentFile(path)
        Using New MessageBoxWatcher()
            Assert.That(New ElementNameTagExecute().Execute(New ExternalCommandData(uiApp), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        End Using
        Dim frm = OpenFormsNow().OfType(Of ElementNameTagForm)().Single()
        Dim tree = CType(frm.Controls.Find("treeElementType", True).Single(), DevExpress.XtraTreeList.TreeList)
        Assert.That(tree.Nodes.Cast(Of DevExpress.XtraTreeList.Nodes.TreeListNode)().Select(Function(n) CStr(n.GetValue(0))), [Is].EqualTo({"墙"}))
        Dim types = tree.Nodes(0).Nodes
        Assert.That(types.Cast(Of DevExpress.XtraTreeList.Nodes.TreeListNode)().Select(Function(n) CStr(n.GetValue(0))), [Is].EqualTo({"墙200", "墙300"}))
        ' the user checks 墙200 (space bar on the node)
        tree.FocusedNode = types(0)
        Dim surface = tree.Controls.Cast(Of Control)().First(Function(c) c.GetType().GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance) IsNot Nothing)
        Using watcher As New MessageBoxWatcher()
            surface.GetType().GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(surface, {New KeyEventArgs(Keys.Space)})
            Assert.That(watcher.Texts, [Is].Empty)
        End Using
        Dim tags = New FilteredElementCollector(doc).OfClass(GetType(IndependentTag)).Cast(Of IndependentTag)().ToList()
        Assert.That(tags.Select(Function(t) RevitLibIxreVik.RevitVersionClass.TaggedLoaclElementid(t).IntegerValue), [Is].EquivalentTo({5, 6}))
        ' the 3mm type of the wall name tag family the add-in ships (RFA\2019\CX_墙标记.rfa)
        Assert.That(tags.Select(Function(t) doc.GetElement(t.GetTypeId()).Name), [Is].All.EqualTo("CX_墙标记 3mm"))
        Dim offset = doc.ActiveView.Scale * 5 * Mm
        Dim wall5Tag = tags.Single(Function(t) RevitLibIxreVik.RevitVersionClass.TaggedLoaclElementid(t).IntegerValue = 5)
        Assert.That({wall5Tag.TagHeadPosition.X, wall5Tag.TagHeadPosition.Y}, [Is].EqualTo({3000 * Mm, offset}).Within(0.0001))
    End Sub
End Class
