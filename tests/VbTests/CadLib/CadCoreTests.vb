Imports System.Reflection
Imports CadLib
Imports NUnit.Framework

Namespace CadLibTests

    ''' <summary>
    ''' S1 (DALVONO) drawing: the CAD core that the axis and component commands drive, bound to its panel the way
    ''' ReckonFormClass.Load does (SetGraphyObj, then the layers).
    ''' </summary>
    <TestFixture>
    Public Class CadCoreTests

        Private Shared Function Fids(d As Drawing) As Integer()
            Dim r() As Integer = Nothing
            d.Cad.GetAllObjs(Drawing.Fno, r)
            Return r
        End Function

        <Test>
        Public Sub ALineTracedWithTwoClicksIsSavedToItsLayerFile()
            Using d As New Drawing()
                Dim traces As New List(Of PointDouble())
                AddHandler d.Cad.ComponentLeftClick, Sub(x As Integer, y As Integer, ByRef ret As Boolean) traces.Add(CType(d.Cad.TraceReal.Clone(), PointDouble()))
                d.Cad.SetTool(ToolInfo.LineTool)
                d.Panel.MoveTo(110, 60) : d.Panel.Click(110, 60)
                d.Panel.MoveTo(170, 140) : d.Panel.Click(170, 140)

                ' the first click reports its point alone, the second the finished line
                Assert.That(traces.Count, [Is].EqualTo(2))
                Assert.That(traces(0), [Is].EqualTo({New PointDouble(1010, 2040)}))
                Dim line As New PolyLineBlock With {.ps = traces(1)}
                Assert.That(line.CalcLen(), [Is].EqualTo(100))
                d.Cad.AppendObject(Drawing.Fno, line, New GraphyRec With {.fid = 1, .caption = "KL1", .type = 7})
                Assert.That(d.Cad.Save(), [Is].True)

                ' the project opened again
                Using again As New Drawing(d.Folder)
                    Dim rec As New GraphyRec
                    Dim saved As PolyLineBlock = CType(again.Cad.GetObjValue(Drawing.Fno, 1, rec), PolyLineBlock)
                    Assert.That(saved.ps, [Is].EqualTo({New PointDouble(1010, 2040), New PointDouble(1070, 1960)}))
                    Assert.That({rec.caption, CStr(rec.type)}, [Is].EqualTo({"KL1", "7"}))
                End Using
            End Using
        End Sub

        <Test>
        Public Sub ATypedLengthFixesTheNextPointTowardTheCursor()
            Using d As New Drawing()
                Dim entered As New List(Of String)
                AddHandler d.Cad.ComponentTextEnter, Sub(v1 As String, v2 As String) entered.Add(v1)
                d.Cad.SetTool(ToolInfo.PLineTool)
                d.Panel.MoveTo(100, 100) : d.Panel.Click(100, 100)
                d.Cad.SetTipInfo(TipType.NextPosTip, "长度", "")
                d.Panel.MoveTo(130, 60)
                ' a digit opens the input box; the length is typed there and ended with Enter
                d.Panel.Type("3")
                Dim box As TextBox = d.Panel.Controls.OfType(Of TextBox)().Single()
                Assert.That(box.Visible, [Is].True)
                box.Text = "300"
                GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(box, {New KeyPressEventArgs(ChrW(13))})

                Assert.That(entered, [Is].EqualTo({"300"}))
                ' 300 along the direction (30, 40) from (1000, 2000); the angle is kept to whole degrees
                Dim p As PointDouble = d.Cad.TraceReal(d.Cad.TraceReal.Length - 1)
                Assert.That(p.X, [Is].EqualTo(1180.5).Within(1))
                Assert.That(p.Y, [Is].EqualTo(2239.6).Within(1))
                ' and it is a fixed point of the polyline now
                Assert.That(d.Cad.GetTracePS(True), [Is].EqualTo(3))
            End Using
        End Sub

        <Test>
        Public Sub AWindowDrawnWithTheSelectToolSelectsWhatItMeets()
            Using d As New Drawing()
                d.AddLine(1, 1010, 1990, 1050, 1990)
                d.AddLine(2, 1500, 2500, 1600, 2500)
                Dim corners As New List(Of PointDouble())
                AddHandler d.Cad.ComponentLeftClick, Sub(x As Integer, y As Integer, ByRef ret As Boolean) corners.Add(CType(d.Cad.TraceReal.Clone(), PointDouble()))
                d.Cad.SetTool(ToolInfo.SelectedTool)
                d.Panel.MoveTo(100, 80) : d.Panel.Click(100, 80)
                d.Panel.MoveTo(160, 120)
                d.Panel.Click(160, 120)

                ' the first corner raises nothing; the second reports both corners
                Assert.That(corners.Count, [Is].EqualTo(1))
                Assert.That(corners(0), [Is].EqualTo({New PointDouble(1060, 1980), New PointDouble(1000, 2020)}))
                d.Cad.GetSelectedObj()
                Assert.That(d.Cad.SelectFid, [Is].EqualTo({1}))
                Assert.That(d.Cad.SelectFno, [Is].EqualTo({Drawing.Fno}))
            End Using
        End Sub

        <Test>
        Public Sub UndoTakesBackTheLastStepAndCancelReturnsToTheSavedDrawing()
            Using d As New Drawing()
                d.AddLine(1, 0, 0, 100, 0)
                Assert.That(d.Cad.Save(), [Is].True)
                d.Cad.NewStep()
                d.AddLine(2, 0, 0, 0, 100)
                d.Cad.NewStep()
                d.AddLine(3, 0, 0, 100, 100)

                Assert.That(d.Cad.UnDo(), [Is].True)
                Assert.That(Fids(d), [Is].EqualTo({1, 2}))
                d.Cad.DeleteObject(Drawing.Fno, 1)
                Assert.That(d.Cad.DataChanged, [Is].True)
                Assert.That(d.Cad.Cancel(), [Is].True)
                Assert.That(Fids(d), [Is].EqualTo({1}))
                Assert.That(d.Cad.DataChanged, [Is].False)
            End Using
        End Sub
    End Class

End Namespace
