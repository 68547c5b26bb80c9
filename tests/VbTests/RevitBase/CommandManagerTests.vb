Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NUnit.Framework
Imports VbTests.RevitModels
Imports RevitLibIxreVik

''' <summary>
''' 030 RevitCommandManager: a modeless window hands a change to the host, which runs it in its session.
''' </summary>
<TestFixture>
Public Class CommandManagerTests
    <Test>
    Public Sub SentCommandChangesTheModelAndReportsItsFailure()
        Dim doc As Document = Open(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>)
        RevitCommandManager.Init()
        RevitCommandManager.SendCommand(Sub(app As UIApplication, args() As Object)
                                            Dim d As Document = app.ActiveUIDocument.Document
                                            Change(d, Sub() Level.Create(d, CDbl(args(0))))
                                        End Sub, 10.0)
        Assert.That(RevitCommandManager.LastError, [Is].Null)
        Assert.That(New FilteredElementCollector(doc).OfClass(GetType(Level)).Cast(Of Level)().Select(Function(l) l.Elevation), [Is].EqualTo({0.0, 10.0}))

        RevitCommandManager.SendCommand(Sub(app As UIApplication, args() As Object) Level.Create(app.ActiveUIDocument.Document, 20.0))
        Assert.That(RevitCommandManager.LastError, Does.StartWith("Attempt to modify the model outside of transaction."))
    End Sub
End Class
