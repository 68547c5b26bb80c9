' Turns stored custom shapes into CadLib geometry and back again. A shape is stored as a list of
' numeric values plus segment rows (isLine, x1..y3). Each coordinate in a segment row is a signed
' 1-based index into that value list: 0 means no offset from the insertion point, +n adds value n
' and -n subtracts it. GetZDYgraphy decodes the rows into a rotated UnionBlock, and the
' width/height methods decode the same indexes to find extents. AddZDYGraphy encodes a drawn
' object through SaveLine, SaveArc and SaveElipse, which share a ZDYPapram array so that equal
' offsets reuse one value id. Every query clears and refills the global g_db.SqlParameters
' immediately before running, so these calls must not be interleaved on the same connection.
Imports CadLib

''' <summary>
''' All members are Shared and the class keeps no fields of its own; the in-memory state used while
''' encoding lives only in the param array that callers pass by reference.
''' </summary>
Public Class ZDYAreaClass

    ''' <summary>
    ''' The test is strictly greater than, so 1000 itself counts as built-in and 1001 is the first
    ''' custom id, which is also the lowest id GetZDYGraphyNextId hands out.
    ''' </summary>
    Public Shared Function IsZDYArea(ByVal graphyId As Integer) As Boolean
        '传入图形的id，判断是否是自定义区域
        '自定义区域从1000开始
        Dim beginId As Integer = 1000
        If graphyId > beginId Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns 0 when the query fails or when pub_cpt_graphy has no rows (max is DBNull). Otherwise
    ''' it returns max+1, raised to at least 1001; for example, a max of 57 gives 1001 and a max of
    ''' 1003 gives 1004.
    ''' </summary>
    Public Shared Function GetZDYGraphyNextId() As Integer
        '添加自定义图形后，获取自定义图形的下一个（最大）id
        Dim ds As DataSet
        Dim sql As String
        Dim preid As Integer
        ' The max is taken over the whole table rather than per class, so custom ids are unique
        ' across every class.
        sql = "select max(id) from pub_cpt_graphy"
        g_db.SqlParameters.Clear()
        ds = Nothing
        If Not g_db.QueryInterfacePara(sql, ds, "判断是否是自定义截面出错！") Then
            Return 0
        End If
        '自定义图形id不存在
        If TypeOf ds.Tables(0).Rows(0).Item(0) Is DBNull Then
            Return 0
        End If
        preid = CInt(ds.Tables(0).Rows(0).Item(0))
        ds.Dispose()
        ds = Nothing
        ' Lifts ids into the custom range above 1000, so IsZDYArea recognises the new shape.
        If preid < 1000 Then
            Return 1001
        End If
        Return preid + 1
    End Function

    ''' <summary>
    ''' Builds the shape for value set pubId and segment set graphyId around pt. The by-reference
    ''' graphy is replaced only after both queries return rows, so on a failed or empty query the
    ''' caller's value is left as it was. GetZDYAreaFourPs depends on this and tests for Nothing.
    ''' </summary>
    Public Shared Sub GetZDYgraphy(ByVal pt As CadLib.PointDouble, ByVal pubId As Integer, ByVal graphyId As Integer, _
                                   ByVal Angle As Double, ByRef graphy As CadLib.UnionBlock, ByVal JXAngle As Double)
        Dim pubparams As DataSet = Nothing
        ' The values are ordered by id, so list position n-1 holds the value that a descriptor
        ' index of n or -n refers to.
        Dim sql As String = "select value from pub_cpt_item_param where pid=? order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubId)
        If Not g_db.QueryInterfacePara(sql, pubparams, "查询自定义图形默认参数出错！") Then
            Exit Sub
        End If
        If pubparams.Tables(0).Rows.Count = 0 Then Exit Sub

        Dim xyList As ArrayList = New ArrayList
        Dim i As Integer
        For i = 0 To pubparams.Tables(0).Rows.Count - 1
            ' Each value passes through Single before it is widened again with CDbl, so it keeps
            ' only single precision.
            xyList.Add(CSng(pubparams.Tables(0).Rows(i).Item("value")))
        Next i

        '获取自定义图形的数据
        sql = "select isLine ,x1,y1,x2,y2,x3,y3 from pub_cpt_ZDYgraphy_param where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyId)
        If Not g_db.QueryInterfacePara(sql, pubparams, "查询自定义图形默认参数出错！") Then
            Exit Sub
        End If
        If pubparams.Tables(0).Rows.Count = 0 Then Exit Sub

        ' A new union is created only here, after both result sets are known to be non-empty.
        graphy = New CadLib.UnionBlock

        ' isLine selects the row type: 1 is a two-point line, 0 is a three-point arc and 3 is a
        ' circle. A row with any other value adds nothing.
        For i = 0 To pubparams.Tables(0).Rows.Count - 1
            '直线
            If CInt(pubparams.Tables(0).Rows(i).Item("IsLine")) = 1 Then
                Dim pts(1) As CadLib.PointDouble
                Dim j, k As Integer
                pts(0) = pt
                pts(1) = pt
                ' Worked example of the decoding: with values [200, 150], pt = (10, 20), x1 = -1
                ' and y1 = 2, the first point becomes (10-200, 20+150) = (-190, 170). An index
                ' whose magnitude exceeds the list length makes ArrayList throw
                ' ArgumentOutOfRangeException.
                j = CInt(pubparams.Tables(0).Rows(i).Item("x1"))
                If j = 0 Then
                    pts(0).X = pts(0).X
                ElseIf j < 0 Then
                    pts(0).X = pts(0).X - CDbl(xyList(0 - j - 1))
                Else
                    pts(0).X = pts(0).X + CDbl(xyList(j - 1))
                End If

                k = CInt(pubparams.Tables(0).Rows(i).Item("y1"))
                If k = 0 Then
                    pts(0).Y = pts(0).Y
                ElseIf k < 0 Then
                    pts(0).Y = pts(0).Y - CDbl(xyList(0 - k - 1))
                Else
                    pts(0).Y = pts(0).Y + CDbl(xyList(k - 1))
                End If

                j = CInt(pubparams.Tables(0).Rows(i).Item("x2"))
                If j = 0 Then
                    pts(1).X = pts(1).X
                ElseIf j < 0 Then
                    pts(1).X = pts(1).X - CDbl(xyList(0 - j - 1))
                Else
                    pts(1).X = pts(1).X + CDbl(xyList(j - 1))
                End If

                k = CInt(pubparams.Tables(0).Rows(i).Item("y2"))
                If k = 0 Then
                    pts(1).Y = pts(1).Y
                ElseIf k < 0 Then
                    pts(1).Y = pts(1).Y - CDbl(xyList(0 - k - 1))
                Else
                    pts(1).Y = pts(1).Y + CDbl(xyList(k - 1))
                End If
                ' Offsets are applied in the shape's own axes first and only then rotated about
                ' pt, so Angle turns the whole shape as one piece.
                For j = 0 To pts.Length - 1
                    ComponentMath.RotatePoint(pts(j), Angle, pt)
                Next

                Dim ln As PolyLineBlock = New PolyLineBlock

                ' A JXAngle of -1 skips this step. Otherwise a helper point is built 100 units
                ' from pt along JXAngle, and each rotated point is passed to GetJXPt together with
                ' the pt–extPt pair.
                If JXAngle <> -1 Then
                    Dim extPt As PointDouble = ComponentMath.GetExtendPt(pt, JXAngle, 100)
                    ' k is reused as the loop counter, which is harmless because the descriptor
                    ' value it held has already been consumed.
                    For k = 0 To pts.Length - 1
                        pts(k) = ComponentMath.GetJXPt(pt, extPt, pts(k))
                    Next k
                End If
                ' The PolyLineBlock is given the pts array itself, so every line ends up with
                ' exactly two vertices.
                ln.ps = pts
                graphy.data.Add(ln)
            ElseIf CInt(pubparams.Tables(0).Rows(i).Item("IsLine")) = 0 Then '设置弧段图形
                Dim arcorigin As CadLib.PointDouble
                Dim startangle, endangle, radius As Double
                Dim arcpts(2) As CadLib.PointDouble
                Dim j As Integer
                Dim k, m As Integer

                arcorigin = Nothing
                radius = 0.0
                startangle = 0.0
                endangle = 0.0

                ' All three points start at pt. Because of this, the zero-index branches below
                ' that assign pt.X or pt.Y leave the point unchanged.
                arcpts(0) = pt
                arcpts(1) = pt
                arcpts(2) = pt

                k = CInt(pubparams.Tables(0).Rows(i).Item("x1"))
                If k = 0 Then
                    arcpts(0).X = pt.X
                ElseIf k < 0 Then
                    arcpts(0).X = arcpts(0).X - CDbl(xyList(0 - k - 1))
                Else
                    arcpts(0).X = arcpts(0).X + CDbl(xyList(k - 1))
                End If

                m = CInt(pubparams.Tables(0).Rows(i).Item("y1"))
                If m = 0 Then
                    arcpts(0).Y = pt.Y
                ElseIf m < 0 Then
                    arcpts(0).Y = arcpts(0).Y - CDbl(xyList(0 - m - 1))
                Else
                    arcpts(0).Y = arcpts(0).Y + CDbl(xyList(m - 1))
                End If

                k = CInt(pubparams.Tables(0).Rows(i).Item("x2"))
                If k = 0 Then
                    arcpts(1).X = pt.X
                ElseIf k < 0 Then
                    arcpts(1).X = arcpts(1).X - CDbl(xyList(0 - k - 1))
                Else
                    arcpts(1).X = arcpts(1).X + CDbl(xyList(k - 1))
                End If

                m = CInt(pubparams.Tables(0).Rows(i).Item("y2"))
                If m = 0 Then
                    arcpts(1).Y = pt.Y
                ElseIf m < 0 Then
                    arcpts(1).Y = arcpts(1).Y - CDbl(xyList(0 - m - 1))
                Else
                    arcpts(1).Y = arcpts(1).Y + CDbl(xyList(m - 1))
                End If

                k = CInt(pubparams.Tables(0).Rows(i).Item("x3"))
                If k = 0 Then
                    arcpts(2).X = pt.X
                ElseIf k < 0 Then
                    arcpts(2).X = arcpts(2).X - CDbl(xyList(0 - k - 1))
                Else
                    arcpts(2).X = arcpts(2).X + CDbl(xyList(k - 1))
                End If

                m = CInt(pubparams.Tables(0).Rows(i).Item("y3"))
                If m = 0 Then
                    arcpts(2).Y = pt.Y
                ElseIf m < 0 Then
                    arcpts(2).Y = arcpts(2).Y - CDbl(xyList(0 - m - 1))
                Else
                    arcpts(2).Y = arcpts(2).Y + CDbl(xyList(m - 1))
                End If

                ' The arc's three points get the same rotate-then-GetJXPt order as lines, before
                ' any circle is fitted, so the fitted arc reflects both transforms.
                For j = 0 To arcpts.Length - 1
                    ComponentMath.RotatePoint(arcpts(j), Angle, pt)
                Next
                If JXAngle <> -1 Then
                    Dim extPt As PointDouble = ComponentMath.GetExtendPt(pt, JXAngle, 100)
                    For j = 0 To arcpts.Length - 1
                        arcpts(j) = ComponentMath.GetJXPt(pt, extPt, arcpts(j))
                    Next j
                End If
                ' The arc centre, radius and angles are derived from the three transformed points.
                ' If ThreeEnsureCircle reports failure, the row is skipped with no segment added
                ' and the loop moves on.
                If Not ComponentMath.ThreeEnsureCircle(arcpts(0), arcpts(1), arcpts(2), arcorigin, radius, startangle, endangle) Then
                    Continue For
                End If
                graphy.data.Add(LayerObjectClass.ConstructGraphy(arcorigin, radius, startangle, endangle))
            ElseIf CInt(pubparams.Tables(0).Rows(i).Item("IsLine")) = 3 Then '圆
                Dim einsertpt As CadLib.PointDouble = pt
                Dim eradius As Double = 0.0
                Dim eangle As Double = 0.0
                ' The circle is passed to ConstructGraphy as a 0 to 360 degree sweep. It is not
                ' rotated, because its centre is pt itself.
                Dim etotalangle As Double = 360
                Dim j As Integer
                j = CInt(pubparams.Tables(0).Rows(i).Item("x1"))
                eradius = CDbl(xyList(j - 1))
                If JXAngle <> -1 Then
                    Dim extPt As PointDouble = ComponentMath.GetExtendPt(pt, JXAngle, 100)
                    einsertpt = ComponentMath.GetJXPt(pt, extPt, einsertpt)
                End If
                graphy.data.Add(LayerObjectClass.ConstructGraphy(einsertpt, eradius, eangle, etotalangle))
            End If
        Next i

        ' This runs after every segment has been added. GetZDYAreaFourPs then reads graphy.DblMbr.
        LayerObjectClass.SetUnionDblMbr(graphy)
        pubparams.Dispose()
        pubparams = Nothing
    End Sub

    ''' <summary>
    ''' Returns the corners of the built shape's DblMbr in the order (XMin,YMin), (XMax,YMin),
    ''' (XMax,YMax), (XMin,YMax). If the shape could not be built, Ps is left untouched.
    ''' </summary>
    Public Shared Sub GetZDYAreaFourPs(ByVal IntPt As CadLib.PointDouble, ByVal pubId As Integer, ByVal graphyid As Integer, ByVal angle As Double, ByVal jxAngl As Double, ByRef Ps As CadLib.PointDouble())
        Dim obj As CadLib.UnionBlock
        obj = Nothing
        GetZDYgraphy(IntPt, pubId, graphyid, angle, obj, jxAngl)
        If obj Is Nothing Then
            Exit Sub
        End If
        ' ReDim without Preserve gives a fresh four-element array, so any earlier contents of Ps
        ' are discarded.
        ReDim Ps(3)
        Ps(0).X = obj.DblMbr.XMin
        Ps(0).Y = obj.DblMbr.YMin
        Ps(1).X = obj.DblMbr.XMax
        Ps(1).Y = obj.DblMbr.YMin
        Ps(2).X = obj.DblMbr.XMax
        Ps(2).Y = obj.DblMbr.YMax
        Ps(3).X = obj.DblMbr.XMin
        Ps(3).Y = obj.DblMbr.YMax
    End Sub

    ''' <summary>
    ''' Translates each member by dist along angle into a new union. Members other than polylines
    ''' and arcs are not copied. For Nothing input it returns Nothing.
    ''' </summary>
    Public Shared Function MoveUnionObj(ByRef unionObj As CadLib.UnionBlock, ByVal angle As Double, ByVal dist As Double) As CadLib.GraphicsBlock
        If unionObj Is Nothing Then Return Nothing
        Dim graphy As CadLib.UnionBlock = New CadLib.UnionBlock
        Dim i As Integer
        Dim obj As CadLib.GraphicsBlock
        Dim j As Integer
        Dim startangle As Double
        Dim retgraphy As GraphicsBlock
        Dim pt As PointDouble
        Dim endangle As Double
        Dim radius As Double

        ' UnionBlock.data is indexed from 1, matching the loop in AddZDYGraphy.
        For i = 1 To unionObj.data.Count
            obj = unionObj.data(i)
            If TypeOf obj Is CadLib.PolyLineBlock Then
                For j = 0 To CType(obj, CadLib.PolyLineBlock).ps.Length - 1
                    ' The polyline's points are rewritten in place and the same object is added to
                    ' the new union, so the input union's polylines move as well.
                    CType(obj, CadLib.PolyLineBlock).ps(j) = ComponentMath.GetExtendPt(CType(obj, CadLib.PolyLineBlock).ps(j), angle, dist)
                Next j
                graphy.data.Add(obj)
            ElseIf TypeOf obj Is CadLib.ArcBlock Then
                ' An arc is rebuilt rather than moved: the centre and radius come from its DblMbr,
                ' and only the centre is shifted.
                pt = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
                pt = ComponentMath.GetExtendPt(pt, angle, dist)
                radius = ComponentMath.GetRadiusByMbr(obj.DblMbr)
                ' The block's angles are swapped and subtracted from 360, the same conversion
                ' AddZDYGraphy applies before saving. For example, StartAng 30 and EndAng 90
                ' become 270 to 330.
                startangle = 360 - CType(obj, CadLib.ArcBlock).EndAng
                endangle = 360 - CType(obj, CadLib.ArcBlock).StartAng
                retgraphy = LayerObjectClass.ConstructGraphy(pt, radius, startangle, endangle)
                graphy.data.Add(retgraphy)
            End If
        Next i
        Return graphy
    End Function

    ''' <summary>
    ''' Scans the segment rows of pubid's shape and reports the largest value referenced with a
    ''' negative x index (xyValueX1) and with a positive x index (dyValueX2). The outputs are not
    ''' reset, so on an early exit they keep the caller's values.
    ''' </summary>
    Public Shared Sub GetZDYAreaWidth(ByVal pubid As Integer, ByRef xyValueX1 As Double, ByRef dyValueX2 As Double)
        Dim pubparams As DataSet = Nothing
        Dim sql As String = "select value from pub_cpt_item_param where pid=? order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubid)
        If Not g_db.QueryInterfacePara(sql, pubparams, "查询自定义图形默认参数出错！") Then
            Exit Sub
        End If
        If pubparams.Tables(0).Rows.Count = 0 Then
            pubparams.Dispose()
            pubparams = Nothing
            Exit Sub
        End If

        Dim xyList As ArrayList = New ArrayList
        Dim i As Integer
        For i = 0 To pubparams.Tables(0).Rows.Count - 1
            xyList.Add(CSng(pubparams.Tables(0).Rows(i).Item("value")))
        Next i

        Dim graphyid As Integer
        ' The segment set is looked up from pubid through GetGraphytype, unlike GetZDYgraphy,
        ' which takes graphyId as an argument.
        graphyid = DBOperationClass.GetGraphytype(pubid)

        '获取自定义图形的数据
        sql = "select isLine ,x1,y1,x2,y2,x3,y3 from pub_cpt_ZDYgraphy_param where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid)
        If Not g_db.QueryInterfacePara(sql, pubparams, "查询自定义图形默认参数出错！") Then
            Exit Sub
        End If
        If pubparams.Tables(0).Rows.Count = 0 Then
            pubparams.Dispose()
            pubparams = Nothing
            Exit Sub
        End If

        ' All four maxima start at 0. A side that no index reaches therefore contributes 0, and an
        ' offset of 0 is never recorded.
        Dim maxx1, maxx2, maxy1, maxy2 As Double
        ' Only line (1) and arc (0) rows are scanned; circle rows add nothing to the extents. For
        ' example, a line with x1 = -1 and x2 = 2 over values [200, 150] gives maxx1 = 200 and
        ' maxx2 = 150.
        For i = 0 To pubparams.Tables(0).Rows.Count - 1
            '直线
            If CInt(pubparams.Tables(0).Rows(i).Item("IsLine")) = 1 Then
                Dim j, k As Integer
                j = CInt(pubparams.Tables(0).Rows(i).Item("x1"))
                If j <> 0 Then
                    If j < 0 Then
                        If maxx1 < CDbl(xyList(0 - j - 1)) Then maxx1 = CDbl(xyList(0 - j - 1))
                    Else
                        If maxx2 < CDbl(xyList(j - 1)) Then maxx2 = CDbl(xyList(j - 1))
                    End If
                End If

                k = CInt(pubparams.Tables(0).Rows(i).Item("y1"))
                If k <> 0 Then
                    If k < 0 Then
                        If maxy1 < CDbl(xyList(0 - k - 1)) Then maxy1 = CDbl(xyList(0 - k - 1))
                    Else
                        If maxy2 < CDbl(xyList(k - 1)) Then maxy2 = CDbl(xyList(k - 1))
                    End If
                End If

                j = CInt(pubparams.Tables(0).Rows(i).Item("x2"))
                If j <> 0 Then
                    If j < 0 Then
                        If maxx1 < CDbl(xyList(0 - j - 1)) Then maxx1 = CDbl(xyList(0 - j - 1))
                    Else
                        If maxx2 < CDbl(xyList(j - 1)) Then maxx2 = CDbl(xyList(j - 1))
                    End If
                End If

                k = CInt(pubparams.Tables(0).Rows(i).Item("y2"))
                If k <> 0 Then
                    If k < 0 Then
                        If maxy1 < CDbl(xyList(0 - k - 1)) Then maxy1 = CDbl(xyList(0 - k - 1))
                    Else
                        If maxy2 < CDbl(xyList(k - 1)) Then maxy2 = CDbl(xyList(k - 1))
                    End If
                End If
                '弧段
            ElseIf CInt(pubparams.Tables(0).Rows(i).Item("IsLine")) = 0 Then
                Dim j, k As Integer
                j = CInt(pubparams.Tables(0).Rows(i).Item("x1"))
                If j <> 0 Then
                    If j < 0 Then
                        If maxx1 < CDbl(xyList(0 - j - 1)) Then maxx1 = CDbl(xyList(0 - j - 1))
                    Else
                        If maxx2 < CDbl(xyList(j - 1)) Then maxx2 = CDbl(xyList(j - 1))
                    End If
                End If

                k = CInt(pubparams.Tables(0).Rows(i).Item("y1"))
                If k <> 0 Then
                    If k < 0 Then
                        If maxy1 < CDbl(xyList(0 - k - 1)) Then maxy1 = CDbl(xyList(0 - k - 1))
                    Else
                        If maxy2 < CDbl(xyList(k - 1)) Then maxy2 = CDbl(xyList(k - 1))
                    End If
                End If

                j = CInt(pubparams.Tables(0).Rows(i).Item("x2"))
                If j <> 0 Then
                    If j < 0 Then
                        If maxx1 < CDbl(xyList(0 - j - 1)) Then maxx1 = CDbl(xyList(0 - j - 1))
                    Else
                        If maxx2 < CDbl(xyList(j - 1)) Then maxx2 = CDbl(xyList(j - 1))
                    End If
                End If

                k = CInt(pubparams.Tables(0).Rows(i).Item("y2"))
                If k <> 0 Then
                    If k < 0 Then
                        If maxy1 < CDbl(xyList(0 - k - 1)) Then maxy1 = CDbl(xyList(0 - k - 1))
                    Else
                        If maxy2 < CDbl(xyList(k - 1)) Then maxy2 = CDbl(xyList(k - 1))
                    End If
                End If

                j = CInt(pubparams.Tables(0).Rows(i).Item("x3"))
                If j <> 0 Then
                    If j < 0 Then
                        If maxx1 < CDbl(xyList(0 - j - 1)) Then maxx1 = CDbl(xyList(0 - j - 1))
                    Else
                        If maxx2 < CDbl(xyList(j - 1)) Then maxx2 = CDbl(xyList(j - 1))
                    End If
                End If

                k = CInt(pubparams.Tables(0).Rows(i).Item("y3"))
                If k <> 0 Then
                    If k < 0 Then
                        If maxy1 < CDbl(xyList(0 - k - 1)) Then maxy1 = CDbl(xyList(0 - k - 1))
                    Else
                        If maxy2 < CDbl(xyList(k - 1)) Then maxy2 = CDbl(xyList(k - 1))
                    End If
                End If
            End If


        Next i
        pubparams.Dispose()
        pubparams = Nothing

        ' maxy1 and maxy2 are computed but not returned here; GetZDYAreaWH and GetZDYAreaHeight
        ' use them.
        xyValueX1 = maxx1
        dyValueX2 = maxx2
    End Sub

    ''' <summary>
    ''' Both parts start at 0, so any failed or empty lookup makes this return 0. Otherwise it
    ''' returns the left extent plus the right extent, e.g. 200 + 150 = 350.
    ''' </summary>
    Public Shared Function GetZDYAreaWidth(ByVal pubid As Integer) As Double
        Dim zdyx, dyx As Double
        zdyx = 0.0
        dyx = 0.0
        GetZDYAreaWidth(pubid, zdyx, dyx)
        Return zdyx + dyx
    End Function

    ''' <summary>
    ''' This is the same scan as GetZDYAreaWidth, but it returns both sums. The outputs are zeroed
    ''' first, so every early exit leaves width = height = 0.
    ''' </summary>
    Public Shared Sub GetZDYAreaWH(ByVal pubid As Integer, ByRef width As Double, ByRef height As Double)
        width = 0.0
        height = 0.0
        Dim pubparams As DataSet = Nothing
        Dim sql As String = "select value from pub_cpt_item_param where pid=? order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubid)
        If Not g_db.QueryInterfacePara(sql, pubparams, "查询自定义图形默认参数出错！") Then
            Exit Sub
        End If
        If pubparams.Tables(0).Rows.Count = 0 Then
            pubparams.Dispose()
            pubparams = Nothing
            Exit Sub
        End If

        Dim xyList As ArrayList = New ArrayList
        Dim i As Integer
        For i = 0 To pubparams.Tables(0).Rows.Count - 1
            xyList.Add(CSng(pubparams.Tables(0).Rows(i).Item("value")))
        Next i

        Dim graphyid As Integer
        graphyid = DBOperationClass.GetGraphytype(pubid)

        '获取自定义图形的数据
        sql = "select isLine,x1,y1,x2,y2,x3,y3 from pub_cpt_ZDYgraphy_param where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid)
        If Not g_db.QueryInterfacePara(sql, pubparams, "查询自定义图形默认参数出错！") Then
            Exit Sub
        End If
        If pubparams.Tables(0).Rows.Count = 0 Then
            pubparams.Dispose()
            pubparams = Nothing
            Exit Sub
        End If

        Dim maxx1, maxx2, maxy1, maxy2 As Double
        For i = 0 To pubparams.Tables(0).Rows.Count - 1
            '直线
            If CInt(pubparams.Tables(0).Rows(i).Item("IsLine")) = 1 Then
                Dim j, k As Integer
                j = CInt(pubparams.Tables(0).Rows(i).Item("x1"))
                If j <> 0 Then
                    If j < 0 Then
                        If maxx1 < CDbl(xyList(0 - j - 1)) Then maxx1 = CDbl(xyList(0 - j - 1))
                    Else
                        If maxx2 < CDbl(xyList(j - 1)) Then maxx2 = CDbl(xyList(j - 1))
                    End If
                End If

                k = CInt(pubparams.Tables(0).Rows(i).Item("y1"))
                If k <> 0 Then
                    If k < 0 Then
                        If maxy1 < CDbl(xyList(0 - k - 1)) Then maxy1 = CDbl(xyList(0 - k - 1))
                    Else
                        If maxy2 < CDbl(xyList(k - 1)) Then maxy2 = CDbl(xyList(k - 1))
                    End If
                End If

                j = CInt(pubparams.Tables(0).Rows(i).Item("x2"))
                If j <> 0 Then
                    If j < 0 Then
                        If maxx1 < CDbl(xyList(0 - j - 1)) Then maxx1 = CDbl(xyList(0 - j - 1))
                    Else
                        If maxx2 < CDbl(xyList(j - 1)) Then maxx2 = CDbl(xyList(j - 1))
                    End If
                End If

                k = CInt(pubparams.Tables(0).Rows(i).Item("y2"))
                If k <> 0 Then
                    If k < 0 Then
                        If maxy1 < CDbl(xyList(0 - k - 1)) Then maxy1 = CDbl(xyList(0 - k - 1))
                    Else
                        If maxy2 < CDbl(xyList(k - 1)) Then maxy2 = CDbl(xyList(k - 1))
                    End If
                End If
                '弧段
            ElseIf CInt(pubparams.Tables(0).Rows(i).Item("IsLine")) = 0 Then
                Dim j, k As Integer
                j = CInt(pubparams.Tables(0).Rows(i).Item("x1"))
                If j <> 0 Then
                    If j < 0 Then
                        If maxx1 < CDbl(xyList(0 - j - 1)) Then maxx1 = CDbl(xyList(0 - j - 1))
                    Else
                        If maxx2 < CDbl(xyList(j - 1)) Then maxx2 = CDbl(xyList(j - 1))
                    End If
                End If

                k = CInt(pubparams.Tables(0).Rows(i).Item("y1"))
                If k <> 0 Then
                    If k < 0 Then
                        If maxy1 < CDbl(xyList(0 - k - 1)) Then maxy1 = CDbl(xyList(0 - k - 1))
                    Else
                        If maxy2 < CDbl(xyList(k - 1)) Then maxy2 = CDbl(xyList(k - 1))
                    End If
                End If

                j = CInt(pubparams.Tables(0).Rows(i).Item("x2"))
                If j <> 0 Then
                    If j < 0 Then
                        If maxx1 < CDbl(xyList(0 - j - 1)) Then maxx1 = CDbl(xyList(0 - j - 1))
                    Else
                        If maxx2 < CDbl(xyList(j - 1)) Then maxx2 = CDbl(xyList(j - 1))
                    End If
                End If

                k = CInt(pubparams.Tables(0).Rows(i).Item("y2"))
                If k <> 0 Then
                    If k < 0 Then
                        If maxy1 < CDbl(xyList(0 - k - 1)) Then maxy1 = CDbl(xyList(0 - k - 1))
                    Else
                        If maxy2 < CDbl(xyList(k - 1)) Then maxy2 = CDbl(xyList(k - 1))
                    End If
                End If

                j = CInt(pubparams.Tables(0).Rows(i).Item("x3"))
                If j <> 0 Then
                    If j < 0 Then
                        If maxx1 < CDbl(xyList(0 - j - 1)) Then maxx1 = CDbl(xyList(0 - j - 1))
                    Else
                        If maxx2 < CDbl(xyList(j - 1)) Then maxx2 = CDbl(xyList(j - 1))
                    End If
                End If

                k = CInt(pubparams.Tables(0).Rows(i).Item("y3"))
                If k <> 0 Then
                    If k < 0 Then
                        If maxy1 < CDbl(xyList(0 - k - 1)) Then maxy1 = CDbl(xyList(0 - k - 1))
                    Else
                        If maxy2 < CDbl(xyList(k - 1)) Then maxy2 = CDbl(xyList(k - 1))
                    End If
                End If
            End If
        Next i
        pubparams.Dispose()
        pubparams = Nothing

        ' With lines indexed x1 = -1, x2 = 2, y1 = -3 and y2 = 0 over values [200, 150, 80], this
        ' gives width = 200 + 150 = 350 and height = 80 + 0 = 80.
        width = maxx1 + maxx2
        height = maxy1 + maxy2
    End Sub

    ''' <summary>
    ''' Repeats the same scan and returns maxy1 + maxy2. Both query failure and empty results return
    ''' 0.
    ''' </summary>
    Public Shared Function GetZDYAreaHeight(ByVal pubid As Integer) As Double
        Dim pubparams As DataSet = Nothing
        Dim sql As String = "select value from pub_cpt_item_param where pid=? order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubid)
        If Not g_db.QueryInterfacePara(sql, pubparams, "查询自定义图形默认参数出错！") Then
            Return 0.0
        End If
        If pubparams.Tables(0).Rows.Count = 0 Then
            pubparams.Dispose()
            pubparams = Nothing
            Return 0.0
        End If

        Dim xyList As ArrayList = New ArrayList
        Dim i As Integer
        For i = 0 To pubparams.Tables(0).Rows.Count - 1
            xyList.Add(CSng(pubparams.Tables(0).Rows(i).Item("value")))
        Next i

        Dim graphyid As Integer
        graphyid = DBOperationClass.GetGraphytype(pubid)

        '获取自定义图形的数据
        sql = "select isLine ,x1,y1,x2,y2,x3,y3 from pub_cpt_ZDYgraphy_param where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid)
        If Not g_db.QueryInterfacePara(sql, pubparams, "查询自定义图形默认参数出错！") Then
            Return 0.0
        End If
        If pubparams.Tables(0).Rows.Count = 0 Then
            pubparams.Dispose()
            pubparams = Nothing
            Return 0.0
        End If

        Dim retValue As Double
        retValue = 0.0

        Dim maxx1, maxx2, maxy1, maxy2 As Double
        ' The x maxima are filled in but not used here; only the y maxima feed the result.
        For i = 0 To pubparams.Tables(0).Rows.Count - 1
            '直线
            If CInt(pubparams.Tables(0).Rows(i).Item("IsLine")) = 1 Then
                Dim j, k As Integer
                j = CInt(pubparams.Tables(0).Rows(i).Item("x1"))
                If j <> 0 Then
                    If j < 0 Then
                        If maxx1 < CDbl(xyList(0 - j - 1)) Then maxx1 = CDbl(xyList(0 - j - 1))
                    Else
                        If maxx2 < CDbl(xyList(j - 1)) Then maxx2 = CDbl(xyList(j - 1))
                    End If
                End If

                k = CInt(pubparams.Tables(0).Rows(i).Item("y1"))
                If k <> 0 Then
                    If k < 0 Then
                        If maxy1 < CDbl(xyList(0 - k - 1)) Then maxy1 = CDbl(xyList(0 - k - 1))
                    Else
                        If maxy2 < CDbl(xyList(k - 1)) Then maxy2 = CDbl(xyList(k - 1))
                    End If
                End If

                j = CInt(pubparams.Tables(0).Rows(i).Item("x2"))
                If j <> 0 Then
                    If j < 0 Then
                        If maxx1 < CDbl(xyList(0 - j - 1)) Then maxx1 = CDbl(xyList(0 - j - 1))
                    Else
                        If maxx2 < CDbl(xyList(j - 1)) Then maxx2 = CDbl(xyList(j - 1))
                    End If
                End If

                k = CInt(pubparams.Tables(0).Rows(i).Item("y2"))
                If k <> 0 Then
                    If k < 0 Then
                        If maxy1 < CDbl(xyList(0 - k - 1)) Then maxy1 = CDbl(xyList(0 - k - 1))
                    Else
                        If maxy2 < CDbl(xyList(k - 1)) Then maxy2 = CDbl(xyList(k - 1))
                    End If
                End If
                '弧段
            ElseIf CInt(pubparams.Tables(0).Rows(i).Item("IsLine")) = 0 Then
                Dim j, k As Integer
                j = CInt(pubparams.Tables(0).Rows(i).Item("x1"))
                If j <> 0 Then
                    If j < 0 Then
                        If maxx1 < CDbl(xyList(0 - j - 1)) Then maxx1 = CDbl(xyList(0 - j - 1))
                    Else
                        If maxx2 < CDbl(xyList(j - 1)) Then maxx2 = CDbl(xyList(j - 1))
                    End If
                End If

                k = CInt(pubparams.Tables(0).Rows(i).Item("y1"))
                If k <> 0 Then
                    If k < 0 Then
                        If maxy1 < CDbl(xyList(0 - k - 1)) Then maxy1 = CDbl(xyList(0 - k - 1))
                    Else
                        If maxy2 < CDbl(xyList(k - 1)) Then maxy2 = CDbl(xyList(k - 1))
                    End If
                End If

                j = CInt(pubparams.Tables(0).Rows(i).Item("x2"))
                If j <> 0 Then
                    If j < 0 Then
                        If maxx1 < CDbl(xyList(0 - j - 1)) Then maxx1 = CDbl(xyList(0 - j - 1))
                    Else
                        If maxx2 < CDbl(xyList(j - 1)) Then maxx2 = CDbl(xyList(j - 1))
                    End If
                End If

                k = CInt(pubparams.Tables(0).Rows(i).Item("y2"))
                If k <> 0 Then
                    If k < 0 Then
                        If maxy1 < CDbl(xyList(0 - k - 1)) Then maxy1 = CDbl(xyList(0 - k - 1))
                    Else
                        If maxy2 < CDbl(xyList(k - 1)) Then maxy2 = CDbl(xyList(k - 1))
                    End If
                End If

                j = CInt(pubparams.Tables(0).Rows(i).Item("x3"))
                If j <> 0 Then
                    If j < 0 Then
                        If maxx1 < CDbl(xyList(0 - j - 1)) Then maxx1 = CDbl(xyList(0 - j - 1))
                    Else
                        If maxx2 < CDbl(xyList(j - 1)) Then maxx2 = CDbl(xyList(j - 1))
                    End If
                End If

                k = CInt(pubparams.Tables(0).Rows(i).Item("y3"))
                If k <> 0 Then
                    If k < 0 Then
                        If maxy1 < CDbl(xyList(0 - k - 1)) Then maxy1 = CDbl(xyList(0 - k - 1))
                    Else
                        If maxy2 < CDbl(xyList(k - 1)) Then maxy2 = CDbl(xyList(k - 1))
                    End If
                End If
            End If
        Next i
        pubparams.Dispose()
        pubparams = Nothing

        retValue = maxy1 + maxy2
        Return retValue
    End Function

    ''' <summary>
    ''' Registers a new custom shape under classid and encodes obj's segments relative to insertpt.
    ''' It returns the id from GetZDYGraphyNextId, which is also passed to every Save call as the
    ''' segment/value key.
    ''' </summary>
    Public Shared Function AddZDYGraphy(ByVal obj As CadLib.GraphicsBlock, ByRef insertpt As CadLib.PointDouble, ByVal classid As Integer) As Integer
        Dim cptname As String
        Dim Zpt As PointDouble
        Dim mbr As MBRVar
        mbr = New MBRVar
        LayerObjectClass.GetMbrValue(obj, mbr)
        Zpt.X = (mbr.XMax + mbr.XMin) / 2
        Zpt.Y = (mbr.YMax + mbr.YMin) / 2
        Dim preid As Integer
        preid = GetZDYGraphyNextId()
        ' The display name is a fixed prefix followed by the new id.
        cptname = "导入柱" & preid
        DBOperationClass.Insertpub_cpt_graphy(classid, preid, cptname)
        ' param starts empty and is shared by every segment of this shape. This lets offsets
        ' repeated across segments reuse one stored value id.
        Dim param() As ZDYPapram = Nothing
        If TypeOf obj Is CadLib.UnionBlock Then
            Dim i As Integer
            For i = 1 To CType(obj, CadLib.UnionBlock).data.Count
                ' Only the first two vertices of each polyline in a union are saved, as one line
                ' row.
                If TypeOf CType(obj, CadLib.UnionBlock).data(i) Is CadLib.PolyLineBlock Then
                    Dim ln As LineShape
                    ln.Pt1 = CType(CType(obj, CadLib.UnionBlock).data(i), CadLib.PolyLineBlock).ps(0)
                    ln.pt2 = CType(CType(obj, CadLib.UnionBlock).data(i), CadLib.PolyLineBlock).ps(1)
                    SaveLine(ln, param, preid, insertpt)
                ElseIf TypeOf CType(obj, CadLib.UnionBlock).data(i) Is CadLib.ArcBlock Then
                    Dim arc As ArcShape
                    arc.OriginPt = ComponentMath.GetOriginPtByMbr(CType(CType(obj, CadLib.UnionBlock).data(i), CadLib.ArcBlock).DblMbr)
                    arc.Radius = ComponentMath.GetRadiusByMbr(CType(CType(obj, CadLib.UnionBlock).data(i), CadLib.ArcBlock).DblMbr)
                    ' The arc angles are converted with the same 360-minus swap as MoveUnionObj
                    ' before SaveArc samples points on the arc.
                    arc.StartAngle = 360 - CType(CType(obj, CadLib.UnionBlock).data(i), CadLib.ArcBlock).EndAng
                    arc.EndAngle = 360 - CType(CType(obj, CadLib.UnionBlock).data(i), CadLib.ArcBlock).StartAng
                    SaveArc(arc, param, preid, insertpt)
                End If
            Next i
        ElseIf TypeOf obj Is CadLib.PolyLineBlock Then
            Dim i As Integer
            ' A bare polyline with n vertices is saved as n-1 consecutive line rows.
            For i = 0 To CType(obj, CadLib.PolyLineBlock).ps.Length - 2
                Dim ln As LineShape
                ln.Pt1 = CType(obj, CadLib.PolyLineBlock).ps(i)
                ln.pt2 = CType(obj, CadLib.PolyLineBlock).ps(i + 1)
                SaveLine(ln, param, preid, insertpt)
            Next i
        ElseIf TypeOf obj Is CadLib.EllipseBlock Then
            Dim radius As Double
            radius = ComponentMath.GetRadiusByMbr(obj.DblMbr)
            SaveElipse(radius, param, preid)
        End If
        Return preid
    End Function

    ''' <summary>
    ''' Chooses a reference point for the shape: the first vertex of a polyline, the first member of
    ''' a union (its first vertex, or the first point GetBegEndPoint yields for an arc), or the MBR
    ''' centre of an ellipse. It returns False only for an empty union. For any other case,
    ''' including a union whose first member is neither a polyline nor an arc, it returns True with
    ''' zpt unchanged.
    ''' </summary>
    Public Shared Function GetZpt(ByVal obj As CadLib.GraphicsBlock, ByRef zpt As CadLib.PointDouble) As Boolean
        If TypeOf obj Is CadLib.PolyLineBlock Then
            zpt = CType(obj, CadLib.PolyLineBlock).ps(0)
        ElseIf TypeOf obj Is CadLib.UnionBlock Then
            If CType(obj, CadLib.UnionBlock).data.Count = 0 Then Return False
            If TypeOf CType(obj, CadLib.UnionBlock).data(1) Is CadLib.PolyLineBlock Then
                zpt = CType(CType(obj, CadLib.UnionBlock).data(1), CadLib.PolyLineBlock).ps(0)
            ElseIf TypeOf CType(obj, CadLib.UnionBlock).data(1) Is CadLib.ArcBlock Then
                Dim pte, pts As CadLib.PointDouble
                CType(CType(obj, CadLib.UnionBlock).data(1), CadLib.ArcBlock).GetBegEndPoint(pts, pte)
                zpt = pts
            End If
        ElseIf TypeOf obj Is CadLib.EllipseBlock Then
            zpt = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Saves an arc as three sampled points (start, middle and end) encoded as row type 0.
    ''' GetZDYgraphy later refits the circle through those same three points.
    ''' </summary>
    Public Shared Sub SaveArc(ByVal arcObj As ArcShape, ByRef param() As ZDYPapram, ByVal mapid As Integer, ByVal insertPt As CadLib.PointDouble)
        Dim endangle As Double
        Dim ix1, ix2, iy1, iy2, ix3, iy3 As Integer
        Dim startpt As CadLib.PointDouble
        Dim midpt As CadLib.PointDouble
        Dim endpt As CadLib.PointDouble
        Dim origin As CadLib.PointDouble
        Dim rad As Double
        Dim startangle As Double
        Dim changevalue As Single
        ix1 = 0
        iy1 = 0
        ix2 = 0
        iy2 = 0
        ix3 = 0
        iy3 = 0
        startpt = ComponentMath.GetExtendPt(arcObj.OriginPt, arcObj.StartAngle, arcObj.Radius)
        ' When the start angle exceeds the end angle, 360 is added before halving so that the
        ' middle lies inside the arc. For example, start 300 and end 60 give (300+60+360)/2 = 360
        ' rather than 180, which would be on the opposite side.
        midpt = ComponentMath.GetExtendPt(arcObj.OriginPt, (arcObj.StartAngle + arcObj.EndAngle + If(arcObj.StartAngle > arcObj.EndAngle, 360, 0)) / 2.0, arcObj.Radius)
        endpt = ComponentMath.GetExtendPt(arcObj.OriginPt, arcObj.EndAngle, arcObj.Radius)
        ' The fit is used here only to check the radius. The decoded arc is fitted again from the
        ' stored points.
        ComponentMath.ThreeEnsureCircle(startpt, midpt, endpt, origin, rad, startangle, endangle)
        ' An arc with a fitted radius of 0.1 or less is stored as a straight line from its start
        ' point to its end point instead.
        If rad <= 0.1 Then
            Dim lnObj As LineShape
            lnObj.Pt1 = startpt
            lnObj.pt2 = endpt
            SaveLine(lnObj, param, mapid, insertPt)
            Exit Sub
        End If
        ' changevalue is a Single, so each offset is rounded to single precision before it is
        ' matched against stored values.
        changevalue = startpt.X - insertPt.X
        ' GetValueId always produces a non-negative id. The sign is restored here from the
        ' offset's own sign, following the decoding rule.
        GetValueId(changevalue, param, ix1, mapid, 1)
        If changevalue < 0 Then
            ix1 = 0 - ix1
        End If
        changevalue = startpt.Y - insertPt.Y
        GetValueId(changevalue, param, iy1, mapid, 0)
        If changevalue < 0 Then
            iy1 = 0 - iy1
        End If

        changevalue = midpt.X - insertPt.X
        GetValueId(changevalue, param, ix2, mapid, 1)
        If changevalue < 0 Then
            ix2 = 0 - ix2
        End If
        changevalue = midpt.Y - insertPt.Y
        GetValueId(changevalue, param, iy2, mapid, 0)
        If changevalue < 0 Then
            iy2 = 0 - iy2
        End If

        changevalue = endpt.X - insertPt.X
        GetValueId(changevalue, param, ix3, mapid, 1)
        If changevalue < 0 Then
            ix3 = 0 - ix3
        End If
        changevalue = endpt.Y - insertPt.Y
        GetValueId(changevalue, param, iy3, mapid, 0)
        If changevalue < 0 Then
            iy3 = 0 - iy3
        End If
        DBOperationClass.Insertpub_cpt_ZDYgraphy_param(mapid, 0, ix1, iy1, ix2, iy2, ix3, iy3)
    End Sub

    ''' <summary>
    ''' Encodes a line's two endpoints as signed value indexes relative to insertPt and stores them
    ''' as row type 1 with x3/y3 set to 0.
    ''' </summary>
    Public Shared Sub SaveLine(ByVal LineObj As LineShape, ByRef param() As ZDYPapram, ByVal mapid As Integer, ByVal insertPt As CadLib.PointDouble)
        Dim ix1, ix2, iy1, iy2 As Integer
        ix1 = 0
        iy1 = 0
        ix2 = 0
        iy2 = 0
        Dim changevalue As Single
        changevalue = LineObj.Pt1.X - insertPt.X
        GetValueId(changevalue, param, ix1, mapid, 1)
        If changevalue < 0 Then
            ix1 = 0 - ix1
        End If
        changevalue = LineObj.Pt1.Y - insertPt.Y
        GetValueId(changevalue, param, iy1, mapid, 0)
        If changevalue < 0 Then
            iy1 = 0 - iy1
        End If
        changevalue = LineObj.pt2.X - insertPt.X
        GetValueId(changevalue, param, ix2, mapid, 1)
        If changevalue < 0 Then
            ix2 = 0 - ix2
        End If
        changevalue = LineObj.pt2.Y - insertPt.Y
        GetValueId(changevalue, param, iy2, mapid, 0)
        If changevalue < 0 Then
            iy2 = 0 - iy2
        End If

        DBOperationClass.Insertpub_cpt_ZDYgraphy_param(mapid, 1, ix1, iy1, ix2, iy2, 0, 0)
    End Sub

    ''' <summary>
    ''' Turns an offset into a value id. An offset within 0.1 of zero gets id 0, which decoding
    ''' treats as no offset. Otherwise the magnitude reuses a matching entry on the same axis or
    ''' gets a new id. For example, x offsets of -200 and then +200.05 share one id n and end up as
    ''' -n and +n.
    ''' </summary>
    Public Shared Sub GetValueId(ByVal value As Single, ByRef param() As ZDYPapram, ByRef id As Integer, ByVal mapid As Integer, ByVal isx As Integer)
        Dim ppppp As ZDYPapram
        If Math.Abs(value - 0) > 0.1 Then
            value = Math.Abs(value)
            If Not IsSameValue(param, value, isx, id) Then
                ' The new id is max+1 read from the database, so the value row must be inserted
                ' (below) before the next call. Otherwise two values would receive the same id.
                id = GetNextIdbyPid(mapid)
                If param Is Nothing Then
                    ReDim param(0)
                Else
                    ' The upper bound is set to the old length, which grows the array by exactly
                    ' one and keeps the existing entries.
                    ReDim Preserve param(param.Length)
                End If
                ppppp.Id = id
                ppppp.IsX = isx
                ppppp.Value = value
                param(param.Length - 1) = ppppp
                ' Only the magnitude is stored. Because matching checks IsX, an x offset and a y
                ' offset of equal size get separate ids.
                DBOperationClass.Insertpub_cpt_graphy_param(mapid, id, value)
            End If
        Else
            id = 0
        End If
    End Sub

    ''' <summary>
    ''' Stores the radius under the fixed value id 1 and writes a type 3 row with x1 = 1, which
    ''' decoding reads as xyList(0). The param array is not updated here.
    ''' </summary>
    Public Shared Sub SaveElipse(ByVal radius As Double, ByRef param() As ZDYPapram, ByVal mapid As Integer)
        Dim changevalue As Integer
        changevalue = 1
        DBOperationClass.Insertpub_cpt_graphy_param(mapid, changevalue, CSng(radius))
        DBOperationClass.Insertpub_cpt_ZDYgraphy_param(mapid, 3, changevalue, 0, 0, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' Returns True for the first entry in array order on the same axis whose value differs by less
    ''' than 0.1, and sets id to that entry's id. On no match, id is left unchanged.
    ''' </summary>
    Public Shared Function IsSameValue(ByVal Param() As ZDYPapram, ByVal value As Single, ByVal IsX As Integer, ByRef id As Integer) As Boolean
        If Param Is Nothing Then Return False
        If Param.Length = 0 Then Return False
        Dim i As Integer
        For i = 0 To Param.Length - 1
            If IsX = Param(i).IsX Then
                If Math.Abs(value - Param(i).Value) < 0.1 Then
                    id = Param(i).Id
                    Return True
                End If
            End If
        Next i
        Return False
    End Function

    ''' <summary>
    ''' Returns the largest value id stored for pid plus 1. It returns 1 when pid has no values yet
    ''' and 0 when the query fails. Because the query passes an empty error message, a failure here
    ''' gives no message of its own.
    ''' </summary>
    Public Shared Function GetNextIdbyPid(ByVal pid As Integer) As Integer
        Dim sql As String
        Dim ds As DataSet
        sql = " select max(id) from pub_cpt_graphy_param where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        ds = Nothing
        If Not g_db.QueryInterfacePara(sql, ds, "") Then
            Return 0
        End If
        If TypeOf ds.Tables(0).Rows(0).Item(0) Is DBNull Then
            Return 1
        End If
        Return CInt(ds.Tables(0).Rows(0).Item(0)) + 1
    End Function

    ''' <summary>
    ''' In-memory record of a value already written during one AddZDYGraphy call. Id is the index
    ''' the segment rows use, IsX is the axis flag callers pass (1 for x, 0 for y), and Value is the
    ''' stored magnitude.
    ''' </summary>
    Structure ZDYPapram
        Dim Id As Integer '索引
        Dim IsX As Integer '1-显示横坐标
        Dim Value As Single
    End Structure

End Class
