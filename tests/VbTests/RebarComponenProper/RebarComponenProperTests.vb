Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NUnit.Framework
Imports RebarComponenProper
Imports VbTests.RevitModels

''' <summary>
''' 031 RebarComponenProper's rebar commands on a small model in the Revit stand-in.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class RebarComponenProperTests
    ''' <summary>避让调整 (AvoidanceAdjustmentCmd, no licence check): opens the adjustment window on the active document,
    ''' hands it to the event handler that does the picks, and opens no second window while it is open.</summary>
    <Test>
    Public Sub AvoidanceAdjustmentOpensOneWindowForTheDocument()
        Dim doc As Document = Open(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>)
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        Try
            Assert.That(New AvoidanceAdjustmentCmd().Execute(data, "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
            Dim windows = OpenFormsNow().OfType(Of AvoidanceAdjustmentForm)().ToList()
            Assert.That(windows, Has.Count.EqualTo(1))
            Assert.That(AvoidanceAdjustmentForm.IsOpen, [Is].True)
            Assert.That(AvoidanceAdjustmentClass.NewAvoidanceAdjustmentForm, [Is].SameAs(windows(0)))
            Assert.That(windows(0).UIDoc.Document, [Is].SameAs(doc))
            Assert.That(windows(0).m_Event, [Is].Not.Null)

            Assert.That(New AvoidanceAdjustmentCmd().Execute(data, "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
            Assert.That(OpenFormsNow().OfType(Of AvoidanceAdjustmentForm)().Count(), [Is].EqualTo(1))
        Finally
            For Each f In OpenFormsNow().OfType(Of AvoidanceAdjustmentForm)().ToList()
                f.Close()
            Next
        End Try
        Assert.That(AvoidanceAdjustmentForm.IsOpen, [Is].False)
    End Sub

    ''' <summary>避让调整 with two points picked on a bar: whatever comes of the change, no transaction is left open in the
    ''' document, so the next change can start (here the bar can't be rebuilt: the version layer has no FreeCurveRebar).</summary>
    <Test>
    Public Sub AdjustingABarLeavesNoTransactionOpen()
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <WallType id="4" name="200" width="200"/>
                <Wall id="5" type="4" baseLevel="2" height="3000"><Line from="0,0,0" to="4000,0,0"/></Wall>
                <RebarBarType id="40" name="16 HRB400" diameter="16"/>
                <Rebar id="43" type="40" host="5" normal="0,1,0"><Line from="0,0,1500" to="4000,0,1500"/></Rebar>
            </Model>)
        RebarFunc.PubModule.InitRebarFunc(doc, "")
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        Try
            Assert.That(New AvoidanceAdjustmentCmd().Execute(data, "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
            Dim window = OpenFormsNow().OfType(Of AvoidanceAdjustmentForm)().Single()
            Dim mm = 1 / 304.8
            window.UIDoc.Selection.QueueClicks({New ElementId(43), New ElementId(43)}, {New XYZ(1000 * mm, 0, 1500 * mm), New XYZ(3000 * mm, 0, 1500 * mm)})
            CType(window.GetType().GetProperty("ButtonAdjust", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(window), Button).PerformClick()
            Assert.DoesNotThrow(Sub() Change(doc, Sub()
                                                  End Sub))
        Finally
            For Each f In OpenFormsNow().OfType(Of AvoidanceAdjustmentForm)().ToList()
                f.Close()
            Next
        End Try
    End Sub
End Class
