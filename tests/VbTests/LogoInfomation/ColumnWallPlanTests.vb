Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports LogoInfomation
Imports NUnit.Framework

''' <summary>
''' 068's 柱墙平面图 (PoleAndWallPlaneDrawClass), behind its licence check (GJCheckDog, which refuses here): the command's
''' level dialog (SelectLevelFrm for 柱墙图); OK makes the level's plan drawing, in which only the level's columns,
''' structural walls and beams stay shown. A beam's level is read by the host's Chinese name 参照标高 (a host in Chinese,
''' as the program's users run it).
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ColumnWallPlanTests
    <TearDown>
    Public Sub CloseWindows()
        For Each f In OpenFormsNow()
            f.Close()
        Next
    End Sub

    <Test>
    Public Sub ColumnWallPlan_TheLevelsDrawingShowsItsColumnsWallsAndBeamsOnly()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "revit-model-" & Guid.NewGuid().ToString("N") & ".xml")
        Call <Model version="2019">
                 <Level id="2" name="F1" elevation="0"/>
                 <Level id="3" name="F2" elevation="3000"/>
                 <ViewPlan id="22" name="一层结构平面" level="2"><Param name="视图比例" type="Integer" value="100"/></ViewPlan>
                 <WallType id="4" name="墙200" width="200"/>
                 <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="3000"><Param builtIn="WALL_STRUCTURAL_SIGNIFICANT" type="Integer" value="1"/><Line from="0,0,0" to="6000,0,0"/></Wall>
                 <Wall id="6" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,4000,0" to="6000,4000,0"/></Wall>
                 <Family id="8" name="矩形柱" category="OST_StructuralColumns">
                     <Symbol id="9" name="500x500"><Param name="b" type="Length" value="500"/><Param name="h" type="Length" value="500"/></Symbol>
                 </Family>
                 <Column id="10" symbol="9" at="8000,0,0" rotation="0" baseLevel="2" baseOffset="0" topLevel="3" topOffset="0"/>
                 <Family id="11" name="矩形梁" category="OST_StructuralFraming">
                     <Symbol id="12" name="300x600"><Param name="b" type="Length" value="300"/><Param name="h" type="Length" value="600"/></Symbol>
                 </Family>
                 <Beam id="13" symbol="12" level="2" from="0,2000,0" to="6000,2000,0"/>
                 <Beam id="14" symbol="12" level="3" from="0,2000,3000" to="6000,2000,3000"/>
             </Model>.Save(path)
        Dim app As New Application("2019", LanguageType.Chinese_Simplified)
        Dim uiApp As New UIApplication(app)
        RevitLibIxreVik.RevitVersion.Init(app)
        Dim doc = app.OpenDocumentFile(path)
        Dim frm As New SelectLevelFrm With {.doc = doc, .uiDoc = uiApp.ActiveUIDocument, .DrawingType = DrawingViewType.柱墙图, .DrawingName = "柱墙平面图"}
        Dim timer As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   If Not frm.Visible Then Return
                                   timer.Stop()
                                   ' the user ticks F1 and presses OK
                                   Dim tree = CType(frm.Controls.Find("TagTreeList", True).Single(), DevExpress.XtraTreeList.TreeList)
                                   tree.Nodes(0).Nodes(0).Checked = True
                                   CType(frm.Controls.Find("Button1", True).Single(), Windows.Forms.Button).PerformClick()
                               End Sub
        timer.Start()
        Using boxes As New MessageBoxWatcher()
            Assert.That(frm.ShowDialog(), [Is].EqualTo(Windows.Forms.DialogResult.OK))
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
        timer.Dispose()
        Dim drawing = New FilteredElementCollector(doc).OfClass(GetType(ViewPlan)).Cast(Of ViewPlan)().Single(Function(v) v.Name = "F1 柱墙平面图")
        Dim shown = {5, 6, 10, 13, 14}.Where(Function(id) Not doc.GetElement(New ElementId(id)).IsHidden(drawing))
        ' the structural wall, the column and F1's beam; not the other wall, nor F2's beam
        Assert.That(shown, [Is].EquivalentTo({5, 10, 13}))
    End Sub
End Class
