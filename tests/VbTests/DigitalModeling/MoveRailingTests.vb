Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports NUnit.Framework

''' <summary>
''' 013's 栏杆随板 (MoveRailingToBoardExecute): once the licence check has passed, each picked railing goes through
''' MoveRailing.MoveRailingCmd, which hosts it on a floor found above or below the middle of its path. Models of the
''' Revit stand-in (millimetres) after the add-in's per-document start (FuncIxreVik.Init).
''' </summary>
<TestFixture>
Public Class MoveRailingTests
    Private _doc As Document
    Private _ui As UIApplication

    Private Sub Open(model As XElement)
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "railing-" & Guid.NewGuid().ToString("N") & ".xml")
        model.Save(file)
        Dim app As New Application("2019")
        _ui = New UIApplication(app)
        _doc = app.OpenDocumentFile(file)
        Call New FuncIxreVik.Init().Init(IO.Path.GetDirectoryName(file) & "\", _doc)
    End Sub

    ''' <summary>A railing along the line (millimetres) on the level, standing on nothing.</summary>
    Private Function AddRailing(levelId As Integer, x0 As Double, y0 As Double, x1 As Double, y1 As Double, z As Double) As Railing
        Dim railing As Railing = Nothing
        Using t As New Transaction(_doc, "railing")
            t.Start()
            Dim type = _doc.Add(New RailingType())
            Dim path As New CurveLoop()
            path.Append(Line.CreateBound(New XYZ(x0, y0, z) / 304.8, New XYZ(x1, y1, z) / 304.8))
            railing = Railing.Create(_doc, path, type.Id, New ElementId(levelId))
            t.Commit()
        End Using
        Return railing
    End Function

    Private Function Move(railing As Railing) As ComponentFunctionLib.CheckResult
        Dim check As New ComponentFunctionLib.CheckResult()
        Dim mover As New DigitalModelingLib.MoveRailing() With {.m_app = _ui.Application, .m_uiapp = _ui}
        mover.MoveRailingCmd(railing, check)
        Return check
    End Function

    Private Shared Function Slab(id As Integer, level As Integer) As XElement
        Return <Floor id=<%= id %> type="3" level=<%= level %> offset="0">
                   <Line from="0,0,0" to="6000,0,0"/><Line from="6000,0,0" to="6000,4000,0"/>
                   <Line from="6000,4000,0" to="0,4000,0"/><Line from="0,4000,0" to="0,0,0"/>
               </Floor>
    End Function

    ''' <summary>A railing drawn on the level over a slab: the slab below becomes its host, and nothing is reported.</summary>
    <Test>
    Public Sub RailingOverASlab_IsHostedOnTheSlab()
        Open(<Model version="2019">
                 <Level id="2" name="F1" elevation="0"/><ViewPlan id="9" name="F1" level="2"/>
                 <FloorType id="3" name="板" thickness="200"/>
                 <%= Slab(4, 2) %>
             </Model>)
        Dim railing = AddRailing(2, 1000, 2000, 5000, 2000, 0)
        Assert.That(railing.HasHost, [Is].False)

        Dim check = Move(railing)

        Assert.That(railing.HostId.IntegerValue, [Is].EqualTo(4))
        Assert.That(check.ElemID, [Is].Null.Or.Empty)
    End Sub

    ''' <summary>
    ''' Between two slabs (one below the path, one above it) the railing goes onto the higher one, whatever it stood on
    ''' before: its old host is removed first.
    ''' </summary>
    <Test>
    Public Sub RailingBetweenTwoSlabs_GoesOntoTheHigherOne()
        Open(<Model version="2019">
                 <Level id="2" name="F1" elevation="0"/><Level id="5" name="F2" elevation="3000"/>
                 <ViewPlan id="9" name="F1" level="2"/>
                 <FloorType id="3" name="板" thickness="200"/>
                 <%= Slab(4, 2) %><%= Slab(6, 5) %>
             </Model>)
        Dim railing = AddRailing(2, 1000, 2000, 5000, 2000, 1500)
        Using t As New Transaction(_doc, "host")
            t.Start()
            railing.HostId = New ElementId(4)
            t.Commit()
        End Using

        Move(railing)

        Assert.That(railing.HostId.IntegerValue, [Is].EqualTo(6))
    End Sub

    ''' <summary>
    ''' A railing with no slab under or over it keeps standing as it was and is recorded in the check result (its id);
    ''' the reason texts are hidden strings, empty here.
    ''' </summary>
    <Test>
    Public Sub RailingAwayFromAnySlab_StaysAndIsRecorded()
        Open(<Model version="2019">
                 <Level id="2" name="F1" elevation="0"/><ViewPlan id="9" name="F1" level="2"/>
                 <FloorType id="3" name="板" thickness="200"/>
                 <%= Slab(4, 2) %>
             </Model>)
        Dim railing = AddRailing(2, 20000, 20000, 24000, 20000, 0)

        Dim check = Move(railing)

        Assert.That(railing.HasHost, [Is].False)
        Assert.That(check.ElemID, [Is].EqualTo(railing.Id.ToString()))
    End Sub
End Class
