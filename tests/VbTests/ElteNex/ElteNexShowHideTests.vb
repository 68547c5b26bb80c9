Imports System.Reflection
Imports NUnit.Framework
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AZCommInit

''' <summary>
''' 061 ElteNex, show/hide components by class (command CPTShowHideClass, window GJXYFrm, handler
''' ExecuteShowHideHandler “hideEx”): the window lists the disciplines and their component classes; unchecking a
''' class hides its components in the active view, checking it shows them again; other components stay as they are.
''' </summary>
<TestFixture>
Public Class ElteNexShowHideTests
    <OneTimeSetUp>
    Public Sub Session()
        ElteNexWindows.NoUpdateCheck()
    End Sub

    Private Shared Function Model() As XElement
        Return <Model version="2019">
                   <Level id="2" name="F1" elevation="0"/>
                   <ViewPlan id="3" name="F1" level="2"/>
                   <Pipe id="10" level="2" from="0,0,3000" to="6000,0,3000" diameter="100"/>
                   <Pipe id="11" level="2" from="0,1000,3000" to="6000,1000,3000" diameter="100"/>
                   <Duct id="12" level="2" from="0,2000,3000" to="6000,2000,3000" width="400" height="200"/>
               </Model>
    End Function

    ''' <summary>Presses the space bar on the tree as the user does, on the node given.</summary>
    Private Shared Sub ToggleByUser(tree As DevExpress.XtraTreeList.TreeList, node As DevExpress.XtraTreeList.Nodes.TreeListNode)
        tree.FocusedNode = node
        Dim surface = tree.Controls.Cast(Of Control)().First(Function(c) c.GetType().GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance) IsNot Nothing)
        surface.GetType().GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(surface, {New KeyEventArgs(Keys.Space)})
    End Sub

    <TearDown>
    Public Sub CloseTheWindow()
        For Each f In OpenFormsNow().OfType(Of ElteNex.GJXYFrm)().ToList()
            f.Close()
        Next
        ElteNex.ExecuteShowHideHandler.ElemIdList.Clear()
    End Sub

    <Test>
    Public Sub UncheckingAClassHidesItsComponentsInTheActiveView()
        AzProjects.UseShippedFiles()
        Dim doc = AzProjects.OpenModel(Model(), "ShowHide")
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        CommInit.InitProperty(doc)
        Using t As New Transaction(doc, "classify")
            t.Start()
            For Each id In {10, 11}
                Dim pipe = doc.GetElement(New ElementId(id))
                Assert.That(CommInit.PropertyOperate.AddProperty(pipe, "管道"), [Is].True)
                CommInit.PropertyOperate.SetPropertyValue(pipe, "构件类型", "给排水")
            Next
            t.Commit()
        End Using

        Using host = ElteNexWindows.HostWindow(), box As New MessageBoxWatcher()
            Assert.That(New ElteNex.CPTShowHideClass().Execute(data, "", Nothing), [Is].EqualTo(Result.Succeeded))
            Dim frm = OpenFormsNow().OfType(Of ElteNex.GJXYFrm)().Single()
            Dim tree = CType(frm.Controls.Find("treeCPT", True).Single(), DevExpress.XtraTreeList.TreeList)
            Dim all = tree.Nodes(0)
            Assert.That(all.Nodes.Cast(Of DevExpress.XtraTreeList.Nodes.TreeListNode)().Select(Function(n) CStr(n.GetValue("NAME"))), Has.Member("给排水"))
            Dim pipes = all.Nodes.Cast(Of DevExpress.XtraTreeList.Nodes.TreeListNode)().Single(Function(n) CStr(n.GetValue("NAME")) = "给排水").
                            Nodes.Cast(Of DevExpress.XtraTreeList.Nodes.TreeListNode)().Single(Function(n) CStr(n.GetValue("NAME")) = "管道")
            Dim view = doc.ActiveView

            If Not pipes.Checked Then ToggleByUser(tree, pipes)
            ToggleByUser(tree, pipes)
            Assert.That(pipes.Checked, [Is].False)
            Assert.That(doc.GetElement(New ElementId(10)).IsHidden(view), [Is].True)
            Assert.That(doc.GetElement(New ElementId(11)).IsHidden(view), [Is].True)
            Assert.That(doc.GetElement(New ElementId(12)).IsHidden(view), [Is].False)

            ToggleByUser(tree, pipes)
            Assert.That(doc.GetElement(New ElementId(10)).IsHidden(view), [Is].False)
            Assert.That(box.Texts, [Is].Empty)
        End Using
        CommInit.ProjecDBDispose(doc)
    End Sub
End Class
