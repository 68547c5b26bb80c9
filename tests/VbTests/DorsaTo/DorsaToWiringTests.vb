Imports NUnit.Framework
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AZCommInit
Imports RevitDevHelper
Imports RevitExtension
Imports WelreMex

''' <summary>
''' 012 DorsaTo, electrical wiring layout (电气配线, command LinesLayoutExecute): the window lists the model's
''' wiring rows (ConduitLineItem), kept in the model's data storage; 新增 adds the next free DL row and closing the
''' window writes the rows back through the host's external event.
''' </summary>
<TestFixture>
Public Class DorsaToWiringTests
    <OneTimeSetUp>
    Public Sub Session()
        ElteNexWindows.NoUpdateCheck()
        AzProjects.UseShippedFiles()
    End Sub

    ''' <summary>Runs the command and lets the test act on its modeless window until the window closes.</summary>
    Friend Shared Sub RunModeless(Of T As Form)(cmd As IExternalCommand, data As ExternalCommandData, act As Action(Of T))
        Using box As New MessageBoxWatcher()
            Assert.That(cmd.Execute(data, "", Nothing), [Is].EqualTo(Result.Succeeded))
            Dim frm As T = OpenFormsNow().OfType(Of T)().FirstOrDefault()
            Assert.That(frm, [Is].Not.Null, "the window did not open")
            Application.DoEvents()
            act(frm)
            If Not frm.IsDisposed Then frm.Close()
            Application.DoEvents()
        End Using
    End Sub

    Friend Shared Sub Click(frm As Form, name As String)
        CType(frm.Controls.Find(name, True).Single(), Button).PerformClick()
        Application.DoEvents()
    End Sub

    Private Shared Function Rows(doc As Document) As List(Of ConduitLineItem)
        Using ts As New Transaction(doc, "read")
            ts.Start()
            Dim list = RvtDB.GetDataFromDataStorage(Of List(Of ConduitLineItem))(New DataStorageBLL(doc), DataStorageType.ConduitLinesLayout)
            ts.RollBack()
            Return list
        End Using
    End Function

    <Test>
    Public Sub AddedRowsAreKeptInTheModel()
        Dim doc = AzProjects.OpenModel(<Model version="2019">
                                           <Level id="2" name="F1" elevation="0"/>
                                       </Model>, "Wiring")
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        RunModeless(Of DorsaTo.ConduitLinesForm)(New DorsaTo.LinesLayoutExecute(), data,
            Sub(frm)
                Click(frm, "btnAdd")
                Click(frm, "btnAdd")
            End Sub)
        Dim stored = Rows(doc)
        Assert.That(stored.Select(Function(r) r.Name), [Is].EqualTo({"DL1", "DL2"}))
        Assert.That(stored.Select(Function(r) r.WeakStrongElec).Distinct(), [Is].EqualTo({"自动匹配"}))
        CommInit.ProjecDBDispose(doc)
    End Sub

    Private Shared Function ModelWithRows(name As String, ParamArray rows As ConduitLineItem()) As Document
        Dim doc = AzProjects.OpenModel(<Model version="2019">
                                           <Level id="2" name="F1" elevation="0"/>
                                       </Model>, name)
        Using ts As New Transaction(doc, "rows")
            ts.Start()
            RvtDB.SetDataToDataStorage(New DataStorageBLL(doc), DataStorageType.ConduitLinesLayout, rows.ToList())
            ts.Commit()
        End Using
        Return doc
    End Function

    Private Shared Function Row(name As String, speciality As String) As ConduitLineItem
        Return New ConduitLineItem() With {.Name = name, .LineCount = 1, .LinesLength = "自动匹配", .Scale = 1.0, .WeakStrongElec = speciality, .SectionArea = 2.5}
    End Function

    <Test>
    Public Sub ANewRowTakesTheNumberAfterTheHighestAndLeavesGaps()
        Dim doc = ModelWithRows("Numbers", Row("DL1", "强电"), Row("DL3", "强电"), Row("DL10", "弱电"), Row("照明", "强电"))
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        RunModeless(Of DorsaTo.ConduitLinesForm)(New DorsaTo.LinesLayoutExecute(), data, Sub(frm) Click(frm, "btnAdd"))
        Assert.That(Rows(doc).Select(Function(r) r.Name), [Is].EqualTo({"DL1", "DL3", "DL10", "照明", "DL11"}))
        CommInit.ProjecDBDispose(doc)
    End Sub

    <Test>
    Public Sub ARowWithoutSpecialityKeepsTheTableFromBeingSaved()
        Dim doc = ModelWithRows("NoSpeciality", Row("DL1", ""))
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        Dim texts As List(Of String) = Nothing
        Using box As New MessageBoxWatcher()
            RunModeless(Of DorsaTo.ConduitLinesForm)(New DorsaTo.LinesLayoutExecute(), data, Sub(frm) Click(frm, "btnAdd"))
            texts = box.Texts.ToList()
        End Using
        Assert.That(texts, Has.Some.EqualTo("专业不能为空"))
        Assert.That(Rows(doc).Select(Function(r) r.Name), [Is].EqualTo({"DL1"}))
        CommInit.ProjecDBDispose(doc)
    End Sub
End Class
