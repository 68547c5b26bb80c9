Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports ComponentProper
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 014's commands as the ribbon starts them: each asks the lock first (CheckDog; NewFormProj2 GJCheckDog), here the
''' licence-server stand-in on 127.0.0.1 that UrlConfig.xml names, which refuses; so each fails before it opens a
''' window.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ComponentProperCommandTests
    <Test>
    Public Sub EveryCommandStopsAtItsLicenceCheck()
        Dim doc As Document = Open(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>)
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        Dim commands As IExternalCommand() = {
            New NewFormProj(), New NewFormProj2(), New NewGDFormProj(), New BillRuleSetClass(), New TemplateClass(),
            New JzTemplateClass(), New NewProperty(), New JzNewProperty(), New PropertyClass(), New JzPropertyClass(),
            New VisibleCategories(), New dockableClass(), New BtnViewRane(), New ItemEditClass()}
        RefusedLicence.Run(Sub()
                               Using New MessageBoxWatcher()
                                   For Each cmd In commands
                                       Assert.That(cmd.Execute(data, "", New ElementSet()), [Is].EqualTo(Result.Failed), cmd.GetType().Name)
                                   Next
                               End Using
                           End Sub)
        ' the two modeless windows (the others are modal and would have held the test up)
        Assert.That(OpenFormsNow().Where(Function(f) TypeOf f Is CommonLib.ApplyBillRuleFrm OrElse TypeOf f Is CommonLib.ZdytemplateFrm), [Is].Empty)
    End Sub
End Class
