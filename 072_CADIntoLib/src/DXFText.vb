' Draws single-line text entities. Both draw overloads resolve the insertion point, layer pen and
' height, then hand the raw mstr to AddEntityFont with a new fid from cadfid. The top-level draw
' can mirror coordinates through textfx. The insert draw carries the points through the block
' insert's rotation, scale and base point and adds the insert angle. GetdrawObj returns a detached
' TextObjectBlock for an insert instead of appending one.
Imports CadLib
Imports System.Math
Public Class DXFText
    Inherits DXFEntity
    Public x10, y20 As Double  '起点坐标
    Public x11, y21 As Double '第二点坐标，对齐点坐标
    ''' <summary>
    ''' Height before Scaling; zero skips drawing.
    ''' </summary>
    Public higth As Double
    Public angle As Double
    Public mstr As String
    Public aligType, levelType, textType As String
    Public xscaling As Double = 1
    ''' <summary>
    ''' Mirror code read only by the top-level draw; see the cases there.
    ''' </summary>
    Public textfx As Integer = 0

    ''' <summary>
    ''' Draws outside any block. The height passed on is higth * Scaling as a Double, unlike the
    ''' insert path, which rounds to an Integer and skips anything under 1.
    ''' </summary>
    Public Overrides Sub draw(ByVal cad As CadCore, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double)
        If mstr Is Nothing OrElse mstr.Length < 1 Then Exit Sub
        Dim pt11, pt1, pt21, pt2 As PointDouble
        If higth = 0 Then Exit Sub
        ' 0 draws as stored, 2 negates X and 4 negates Y before Scaling and the offset. With 2,
        ' x10 5, Scaling 2 and dx 100 give 90. 6 negates both. Any other value leaves pt1 at (0, 0).
        If textfx = 0 Then
            pt1.X = x10 * Scaling + dx
            pt1.Y = y20 * Scaling + dy

            pt2.X = x11 * Scaling + dx
            pt2.Y = y21 * Scaling + dy
        ElseIf textfx = 2 Then
            pt1.X = -1 * x10 * Scaling + dx
            pt1.Y = y20 * Scaling + dy

            pt2.X = -1 * x11 * Scaling + dx
            pt2.Y = y21 * Scaling + dy
        ElseIf textfx = 4 Then
            pt1.X = x10 * Scaling + dx
            pt1.Y = -1 * y20 * Scaling + dy

            pt2.X = x11 * Scaling + dx
            pt2.Y = -1 * y21 * Scaling + dy
        ElseIf textfx = 6 Then
            pt1.X = -1 * x10 * Scaling + dx
            pt1.Y = -1 * y20 * Scaling + dy

            pt2.X = -1 * x11 * Scaling + dx
            pt2.Y = -1 * y21 * Scaling + dy
        End If
        Dim fno As Integer = 0
        If fnos.Contains(layerName) Then
            fno = fnos(layerName)
        Else
            Exit Sub
        End If
        Dim pencode As Integer = 1

        If SetSrcGraphPen(cad, fno, R, G, B, objWidth, pencode) = False Then Exit Sub
        Dim textObj As New TextObjectBlock
        Dim gr As New GraphyRec
        cadfid += 1
        gr.fid = cadfid
        gr.status = 0
        gr.caption = mstr
        ' Passes the entity angle alone; mstr is used as the caption unchanged, with no
        ' inline-code stripping.
        AddEntityFont(fno, gr, cad, pt1, angle, higth * Scaling, 0, pencode)
    End Sub
    ''' <summary>
    ''' Draws within a block insert. Inserts whose absolute X and Y scales differ by more than 0.001
    ''' are skipped, so xScaline alone can set the height.
    ''' </summary>
    Public Overrides Sub draw(ByVal cad As CadCore, ByVal insert As DXFInsert, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double)
        If mstr Is Nothing OrElse mstr.Length < 1 Then Exit Sub
        If Abs(Abs(insert.xScaline) - Abs(insert.yScaline)) > 0.001 Then
            Exit Sub
        End If
        If higth = 0 Then Exit Sub

        If BlocksCol.Contains(insert.BlockName) = False Then Exit Sub
        Dim pt11, pt1, pt21, pt2 As PointDouble
        pt1.X = x10
        pt1.Y = y20
        ' Both points are rotated and scaled about the block base, moved to the insert position (X
        ' also times zls), then scaled and offset. E.g. rotated X 3, base X 0, insert X 50, zls 1,
        ' Scaling 2 and dx 0 give (3 - 0 + 50) * 2 = 106.
        RoatScalPt(pt1, insert.Angle, insert.xScaline * insert.zls, insert.yScaline, New PointDouble(CType(BlocksCol(insert.BlockName), BlockClass).x, CType(BlocksCol(insert.BlockName), BlockClass).y))
        pt11.X = (pt1.X - CType(BlocksCol(insert.BlockName), BlockClass).x + insert.x * insert.zls) * Scaling + dx
        pt11.Y = (pt1.Y - CType(BlocksCol(insert.BlockName), BlockClass).y + insert.y) * Scaling + dy
        pt2.X = x11
        pt2.Y = y21
        RoatScalPt(pt2, insert.Angle, insert.xScaline * insert.zls, insert.yScaline, New PointDouble(CType(BlocksCol(insert.BlockName), BlockClass).x, CType(BlocksCol(insert.BlockName), BlockClass).y))
        pt21.X = (pt2.X - CType(BlocksCol(insert.BlockName), BlockClass).x + insert.x * insert.zls) * Scaling + dx
        pt21.Y = (pt2.Y - CType(BlocksCol(insert.BlockName), BlockClass).y + insert.y) * Scaling + dy

        Dim fno As Integer = 0
        If fnos.Contains(insert.layerName) Then
            fno = fnos(insert.layerName)
        Else
            Exit Sub
        End If
        Dim pencode As Integer = 1
        If SetSrcGraphPen(cad, fno, R, G, B, objWidth, pencode) = False Then Exit Sub
        Dim gr As New GraphyRec
        ' CInt rounds and Abs keeps mirrored inserts positive, so a scaled height that rounds to 0
        ' is skipped.
        Dim h As Integer = Abs(CInt(higth * Scaling * insert.xScaline))
        If h < 1 Then Exit Sub
        cadfid += 1
        gr.fid = cadfid
        ' Status carries the block id; top-level text uses 0.
        gr.status = CType(BlocksCol(insert.BlockName), BlockClass).id
        gr.caption = mstr
        ' The insert rotation is added to the text angle here, so the text turns with the block.
        AddEntityFont(fno, gr, cad, pt11, angle + insert.Angle, h, 0, pencode)
    End Sub
    ''' <summary>
    ''' Runs the same point, layer and height steps as the insert draw, but returns a
    ''' TextObjectBlock instead of appending one. It sets ObjCode to the layer number and uses the
    ''' entity angle without the insert angle.
    ''' </summary>
    Public Overrides Function GetdrawObj(ByVal cad As CadCore, ByVal insert As DXFInsert, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double) As GraphicsBlock
        If mstr Is Nothing OrElse mstr.Length < 1 Then Return Nothing
        If Abs(Abs(insert.xScaline) - Abs(insert.yScaline)) > 0.001 Then
            Return Nothing
        End If
        If higth = 0 Then Return Nothing
        If BlocksCol.Contains(insert.BlockName) = False Then Return Nothing
        Dim pt11, pt1, pt21, pt2 As PointDouble
        pt1.X = x10
        pt1.Y = y20
        RoatScalPt(pt1, insert.Angle, insert.xScaline * insert.zls, insert.yScaline, New PointDouble(CType(BlocksCol(insert.BlockName), BlockClass).x, CType(BlocksCol(insert.BlockName), BlockClass).y))
        pt11.X = (pt1.X - CType(BlocksCol(insert.BlockName), BlockClass).x + insert.x * insert.zls) * Scaling + dx
        pt11.Y = (pt1.Y - CType(BlocksCol(insert.BlockName), BlockClass).y + insert.y) * Scaling + dy
        pt2.X = x11
        pt2.Y = y21
        RoatScalPt(pt2, insert.Angle, insert.xScaline * insert.zls, insert.yScaline, New PointDouble(CType(BlocksCol(insert.BlockName), BlockClass).x, CType(BlocksCol(insert.BlockName), BlockClass).y))
        pt21.X = (pt2.X - CType(BlocksCol(insert.BlockName), BlockClass).x + insert.x * insert.zls) * Scaling + dx
        pt21.Y = (pt2.Y - CType(BlocksCol(insert.BlockName), BlockClass).y + insert.y) * Scaling + dy

        Dim fno As Integer = 0
        If fnos.Contains(insert.layerName) Then
            fno = fnos(insert.layerName)
        Else
            Return Nothing
        End If
        Dim pencode As Integer = 1
        If SetSrcGraphPen(cad, fno, R, G, B, objWidth, pencode) = False Then Return Nothing
        Dim h As Integer = Abs(CInt(higth * Scaling * insert.xScaline))
        ' h is a non-negative Integer, so this test matches the h < 1 test in draw.
        If h = 0 Then Return Nothing
        Dim TextObj As New TextObjectBlock
        TextObj.PenCode = pencode
        TextObj.TextSize = h
        TextObj.TextStr = mstr
        TextObj.X = pt11.X
        TextObj.Y = pt11.Y
        TextObj.Angle = angle
        TextObj.ObjCode = fno
        Return TextObj
    End Function
End Class
