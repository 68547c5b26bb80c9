' Draws a four-cornered solid that belongs to a block insert, either directly onto a CadCore
' canvas or as a returned GraphicsBlock. Both draw and GetdrawObj move each corner from block
' space by calling RoatScalPt around the block's base point, then shift and scale it, and link
' successive corners with line segments. They read shared state: the block table
' DxfInto.BlocksCol, the layer-code table LoadCADClass.fnos and, in draw, the running id counter
' LoadCADClass.cadfid. Either method gives no output when the block or the layer is not
' registered, or when the pen cannot be set.
Imports CadLib
Imports CADImport
Imports Func
Public Class DxfSolid
    Inherits DXFEntity

    ''' <summary>
    ''' The four corners are in block coordinates and are mapped through the insert before drawing.
    ''' </summary>
    Public X1 As Double
    Public Y1 As Double
    Public X2 As Double
    Public Y2 As Double

    Public x3 As Double
    Public y3 As Double
    Public x4 As Double
    Public y4 As Double

    Public tds() As Double = Nothing
    Public ids As Collection = New Collection
    Public pts() As PointDouble = Nothing
    ''' <summary>
    ''' Draws the solid as a closed outline and passes it to GraphyClass.AddUnion with the layer
    ''' code, a new feature id, and the block's id as status.
    ''' </summary>
    Public Overrides Sub draw(ByVal cad As CadLib.CadCore, ByVal insert As DXFInsert, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double)
        Dim points(4) As PointDouble
        ' The block must be registered, because its base point is looked up by name for every
        ' corner.
        If DxfInto.BlocksCol.Contains(insert.BlockName) = False Then Exit Sub
        Dim Dim0 As New PointDouble(X1, Y1)
        RoatScalPt(Dim0, insert.Angle, insert.xScaline * insert.zls, insert.yScaline, New PointDouble(CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).y))
        points(0) = New PointDouble
        ' Example: base point (10, 5), corner after RoatScalPt (12, 8), insert at (100, 50), zls
        ' 1, Scaling 2, dx = dy = 0 gives X = (12 − 10 + 100) × 2 = 204 and Y = (8 − 5 + 50) × 2 =
        ' 106.
        points(0).X = (Dim0.X - CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).x + (insert.x * insert.zls)) * Scaling + dx
        ' Y adds insert.y as it is, while X multiplies insert.x by insert.zls.
        points(0).Y = (Dim0.Y - CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).y + insert.y) * Scaling + dy

        Dim0 = New PointDouble(X2, Y2)
        RoatScalPt(Dim0, insert.Angle, insert.xScaline * insert.zls, insert.yScaline, New PointDouble(CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).y))
        points(1) = New PointDouble
        points(1).X = (Dim0.X - CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).x + (insert.x * insert.zls)) * Scaling + dx
        points(1).Y = (Dim0.Y - CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).y + insert.y) * Scaling + dy

        Dim0 = New PointDouble(x3, y3)
        RoatScalPt(Dim0, insert.Angle, insert.xScaline * insert.zls, insert.yScaline, New PointDouble(CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).y))
        ' The third corner goes into slot 3 and the fourth into slot 2, so the outline runs
        ' corners 1, 2, 4, 3, which is the DXF SOLID corner order.
        points(3) = New PointDouble
        points(3).X = (Dim0.X - CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).x + (insert.x * insert.zls)) * Scaling + dx
        points(3).Y = (Dim0.Y - CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).y + insert.y) * Scaling + dy

        Dim0 = New PointDouble(x4, y4)
        RoatScalPt(Dim0, insert.Angle, insert.xScaline * insert.zls, insert.yScaline, New PointDouble(CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).y))
        points(2) = New PointDouble
        points(2).X = (Dim0.X - CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).x + (insert.x * insert.zls)) * Scaling + dx
        points(2).Y = (Dim0.Y - CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).y + insert.y) * Scaling + dy
        ' Repeating the first corner closes the ring, so the loop below gives at most four edges.
        points(4) = points(0)

        Dim lnoCode As Integer
        ' A layer missing from LoadCADClass.fnos draws nothing and uses no feature id.
        If LoadCADClass.fnos.Contains(layerName) = True Then
            lnoCode = CInt(LoadCADClass.fnos(layerName))
        Else
            Exit Sub
        End If
        Dim patcode As Integer = 1
        ' If the pen for this layer and colour cannot be set, the solid is skipped.
        If SetSrcGraphPen(cad, lnoCode, R, G, B, objWidth, patcode) = False Then Exit Sub

        Dim fc As GraphyRec = New GraphyRec
        ' The shared counter is incremented first, so each drawn solid gets the next feature id.
        LoadCADClass.cadfid += 1
        fc.fid = LoadCADClass.cadfid
        fc.status = CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).id
        Dim Objs() As PolyLineBlock = Nothing
        For i As Integer = 0 To points.Length - 2
            ' Edges between coincident corners are dropped; a triangle with equal third and fourth
            ' corners gives three edges, and if every corner coincides, Objs stays Nothing.
            If ComponentMath.IsSamePoint(points(i), points(i + 1)) = False Then
                ' Grows the array by one slot for each kept edge.
                If Objs Is Nothing Then ReDim Objs(0) Else ReDim Preserve Objs(Objs.Length)
                Objs(Objs.Length - 1) = GraphyClass.LineObj(points(i), points(i + 1))

            End If
        Next

        GraphyClass.AddUnion(lnoCode, fc, cad, Objs, Nothing, patcode, patcode)

    End Sub

    ''' <summary>
    ''' Builds the same outline as draw but returns it as a GraphicsBlock instead of adding it to
    ''' the canvas, and uses no feature id.
    ''' </summary>
    Public Overrides Function GetdrawObj(ByVal cad As CadCore, ByVal insert As DXFInsert, ByVal dx As Double, ByVal dy As Double, ByVal scaling As Double) As GraphicsBlock
        Dim points(4) As PointDouble
        If DxfInto.BlocksCol.Contains(insert.BlockName) = False Then Return Nothing
        Dim Dim0 As New PointDouble(X1, Y1)
        RoatScalPt(Dim0, insert.Angle, insert.xScaline * insert.zls, insert.yScaline, New PointDouble(CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).y))
        points(0) = New PointDouble
        points(0).X = (Dim0.X - CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).x + (insert.x * insert.zls)) * scaling + dx
        points(0).Y = (Dim0.Y - CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).y + insert.y) * scaling + dy

        Dim0 = New PointDouble(X2, Y2)
        RoatScalPt(Dim0, insert.Angle, insert.xScaline * insert.zls, insert.yScaline, New PointDouble(CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).y))
        points(1) = New PointDouble
        points(1).X = (Dim0.X - CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).x + (insert.x * insert.zls)) * scaling + dx
        points(1).Y = (Dim0.Y - CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).y + insert.y) * scaling + dy

        Dim0 = New PointDouble(x3, y3)
        RoatScalPt(Dim0, insert.Angle, insert.xScaline * insert.zls, insert.yScaline, New PointDouble(CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).y))
        points(3) = New PointDouble
        points(3).X = (Dim0.X - CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).x + (insert.x * insert.zls)) * scaling + dx
        points(3).Y = (Dim0.Y - CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).y + insert.y) * scaling + dy

        Dim0 = New PointDouble(x4, y4)
        RoatScalPt(Dim0, insert.Angle, insert.xScaline * insert.zls, insert.yScaline, New PointDouble(CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).y))
        points(2) = New PointDouble
        points(2).X = (Dim0.X - CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).x + (insert.x * insert.zls)) * scaling + dx
        points(2).Y = (Dim0.Y - CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).y + insert.y) * scaling + dy
        points(4) = points(0)

        Dim Objs() As PolyLineBlock = Nothing
        For i As Integer = 0 To points.Length - 2
            If ComponentMath.IsSamePoint(points(i), points(i + 1)) = False Then
                If Objs Is Nothing Then ReDim Objs(0) Else ReDim Preserve Objs(Objs.Length)
                Objs(Objs.Length - 1) = GraphyClass.LineObj(points(i), points(i + 1))
            End If
        Next
        ' Unlike draw, the geometry is built before the layer check; if ConstructGraphy returns
        ' Nothing, the call returns Nothing.
        Dim obj As GraphicsBlock = LayerObjectClass.ConstructGraphy(Objs, Nothing)
        If obj Is Nothing Then Return Nothing
        Dim lnoCode As Integer
        If LoadCADClass.fnos.Contains(layerName) Then lnoCode = CInt(LoadCADClass.fnos(layerName)) Else Return Nothing
        Dim patcode As Integer = 1
        If SetSrcGraphPen(cad, lnoCode, R, G, B, objWidth, patcode) = False Then Return Nothing

        ' Pattern and pen codes both take patcode's value after SetSrcGraphPen; the object code is
        ' the layer code.
        obj.PatternCode = patcode : obj.PenCode = patcode : obj.ObjCode = lnoCode
        Return obj
    End Function

End Class
