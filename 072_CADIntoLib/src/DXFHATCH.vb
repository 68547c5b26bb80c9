' Draws a hatch that belongs to a block insert. It turns the hatch's stored boundary lines into
' polyline blocks placed at the insert and adds them to the CadCore as a union on the insert's
' layer. Each inner collection of dataCol is handled separately. Its LineShape endpoints are
' scaled and rotated about the block base point, moved to the insert position, then scaled and
' offset for the view. Only the insert overload of draw does any work.
Imports CadLib
Imports Func
Imports SqlDB

Public Class DXFHATCH
    Inherits DXFEntity
    ''' <summary>
    ''' Holds collections of shapes, each drawn as its own union; empty collections are skipped.
    ''' </summary>
    Public dataCol As New Collection
    Public Overrides Sub draw(ByVal cad As CadLib.CadCore, dx As Double, dy As Double, Scaling As Double)

    End Sub
    Public Overrides Sub draw(cad As CadLib.CadCore, insert As DXFInsert, dx As Double, dy As Double, Scaling As Double)
        Dim layerpt As Collection
        Dim linept As PointDouble
        Dim line As LineShape, i As Integer, j As Object
        Dim penid As Integer
        Dim fno As Integer
        Dim shpgraph As GraphyRec
        Dim BeginPt As PointDouble, Endpt As PointDouble
        Dim j1 As Integer
        Dim Linearr() As PolyLineBlock
        Dim arcarr() As ArcBlock
        ' Nothing is drawn unless the insert's block is in BlocksCol and its layer has a number in
        ' fnos.
        If BlocksCol.Contains(insert.BlockName) = False Then Exit Sub

        If fnos.Contains(insert.layerName) = True Then
            fno = fnos.Item(insert.layerName)
        Else
            Exit Sub
        End If
        For i = 1 To dataCol.Count ' insert层
            layerpt = dataCol.Item(i)
            If layerpt.Count = 0 Then Continue For
            Linearr = Nothing
            arcarr = Nothing
            For j1 = 1 To layerpt.Count
                j = layerpt.Item(j1)
                If TypeOf (j) Is LineShape Then

                    line = CType(j, LineShape)
                    linept = line.Pt1
                    RoatScalPt(linept, insert.Angle, insert.xScaline * insert.zls, insert.yScaline, New PointDouble(CType(BlocksCol.Item(insert.BlockName), BlockClass).x, CType(BlocksCol.Item(insert.BlockName), BlockClass).y))
                    ' After RoatScalPt, the block base is subtracted and the insert position
                    ' added, with insert.x also multiplied by zls. Scaling and the dx, dy offset
                    ' are applied last.
                    BeginPt.X = (linept.X - CType(BlocksCol.Item(insert.BlockName), BlockClass).x + insert.x * insert.zls) * Scaling + dx
                    BeginPt.Y = (linept.Y - CType(BlocksCol.Item(insert.BlockName), BlockClass).y + insert.y) * Scaling + dy '在cad中, x向右y向上为正, 但cad中的坐标一开始就是反的所以只是y要加负号
                    linept = line.pt2
                    RoatScalPt(linept, insert.Angle, insert.xScaline * insert.zls, insert.yScaline, New PointDouble(CType(BlocksCol.Item(insert.BlockName), BlockClass).x, CType(BlocksCol.Item(insert.BlockName), BlockClass).y))
                    Endpt.X = (linept.X - CType(BlocksCol.Item(insert.BlockName), BlockClass).x + insert.x * insert.zls) * Scaling + dx
                    Endpt.Y = (linept.Y - CType(BlocksCol.Item(insert.BlockName), BlockClass).y + insert.y) * Scaling + dy '在cad中, x向右y向上为正, 但cad中的坐标一开始就是反的所以只是y要加负号
                    If Linearr Is Nothing Then
                        ReDim Linearr(0)
                    Else
                        ReDim Preserve Linearr(Linearr.Length)
                    End If
                    Linearr(Linearr.Length - 1) = LayerObjectClass.ConstructGraphy(BeginPt, Endpt)
                ElseIf TypeOf (j) Is ArcShape Then
                    ' Arcs are skipped, so arcarr stays Nothing, and a group with no lines passes
                    ' Linearr as Nothing too.
                    Continue For
                End If
            Next
            penid = 1
            If Me.SetSrcGraphPen(cad, fno, Me.R, Me.G, Me.B, Me.objWidth, penid) = False Then Exit For
            shpgraph = New GraphyRec
            ' Each union takes the next value of the shared cadfid counter as its id, and its
            ' status holds the block's id.
            cadfid = cadfid + 1
            shpgraph.fid = cadfid
            shpgraph.status = CType(BlocksCol.Item(insert.BlockName), BlockClass).id
            GraphyClass.AddUnion(fno, shpgraph, cad, Linearr, arcarr, penid, 1)
        Next
    End Sub
End Class
