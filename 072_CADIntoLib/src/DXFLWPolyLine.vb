' Turns a lightweight polyline's stored vertices into CAD records, either drawn directly or as
' part of a block insert. Each draw path copies pts and maps the copy into output coordinates.
' When mark is "1" it appends the first point again to close the shape. It then walks consecutive
' vertex pairs: a pair whose index is a key in ids becomes an arc, using the tds value at that
' position as the bulge, and every other pair becomes a straight line. Lines and arcs are
' collected separately, then handed to the CAD core as one union record, or packed into one
' graphics block by GetdrawObj.
Imports Func
'''<summary>
'''轻型多段线
'''</summary>
Public Class DXFLWPolyLine
    Inherits DXFEntity
    Public ptnum As Integer = 0
    ''' <summary>
    ''' When "1", each draw path closes the polyline by repeating the first vertex at the end, so N
    ''' stored points yield N segments instead of N-1.
    ''' </summary>
    Public mark As String = "0"
    ''' <summary>
    ''' Vertices in the entity's own coordinates; every draw path transforms a copy, so these stay
    ''' untouched.
    ''' </summary>
    Public pts() As CadLib.PointDouble = Nothing
    ''' <summary>
    ''' Values used as the bulge of arc segments; their sign picks the turning direction, and they
    ''' are reached only through ids.
    ''' </summary>
    Public tds() As Double = Nothing
    ''' <summary>
    ''' Keys are segment start indices as strings (segment i runs from vertex i to i+1); each value
    ''' is the position in tds of that segment's bulge. A segment without a key is drawn as a
    ''' straight line.
    ''' </summary>
    Public ids As New Collection

    ''' <summary>
    ''' Direct draw: each vertex is scaled, X additionally by zls, then offset. Example: vertex
    ''' (5,2) with Scaling 2, zls 1, dx 10, dy 0 gives (20,4).
    ''' </summary>
    Public Overrides Sub draw(ByVal cad As CadLib.CadCore, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double)
        If pts Is Nothing OrElse pts.Length = 0 Then Exit Sub
        Dim ps(pts.Length - 1) As CadLib.PointDouble
        For i As Integer = 0 To ps.Length - 1
            ps(i).X = pts(i).X * Scaling * zls + dx
            ps(i).Y = pts(i).Y * Scaling + dy
        Next
        If mark = "1" Then
            ' The array grows by one and the new last slot gets the first point, so the loop below
            ' also emits the closing segment.
            ReDim Preserve ps(ps.Length)
            ps(ps.Length - 1) = ps(0)
        End If
        Dim fno As Integer
        Dim penno As Integer
        ' An unknown layer aborts the draw before any record id is taken from the counter.
        If LoadCADClass.fnos.Contains(layerName) Then
            fno = LoadCADClass.fnos.Item(layerName)
        Else
            Exit Sub
        End If
        '---------------------
        penno = 1
        If SetSrcGraphPen(cad, fno, R, G, B, objWidth, penno) = False Then Exit Sub
        Dim rec As New CadLib.GraphyRec
        ' cadfid is a shared counter, so each record gets the next id in sequence across all
        ' entities.
        LoadCADClass.cadfid += 1
        rec.fid = LoadCADClass.cadfid
        rec.status = 0
        Dim objs() As CadLib.PolyLineBlock = Nothing
        Dim arcs() As CadLib.ArcBlock = Nothing
        Dim d As Double
        Dim dPt As CadLib.PointDouble
        Dim sag As Double
        Dim angle1 As Double
        Dim angle2 As Double
        '绘制线段
        For i As Integer = 0 To ps.Length - 2
            ' Zero-length segments are skipped here for arcs and lines alike.
            If Func.ComponentMath.IsSamePoint(ps(i), ps(i + 1)) Then Continue For

            If ids.Contains(CStr(i)) Then


                ' Computes the centre dPt and radius sag from the endpoints and the bulge; the two
                ' angles are those of the lines joining each endpoint with the centre.
                HightlwpolylineToArc(ps(i), ps(i + 1), tds(ids.Item(CStr(i))), dPt, sag)
                angle1 = Func.ComponentMath.GetLineAngle(ps(i), dPt)
                angle2 = Func.ComponentMath.GetLineAngle(ps(i + 1), dPt)
                ' A negative bulge runs the arc the other way, so start and end angles are swapped
                ' before the arc is built.
                If tds(ids.Item(CStr(i))) < 0 Then

                    d = angle1
                    angle1 = angle2
                    angle2 = d
                End If
                ' Arrays grow by one per add; Nothing means no segment of that kind has been seen
                ' yet.
                If arcs Is Nothing Then
                    ReDim arcs(0)
                Else
                    ReDim Preserve arcs(arcs.Length)
                End If

                arcs(arcs.Length - 1) = Func.GraphyClass.ArcObj(dPt, sag, angle1, angle2)
            Else
                If objs Is Nothing Then
                    ReDim objs(0)
                Else
                    ReDim Preserve objs(objs.Length)
                End If

                objs(objs.Length - 1) = Func.GraphyClass.LineObj(ps(i), ps(i + 1))
            End If
        Next

        ' Lines and arcs go in as one record; either array is still Nothing if the polyline has no
        ' segment of that kind.
        Func.GraphyClass.AddUnion(fno, rec, cad, objs, arcs, penno, 0)
    End Sub

    ''' <summary>
    ''' Insert draw: each vertex is rotated and scaled about the block base point, then shifted so
    ''' the base lands on the insert position, then scaled and offset. Example: base (10,0), rotated
    ''' point (12,3), insert at (100,50), zls 1, Scaling 2, dx 0, dy 0 gives ((12-10+100)*2,
    ''' (3-0+50)*2) = (204,106).
    ''' </summary>
    Public Overrides Sub draw(ByVal cad As CadLib.CadCore, ByVal insert As DXFInsert, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double)
        If insert Is Nothing Then Exit Sub
        If pts Is Nothing OrElse pts.Length = 0 Then Exit Sub
        Dim ps(pts.Length - 1) As CadLib.PointDouble
        For i As Integer = 0 To ps.Length - 1
            ps(i).X = pts(i).X
            ps(i).Y = pts(i).Y
        Next
        ' Without an entry in BlocksCol there is no base point, so nothing is drawn.
        If Not DxfInto.BlocksCol.Contains(insert.BlockName) Then
            Exit Sub
        End If
        For i As Integer = 0 To ps.Length - 1
            RoatScalPt(ps(i), insert.Angle, insert.xScaline * insert.zls, insert.yScaline, New CadLib.PointDouble(CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y))

            ps(i).X = (ps(i).X - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x + insert.x * insert.zls) * Scaling + dx
            ps(i).Y = (ps(i).Y - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y + insert.y) * Scaling + dy
        Next
        If mark = "1" Then
            ReDim Preserve ps(ps.Length)
            ps(ps.Length - 1) = ps(0)
        End If
        Dim fno As Integer
        Dim penno As Integer

        ' The layer comes from the insert, not from this entity.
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
        ' The record is tagged with the owning block's id, where the direct draw uses 0.
        rec.status = CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).id
        Dim objs() As CadLib.PolyLineBlock = Nothing
        Dim arcs() As CadLib.ArcBlock = Nothing
        Dim d As Double
        Dim dpt As CadLib.PointDouble
        Dim sag As Double
        Dim angle1 As Double
        Dim angle2 As Double
        '绘制线段
        For i As Integer = 0 To ps.Length - 2
            If ids.Contains(CStr(i)) Then


                ' On this path only arc segments are checked for zero length; a line segment
                ' between equal points still reaches LineObj.
                If Func.ComponentMath.IsSamePoint(ps(i), ps(i + 1)) Then Continue For
                ' A mirrored insert (one negative scale) reverses the turning direction.
                Dim bulge As Double = tds(ids.Item(CStr(i)))
                If (insert.xScaline < 0) Xor (insert.yScaline < 0) Then bulge = -bulge
                ' The endpoints are already transformed, so the radius includes insert and output
                ' scaling.
                HightlwpolylineToArc(ps(i), ps(i + 1), bulge, dpt, sag)
                angle1 = Func.ComponentMath.GetLineAngle(ps(i), dpt)
                angle2 = Func.ComponentMath.GetLineAngle(ps(i + 1), dpt)
                If bulge < 0 Then
                    d = angle1
                    angle1 = angle2
                    angle2 = d
                End If
                If arcs Is Nothing Then
                    ReDim arcs(0)
                Else
                    ReDim Preserve arcs(arcs.Length)
                End If

                arcs(arcs.Length - 1) = Func.GraphyClass.ArcObj(dpt, sag, angle1, angle2)
            Else
                If objs Is Nothing Then
                    ReDim objs(0)
                Else
                    ReDim Preserve objs(objs.Length)
                End If

                objs(objs.Length - 1) = Func.GraphyClass.LineObj(ps(i), ps(i + 1))
            End If
        Next

        Func.GraphyClass.AddUnion(fno, rec, cad, objs, arcs, penno, 0)
    End Sub


    ''' <summary>
    ''' Builds the same geometry as the insert draw but returns one graphics block instead of adding
    ''' it to the CAD core. Arcs are placed differently: the centre is found in block coordinates
    ''' and then transformed like a vertex, and the end angles are mirrored and rotated to follow
    ''' the insert.
    ''' </summary>
    Public Overrides Function GetdrawObj(ByVal cad As CadLib.CadCore, ByVal insert As DXFInsert, ByVal dx As Double, ByVal dy As Double, ByVal scaling As Double) As CadLib.GraphicsBlock
        If insert Is Nothing Then Return Nothing
        If pts Is Nothing OrElse pts.Length = 0 Then Return Nothing
        Dim ps(pts.Length - 1) As CadLib.PointDouble
        For i As Integer = 0 To ps.Length - 1
            ps(i).X = pts(i).X
            ps(i).Y = pts(i).Y
        Next
        If Not DxfInto.BlocksCol.Contains(insert.BlockName) Then
            Return Nothing
        End If
        For i As Integer = 0 To ps.Length - 1
            RoatScalPt(ps(i), insert.Angle, insert.xScaline * insert.zls, insert.yScaline, New CadLib.PointDouble(CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y))
            ps(i).X = (ps(i).X - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x + insert.x * insert.zls) * scaling + dx
            ps(i).Y = (ps(i).Y - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y + insert.y) * scaling + dy
        Next
        If mark = "1" Then
            ReDim Preserve ps(ps.Length)
            ps(ps.Length - 1) = ps(0)
        End If
        Dim objs() As CadLib.PolyLineBlock = Nothing
        Dim arcs() As CadLib.ArcBlock = Nothing
        Dim d As Double

        Dim angle1 As Double
        Dim angle2 As Double
        Dim sPt As CadLib.PointDouble = Nothing
        Dim sag As Double = 0
        '绘制线段
        For i As Integer = 0 To ps.Length - 2

            If ids.Contains(CStr(i)) Then


                If Func.ComponentMath.HightIsSamePoint(ps(i), ps(i + 1)) Then Continue For
                Dim dsPt As CadLib.PointDouble = Nothing
                Dim dsag As Double = 0
                ' ps is longer than pts only when mark closed the shape; the last segment then
                ' ends at pts(0), because pts has no repeated closing vertex. Example: 3 points
                ' give ps of length 4, and i = 2 pairs pts(2) with pts(0).
                If pts.Length < ps.Length Then
                    If i = ps.Length - 2 Then
                        HightlwpolylineToArc(pts(i), pts(0), tds(ids.Item(CStr(i))), dsPt, dsag)
                        angle1 = Func.ComponentMath.HightGetLineAngle(pts(i), dsPt)
                        angle2 = Func.ComponentMath.HightGetLineAngle(pts(0), dsPt)
                    Else
                        HightlwpolylineToArc(pts(i), pts(i + 1), tds(ids.Item(CStr(i))), dsPt, dsag)
                        angle1 = Func.ComponentMath.HightGetLineAngle(pts(i), dsPt)
                        angle2 = Func.ComponentMath.HightGetLineAngle(pts(i + 1), dsPt)
                    End If
                Else
                    HightlwpolylineToArc(pts(i), pts(i + 1), tds(ids.Item(CStr(i))), dsPt, dsag)
                    angle1 = Func.ComponentMath.HightGetLineAngle(pts(i), dsPt)
                    angle2 = Func.ComponentMath.HightGetLineAngle(pts(i + 1), dsPt)
                End If

                ' The swap uses the untransformed bulge sign; mirroring is handled afterwards by
                ' the scale-sign cases.
                If tds(ids.Item(CStr(i))) < 0 Then
                    d = angle1
                    angle1 = angle2
                    angle2 = d
                End If
                ' Only the radius from this call is kept, measured on transformed points so it
                ' includes all scaling; the centre it writes is replaced by dsPt below.
                HightlwpolylineToArc(ps(i), ps(i + 1), tds(ids.Item(CStr(i))), sPt, sag)

                ' The block-space centre goes through the same rotate, move, scale and offset
                ' steps as the vertices.
                RoatScalPt(dsPt, insert.Angle, insert.xScaline * insert.zls, insert.yScaline, New CadLib.PointDouble(CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y))
                dsPt.X = (dsPt.X - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x + insert.x * insert.zls) * scaling + dx
                dsPt.Y = (dsPt.Y - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y + insert.y) * scaling + dy
                sPt = dsPt
                Dim dangle1 As Double = 0
                Dim dangle2 As Double = 0
                ' A negative Y scale reflects across the X axis (negate), a negative X scale
                ' across the Y axis (180 minus), and both negative is a half turn (plus 180). A
                ' reflection also reverses direction, so start and end swap. Example: angles 0 and
                ' 90 with scales (1,-1) become -90 and 0.
                If insert.xScaline > 0 And insert.yScaline < 0 Then
                    dangle1 = -angle2
                    dangle2 = -angle1
                ElseIf insert.xScaline < 0 And insert.yScaline > 0 Then
                    dangle1 = 180 - angle2
                    dangle2 = 180 - angle1
                ElseIf insert.xScaline < 0 And insert.yScaline < 0 Then
                    dangle1 = angle1 + 180
                    dangle2 = angle2 + 180
                Else
                    dangle1 = angle1
                    dangle2 = angle2
                End If
                ' The insert rotation is added to both ends last, after mirroring.
                dangle1 += insert.Angle
                dangle2 += insert.Angle
                If arcs Is Nothing Then
                    ReDim arcs(0)
                Else
                    ReDim Preserve arcs(arcs.Length)
                End If

                arcs(arcs.Length - 1) = Func.GraphyClass.ArcObj(sPt, sag, dangle1, dangle2)
            Else
                If objs Is Nothing Then
                    ReDim objs(0)
                Else
                    ReDim Preserve objs(objs.Length)
                End If

                objs(objs.Length - 1) = Func.GraphyClass.LineObj(ps(i), ps(i + 1))
            End If
        Next

        ' Lines come first, then arcs, in the one array given to ConstructGraphy.
        Dim rslts() As CadLib.GraphicsBlock = Nothing
        If Not objs Is Nothing Then
            For i As Integer = 0 To objs.Length - 1
                If rslts Is Nothing Then
                    ReDim rslts(0)
                Else
                    ReDim Preserve rslts(rslts.Length)
                End If
                rslts(rslts.Length - 1) = objs(i)
            Next
        End If
        If Not arcs Is Nothing Then
            For i As Integer = 0 To arcs.Length - 1
                If rslts Is Nothing Then
                    ReDim rslts(0)
                Else
                    ReDim Preserve rslts(rslts.Length)
                End If
                rslts(rslts.Length - 1) = arcs(i)
            Next
        End If

        Dim rslt As CadLib.GraphicsBlock = Func.LayerObjectClass.ConstructGraphy(rslts)
        Dim fno As Integer
        Dim penno As Integer
        ' Layer and pen are checked only after the block is built; either failure discards it and
        ' returns Nothing.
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
        ' ObjCode and PenCode carry the layer and pen numbers back to the caller with the block.
        rslt.ObjCode = fno
        rslt.PenCode = penno
        Return rslt
    End Function

    ''' <summary>
    ''' Finds centre and radius of the arc between two points for bulge u. The included angle is
    ''' 4*atan(|u|); radius is half the chord over the sine of half that angle; the centre lies on
    ''' the chord's perpendicular bisector at the Pythagorean distance. Example: chord 2, u = 1
    ''' gives 180 degrees, radius 1, distance 0, so the centre is the midpoint.
    ''' </summary>
    Private Sub lwpolylineToArc1(ByVal BeginPoint As CadLib.PointDouble, ByVal EndPoint As CadLib.PointDouble, ByVal u As Double, ByRef CenterPoint As CadLib.PointDouble, ByRef radius As Double)
        '圆弧角度值=4*ATan(b)
        ' 根据三角函数：
        ' 直径*Sin(圆弧角度值/2)= 弧线两端点间距离
        '直径=半径*2
        Dim Angles As Double   '计算圆弧的内角角度
        Angles = 4 * Math.Atan(Math.Abs(u)) * 180 / Math.PI  '转换为角度

        Dim ptDis As Double
        ptDis = Func.ComponentMath.CalcDistance(BeginPoint, EndPoint)
        Dim arcRadius As Double = (0.5 * ptDis) / Math.Sin((0.5 * Angles) * Math.PI / 180)
        Dim Alength As Double
        ' 勾股定理运算得到矢高
        Alength = Math.Sqrt(arcRadius * arcRadius - 0.25 * ptDis * ptDis)
        Dim LineAngle As Double
        LineAngle = Func.ComponentMath.GetLineAngle(BeginPoint, EndPoint)   '获取两点连线的角度
        Dim CtrPt As CadLib.PointDouble
        CtrPt = New CadLib.PointDouble(0.5 * (BeginPoint.X + EndPoint.X), 0.5 * (BeginPoint.Y + EndPoint.Y))

        Dim cPt As CadLib.PointDouble

        ' Both candidate centres, one on each side of the chord, are computed; the checks below
        ' pick one.
        cPt = Func.ComponentMath.GetExtendPt(CtrPt, LineAngle + 90, Alength)

        Dim cPt1 As CadLib.PointDouble

        cPt1 = Func.ComponentMath.GetExtendPt(CtrPt, LineAngle - 90, Alength)
        Dim TowlineAngle As Double
        TowlineAngle = Func.ComponentMath.GetTowLinesAngle(BeginPoint, EndPoint, cPt)  '计算两条直线的夹角

        ' Unless the angle measured with cPt is 180, cPt is kept when that angle matches the arc
        ' angle for positive u, or its complement to 360 for negative u; otherwise cPt1 is used.
        If Not Func.ComponentMath.IsSameAngle(TowlineAngle, 180) Then ' 如果两个角度不同
            If (Func.ComponentMath.IsSameAngle(Angles, TowlineAngle) And u > 0) OrElse (u < 0 And Func.ComponentMath.IsSameAngle(Angles, 360 - TowlineAngle)) Then
                CenterPoint = cPt
            Else
                CenterPoint = cPt1
            End If
        Else  '如果两个角度相同

            ' When that angle is 180, the side is chosen by comparing the angles from each
            ' endpoint to cPt together with the sign of u.
            Dim beginAngle As Double
            Dim endAngle As Double
            Dim isLess As Boolean
            beginAngle = Func.ComponentMath.GetLineAngle(BeginPoint, cPt)
            endAngle = Func.ComponentMath.GetLineAngle(EndPoint, cPt)
            isLess = True
            If beginAngle < endAngle Then

            Else
                isLess = False
            End If
            If (isLess And u > 0) OrElse (Not isLess And u < 0) Then
                CenterPoint = cPt
            Else
                CenterPoint = cPt1
            End If

        End If
        radius = arcRadius
    End Sub
End Class
