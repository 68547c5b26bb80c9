Imports System.Reflection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 015's 构件显隐 (ElemShowHide; no licence check; ElemShowHideJZ and GJElemShowHide open the same window): its
''' window (ElemListForm) lists the model's components by class and type, each marked shown; a type clicked is marked
''' hidden and its components are hidden in the active view through the window's event (HideEventHandler).
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ElemShowHideTests
    <Test>
    Public Sub ElemShowHide_AClickedTypeIsHiddenInTheActiveView()
        Dim doc = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F1" level="2" type="25"/>
                <WallType id="4" name="200" width="200"/>
                <WallType id="3" name="300" width="300"/>
                <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,0,0" to="4000,0,0"/></Wall>
                <Wall id="6" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,2000,0" to="4000,2000,0"/></Wall>
                <Wall id="7" type="3" baseLevel="2" baseOffset="0" height="3000"><Line from="0,4000,0" to="4000,4000,0"/></Wall>
            </Model>)
        ' the installation tab's classes come from the shipped PropertyConfig\属性反写.xml (none of them in this model)
        FuncIxreVik.PubModule.doc = doc
        Dim ui As New UIApplication(doc.Application)
        Dim plan = CType(doc.GetElement(New ElementId(22)), View)
        ui.ActiveUIDocument.ActiveView = plan

        Using boxes As New MessageBoxWatcher()
            Assert.That(New ElemShowHide().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
        Dim form = OpenFormsNow().OfType(Of ElemListForm)().Single()
        Try
            Dim walls = form.TreeView1.Nodes(0).Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "墙")
            Assert.That(walls.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text), [Is].EquivalentTo({"200", "300"}))
            Assert.That(walls.ImageIndex, [Is].EqualTo(0))
            Dim type200 = walls.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "200")
            ' Init_TJ's own expanding of both trees' roots leaves the first click on a label to toggle the type
            Using boxes As New MessageBoxWatcher()
                GetType(TreeView).GetMethod("OnNodeMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).
                    Invoke(form.TreeView1, {New TreeNodeMouseClickEventArgs(type200, MouseButtons.Left, 1, 0, 0)})
                Assert.That(boxes.Texts, [Is].Empty)
            End Using
            Assert.That(type200.ImageIndex, [Is].EqualTo(1))
            ' the class is now partly hidden
            Assert.That(walls.ImageIndex, [Is].EqualTo(2))
        Finally
            form.Close()
            form.Dispose()
        End Try
        Assert.That({5, 6, 7}.Where(Function(id) doc.GetElement(New ElementId(id)).IsHidden(plan)), [Is].EqualTo({5, 6}))
    End Sub
End Class
