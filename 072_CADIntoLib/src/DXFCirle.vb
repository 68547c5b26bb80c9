' Draws a circle entity onto a CadCore canvas, either on its own or placed by a block insert, and
' can also return it as a GraphicsBlock instead. Every path looks up fid for the layer name in
' fnos and sets the pen through SetSrcGraphPen. It then hands the centre and radius to
' GraphyClass.AddElliPs or Func.LayerObjectClass.ConstructGraphy. Insert paths first place the
' centre through RoatScalPt around the block's base point from DxfInto.BlocksCol, and they reject
' non-uniform scales.
Imports CadLib
Imports Func
Public Class DXFCirle
    Inherits DXFEntity
    Public x1 As Double
    Public y1 As Double
    Public Radius As Double
    Sub New()


    End Sub
    ''' <summary>
    ''' Draws the circle outside any block, at centre (x1*Scaling*zls+dx, y1*Scaling+dy); an unknown
    ''' layer or a failed pen setup drops it without drawing.
    ''' </summary>
    Public Overrides Sub draw(ByVal cad As CadCore, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double)
        Dim pt As New CadLib.PointDouble(x1 * Scaling * zls + dx, y1 * Scaling + dy)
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
        ' The test uses the unscaled Radius, so a radius of 0.5 is skipped whatever Scaling would
        ' make of it, and cadfid has already been advanced by then.
        If Me.Radius < 1 Then Exit Sub
        GraphyClass.AddElliPs(fid, geos, cad, pt, Me.Radius * Scaling, pentype)
    End Sub
    ''' <summary>
    ''' Places the centre through the block: RoatScalPt about the base point, then minus the base,
    ''' plus the insert position, times Scaling, plus the offset. Example: base (10,0), insert
    ''' (100,50), zls 1, transformed centre (12,3), Scaling 2, dx 5, dy 0 gives (209,106).
    ''' </summary>
    Public Overrides Sub draw(ByVal cad As CadCore, ByVal insert As DXFInsert, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double)
        If BlocksCol.Contains(insert.BlockName) = False Then Exit Sub


        Dim pt As New CadLib.PointDouble(x1, y1)

        RoatScalPt(pt, insert.Angle, insert.xScaline * insert.zls, insert.yScaline, New CadLib.PointDouble(CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).y))
        pt.X = (pt.X - CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).x + insert.x * insert.zls) * Scaling + dx
        pt.Y = (pt.Y - CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).y + insert.y) * Scaling + dy
        Dim fid As Integer
        If fnos.Contains(insert.layerName) Then
            fid = fnos(insert.layerName)
        Else
            Exit Sub
        End If
        '只画长宽缩放尺度相同的情况
        If Math.Abs(Math.Abs(insert.xScaline) - Math.Abs(insert.yScaline)) > 0.001 Then Exit Sub

        Dim pentype As Integer = 1 '画笔设置，线型
        '设置画笔
        If SetSrcGraphPen(cad, fid, Me.R, Me.G, Me.B, Me.objWidth, pentype) = False Then
            Exit Sub
        End If
        Dim geos As New CadLib.GraphyRec
        cadfid += 1
        geos.fid = cadfid
        geos.status = CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).id
        ' CInt rounds the scaled radius: Radius 0.4, Scaling 2, xScaline 1 gives 0.8, rounded to 1
        ' and drawn, while Radius 0.2 gives 0.4, rounded to 0 and skipped.
        Dim circleRadius As Integer = CInt(Math.Abs(Radius * Scaling * insert.xScaline))
        If circleRadius < 1 Then Exit Sub
        GraphyClass.AddElliPs(fid, geos, cad, pt, circleRadius, pentype)

    End Sub

    ''' <summary>
    ''' Uses the same placement and checks as the insert draw, but keeps the radius as a Double with
    ''' no minimum. It returns Nothing for an unknown block or layer, unequal scales, a failed pen
    ''' setup or an empty ConstructGraphy result.
    ''' </summary>
    Public Overrides Function GetdrawObj(cad As CadCore, insert As DXFInsert, ByVal dx As Double, ByVal dy As Double, Scaling As Double) As CadLib.GraphicsBlock
        If BlocksCol.Contains(insert.BlockName) = False Then Return Nothing


        Dim pt As New CadLib.PointDouble(x1, y1)

        RoatScalPt(pt, insert.Angle, insert.xScaline * insert.zls, insert.yScaline, New CadLib.PointDouble(CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).y))
        pt.X = (pt.X - CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).x + insert.x * insert.zls) * Scaling + dx
        pt.Y = (pt.Y - CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).y + insert.y) * Scaling + dy
        Dim fid As Integer
        If fnos.Contains(insert.layerName) Then
            fid = fnos(insert.layerName)
        Else
            Return Nothing
        End If
        '只画长宽缩放尺度相同的情况
        If Math.Abs(Math.Abs(insert.xScaline) - Math.Abs(insert.yScaline)) > 0.001 Then Return Nothing

        Dim pentype As Integer = 1 '画笔设置，线型
        '设置画笔
        If SetSrcGraphPen(cad, fid, Me.R, Me.G, Me.B, Me.objWidth, pentype) = False Then
            Return Nothing
        End If
        Dim geos As New CadLib.GraphyRec
        cadfid += 1
        geos.fid = cadfid
        geos.status = CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).id
        Dim circleRadius As Double = Math.Abs(Radius * Scaling * insert.xScaline)
        Dim geo = Func.LayerObjectClass.ConstructGraphy(pt, circleRadius)
        If geo Is Nothing Then Return Nothing
        If SetSrcGraphPen(cad, fid, Me.R, Me.G, Me.B, Me.objWidth, pentype) = False Then
            Return Nothing
        End If
        geo.ObjCode = fid
        geo.PenCode = pentype
        Return geo
    End Function
End Class
