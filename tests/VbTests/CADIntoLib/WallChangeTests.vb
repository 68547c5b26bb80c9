Imports Autodesk.Revit.DB
Imports NUnit.Framework

Namespace CADIntoLibTests

    ''' <summary>
    ''' 墙转化 (069 WallSetForm, opened by WallChangleCmd once its licence check has passed): 一键转化 (ChangZD) pairs the
    ''' parallel lines of the wall-line layers at a listed thickness into walls (wallChangleClass), names each by the wall
    ''' label near it, shows them in the preview (ComPreviewFrm) and, on 转化, draws each wall on its centre line with a
    ''' type named by its label and thickness.
    ''' </summary>
    <TestFixture, Apartment(Threading.ApartmentState.STA)>
    Public Class WallChangeTests

        ''' <summary>The plan with the basic wall type 常规 - 200mm, the drawing linked (wall lines on WALL, labels on
        ''' WALL_NAME) and the form opened on those layers as the command opens it, converting (一键转化) and going on in
        ''' the preview (转化); gives each wall as "type width (end 0),(end 1)" in mm.</summary>
        Private Shared Function Convert(expected As String, ParamArray entities As String()) As List(Of String)
            Return ConvertWithPrefix(expected, "", entities)
        End Function

        ''' <summary>The same, with the name prefix (前缀) given in the form.</summary>
        Private Shared Function ConvertWithPrefix(expected As String, prefix As String, ParamArray entities As String()) As List(Of String)
            Dim drawing As New MepDrawing({<WallType id="30" name="常规 - 200mm" width="200"/>})
            ' the plan's detail level and discipline, which a Revit plan has and the conversion sets
            drawing.Doc.ActiveView.AddBuiltIn(BuiltInParameter.VIEW_DETAIL_LEVEL, StorageType.Integer, ParameterType.Integer, 1)
            drawing.Doc.ActiveView.AddBuiltIn(BuiltInParameter.VIEW_DISCIPLINE, StorageType.Integer, ParameterType.Integer, 1)
            drawing.Link(entities)
            FuncIxreVik.RevitDwgClass.m_commandData = CADIntoLibIxreVik.PubModule.commandData
            Dim form As New CADIntoLibIxreVik.WallSetForm()
            form.Init(New Collection From {drawing.Layer("WALL_NAME")}, New Collection From {drawing.Layer("WALL")}, New Collection, drawing.Layers)
            Using t As New Transaction(drawing.Doc, "生成数据集")
                t.Start()
                form.DataSaveClass = New RevitLibIxreVik.DataSaveInDataStorage(drawing.Doc)
                t.Commit()
            End Using
            Try
                form.Show()
                form.txtqz.Text = prefix
                Using preview As New ModalFormDriver(Of CADIntoLibIxreVik.ComPreviewFrm)(Sub(f) f.btn_Change.PerformClick()),
                      boxes As New MessageBoxWatcher()
                    Assert.That(form.ChangZD(), [Is].True)
                    If preview.Failure IsNot Nothing Then Throw preview.Failure
                    Assert.That(preview.Seen, [Is].True)
                    Assert.That(boxes.Texts.First(), Does.StartWith(expected))
                End Using
            Finally
                form.Dispose()
            End Try
            Return drawing.Elements(Of Wall)().Select(Function(w) drawing.Doc.GetElement(w.GetTypeId()).Name & " " & Math.Round(w.Width * 304.8) & " " &
                String.Join(",", {CType(w.Location, LocationCurve).Curve.GetEndPoint(0), CType(w.Location, LocationCurve).Curve.GetEndPoint(1)}.
                                 Select(Function(p) $"({Math.Round(p.X * 304.8)},{Math.Round(p.Y * 304.8)})"))).ToList()
        End Function

        <Test>
        Public Sub TwoParallelWallLinesBecomeAWallOfTheLabelsTypeOnTheirCentreLine()
            ' two lines 200 apart on the wall-line layer, the label Q1 beside them
            Dim walls = Convert("成功识别1个墙", MepDrawing.DxfLine("WALL", 0, 0, 6000, 0), MepDrawing.DxfLine("WALL", 0, 200, 6000, 200),
                                MepDrawing.DxfText("WALL_NAME", 2800, 350, "Q1"))
            Assert.That(walls, [Is].EqualTo({"Q1-200mm 200 (0,100),(6000,100)"}))
        End Sub

        ''' <summary>Only lines at a listed thickness (100,120,180,200,240,300,370) pair; an unlabelled wall takes the
        ''' model's type of its thickness.</summary>
        <Test>
        Public Sub LinesAtAnUnlistedThicknessMakeNoWallAndAnUnlabelledWallTakesTheTypeOfItsThickness()
            Dim walls = Convert("成功识别1个墙", MepDrawing.DxfLine("WALL", 0, 0, 6000, 0), MepDrawing.DxfLine("WALL", 0, 200, 6000, 200),
                                MepDrawing.DxfLine("WALL", 0, 3000, 6000, 3000), MepDrawing.DxfLine("WALL", 0, 3250, 6000, 3250))
            Assert.That(walls, [Is].EqualTo({"常规 - 200mm 200 (0,100),(6000,100)"}))
        End Sub

        ''' <summary>The prefix goes once in front of the label's type name.</summary>
        <Test>
        Public Sub WallsOfALabelTakeTheNamePrefixOnce()
            Dim walls = ConvertWithPrefix("成功识别1个墙", "JG", MepDrawing.DxfLine("WALL", 0, 0, 6000, 0), MepDrawing.DxfLine("WALL", 0, 200, 6000, 200),
                                          MepDrawing.DxfText("WALL_NAME", 2800, 350, "Q1"))
            Assert.That(walls, [Is].EqualTo({"JGQ1-200mm 200 (0,100),(6000,100)"}))
        End Sub

        ''' <summary>A label far from its wall names the wall its leader line (on the label layer) reaches.</summary>
        <Test>
        Public Sub WallsAreNamedByTheLabelTheirLeaderLineComesFrom()
            Dim walls = Convert("成功识别1个墙", MepDrawing.DxfLine("WALL", 0, 0, 6000, 0), MepDrawing.DxfLine("WALL", 0, 200, 6000, 200),
                                MepDrawing.DxfLine("WALL_NAME", 3000, 100, 3000, 2400), MepDrawing.DxfText("WALL_NAME", 2800, 2500, "Q1"))
            Assert.That(walls, [Is].EqualTo({"Q1-200mm 200 (0,100),(6000,100)"}))
        End Sub
    End Class
End Namespace
