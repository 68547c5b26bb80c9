Imports NUnit.Framework
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AZCommInit

''' <summary>
''' 041's 套管 (AZRingAndCasing; no licence check): sets up the installation project, then 012's
''' RingAndCasingClass counts for each vertical drain pipe (管道 whose name holds 排水 or 雨水) the fire collars
''' (阻火圈), casings (套管) and waterproof casings (防水套管, at a level named RF) where it passes a level, and writes
''' them to the pipe's shared parameters of those names.
''' </summary>
<TestFixture>
Public Class AzRingAndCasingTests
    Private Shared Function Counts() As XElement()
        Return {"阻火圈", "套管", "防水套管"}.Select(Function(n) <Param name=<%= n %> type="Text" value="" shared="true"/>).ToArray()
    End Function

    <Test>
    Public Sub DrainRiserGetsACollarAtEachLevelAndAWaterproofCasingAtTheRoof()
        ElteNexWindows.NoUpdateCheck()
        AzProjects.UseShippedFiles()
        ' a drain riser through F1, F2 and the roof RF, and a supply riser beside it; the pipes carry the three shared
        ' parameters (the stand-in's binding gives the elements of a bound category none)
        Dim doc = AzProjects.OpenModel(<Model version="2019">
                                           <Level id="2" name="F1" elevation="0"/>
                                           <Level id="3" name="F2" elevation="3000"/>
                                           <Level id="4" name="RF" elevation="6000"/>
                                           <PipeType id="30" name="管道"/>
                                           <Pipe id="5" name="排水管" level="2" from="0,0,-500" to="0,0,6500" diameter="100"><%= Counts() %></Pipe>
                                           <Pipe id="6" name="给水管" level="2" from="1000,0,-500" to="1000,0,6500" diameter="50"><%= Counts() %></Pipe>
                                       </Model>, "Casing")
        Try
            CommInit.InitProperty(doc)
            Using t As New Transaction(doc, "pipe properties")
                t.Start()
                For Each id In {30, 5, 6}
                    Assert.That(CommInit.PropertyOperate.AddProperty(doc.GetElement(New ElementId(id)), "管道"), [Is].True)
                Next
                t.Commit()
            End Using
            Using box As New MessageBoxWatcher()
                Assert.That(New AZAllExecuteCommand.AZRingAndCasing().Execute(New ExternalCommandData(New UIApplication(doc.Application)), "", Nothing),
                            [Is].EqualTo(Result.Succeeded))
                Assert.That(box.Texts, [Is].EqualTo({"计算完成"}))
            End Using
            Dim counts = Function(id As Integer) {"阻火圈", "套管", "防水套管"}.Select(
                Function(n) doc.GetElement(New ElementId(id)).LookupParameter(n)?.AsString()).ToArray()
            Assert.That(counts(5), [Is].EqualTo({"3", "2", "1"}))
            Assert.That(counts(6), [Is].EqualTo({"", "", ""}))
        Finally
            CommInit.ProjecDBDispose(doc)
        End Try
    End Sub
End Class
