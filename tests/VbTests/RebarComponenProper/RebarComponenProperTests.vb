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
End Class
