Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports LogoInfomation
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 068 LogoInfomation's jobs of rebar drawings, tags and cut lists, on small models in the Revit stand-in.
''' The commands ask the rebar licence first (GJCheckDog): here the licence-server stand-in refuses, so they stop;
''' the jobs are run from behind that check, through the code the command runs once it has passed.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class LogoInfomationTests
    Private Shared ReadOnly Model As XElement =
        <Model version="2019">
            <Level id="2" name="F1" elevation="0"/>
            <Level id="6" name="F2" elevation="3000"/>
            <TextNoteType id="21" name="3.5mm"/>
            <ViewPlan id="22" name="一层结构平面" level="2"/>
            <ViewPlan id="23" name="二层结构平面" level="6"/>
        </Model>

    <Test>
    Public Sub RebarDrawingCommandsStopAtTheirLicenceCheck()
        Dim doc As Document = Open(Model)
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        Dim commands As IExternalCommand() = {New GenerateDrawingClass(), New ShowRebarClass()}
        RefusedLicence.Run(Sub()
                               Using New MessageBoxWatcher()
                                   For Each cmd In commands
                                       Assert.That(cmd.Execute(data, "", New ElementSet()), [Is].EqualTo(Result.Failed), cmd.GetType().Name)
                                   Next
                               End Using
                           End Sub)
        Assert.That(New FilteredElementCollector(doc).OfClass(GetType(ViewSheet)).ToElements(), [Is].Empty)
    End Sub

    ''' <summary>出图 (GenerateDrawingClass → GrawingBathFrm → DesinDrawingEventHandler): each chosen view goes on a
    ''' new sheet named after it; a view already on a sheet gets no second one.</summary>
    <Test>
    Public Sub GenerateDrawingPutsEachViewOnItsOwnSheetOnce()
        Dim doc As Document = Open(Model)
        Dim handler As New DesinDrawingEventHandler With {.tkValue = "A1 公制"}
        handler.viewList.Add(New ElementId(22))
        handler.viewList.Add(New ElementId(23))
        Dim ui As New UIApplication(doc.Application)
        Using watcher As New MessageBoxWatcher()
            handler.Execute(ui)
            Assert.That(watcher.Texts.Last(), [Is].EqualTo("生成图纸成功"))
        End Using
        Dim sheets = New FilteredElementCollector(doc).OfClass(GetType(ViewSheet)).Cast(Of ViewSheet)().ToList()
        Assert.That(sheets.Select(Function(s) s.Name), [Is].EquivalentTo({"一层结构平面", "二层结构平面"}))
        For Each s In sheets
            Assert.That(s.GetAllPlacedViews().Select(Function(v) doc.GetElement(v).Name), [Is].EqualTo({s.Name}))
        Next
        Assert.That(ui.ActiveUIDocument.ActiveView.Name, [Is].EqualTo("一层结构平面"), "the first sheet is opened")

        Dim again As ViewSheet
        Using New MessageBoxWatcher()
            again = DesinDrawing.CreateDraw(doc, New List(Of ElementId) From {New ElementId(22)}, "A1 公制")
        End Using
        Assert.That(again.Name, [Is].EqualTo("一层结构平面"))
        Assert.That(New FilteredElementCollector(doc).OfClass(GetType(ViewSheet)).GetElementCount(), [Is].EqualTo(2))
    End Sub
End Class
