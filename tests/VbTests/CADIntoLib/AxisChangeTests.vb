Imports Autodesk.Revit.DB
Imports NUnit.Framework

Namespace CADIntoLibTests

    ''' <summary>
    ''' 轴网转化 (069 AxisFrom, opened by AxisChangeCmd once its licence check has passed): 一键转化 (ChangZD) reads the
    ''' axis lines and the axis signs (circle and label) of the chosen layers, hangs each sign on the line it marks
    ''' (RebarChange.Axischange) and draws each line as a grid named by its sign, spanning between its signs.
    ''' </summary>
    <TestFixture, Apartment(Threading.ApartmentState.STA)>
    Public Class AxisChangeTests

        ''' <summary>The plan with the grid type of the project template (its copies give the heads at each end) and the
        ''' drawing linked; the form opened on the axis-line layer AXIS and the sign layer AXIS_NUM, converting (一键转化);
        ''' gives each grid as "name type (end 0),(end 1)" in mm.</summary>
        Private Shared Function Convert(expected As String, ParamArray entities As String()) As List(Of String)
            Dim drawing As New MepDrawing({})
            Using t As New Transaction(drawing.Doc, "轴网类型")
                t.Start()
                Dim type = drawing.Doc.Add(New GridType())
                type.LoadName("轴网")
                type.AddParameter("平面视图轴号端点 1 (默认)", StorageType.Integer, ParameterType.YesNo, 1)
                type.AddParameter("平面视图轴号端点 2 (默认)", StorageType.Integer, ParameterType.YesNo, 1)
                t.Commit()
            End Using
            drawing.Link(entities)
            FuncIxreVik.RevitDwgClass.m_commandData = CADIntoLibIxreVik.PubModule.commandData
            Using form As New CADIntoLibIxreVik.AxisFrom(), boxes As New MessageBoxWatcher()
                form.Init(New Collection From {drawing.Layer("AXIS_NUM")}, New Collection From {drawing.Layer("AXIS")}, drawing.Layers)
                form.FormReLoad()
                Assert.That(form.ChangZD(), [Is].True)
                Assert.That(boxes.Texts.Single(), Does.StartWith(expected))
            End Using
            Return drawing.Elements(Of Grid)().OrderBy(Function(g) g.Name).
                Select(Function(g) g.Name & " " & drawing.Doc.GetElement(g.GetTypeId()).Name & " " &
                                   String.Join(",", {g.Curve.GetEndPoint(0), g.Curve.GetEndPoint(1)}.Select(Function(p) $"({Math.Round(p.X * 304.8)},{Math.Round(p.Y * 304.8)})"))).ToList()
        End Function

        <Test>
        Public Sub EachAxisLineBecomesAGridNamedAndSpannedByItsSigns()
            ' axis 1 with a sign at each end, axis 2 with a sign at its foot only
            Dim grids = Convert("成功识别2个轴网",
                                MepDrawing.DxfLine("AXIS", 0, 0, 0, 10000), MepDrawing.DxfLine("AXIS", 6000, 0, 6000, 10000),
                                MepDrawing.DxfCircle("AXIS_NUM", 0, -400, 400), MepDrawing.DxfText("AXIS_NUM", -100, -550, "1"),
                                MepDrawing.DxfCircle("AXIS_NUM", 0, 10400, 400), MepDrawing.DxfText("AXIS_NUM", -100, 10250, "1"),
                                MepDrawing.DxfCircle("AXIS_NUM", 6000, -400, 400), MepDrawing.DxfText("AXIS_NUM", 5900, -550, "2"))
            Assert.That(grids, [Is].EqualTo({"1 All (0,10400),(0,-400)", "2 BottomNone (6000,10000),(6000,-400)"}))
        End Sub

        ''' <summary>A sign set aside from its axis marks it through its leader (the leader ends on the axis).</summary>
        <Test>
        Public Sub ASignSetAsideMarksTheAxisItsLeaderRunsTo()
            Dim grids = Convert("成功识别1个轴网",
                                MepDrawing.DxfLine("AXIS", 0, 0, 0, 10000),
                                MepDrawing.DxfCircle("AXIS_NUM", 1500, -1500, 400), MepDrawing.DxfText("AXIS_NUM", 1400, -1650, "A"),
                                MepDrawing.DxfLine("AXIS_NUM", 1500, -1100, 0, -400), MepDrawing.DxfLine("AXIS_NUM", 0, -400, 0, 0))
            Assert.That(grids, [Is].EqualTo({"A BottomNone (0,10000),(0,-1500)"}))
        End Sub
    End Class
End Namespace
