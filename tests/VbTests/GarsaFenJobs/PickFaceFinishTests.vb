Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 015's 选面装饰 (PickFaceZS), behind its licence check: what the command runs once the check has passed (the
''' finishes window DecorateXM on the document, shown and held in the shared handler slot), then 选面布置 with a wall
''' finish type chosen: the face the user picks on a wall gets a finish wall of that type over it.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class PickFaceFinishTests
    <TearDown>
    Public Sub CloseWindows()
        For Each f In OpenFormsNow().OfType(Of DecorateXM)().ToList()
            f.Close()
        Next
        FuncIxreVik.PubModule.m_Handler.m_Form = Nothing
    End Sub

    Private Shared Function Find(Of T As Control)(f As Control, name As String) As T
        Return CType(f.Controls.Find(name, True).Single(), T)
    End Function

    <Test>
    Public Sub PickFace_ThePickedWallFaceGetsAFinishWallOfTheChosenType()
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <Level id="3" name="F2" elevation="3000"/>
                <WallType id="4" name="200" width="200"/>
                <Wall id="5" type="4" baseLevel="2" baseOffset="0" topLevel="3" topOffset="0">
                    <Line from="0,0,0" to="6000,0,0"/>
                </Wall>
                <WallType id="13" name="内墙面20" width="20"/>
            </Model>)
        Dim ui As New UIApplication(doc.Application)
        FuncIxreVik.PubModule.doc = doc
        Dim frm As New DecorateXM With {.doc = doc}
        FuncIxreVik.PubModule.m_Handler.m_Form = frm
        frm.Show()
        Find(Of DevExpress.XtraEditors.ComboBoxEdit)(frm, "ComboBoxEdit1").Text = "内墙面20"
        ' the user clicks the wall's face on the +Y side, half way up
        ui.ActiveUIDocument.Selection.QueueClicks({New ElementId(5)}, {New XYZ(3000 * Mm, 100 * Mm, 1500 * Mm)})
        Using boxes As New MessageBoxWatcher(DialogResult.Yes)
            Find(Of Button)(frm, "ArrangeByFace").PerformClick()
            Assert.That(boxes.Texts, [Is].EqualTo({"选择平面或斜面将无法生成构件，是否继续？"}))
        End Using
        Dim made = New FilteredElementCollector(doc).OfClass(GetType(Wall)).Cast(Of Wall)().Where(Function(w) w.Id.IntegerValue <> 5).ToList()
        Assert.That(made.Count, [Is].EqualTo(1))
        Assert.That(made(0).GetTypeId().IntegerValue, [Is].EqualTo(13))
        Dim c = CType(made(0).Location, LocationCurve).Curve
        Dim ends = {c.GetEndPoint(0), c.GetEndPoint(1)}.Select(Function(p) Math.Round(p.X / Mm) & "," & Math.Round(p.Y / Mm)).OrderBy(Function(s) s, StringComparer.Ordinal)
        Assert.That(ends, [Is].EqualTo({"0,100", "6000,100"}))
        Dim box = made(0).BoundingBox(Nothing)
        Assert.That({Math.Round(box.Min.Z / Mm), Math.Round(box.Max.Z / Mm)}, [Is].EqualTo({0, 3000}))
    End Sub
End Class
