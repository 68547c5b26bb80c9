Imports CadLib
Imports NUnit.Framework

Namespace CadLibTests

    ''' <summary>
    ''' S1 (DALVONO) 3D views: the 3D view takes over the drawing panel as CPT3DClass.Enter3D does, draws the
    ''' components from their 2D outlines and reports the one picked back to the CAD core.
    ''' </summary>
    <TestFixture>
    Public Class Core3DTests

        <Test>
        Public Sub APickedBodyIsSelectedInTheDrawingAndAnEditedOneIsNotTakenFromTheCache()
            Using d As New Drawing()
                d.AddLine(5, 0, 0, 1000, 0)
                Dim view As New Cad3DLib.Core3D
                d.Cad.ClosePanel()
                view.Init(d.Cad, d.Cad.PanelDraw, d.Cad.proc3D.projPath)
                view.editFids = d.Cad.proc3D.editFids
                view.SetCentre(500, 500)
                view.SetBaseAxesY(1500)

                ' object 5 on floor 1 is drawn as a 1000 x 1000 body, 3000 high
                Dim fid3D As Integer = 5 * 1000 + 1
                Assert.That(view.IsCache(Drawing.Fno, fid3D), [Is].False)
                view.SetFid(Drawing.Fno, 1, fid3D)
                Dim outline As New UnionBlock
                Dim corners() As PointDouble = {New PointDouble(0, 0), New PointDouble(1000, 0), New PointDouble(1000, 1000), New PointDouble(0, 1000)}
                For i As Integer = 0 To 3
                    outline.data.Add(New PolyLineBlock With {.ps = {corners(i), corners((i + 1) Mod 4)}})
                Next
                view.AddCustomOnY(outline, 3000, 0)
                view.Render()
                Assert.That(view.IsCache(Drawing.Fno, fid3D), [Is].True)

                view.SetPickRestrict(Drawing.Fno)
                Assert.That(view.Pick(100, 100), [Is].EqualTo(fid3D))
                Assert.That(d.Cad.SelectFno, [Is].EqualTo({Drawing.Fno}))
                Assert.That(d.Cad.SelectFid, [Is].EqualTo({fid3D}))
                Assert.That(view.Pick(5, 5), [Is].EqualTo(0), "beside the body")

                ' once the object changes in 2D its cached body is stale
                Dim line As New PolyLineBlock With {.ps = {New PointDouble(0, 0), New PointDouble(2000, 0)}}
                d.Cad.EditObject(Drawing.Fno, 5, line, New GraphyRec With {.fid = 5})
                Assert.That(view.IsCache(Drawing.Fno, fid3D), [Is].False)
                view.Close()
            End Using
        End Sub
    End Class

End Namespace
