Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports LogoInfomation
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 068 LogoInfomation's rebar tag, label and export jobs, on small models in the Revit stand-in. Each command asks
''' the rebar licence first (GJCheckDog), which refuses here (LogoInfomationCutListTests): the tests begin behind it,
''' with what the command runs once the check has passed (its window, given what the command gives it).
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class LogoInfomationTagTests
    Private Shared ReadOnly Model As XElement =
        <Model version="2019">
            <Level id="2" name="F1" elevation="0"/>
            <ViewPlan id="22" name="一层结构平面" level="2"/>
            <ViewPlan id="23" name="二层结构平面" level="2"/>
            <TextNoteType id="21" name="3.5mm"/>
            <WallType id="4" name="墙200" width="200"/>
            <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="3000"><Param name="标记" type="Text" value="Q1"/><Line from="0,0,0" to="6000,0,0"/></Wall>
            <Wall id="6" type="4" baseLevel="2" baseOffset="0" height="3000"><Param name="标记" type="Text" value=""/><Line from="0,4000,0" to="6000,4000,0"/></Wall>
        </Model>

    <TearDown>
    Public Sub CloseWindows()
        For Each f In OpenFormsNow()
            f.Close()
        Next
    End Sub

    Private Shared Function Find(Of T As Control)(owner As Control, name As String) As T
        Return CType(owner.Controls.Find(name, True).Single(), T)
    End Function

    Private Shared Function Tags(doc As Document) As List(Of IndependentTag)
        Return New FilteredElementCollector(doc).OfClass(GetType(IndependentTag)).Cast(Of IndependentTag)().ToList()
    End Function

    ''' <summary>平法绘图 (LogoDrawClass → DrawTagFrm, 墙): each wall of the active view that has a mark gets one tag of
    ''' the wall tag family, its head on the wall's middle; a wall with an empty mark gets none; a second run replaces
    ''' the tags instead of adding to them.</summary>
    <Test>
    Public Sub LogoDrawTagsTheMarkedWallsOfTheActiveViewOnce()
        Dim doc As Document = Open(Model)
        ' the program's property classes, as the add-in reads them at start (each records its own name as 构件类型):
        ' the tags are filed under 板标记
        RevitModels.ShippedPropertyClasses(doc)
        Dim run = Sub()
                      Dim frm As New DrawTagFrm With {.doc = doc}
                      Using driver As New ModalFormDriver(Of DrawTagFrm)(Sub(f)
                                                                               Find(Of RadioButton)(f, "RadioButton3").Checked = True
                                                                               Find(Of CheckBox)(f, "CheckBox5").Checked = False
                                                                               Find(Of Control)(f, "TextBoxNum1").Text = "0"
                                                                               Find(Of Button)(f, "BtnOk").PerformClick()
                                                                           End Sub),
                            watcher As New MessageBoxWatcher()
                          frm.ShowDialog()
                          If driver.Failure IsNot Nothing Then Throw driver.Failure
                          Assert.That(watcher.Texts, [Is].EqualTo({"标记生成成功！"}))
                      End Using
                  End Sub
        run()
        Dim made = Tags(doc)
        Assert.That(made.Select(Function(t) RevitLibIxreVik.RevitVersionClass.TaggedLoaclElementid(t).IntegerValue), [Is].EqualTo({5}))
        ' of the wall number tag family the add-in ships (RFA\2019\墙编号标记.rfa)
        Assert.That(doc.GetElement(made(0).GetTypeId()).Name, [Is].EqualTo("墙编号标记"))
        Assert.That({made(0).TagHeadPosition.X / Mm, made(0).TagHeadPosition.Y / Mm}, [Is].EqualTo({3000, 0}).Within(0.001))
        run()
        Assert.That(Tags(doc).Count, [Is].EqualTo(1))
    End Sub

    ''' <summary>平法绘图 with leaders (墙): a curved wall that has a mark is tagged too, its head above the wall's box, as
    ''' for a wall without a straight location line.</summary>
    <Test>
    Public Sub LogoDrawWithLeadersTagsACurvedWall()
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <ViewPlan id="22" name="一层结构平面" level="2"/>
                <WallType id="4" name="墙200" width="200"/>
                <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="3000"><Param name="标记" type="Text" value="Q1"/><Arc from="0,0,0" to="6000,0,0" through="3000,1500,0"/></Wall>
            </Model>)
        RevitModels.ShippedPropertyClasses(doc)
        Dim frm As New DrawTagFrm With {.doc = doc}
        Using driver As New ModalFormDriver(Of DrawTagFrm)(Sub(f)
                                                                 Find(Of RadioButton)(f, "RadioButton3").Checked = True
                                                                 Find(Of CheckBox)(f, "CheckBox5").Checked = True
                                                                 Find(Of Control)(f, "TextBoxNum1").Text = "0"
                                                                 Find(Of Button)(f, "BtnOk").PerformClick()
                                                             End Sub),
              watcher As New MessageBoxWatcher()
            frm.ShowDialog()
            If driver.Failure IsNot Nothing Then Throw driver.Failure
            Assert.That(watcher.Texts, [Is].EqualTo({"标记生成成功！"}))
        End Using
        Dim made = Tags(doc)
        Assert.That(made.Select(Function(t) RevitLibIxreVik.RevitVersionClass.TaggedLoaclElementid(t).IntegerValue), [Is].EqualTo({5}))
        Assert.That(made(0).TagHeadPosition.Y / Mm, [Is].GreaterThan(1500))
    End Sub

    ''' <summary>导出DWG (ExportDwgClass → ExportDwgFrm): the window lists the model's sheets; the checked one goes to a
    ''' DWG named after its number and name where the user saves, with the lines of its view; the unchecked one stays
    ''' behind, and with nothing checked nothing is asked or written.</summary>
    <Test>
    Public Sub ExportDwgWritesOnlyTheCheckedSheets()
        Dim doc As Document = Open(Model)
        Dim sheets As New List(Of ViewSheet)
        Using New MessageBoxWatcher()
            For Each id In {22, 23}
                Dim view = CType(doc.GetElement(New ElementId(id)), View)
                Change(doc, Sub() doc.Create.NewDetailCurve(view, Line.CreateBound(New XYZ(0, 0, 0), New XYZ(id * 100 * Mm, 0, 0))))
                sheets.Add(DesinDrawing.CreateDraw(doc, New List(Of ElementId) From {view.Id}, "A1 公制"))
            Next
        End Using
        Dim folder = Path.Combine(Path.GetTempPath(), "logo-tagb-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim uiDoc = New UIApplication(doc.Application).ActiveUIDocument
        Dim frm As New ExportDwgFrm With {.doc = doc, .uiDoc = uiDoc}
        frm.Show()
        Dim tree = Find(Of DevExpress.XtraTreeList.TreeList)(frm, "TreeList1")
        Assert.That(tree.Nodes.Count, [Is].EqualTo(2))
        Using watcher As New MessageBoxWatcher(), files As New FileDialogDriver()
            Find(Of Button)(frm, "BtnOk").PerformClick()
            Assert.That(watcher.Texts, [Is].EqualTo({"请先勾选图纸！"}))
            Assert.That(files.Shown, [Is].Empty)
        End Using
        tree.Nodes(0).Checked = True
        Using watcher As New MessageBoxWatcher(), files As New FileDialogDriver(Path.Combine(folder, "out"))
            Find(Of Button)(frm, "BtnOk").PerformClick()
            Assert.That(files.Shown, [Is].EqualTo({"SaveFileDialog"}))
            Assert.That(watcher.Texts.Single(), Does.StartWith("导出成功"))
        End Using
        Dim written = Directory.GetFiles(folder, "*.dwg", SearchOption.AllDirectories)
        Assert.That(written.Select(Function(f) Path.GetFileName(f)), [Is].EqualTo({sheets(0).SheetNumber & "一层结构平面.dwg"}))
        Dim pairs = File.ReadAllLines(written(0))
        Assert.That(pairs(Array.IndexOf(pairs, "LINE") + 10), [Is].EqualTo("2200"), "the line's end X in mm")
        Assert.That(uiDoc.ActiveView.Id, [Is].EqualTo(sheets(0).Id))
        Assert.That(frm.IsDisposed, [Is].True)
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>标注墙 (TagWallClass → BasePublicClass.PoleTag; 标注柱/梁 take the same path with their categories): a
    ''' picked member must hold bars; a wall without any (another wall has one) is refused with a message, and no
    ''' drawing view is made.</summary>
    <Test>
    Public Sub TagCommandsRefuseAPickedMemberWithoutBars()
        Dim doc As Document = Open(Model)
        Dim uiDoc = New UIApplication(doc.Application).ActiveUIDocument
        Change(doc, Sub() Rebar.CreateFromCurves(doc, RebarStyle.Standard, RebarBarType.Create(doc), Nothing, Nothing, doc.GetElement(New ElementId(5)),
                        XYZ.BasisZ, New List(Of Curve) From {Line.CreateBound(New XYZ(0, 0, 100 * Mm), New XYZ(6000 * Mm, 0, 100 * Mm))},
                        RebarHookOrientation.Left, RebarHookOrientation.Left, True, False))
        uiDoc.Selection.QueuePicks(New ElementId(6))
        Using watcher As New MessageBoxWatcher(),
              naming As New ModalFormDriver(Of ViewNameFrm)(Sub(f) Assert.Fail("no view is named for a refused pick"))
            BasePublicClass.PoleTag(doc, uiDoc, New List(Of Integer) From {BuiltInCategory.OST_Walls}, "墙")
            Assert.That(watcher.Texts, [Is].EqualTo({"选择的构件不存在钢筋实体，请先进行钢筋实体布置!"}))
            Assert.That(naming.Seen, [Is].False)
        End Using
        Assert.That(New FilteredElementCollector(doc).OfClass(GetType(View3D)).ToElements(), [Is].Empty)
    End Sub
End Class
