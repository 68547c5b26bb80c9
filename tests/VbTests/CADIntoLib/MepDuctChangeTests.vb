Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Mechanical
Imports NUnit.Framework

Namespace CADIntoLibTests

    ''' <summary>
    ''' 风管转化 (069 DuctChangeForm, opened by DuctChangeCmd once its licence check has passed): 一键转化 reads the ducts
    ''' of the chosen layer, each drawn by its two sides, and their size labels (630x320) into the preview
    ''' (DuctChangePreviewFrm), whose 转化 draws each duct on its centre line at the label's size, at the offset shown.
    ''' </summary>
    <TestFixture, Apartment(Threading.ApartmentState.STA)>
    Public Class MepDuctChangeTests

        <Test>
        Public Sub TheTwoSidesOfALabelledDuctBecomeOneDuctOfTheLabelsSize()
            Dim drawing As New MepDrawing({})
            Using t As New Transaction(drawing.Doc, "风管类型")
                t.Start()
                drawing.Doc.Add(New DuctType()).LoadName("CX标准风管")
                drawing.Doc.Add(New MechanicalSystemType()).LoadName("送风")
                t.Commit()
            End Using
            ' a duct 630 wide, 6000 long, labelled 630x320 beside it
            drawing.Link(MepDrawing.DxfLine("M-DUCT", 0, 0, 6000, 0), MepDrawing.DxfLine("M-DUCT", 0, 630, 6000, 630),
                         MepDrawing.DxfText("M-DIM", 2500, 900, "630x320"))
            Dim form As New CADIntoLibIxreVik.DuctChangeForm()
            Try
                form.Init(New Collection From {drawing.Layer("M-DIM")}, New Collection From {drawing.Layer("M-DUCT")}, drawing.Layers, New Collection)
                form.Show()
                form.ChangZD()
                Dim preview = OpenFormsNow().OfType(Of CADIntoLibIxreVik.DuctChangePreviewFrm)().Single()
                ' the user keeps the system and duct types the rows show (Mono's combo cells don't give their shown
                ' default as their value, so they are picked here as the user would)
                For Each row As System.Windows.Forms.DataGridViewRow In CType(preview.Controls.Find("dgvChange", True)(0), System.Windows.Forms.DataGridView).Rows
                    row.Cells("systemtype").Value = "送风"
                    row.Cells("linetype").Value = "CX标准风管"
                Next
                Using boxes As New MessageBoxWatcher()
                    CType(preview.Controls.Find("BtnChange", True)(0), System.Windows.Forms.Button).PerformClick()
                    Assert.That(boxes.Texts.Select(Function(s) s.Split(ChrW(13))(0)), [Is].EqualTo({"转化成功1个风管实例"}))
                End Using
                Dim duct = drawing.Elements(Of Duct)().Single()
                Dim line = CType(duct.Location, LocationCurve).Curve
                Assert.That({Math.Round(line.GetEndPoint(0).Y * 304.8), Math.Round(line.GetEndPoint(1).Y * 304.8)}, [Is].EqualTo({315, 315}))
                Assert.That({Math.Round(duct.Width * 304.8), Math.Round(duct.Height * 304.8)}, [Is].EqualTo({630, 320}))
            Finally
                For Each f In OpenFormsNow().OfType(Of CADIntoLibIxreVik.DuctChangePreviewFrm)().ToList()
                    f.Dispose()
                Next
                form.Dispose()
                FuncIxreVik.PubModule.m_Handler.RestoreData()
            End Try
        End Sub
    End Class
End Namespace
