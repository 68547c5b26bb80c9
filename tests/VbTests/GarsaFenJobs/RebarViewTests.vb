Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 015's rebar views of part of the model (no licence check), on walls 5 and 6 side by side (600 mm apart) that
''' each host a bar, and wall 7 far off: the selected or picked member and its own bar stay shown, what stands around
''' it is hidden, and what stands far off keeps its look.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class RebarViewTests
    Private doc As Document
    Private ui As UIApplication
    Private plan As View
    Private own As Rebar, other As Rebar

    <SetUp>
    Public Sub Model()
        doc = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <Level id="3" name="F2" elevation="3000"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewFamilyType id="26" name="三维视图" family="ThreeDimensional"/>
                <ViewPlan id="22" name="F1" level="2" type="25"/>
                <WallType id="4" name="200" width="200"/>
                <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,0,0" to="4000,0,0"/></Wall>
                <Wall id="6" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,600,0" to="4000,600,0"/></Wall>
                <Wall id="7" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,20000,0" to="4000,20000,0"/></Wall>
            </Model>)
        Change(doc, Sub()
                        Dim barType = RebarBarType.Create(doc)
                        own = Rebar.CreateFromCurves(doc, RebarStyle.Standard, barType, Nothing, Nothing, doc.GetElement(New ElementId(5)), XYZ.BasisZ,
                                                     New List(Of Curve) From {Line.CreateBound(New XYZ(100 * Mm, 0, 100 * Mm), New XYZ(3900 * Mm, 0, 100 * Mm))},
                                                     RebarHookOrientation.Left, RebarHookOrientation.Left, True, False)
                        other = Rebar.CreateFromCurves(doc, RebarStyle.Standard, barType, Nothing, Nothing, doc.GetElement(New ElementId(6)), XYZ.BasisZ,
                                                       New List(Of Curve) From {Line.CreateBound(New XYZ(100 * Mm, 600 * Mm, 100 * Mm), New XYZ(3900 * Mm, 600 * Mm, 100 * Mm))},
                                                       RebarHookOrientation.Left, RebarHookOrientation.Left, True, False)
                    End Sub)
        ui = New UIApplication(doc.Application)
        plan = CType(doc.GetElement(New ElementId(22)), View)
        ui.ActiveUIDocument.ActiveView = plan
    End Sub

    Private Function Run(command As IExternalCommand) As View
        Using boxes As New MessageBoxWatcher()
            Assert.That(command.Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
        Return ui.ActiveUIDocument.ActiveView
    End Function

    Private Function Hidden(view As View) As Integer()
        Return {5, 6, 7, own.Id.IntegerValue, other.Id.IntegerValue}.Where(Function(id) doc.GetElement(New ElementId(id)).IsHidden(view)).ToArray()
    End Function

    ''' <summary>The section box in mm: min x, y, z, max x, y, z.</summary>
    Private Shared Function Box(view As View3D) As Double()
        Dim b = view.GetSectionBox()
        Return {b.Min.X, b.Min.Y, b.Min.Z, b.Max.X, b.Max.Y, b.Max.Z}.Select(Function(d) Math.Round(d / Mm)).ToArray()
    End Function

    ''' <summary>显示构件钢筋 (RebarShowInCurrentView): in the active plan, through RebarShowTool.ShowRebar; the own bar is unobscured.</summary>
    <Test>
    Public Sub RebarShow_InThePlanTheSelectionAndItsBarStayAndItsNeighbourIsHidden()
        ui.ActiveUIDocument.Selection.SetElementIds({New ElementId(5)})
        Dim view = Run(New RebarShowInCurrentView())
        Assert.That(view.Id, [Is].EqualTo(plan.Id))
        Assert.That(Hidden(plan), [Is].EqualTo({6, other.Id.IntegerValue}))
        Assert.That(own.IsUnobscuredInView(plan), [Is].True)
        Assert.That(other.IsUnobscuredInView(plan), [Is].False)
    End Sub

    ''' <summary>钢筋区域显示 (GJXSClass): the bars are hidden in the active view but those of the picked members.</summary>
    <Test>
    Public Sub RebarPickShow_InTheActiveViewOnlyThePickedMembersBarsStayShown()
        ui.ActiveUIDocument.Selection.QueuePicks(New ElementId(5))
        Run(New GJXSClass())
        Assert.That(Hidden(plan), [Is].EqualTo({other.Id.IntegerValue}))
    End Sub

    ''' <summary>钢筋区域三维 (GJQYXSClass): a 3D view 区域三维_钢筋, cut to the selection widened by 3 feet (bars stand in it).</summary>
    <Test>
    Public Sub RebarAreaView_A3DViewIsCutToTheSelectionAndHidesItsNeighbour()
        ui.ActiveUIDocument.Selection.SetElementIds({New ElementId(5)})
        Dim view = TryCast(Run(New GJQYXSClass()), View3D)
        Assert.That(view?.Name, [Is].EqualTo("区域三维_钢筋"))
        Assert.That(Box(view), [Is].EqualTo({-914, -1014, -914, 4914, 1014, 3914}))
        Assert.That(Hidden(view), [Is].EqualTo({6, other.Id.IntegerValue}))
        Assert.That(own.IsSolidInView(view), [Is].True)
        Assert.That(Hidden(plan), [Is].Empty)
    End Sub

    ''' <summary>构件钢筋三维 (GJBQYXSClass): the same view through RebarShowTool.ShowRebar in 3D.</summary>
    <Test>
    Public Sub RebarMemberView_RebarShowToolCutsA3DViewToTheSelection()
        ui.ActiveUIDocument.Selection.SetElementIds({New ElementId(5)})
        Dim view = TryCast(Run(New GJBQYXSClass()), View3D)
        Assert.That(view?.Name, [Is].EqualTo("区域三维_钢筋"))
        Assert.That(Box(view), [Is].EqualTo({-914, -1014, -914, 4914, 1014, 3914}))
        Assert.That(Hidden(view), [Is].EqualTo({6, other.Id.IntegerValue}))
        Assert.That(own.IsSolidInView(CType(view, View3D)), [Is].True)
    End Sub

    ''' <summary>区域三维 (GJQYSWClass): a 3D view 区域三维 cut to the picked members; the bars of the pick stay.</summary>
    <Test>
    Public Sub AreaView_A3DViewIsCutToThePickAndHidesItsNeighbour()
        ui.ActiveUIDocument.Selection.QueuePicks(New ElementId(5))
        Dim view = TryCast(Run(New GJQYSWClass()), View3D)
        Assert.That(view?.Name, [Is].EqualTo("区域三维"))
        Assert.That(Box(view), [Is].EqualTo({-914, -1014, -914, 4914, 1014, 3914}))
        Assert.That(Hidden(view), [Is].EqualTo({6, other.Id.IntegerValue}))
        Assert.That(view.DisplayStyle, [Is].EqualTo(DisplayStyle.ShadingWithEdges))
    End Sub
End Class
