Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 015's 钢筋楼层三维 (GJLCSWClass; no licence check): with a storey ticked in its window (LCSWForm) and a class
''' unticked, a new 3D view named after the storey is cut from 3 m below it (the lowest storey) up to the next storey
''' and made active; what belongs to the unticked class (here the bars) is hidden in it.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class StoreyViewTests
    <Test>
    Public Sub StoreyView_TheTickedStoreysViewIsCutToItAndHidesTheBars()
        Dim doc = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <Level id="3" name="F2" elevation="3000"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewFamilyType id="26" name="三维视图" family="ThreeDimensional"/>
                <ViewPlan id="22" name="F1" level="2" type="25"/>
                <WallType id="4" name="200" width="200"/>
                <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,0,0" to="4000,0,0"/></Wall>
            </Model>)
        Dim bar As Rebar = Nothing
        Change(doc, Sub() bar = Rebar.CreateFromCurves(doc, RebarStyle.Standard, RebarBarType.Create(doc), Nothing, Nothing, doc.GetElement(New ElementId(5)), XYZ.BasisZ,
                                                        New List(Of Curve) From {Line.CreateBound(New XYZ(100 * Mm, 0, 100 * Mm), New XYZ(3900 * Mm, 0, 100 * Mm))},
                                                        RebarHookOrientation.Left, RebarHookOrientation.Left, True, False))
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(22)), View)
        Using boxes As New MessageBoxWatcher(), window As New ModalFormDriver(Of LCSWForm)(
            Sub(f)
                Assert.That(f.FloorList.Items.Cast(Of Object)().Select(Function(o) o.ToString()), [Is].EqualTo({"F1", "F2"}))
                f.FloorList.SetItemChecked(0, True)
                f.TreeView1.Nodes(0).Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "钢筋").Checked = False
                f.Btn_OK.PerformClick()
            End Sub)
            Assert.That(New GJLCSWClass().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
            If window.Failure IsNot Nothing Then Throw window.Failure
            Assert.That(window.Seen, [Is].True)
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
        Dim view = TryCast(ui.ActiveUIDocument.ActiveView, View3D)
        Assert.That(view?.Name, [Is].EqualTo("F1三维视图"))
        Dim box = view.GetSectionBox()
        Assert.That(box.Min.Z / Mm, [Is].EqualTo(-3000).Within(0.5))
        Assert.That(box.Max.Z / Mm, [Is].EqualTo(3000).Within(0.5))
        Assert.That(bar.IsHidden(view), [Is].True)
        Assert.That(doc.GetElement(New ElementId(5)).IsHidden(view), [Is].False)
    End Sub
End Class
