Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports NUnit.Framework

Namespace CADIntoLibTests

    ''' <summary>
    ''' 栏杆转化 (069 RailingChangeForm, opened by RailingChangeCmd once its licence check has passed, with its settings
    ''' store): 框选转化 takes the lines of the railing layer within the box the user drags, merges each pair of parallel
    ''' lines (a railing drawn by its two faces) into their centre line, and draws a railing of the chosen type there.
    ''' </summary>
    <TestFixture, Apartment(Threading.ApartmentState.STA)>
    Public Class MepRailingChangeTests

        <Test>
        Public Sub TheFacesOfARailingInTheBoxBecomeARailingOnTheirCentreLine()
            Dim drawing As New MepDrawing({})
            Using t As New Transaction(drawing.Doc, "栏杆类型")
                t.Start()
                drawing.Doc.Add(New RailingType())
                t.Commit()
            End Using
            ' a railing drawn by its two faces 100 apart; another one outside the box
            drawing.Link(MepDrawing.DxfLine("LG", 0, 0, 5000, 0), MepDrawing.DxfLine("LG", 0, 100, 5000, 100),
                         MepDrawing.DxfLine("LG", 0, 8000, 5000, 8000), MepDrawing.DxfLine("LG", 0, 8100, 5000, 8100))
            FuncIxreVik.RevitDwgClass.m_commandData = CADIntoLibIxreVik.PubModule.commandData
            Dim form As New CADIntoLibIxreVik.RailingChangeForm()
            Try
                form.Init(New Collection, New Collection From {drawing.Layer("LG")}, New Collection, drawing.Layers, New Collection)
                Call New CADIntoLibIxreVik.RailingChangeCmd().CreatDataSaveClass(form)
                form.Show()
                ' 框选转化: the user drags a box round the first railing
                CADIntoLibIxreVik.PubModule.commandData.Application.ActiveUIDocument.Selection.QueueBoxes(New XYZ(-500, -500, 0) / 304.8, New XYZ(5500, 600, 0) / 304.8)
                Using boxes As New MessageBoxWatcher()
                    form.ChangeModel(1)
                    Assert.That(boxes.Texts.Select(Function(s) s.Split(ChrW(13))(0)), [Is].EqualTo({"成功识别1处栏杆。"}))
                End Using
                Dim railing = drawing.Elements(Of Railing)().Single()
                Dim path = railing.GetPath().Select(Function(c) {Math.Round(c.GetEndPoint(0).X * 304.8), Math.Round(c.GetEndPoint(0).Y * 304.8),
                                                                 Math.Round(c.GetEndPoint(1).X * 304.8), Math.Round(c.GetEndPoint(1).Y * 304.8)}).ToList()
                Assert.That(path, [Is].EqualTo({New Double() {0, 50, 5000, 50}}))
                Assert.That(CType(drawing.Doc.GetElement(railing.GetTypeId()), RailingType).Name, [Is].EqualTo("1100mm"))
            Finally
                form.Dispose()
                FuncIxreVik.PubModule.m_Handler.RestoreData()
            End Try
        End Sub
    End Class
End Namespace
