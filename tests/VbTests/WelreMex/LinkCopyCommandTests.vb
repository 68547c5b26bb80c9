Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NUnit.Framework
Imports WelreMex
Imports P = VbTests.WelreMexProject

''' <summary>
''' 040 WelreMex: 测试 (TestExecute) copies the host model's wall into the model that the first link shows, saves
''' that model, and links it again.
''' </summary>
<TestFixture>
Public Class LinkCopyCommandTests
    <Test>
    Public Sub TheWallIsCopiedIntoTheLinkedModelWhichIsLinkedAgain()
        Dim linked As String = Path.Combine(Path.GetTempPath(), "welremex-link-" & Guid.NewGuid().ToString("N") & ".xml")
        Call <Model version="2019"><Level id="7" name="F1" elevation="0"/><Level id="8" name="F2" elevation="4000"/></Model>.Save(linked)
        Try
            Dim p As New P(<WallType id="10" name="200" width="200"/>,
                           <Wall id="11" type="10" baseLevel="2" baseOffset="0" topLevel="3" topOffset="0" height="4000"><Line from="0,0,0" to="6000,0,0"/></Wall>,
                           <RevitLinkType id="20" name="linked" path=<%= linked %>/>,
                           <RevitLinkInstance id="21" type="20"/>)
            Assert.That(New TestExecute().Execute(p.CommandData, "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
            ' the old link is gone and a new one shows the saved file, which now holds the wall on the file's own levels (F1 is 7 there)
            Dim links = New FilteredElementCollector(p.Doc).OfClass(GetType(RevitLinkInstance)).Cast(Of RevitLinkInstance)().ToList()
            Assert.That(links.Count, [Is].EqualTo(1))
            Assert.That(links(0).Id.IntegerValue, [Is].Not.EqualTo(21))
            Dim walls = New FilteredElementCollector(links(0).GetLinkDocument()).OfClass(GetType(Wall)).Cast(Of Wall)().ToList()
            Assert.That(walls.Count, [Is].EqualTo(1))
            Assert.That(CType(walls(0).Location, LocationCurve).Curve.GetEndPoint(1).X / P.Mm, [Is].EqualTo(6000).Within(0.001))
            Assert.That(walls(0).get_Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT).AsElementId().IntegerValue, [Is].EqualTo(7))
            Assert.That(links(0).GetLinkDocument().PathName, [Is].EqualTo(linked))
        Finally
            File.Delete(linked)
        End Try
    End Sub

    <Test>
    Public Sub AModelWithoutWallsKeepsItsLink()
        Dim linked As String = Path.Combine(Path.GetTempPath(), "welremex-link-" & Guid.NewGuid().ToString("N") & ".xml")
        Call <Model version="2019"><Level id="7" name="F1" elevation="0"/></Model>.Save(linked)
        Try
            Dim p As New P(<RevitLinkType id="20" name="linked" path=<%= linked %>/>,
                           <RevitLinkInstance id="21" type="20"/>)
            Assert.That(New TestExecute().Execute(p.CommandData, "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
            Dim links = New FilteredElementCollector(p.Doc).OfClass(GetType(RevitLinkInstance)).ToElementIds()
            Assert.That(links.Select(Function(i) i.IntegerValue), [Is].EqualTo({21}))
        Finally
            File.Delete(linked)
        End Try
    End Sub
End Class
