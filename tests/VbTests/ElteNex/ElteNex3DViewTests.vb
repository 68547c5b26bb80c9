Imports NUnit.Framework
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AZCommInit

''' <summary>
''' 061 ElteNex's 3D views of part of the model (no licence check): 楼层三维 (LCSWClass with its window LCSWForm)
''' cuts a new 3D view to the chosen floors and hides the classes left unchecked; 区域三维 (QYSWClass) cuts a view to
''' the picked components and hides what lies within 3 feet of them.
''' </summary>
<TestFixture>
Public Class ElteNex3DViewTests
    <OneTimeSetUp>
    Public Sub Session()
        ElteNexWindows.NoUpdateCheck()
        AzProjects.UseShippedFiles()
    End Sub

    ''' <summary>Two floors (F2 at 3000); steel pipes 10 on F1 and 11 on F2 of the class 给排水 / 管道; duct 12 beside
    ''' pipe 10, duct 13 20 m away.</summary>
    Private Shared Function OpenClassified(name As String) As Document
        Dim doc = AzProjects.OpenModel(<Model version="2019">
                                           <Level id="2" name="F1" elevation="0"/>
                                           <Level id="3" name="F2" elevation="3000"/>
                                           <ViewFamilyType id="4" name="三维视图" family="ThreeDimensional"/>
                                           <ViewPlan id="5" name="F1" level="2"/>
                                           <Pipe id="10" level="2" from="0,0,1000" to="6000,0,1000" diameter="100"/>
                                           <Pipe id="11" level="3" from="0,0,4000" to="6000,0,4000" diameter="100"/>
                                           <Duct id="12" level="2" from="0,500,1000" to="6000,500,1000" width="400" height="200"/>
                                           <Duct id="13" level="2" from="0,20000,1000" to="6000,20000,1000" width="400" height="200"/>
                                       </Model>, name)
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
        Return doc
    End Function

    ''' <summary>The section box in mm: min x, y, z, max x, y, z.</summary>
    Private Shared Function Mm(box As BoundingBoxXYZ) As Double()
        Return {box.Min.X, box.Min.Y, box.Min.Z, box.Max.X, box.Max.Y, box.Max.Z}.Select(Function(d) Math.Round(d * 304.8)).ToArray()
    End Function

    Private Shared Function Hidden(doc As Document, view As View) As Integer()
        Return {10, 11, 12, 13}.Where(Function(id) doc.GetElement(New ElementId(id)).IsHidden(view)).ToArray()
    End Function

    <Test>
    Public Sub FloorViewCutsToTheChosenFloorAndHidesTheUncheckedClass()
        Dim doc = OpenClassified("FloorView")
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        Dim floors As String() = Nothing
        Using box As New MessageBoxWatcher(), dlg As New ModalFormDriver(Of ElteNex.LCSWForm)(
            Sub(f)
                Dim list = CType(f.Controls.Find("FloorList", True).Single(), CheckedListBox)
                floors = list.Items.Cast(Of Object)().Select(Function(o) o.ToString()).ToArray()
                list.SetItemChecked(1, True)
                ' 给排水 / 管道 unchecked: pipes are hidden
                CType(f.Controls.Find("TreeView1", True).Single(), TreeView).Nodes(0).Nodes(0).Nodes(0).Checked = False
                CType(f.Controls.Find("Btn_OK", True).Single(), Button).PerformClick()
            End Sub)
            Assert.That(New ElteNex.LCSWClass().Execute(data, "", Nothing), [Is].EqualTo(Result.Succeeded))
            If dlg.Failure IsNot Nothing Then Throw dlg.Failure
            Assert.That(dlg.Seen, [Is].True)
            Assert.That(box.Texts, [Is].Empty)
        End Using
        Assert.That(floors, [Is].EqualTo({"F1", "F2"}))
        Dim view = TryCast(data.Application.ActiveUIDocument.ActiveView, View3D)
        Assert.That(view?.Name, [Is].EqualTo("F2-3DView"))
        ' the top floor: from F2 up 6000; across, the model widened by 2 feet
        Assert.That(Mm(view.GetSectionBox()), [Is].EqualTo({-610, -660, 3000, 6610, 20810, 9000}))
        Assert.That(view.get_Parameter(BuiltInParameter.VIEWER_BOUND_ACTIVE).AsInteger(), [Is].EqualTo(1))
        Assert.That(Hidden(doc, view), [Is].EqualTo({10, 11}))
        CommInit.ProjecDBDispose(doc)
    End Sub

    ''' <summary>Runs 楼层三维 with the floors given checked (and all classes) and OK pressed.</summary>
    Private Shared Function RunFloorView(doc As Document, ParamArray floors As Integer()) As View3D
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        Using dlg As New ModalFormDriver(Of ElteNex.LCSWForm)(
            Sub(f)
                Dim list = CType(f.Controls.Find("FloorList", True).Single(), CheckedListBox)
                For Each i In floors
                    list.SetItemChecked(i, True)
                Next
                CType(f.Controls.Find("Btn_OK", True).Single(), Button).PerformClick()
            End Sub)
            Assert.That(New ElteNex.LCSWClass().Execute(data, "", Nothing), [Is].EqualTo(Result.Succeeded))
            If dlg.Failure IsNot Nothing Then Throw dlg.Failure
        End Using
        Return TryCast(data.Application.ActiveUIDocument.ActiveView, View3D)
    End Function

    <Test>
    Public Sub FloorViewOverSeveralFloorsSpansThemAndTheFirstFloorReachesBelowIt()
        Dim doc = OpenClassified("FloorsView")
        Using box As New MessageBoxWatcher()
            Dim view = RunFloorView(doc, 0, 1)
            Assert.That(box.Texts, [Is].Empty)
            Assert.That(view?.Name, [Is].EqualTo("F1-F2-3DView"))
            ' from 3000 below F1 up to 6000 above F2; every class checked: nothing hidden
            Assert.That(Mm(view.GetSectionBox()).Skip(2).Where(Function(v, i) i Mod 3 = 0), [Is].EqualTo({-3000, 9000}))
            Assert.That(Hidden(doc, view), [Is].Empty)
        End Using
        CommInit.ProjecDBDispose(doc)
    End Sub

    <Test>
    Public Sub FloorViewWithoutAFloorIsRefusedAndMakesNoView()
        Dim doc = OpenClassified("NoFloorView")
        Using box As New MessageBoxWatcher()
            RunFloorView(doc)
            Assert.That(box.Texts, [Is].EqualTo({"三维视图名称为空"}))
        End Using
        Assert.That(New FilteredElementCollector(doc).OfClass(GetType(View3D)).ToElements(), [Is].Empty)
        CommInit.ProjecDBDispose(doc)
    End Sub

    <Test>
    Public Sub AreaViewCutsToThePickAndHidesWhatIsNearIt()
        Dim doc = OpenClassified("AreaView")
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        data.Application.ActiveUIDocument.Selection.SetElementIds({New ElementId(10)})
        Using box As New MessageBoxWatcher()
            Assert.That(New ElteNex.QYSWClass().Execute(data, "", Nothing), [Is].EqualTo(Result.Succeeded))
            Assert.That(box.Texts, [Is].Empty)
        End Using
        Dim view = TryCast(data.Application.ActiveUIDocument.ActiveView, View3D)
        Assert.That(view?.Name, [Is].EqualTo("区域隐藏3D"))
        ' no rebar near: the box is the pipe's own
        Assert.That(Mm(view.GetSectionBox()), [Is].EqualTo({0, -50, 950, 6000, 50, 1050}))
        Assert.That(view.DisplayStyle, [Is].EqualTo(DisplayStyle.ShadingWithEdges))
        Assert.That(view.DetailLevel, [Is].EqualTo(ViewDetailLevel.Fine))
        ' the duct beside it is hidden; the pipe upstairs and the far duct are not
        Assert.That(Hidden(doc, view), [Is].EqualTo({12}))
        CommInit.ProjecDBDispose(doc)
    End Sub

    <Test>
    Public Sub AreaViewWithNothingPickedMakesNoView()
        Dim doc = OpenClassified("NoAreaView")
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        Assert.That(New ElteNex.QYSWClass().Execute(data, "", Nothing), [Is].EqualTo(Result.Succeeded))
        Assert.That(New FilteredElementCollector(doc).OfClass(GetType(View3D)).ToElements(), [Is].Empty)
        CommInit.ProjecDBDispose(doc)
    End Sub
End Class
