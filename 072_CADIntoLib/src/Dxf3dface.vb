' Draws a 3D face as up to four separate edge lines in 2D, using only the X and Y of its corners,
' either on its own or placed by a block insert. Both draw methods first run JiexiVisible, which
' turns the visibleLine mask into the four bn flags. They then build one line per visible edge and
' pass them all to GraphyClass.AddUnion under one record. A fourth corner at exactly (0,0) turns
' the face into a triangle. The insert path moves each corner through RoatScalPt about the block's
' base point before scaling and offsetting.
Imports Func
Public Class Dxf3dface
    Inherits DXFEntity

    ''' <summary>
    ''' Only X and Y are used; X4 and Y4 default to 0, and a fourth corner at exactly (0,0) is read
    ''' as no fourth corner.
    ''' </summary>
    Public X1 As Double
    Public Y1 As Double
    Public X2 As Double
    Public Y2 As Double
    Public X3 As Double
    Public Y3 As Double
    Public X4 As Double = 0
    Public Y4 As Double = 0
    ''' <summary>
    ''' Bit mask of hidden edges, as in the DXF invisible-edge flags: 1 hides edge 1, 2 edge 2, 4
    ''' edge 3, 8 edge 4.
    ''' </summary>
    Public visibleLine As Integer = 0 '边的可见性

    ''' <summary>
    ''' Edge visibility: bn1 is pt1 to pt2, bn2 pt2 to pt3, bn3 pt3 to pt4, bn4 pt4 to pt1. They
    ''' start True and are only ever cleared, so they never return to True on this instance.
    ''' </summary>
    Private bn1 As Boolean = True, bn2 As Boolean = True, bn3 As Boolean = True, bn4 As Boolean = True

    Sub New()

    End Sub
    ''' <summary>
    ''' Draws the face outside any block, collecting one line per visible edge into a single union.
    ''' </summary>
    Public Overrides Sub draw(ByVal cad As CadLib.CadCore, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double)
        JiexiVisible()
        '当边都不可见时,直接返回
        If bn1 = False And bn2 = False And bn3 = False And bn4 = False Then
            ' Leaving here also ensures that alines below gets at least one element before
            ' AddUnion.
            Exit Sub
        End If
        Dim pt1 As New CadLib.PointDouble(X1 * Scaling + dx, Y1 * Scaling + dy), pt2 As New CadLib.PointDouble(X2 * Scaling + dx,
                                                                                                               Y2 * Scaling + dy), _
                                    pt3 As New CadLib.PointDouble(X3 * Scaling + dx, Y3 * Scaling + dy)
        Dim pt4 As CadLib.PointDouble
        ' With pt4 equal to pt3, edge 3 has zero length and edge 4 closes pt3 back to pt1.
        If X4 = 0 And Y4 = 0 Then
            pt4 = pt3
        Else
            pt4 = New CadLib.PointDouble(X4 * Scaling + dx, Y4 * Scaling + dy)
        End If
        Dim fid As Integer
        If fnos.Contains(Me.layerName) Then
            fid = fnos(Me.layerName)
        Else
            Exit Sub
        End If
        Dim pentype As Integer = 1 '画笔设置，线型
        '设置画笔
        If SetSrcGraphPen(cad, fid, Me.R, Me.G, Me.B, Me.objWidth, pentype) = False Then
            Exit Sub
        End If
        Dim geos As New CadLib.GraphyRec
        cadfid += 1
        geos.fid = cadfid
        geos.status = &H0
        ' alines grows by one slot per visible edge: ReDim alines(0) gives length 1, and ReDim
        ' Preserve alines(alines.Length) adds one, so each new line lands in the last slot. With
        ' visibleLine 5 (1+4), edges 1 and 3 are hidden, leaving two lines: pt2 to pt3 and pt4 to
        ' pt1.
        Dim alines As CadLib.PolyLineBlock() = Nothing
        If bn1 Then
            If alines Is Nothing Then
                ReDim alines(0)
            Else
                ReDim Preserve alines(alines.Length)
            End If
            alines(alines.Length - 1) = GraphyClass.LineObj(pt1, pt2)
        End If

        If bn2 Then
            If alines Is Nothing Then
                ReDim alines(0)
            Else
                ReDim Preserve alines(alines.Length)
            End If
            alines(alines.Length - 1) = GraphyClass.LineObj(pt2, pt3)
        End If

        If bn3 Then
            If alines Is Nothing Then
                ReDim alines(0)
            Else
                ReDim Preserve alines(alines.Length)
            End If
            alines(alines.Length - 1) = GraphyClass.LineObj(pt3, pt4)
        End If

        If bn4 Then
            If alines Is Nothing Then
                ReDim alines(0)
            Else
                ReDim Preserve alines(alines.Length)
            End If
            alines(alines.Length - 1) = GraphyClass.LineObj(pt4, pt1)
        End If
        GraphyClass.AddUnion(fid, geos, cad, alines, Nothing, pentype, 0)

    End Sub
    ''' <summary>
    ''' Draws the face inside a block insert. Each corner passes through RoatScalPt with the
    ''' insert's angle and scales about the block base point, then is shifted by the insert
    ''' position, scaled and offset. Unlike the circle and arc, no zls factor enters here.
    ''' </summary>
    Public Overrides Sub draw(ByVal cad As CadLib.CadCore, ByVal insert As DXFInsert, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double)
        JiexiVisible()
        '当边都不可见时,直接返回
        If bn1 = False And bn2 = False And bn3 = False And bn4 = False Then
            Exit Sub
        End If
        ' The visibility test comes before this lookup, so a fully hidden face returns without
        ' touching BlocksCol.
        If BlocksCol.Contains(insert.BlockName) = False Then Exit Sub


        Dim pt1 As New CadLib.PointDouble(X1, Y1)
        RoatScalPt(pt1, insert.Angle, insert.xScaline, insert.yScaline, New CadLib.PointDouble(CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).y))
        pt1.X = (pt1.X - CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).x + insert.x) * Scaling + dx
        pt1.Y = (pt1.Y - CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).y + insert.y) * Scaling + dy


        Dim pt2 As New CadLib.PointDouble(X2, Y2)
        RoatScalPt(pt2, insert.Angle, insert.xScaline, insert.yScaline, New CadLib.PointDouble(CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).y))
        pt2.X = (pt2.X - CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).x + insert.x) * Scaling + dx
        pt2.Y = (pt2.Y - CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).y + insert.y) * Scaling + dy

        Dim pt3 As New CadLib.PointDouble(X3, Y3)
        RoatScalPt(pt3, insert.Angle, insert.xScaline, insert.yScaline, New CadLib.PointDouble(CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).y))
        pt3.X = (pt3.X - CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).x + insert.x) * Scaling + dx
        pt3.Y = (pt3.Y - CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).y + insert.y) * Scaling + dy

        Dim pt4 As CadLib.PointDouble
        ' The (0,0) test reads the raw corner before any transform, so a triangle is detected here
        ' the same way as in the plain draw.
        If X4 = 0 And Y4 = 0 Then
            pt4 = pt3
        Else
            pt4 = New CadLib.PointDouble(X4, Y4)
            RoatScalPt(pt4, insert.Angle, insert.xScaline, insert.yScaline, New CadLib.PointDouble(CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).y))
            pt4.X = (pt4.X - CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).x + insert.x) * Scaling + dx
            pt4.Y = (pt4.Y - CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).y + insert.y) * Scaling + dy
        End If

        Dim fid As Integer
        If fnos.Contains(insert.layerName) Then
            fid = fnos(insert.layerName)
        Else
            Exit Sub
        End If
        Dim pentype As Integer = 1 '画笔设置，线型
        '设置画笔
        If SetSrcGraphPen(cad, fid, Me.R, Me.G, Me.B, Me.objWidth, pentype) = False Then
            Exit Sub
        End If
        Dim geos As New CadLib.GraphyRec
        cadfid += 1
        geos.fid = cadfid
        ' status takes the block's id here, where the plain draw uses 0.
        geos.status = CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).id
        '组装gra
        Dim alines As CadLib.PolyLineBlock() = Nothing
        If bn1 Then
            If alines Is Nothing Then
                ReDim alines(0)
            Else
                ReDim Preserve alines(alines.Length)
            End If
            alines(alines.Length - 1) = GraphyClass.LineObj(pt1, pt2)
        End If


        If bn2 Then
            If alines Is Nothing Then
                ReDim alines(0)
            Else
                ReDim Preserve alines(alines.Length)
            End If
            alines(alines.Length - 1) = GraphyClass.LineObj(pt2, pt3)
        End If

        If bn3 Then
            If alines Is Nothing Then
                ReDim alines(0)
            Else
                ReDim Preserve alines(alines.Length)
            End If
            alines(alines.Length - 1) = GraphyClass.LineObj(pt3, pt4)
        End If

        If bn4 Then
            If alines Is Nothing Then
                ReDim alines(0)
            Else
                ReDim Preserve alines(alines.Length)
            End If
            alines(alines.Length - 1) = GraphyClass.LineObj(pt4, pt1)
        End If
        GraphyClass.AddUnion(fid, geos, cad, alines, Nothing, pentype, 0)


    End Sub
    ''' <summary>
    ''' Decodes visibleLine as a 4-bit mask into the bn flags; for example, 6 (2+4) clears bn2 and
    ''' bn3. A value of 0, or any value outside 0 to 15, clears nothing, and no case sets a flag
    ''' back to True.
    ''' </summary>
    Private Sub JiexiVisible()
        Select Case visibleLine
            Case 0
            Case 1
                bn1 = False
            Case 2
                bn2 = False
            Case 3
                bn1 = False
                bn2 = False
            Case 4
                bn3 = False
            Case 5
                bn1 = False
                bn3 = False
            Case 6
                bn2 = False
                bn3 = False
            Case 7
                bn1 = False
                bn2 = False
                bn3 = False
            Case 8
                bn4 = False
            Case 9
                bn1 = False
                bn4 = False
            Case 10
                bn2 = False
                bn4 = False
            Case 11
                bn1 = False
                bn2 = False
                bn4 = False
            Case 12
                bn3 = False
                bn4 = False
            Case 13
                bn1 = False
                bn3 = False
                bn4 = False
            Case 14
                bn2 = False
                bn3 = False
                bn4 = False
            Case 15
                bn1 = False
                bn2 = False
                bn3 = False
                bn4 = False
        End Select
    End Sub

End Class
