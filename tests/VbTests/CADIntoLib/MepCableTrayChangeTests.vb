Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports NUnit.Framework

Namespace CADIntoLibTests

    ''' <summary>
    ''' 桥架转化 (069 CableTrayChangeForm, opened by CableTrayChangeCmd once its licence check has passed): 一键转化 reads
    ''' the trays of the chosen layer, each drawn by its two sides, into the preview (CableTrayChangPreviewFrm), whose
    ''' 转化 draws each tray on its centre line at the width between its sides, at the offset the preview shows.
    ''' </summary>
    <TestFixture, Apartment(Threading.ApartmentState.STA)>
    Public Class MepCableTrayChangeTests

        <Test>
        Public Sub TheTwoSidesOfATrayBecomeOneTrayOfTheirWidth()
            Dim drawing As New MepDrawing({<CableTrayType id="40" name="梯级式电缆桥架"/>})
            ' a tray 300 wide, 6000 long
            drawing.Link(MepDrawing.DxfLine("E-QJ", 0, 0, 6000, 0), MepDrawing.DxfLine("E-QJ", 0, 300, 6000, 300))
            Dim form As New CADIntoLibIxreVik.CableTrayChangeForm()
            Try
                form.Init(New Collection, New Collection From {drawing.Layer("E-QJ")}, drawing.Layers, New Collection)
                form.Show()
                form.ChangZD()
                Dim preview = OpenFormsNow().OfType(Of CADIntoLibIxreVik.CableTrayChangPreviewFrm)().Single()
                Using boxes As New MessageBoxWatcher()
                    CType(preview.Controls.Find("BtnChange", True)(0), System.Windows.Forms.Button).PerformClick()
                    Assert.That(boxes.Texts.Select(Function(s) s.Split(ChrW(13))(0)), [Is].EqualTo({"转化成功1个桥架实例"}))
                End Using
                Dim tray = drawing.Elements(Of CableTray)().Single()
                Dim line = CType(tray.Location, LocationCurve).Curve
                Assert.That({Math.Round(line.GetEndPoint(0).Y * 304.8), Math.Round(line.GetEndPoint(1).Y * 304.8)}, [Is].EqualTo({150, 150}))
                Assert.That(Math.Round(line.Length * 304.8), [Is].EqualTo(6000))
                Assert.That(Math.Round(tray.Width * 304.8), [Is].EqualTo(300))
            Finally
                For Each f In OpenFormsNow().OfType(Of CADIntoLibIxreVik.CableTrayChangPreviewFrm)().ToList()
                    f.Dispose()
                Next
                form.Dispose()
                FuncIxreVik.PubModule.m_Handler.RestoreData()
            End Try
        End Sub
    End Class
End Namespace
