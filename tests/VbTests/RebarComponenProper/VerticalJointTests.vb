Imports System.Reflection
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports NUnit.Framework
Imports RebarComponenProper
Imports VbTests.RevitModels

''' <summary>
''' 031 竖向连接 (VerticalJointCmd): what the command runs once its GJCheckDog has passed, its window on the active
''' document, with the bars picked (按钢筋选择): a coupler of the bar's size on the lower end of each bar that stands on
''' another bar.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class VerticalJointTests
    <Test>
    Public Sub CouplerGoesOnTheLowerEndOfEachBarStandingOnAnother()
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <WallType id="3" name="200" width="200"/>
                <Wall id="5" type="3" baseLevel="2" height="6000"><Line from="0,0,0" to="4000,0,0"/></Wall>
                <RebarBarType id="40" name="16 HRB400" diameter="16"/>
                <Rebar id="43" type="40" host="5" normal="0,1,0"><Line from="1000,0,0" to="1000,0,3000"/></Rebar>
                <Rebar id="44" type="40" host="5" normal="0,1,0"><Line from="1000,0,6000" to="1000,0,3000"/></Rebar>
                <Rebar id="45" type="40" host="5" normal="0,1,0"><Line from="2000,0,3000" to="2000,0,6000"/></Rebar>
            </Model>)
        RebarFunc.PubModule.InitRebarFunc(doc, "")
        FuncIxreVik.PubModule.doc = doc
        Dim uiDoc As New UIDocument(doc)
        uiDoc.Selection.SetElementIds({New ElementId(43), New ElementId(44), New ElementId(45)})
        Dim form As New VerticalJointForm With {.newUIDoc = uiDoc}
        Try
            Using boxes As New MessageBoxWatcher()
                form.Show()
                Dim pickBars = CType(GetType(VerticalJointForm).GetProperty("Button2", BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Public).GetValue(form), Button)
                pickBars.PerformClick()
                Assert.That(boxes.Texts, [Is].Empty)
            End Using
        Finally
            form.Close()
        End Try
        Dim couplers = New FilteredElementCollector(doc).OfClass(GetType(RebarCoupler)).Cast(Of RebarCoupler)().ToList()
        Assert.That(couplers, Has.Count.EqualTo(1))
        ' the coupler type for 16 mm bars, from the family the add-in ships (RFA\2019\垂直接头.rfa)
        Assert.That(doc.GetElement(couplers(0).GetTypeId()).Name, [Is].EqualTo("垂直接头 16"))
        Dim joined = couplers(0).GetCoupledReinforcementData().Cast(Of RebarReinforcementData)().Single()
        Assert.That(joined.RebarId.IntegerValue, [Is].EqualTo(44), "only the bar standing on bar 43 gets one")
        Assert.That(joined.End, [Is].EqualTo(1), "bar 44 runs downward, so its lower end is its end 1")
    End Sub

    ''' <summary>The window opened a second time on the document, which now holds the family's types and their prefixed
    ''' copies: it opens and places the coupler of the prefixed type.</summary>
    <Test>
    Public Sub SecondWindowAfterTheFamilyIsLoadedStillPlacesCouplers()
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <WallType id="3" name="200" width="200"/>
                <Wall id="5" type="3" baseLevel="2" height="6000"><Line from="0,0,0" to="4000,0,0"/></Wall>
                <RebarBarType id="40" name="16 HRB400" diameter="16"/>
                <Rebar id="43" type="40" host="5" normal="0,1,0"><Line from="1000,0,0" to="1000,0,3000"/></Rebar>
                <Rebar id="44" type="40" host="5" normal="0,1,0"><Line from="1000,0,3000" to="1000,0,6000"/></Rebar>
            </Model>)
        RebarFunc.PubModule.InitRebarFunc(doc, "")
        FuncIxreVik.PubModule.doc = doc
        Dim uiDoc As New UIDocument(doc)
        Dim first As New VerticalJointForm With {.newUIDoc = uiDoc}
        first.Show()
        first.Close()
        uiDoc.Selection.SetElementIds({New ElementId(43), New ElementId(44)})
        Dim form As New VerticalJointForm With {.newUIDoc = uiDoc}
        Try
            form.Show()
            CType(GetType(VerticalJointForm).GetProperty("Button2", BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Public).GetValue(form), Button).PerformClick()
        Finally
            form.Close()
        End Try
        Dim couplers = New FilteredElementCollector(doc).OfClass(GetType(RebarCoupler)).ToList()
        Assert.That(couplers, Has.Count.EqualTo(1))
        Assert.That(doc.GetElement(couplers(0).GetTypeId()).Name, [Is].EqualTo("垂直接头 16"))
    End Sub
End Class
