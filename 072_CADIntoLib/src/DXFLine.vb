' Turns a two-point line entity into a CAD line, either drawn directly or as a member of a block
' insert. For inserts, both endpoints are rotated and scaled about the block base point and moved
' to the insert position. Every path then applies Scaling and the dx, dy offset. Drawing needs the
' layer listed in LoadCADClass.fnos and a pen accepted by SetSrcGraphPen. GetdrawObj returns the
' line as a graphics block tagged with layer and pen instead of adding it.
Imports Func
'''<summary>
'''直线对象
'''</summary>
Public Class DXFLine
    Inherits DXFEntity
    ''' <summary>
    ''' Start and end points in the entity's own coordinates; each draw path transforms copies of
    ''' them.
    ''' </summary>
    Public X1 As Double
    Public Y1 As Double
    Public X2 As Double
    Public Y2 As Double

    ''' <summary>
    ''' Direct draw: endpoints are only scaled and offset. Example: (1,2) with Scaling 3, dx 5, dy 0
    ''' becomes (8,6).
    ''' </summary>
    Public Overrides Sub draw(ByVal cad As CadLib.CadCore, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double)
        Dim fno As Integer
        Dim penno As Integer
        Dim ppt As CadLib.PointDouble
        Dim pt As CadLib.PointDouble
        ppt = New CadLib.PointDouble(X1 * Scaling + dx, Y1 * Scaling + dy)
        pt = New CadLib.PointDouble(X2 * Scaling + dx, Y2 * Scaling + dy)

        If LoadCADClass.fnos.Contains(layerName) Then
            fno = LoadCADClass.fnos.Item(layerName)
        Else
            Exit Sub
        End If
        '---------------------
        penno = 1
        If SetSrcGraphPen(cad, fno, R, G, B, objWidth, penno) = False Then Exit Sub
        Dim rec As New CadLib.GraphyRec
        ' Takes the next id from the counter shared with the other entity types.
        LoadCADClass.cadfid += 1
        rec.fid = LoadCADClass.cadfid
        rec.status = 0
        Func.GraphyClass.AddLine(cad, fno, rec, ppt, pt, penno, 0)
    End Sub

    ''' <summary>
    ''' Each endpoint is rotated and scaled about the block base point, then shifted so the base
    ''' sits at the insert position (X also multiplied by zls), before Scaling and the offset.
    ''' </summary>
    Public Overrides Sub draw(ByVal cad As CadLib.CadCore, ByVal insert As DXFInsert, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double)
        If Not DxfInto.BlocksCol.Contains(insert.BlockName) Then Exit Sub
        Dim fno As Integer
        Dim penno As Integer
        Dim ppt As CadLib.PointDouble
        Dim pt As CadLib.PointDouble
        ppt = New CadLib.PointDouble(X1, Y1)
        RoatScalPt(ppt, insert.Angle, insert.xScaline * insert.zls, insert.yScaline, New CadLib.PointDouble(CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y))
        ppt.X = (ppt.X - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x + insert.x * insert.zls) * Scaling + dx
        ppt.Y = (ppt.Y - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y + insert.y) * Scaling + dy
        pt = New CadLib.PointDouble(X2, Y2)
        RoatScalPt(pt, insert.Angle, insert.xScaline * insert.zls, insert.yScaline, New CadLib.PointDouble(CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y))
        pt.X = (pt.X - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x + insert.x * insert.zls) * Scaling + dx
        pt.Y = (pt.Y - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y + insert.y) * Scaling + dy
        ' The layer is looked up from the insert, not from this entity.
        If LoadCADClass.fnos.Contains(insert.layerName) Then
            fno = LoadCADClass.fnos.Item(insert.layerName)
        Else
            Exit Sub
        End If
        '---------------------
        penno = 1
        If SetSrcGraphPen(cad, fno, R, G, B, objWidth, penno) = False Then Exit Sub
        Dim rec As New CadLib.GraphyRec
        LoadCADClass.cadfid += 1
        rec.fid = LoadCADClass.cadfid
        ' The block id links the record to its block; direct draws use 0.
        rec.status = CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).id
        Func.GraphyClass.AddLine(cad, fno, rec, ppt, pt, penno, 0)
    End Sub

    ''' <summary>
    ''' Same transform as the insert draw, but the line is returned as a graphics block; a missing
    ''' block, layer or pen yields Nothing.
    ''' </summary>
    Public Overrides Function GetdrawObj(ByVal cad As CadLib.CadCore, ByVal insert As DXFInsert, ByVal dx As Double, ByVal dy As Double, ByVal scaling As Double) As CadLib.GraphicsBlock
        If Not DxfInto.BlocksCol.Contains(insert.BlockName) Then Return Nothing
        Dim fno As Integer
        Dim penno As Integer
        Dim ppt As CadLib.PointDouble
        Dim pt As CadLib.PointDouble
        ppt = New CadLib.PointDouble(X1, Y1)
        RoatScalPt(ppt, insert.Angle, insert.xScaline * insert.zls, insert.yScaline, New CadLib.PointDouble(CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y))
        ppt.X = (ppt.X - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x + insert.x * insert.zls) * scaling + dx
        ppt.Y = (ppt.Y - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y + insert.y) * scaling + dy
        pt = New CadLib.PointDouble(X2, Y2)
        RoatScalPt(pt, insert.Angle, insert.xScaline * insert.zls, insert.yScaline, New CadLib.PointDouble(CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y))
        pt.X = (pt.X - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x + insert.x * insert.zls) * scaling + dx
        pt.Y = (pt.Y - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y + insert.y) * scaling + dy
        Dim rslt As CadLib.GraphicsBlock = Func.LayerObjectClass.ConstructGraphy(ppt, pt)
        If LoadCADClass.fnos.Contains(insert.layerName) Then
            fno = LoadCADClass.fnos.Item(insert.layerName)
        Else
            Return Nothing
        End If
        '---------------------
        penno = 1
        If SetSrcGraphPen(cad, fno, R, G, B, objWidth, penno) = False Then
            Return Nothing
        End If
        ' ObjCode and PenCode carry the layer and pen numbers back with the block.
        rslt.ObjCode = fno
        rslt.PenCode = penno
        Return rslt
    End Function
End Class
