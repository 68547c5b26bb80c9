Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports NUnit.Framework

Namespace CADIntoLibTests

    ''' <summary>
    ''' 图纸目录表头 (069 DrawingsCatalogueTable, which 055's drawing catalogue runs to read a catalogue table's header):
    ''' the table boxed in a drawing's extracted layers is split into cells along its lines; the row with the most
    ''' catalogue keywords is the header, each of its cells named by its text with its width (mm), and the header's
    ''' height is the distance down to the next line.
    ''' </summary>
    <TestFixture, Apartment(Threading.ApartmentState.STA)>
    Public Class DrawingsCatalogueTableTests
        <Test>
        Public Sub TheHeaderRowGivesItsColumnsAndHeight()
            Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "catalogue-" & Guid.NewGuid().ToString("N") & ".xml")
            Call <Model version="2019">
                     <Level id="2" name="F1" elevation="0"/>
                     <ViewPlan id="3" name="F1" level="2"/>
                 </Model>.Save(file)
            Dim doc = New Application("2019").OpenDocumentFile(file)
            Dim cad As New CadLib.CadCore
            Dim start As New GraphicsMathLib.Init()
            start.Init(cad, IO.Path.GetTempPath())
            start.LoadForm(cad)
            cad.Lock()
            ' the drawing's layer as the extraction keeps it (RevitDwgClass.AllLayerCol): the table's lines and texts (mm)
            Dim layer As New Collection
            Dim ft = Function(x As Double, y As Double) New XYZ(x / 304.8, y / 304.8, 0)
            For Each y As Double In {3000, 2000, 1000, 0}
                layer.Add(Line.CreateBound(ft(0, y), ft(16000, y)))
            Next
            For Each x As Double In {0, 2000, 6000, 16000}
                layer.Add(Line.CreateBound(ft(x, 3000), ft(x, 0)))
            Next
            For Each cell In {({"序号", 500.0, 2300.0}), ({"图号", 2500.0, 2300.0}), ({"图纸名称", 8000.0, 2300.0}),
                              ({"1", 500.0, 1300.0}), ({"JS-01", 2500.0, 1300.0}), ({"首层平面图", 8000.0, 1300.0})}
                layer.Add(New FuncIxreVik.CADTextData With {.Text = CStr(cell(0)), .Point = ft(CDbl(cell(1)), CDbl(cell(2))),
                          .Width = 1000 / 304.8, .Height = 400 / 304.8})
            Next
            Dim extracted = FuncIxreVik.RevitDwgClass.AllLayerCol
            FuncIxreVik.RevitDwgClass.AllLayerCol = New Collection From {layer}
            Dim table As New CADIntoLibIxreVik.DrawingsCatalogueTable()
            Try
                table.PickBoxChange(doc, New Autodesk.Revit.UI.Selection.PickedBox With {.Min = ft(-500, -500), .Max = ft(16500, 3500)})
            Finally
                FuncIxreVik.RevitDwgClass.AllLayerCol = extracted
            End Try
            Assert.That(table.NameDic.Keys, [Is].EqualTo({"序号", "图号", "图纸名称"}))
            Assert.That(table.NameDic.Values.Select(Function(w) Math.Round(w)), [Is].EqualTo({2000, 4000, 10000}))
            Assert.That(Math.Round(table.Heigh), [Is].EqualTo(1000))
        End Sub
    End Class
End Namespace
