''' <summary>
''' Pairs each annotation text with the leader shape it points at, producing pole records that hold
''' the text, the shape, the distance and the attached leader lines. GetCloseUnion draws the outline
''' geometry from ZlGjCol onto a temporary layer, lets CloseClass find the closed loops, and
''' rebuilds each loop as one shape. BzSelectBzLine then attaches to each shape the chain of leader
''' lines from zbzlinecol that crosses it. ComPole measures every annotation against those shapes
''' and against poles already formed, and lets a closer annotation take over a pole. SetCol and
''' paperid must be set before ComPole runs, and the shared collections lose items as they are
''' matched.
''' </summary>
Public Class ComPoleClass : Inherits PoleClass

    ''' <summary>
    ''' Annotation texts (ComText) still to be placed; ComPole removes each one it matches and
    ''' appends any annotation it displaces, so afterwards it holds only the unmatched ones.
    ''' </summary>
    Public ZFSignCol As New Collection '放大样标注的信息分组
    ''' <summary>
    ''' Records carrying the fno and fid of the outline objects that GetCloseUnion looks up in
    ''' CadObj.
    ''' </summary>
    Public ZlGjCol As New Collection '钢筋外包线
    ''' <summary>
    ''' LineShape leader segments; GetobjLines removes each segment it assigns to a shape, so a
    ''' segment ends up with at most one shape.
    ''' </summary>
    Public zbzlinecol As New Collection '用来进行找最近的主线
    ''' <summary>
    ''' Poles formed so far; cleared at the start of ComPole and handed back to the caller as this
    ''' same Collection instance.
    ''' </summary>
    Protected polescol As New Collection  '含大样标注集合
    ''' <summary>
    ''' Drawing number used to pick the temporary layer and its CNO.
    ''' </summary>
    Public paperid As Integer '图号
    ''' <summary>
    ''' Stores the caller's collections by reference, so the removals done by ComPole and
    ''' GetobjLines show up in the caller's collections too.
    ''' </summary>
    Public Sub SetCol(ByVal zfcol As Collection, ByVal zlineCol As Collection, ByVal zbzlinecol As Collection)
        Me.ZFSignCol = zfcol
        Me.ZlGjCol = zlineCol
        Me.zbzlinecol = zbzlinecol
    End Sub
    ''' <summary>
    ''' Largest distance, in drawing units, at which an annotation can still be matched to a shape
    ''' or a pole; both searches compare with &lt;=, so exactly 2000 still matches.
    ''' </summary>
    Protected MAXLen As Double = 2000
    ''' <summary>
    ''' Prepares the temporary layer for paperid that GetCloseUnion draws on.
    ''' </summary>
    Public Overrides Sub Init()
        Me.InitLayer("临时图层", Me.paperid)
    End Sub
    'lastPolesCol 是最终的集合 里边组合成的对象是pole
    Public Sub ComPole(ByRef lastPolesCol As Collection, ByRef NoNameZlineCol As Collection)
        ' Each annotation in ZFSignCol is measured against every unclaimed Zb and every pole
        ' already formed. It takes the nearest Zb within MAXLen, or it takes over a pole when it
        ' is closer than that pole's current annotation and closer than the nearest free Zb. A
        ' displaced annotation goes to the end of ZFSignCol and is matched again later. Matched
        ' annotations leave ZFSignCol and claimed Zb leave zbcol, and the loop ends when the index
        ' passes the shrinking collection.
        Dim m_pole As pole
        Dim ZFSingle As ComText
        Dim isComPole As Boolean = False
        Dim isFind As Boolean = False
        Dim poleIndex As Integer
        Dim minlen As Double
        polescol.Clear()
        Dim minlen1 As Double
        Dim zbMinlen As Double
        Dim jjj As Integer
        Dim iMinIndex As Integer = -1
        Dim minp As pole = Nothing
        Dim i As Integer
        m_pole = Nothing
        Dim zfMBR As New CadLib.MBRVar
        Dim singlepole As Zb
        Dim groupline As New Collection '需要排列的线
        ' Closed shapes rebuilt from ZlGjCol, plus any ellipses taken as they are.
        GetCloseUnion(groupline)
        Dim zbcol As New Collection '属于主线的
        ' Each shape paired with its leader chain; entries are removed as they are claimed, and
        ' whatever is left is returned as NoNameZlineCol.
        BzSelectBzLine(zbcol, groupline)
        i = 1
        While i <= Me.ZFSignCol.Count
            ZFSingle = Me.ZFSignCol(i)
            zfMBR = ZFSingle.MBR
            Dim mbrpt As CadLib.PointDouble = ZFSingle.mbrpt
            isComPole = False
            Dim j As Integer = 1
            Dim zFsingZb As Zb
            ' Nearest free shape within MAXLen; the first in-range hit sets the baseline and later
            ' ones replace it only when strictly closer, so ties keep the earlier index.
            While j <= zbcol.Count
                singlepole = zbcol(j)
                Dim tempobj As CadLib.GraphicsBlock = singlepole.zlineObj
                ' GetMinlen leaves minlen unchanged for a shape it cannot measure, so such a shape
                ' is judged by the previous distance.
                GetMinlen(minlen, tempobj, singlepole.lines, zfMBR)
                If minlen <= MAXLen Then
                    If Not isComPole Then
                        isComPole = True
                        zbMinlen = minlen
                        iMinIndex = j
                    ElseIf zbMinlen > minlen Then
                        zbMinlen = minlen
                        iMinIndex = j
                    End If
                End If
                j = j + 1
            End While
            isFind = False
            Dim zp As pole
            Dim m_poleIndex As Integer
            Dim zbztr As Integer
            ' Nearest existing pole within MAXLen, which this annotation may take over.
            For m_poleIndex = 1 To Me.polescol.Count
                zp = polescol.Item(m_poleIndex)
                Dim tempobj As CadLib.GraphicsBlock = zp.zlineObj
                GetMinlen(minlen, tempobj, zp.lines, zfMBR)
                If minlen <= MAXLen Then
                    If Not isFind Then
                        minlen1 = minlen
                        jjj = m_poleIndex
                        isFind = True
                    ElseIf minlen1 > minlen Then
                        minlen1 = minlen
                        jjj = m_poleIndex
                        isFind = True
                    End If
                End If
            Next
            If Not isComPole Then
                If isFind Then
                    minp = polescol(jjj)
                    ' Take over only when strictly closer than the pole's current text. For
                    ' example, with the pole at 300 and this annotation at 100, the pole is
                    ' rebuilt with this text and the old text goes to the end of ZFSignCol to be
                    ' matched again.
                    If minp.minlen > minlen1 Then
                        m_pole = Nothing
                        m_pole.zBzStr = ZFSignCol(i)
                        m_pole.zlineObj = minp.zlineObj
                        m_pole.minlen = minlen1
                        m_pole.lines = minp.lines

                        ' Appended before Remove(i) so index i is unaffected; the jump then skips
                        ' the increment because the next annotation has shifted into slot i.
                        ZFSignCol.Add(minp.zBzStr)
                        polescol.Remove(jjj)
                        polescol.Add(m_pole)

                        ZFSignCol.Remove(i)
                        GoTo circcircle
                    End If
                End If
            Else
                If isFind Then
                    minp = polescol(jjj)
                    ' Steal the pole only if this text is closer than both its current text and
                    ' the nearest free shape. For example, with the pole at 300, this text at 100
                    ' and the free shape at 150, the pole is stolen; with the free shape at 80,
                    ' the free shape is taken instead.
                    If minp.minlen > minlen1 And minlen1 < zbMinlen Then
                        m_pole = Nothing

                        m_pole.zBzStr = ZFSignCol(i)
                        m_pole.zlineObj = minp.zlineObj
                        m_pole.minlen = minlen1
                        m_pole.lines = minp.lines
                        ZFSignCol.Remove(i)
                        ZFSignCol.Add(minp.zBzStr)
                        polescol.Remove(jjj)
                        polescol.Add(m_pole)

                        GoTo circcircle
                    Else
                        ' Otherwise the nearest free shape becomes a new pole and leaves zbcol, so
                        ' no later annotation can claim it.
                        m_pole = Nothing

                        m_pole.zBzStr = ZFSignCol.Item(i)
                        m_pole.zlineObj = CType(zbcol.Item(iMinIndex), Zb).zlineObj
                        m_pole.minlen = zbMinlen
                        m_pole.lines = CType(zbcol.Item(iMinIndex), Zb).lines
                        polescol.Add(m_pole)
                        zbcol.Remove(iMinIndex)


                        ZFSignCol.Remove(i)
                        GoTo circcircle
                    End If
                End If

                ' No pole in range, so the nearest free shape is taken directly.
                m_pole = Nothing
                m_pole.zBzStr = ZFSignCol.Item(i)
                m_pole.zlineObj = CType(zbcol.Item(iMinIndex), Zb).zlineObj
                m_pole.minlen = zbMinlen
                m_pole.lines = CType(zbcol.Item(iMinIndex), Zb).lines
                polescol.Add(m_pole)
                zbcol.Remove(iMinIndex)
                ZFSignCol.Remove(i)
                GoTo circcircle
            End If
            ' Reached only when the annotation stays unmatched (nothing in range, or only poles
            ' held by closer texts), so it remains in ZFSignCol.
            i = i + 1
circcircle:
        End While
        ' The caller gets the field's own collection, which the next ComPole call clears;
        ' NoNameZlineCol gets the shapes no annotation claimed.
        lastPolesCol = Me.polescol
        NoNameZlineCol = zbcol
    End Sub
    '目的 将接近的线归并到一起
    '要求   最后col中存放的全为放的对象
    Protected Sub GetCloseUnion(ByRef col As Collection)
        Dim i As Integer = 1
        Dim tempobj As CadLib.GraphicsBlock
        Dim cur As gjfnofid
        Dim xcol As New Collection
        Dim m_Union As New Collection

        ' Clears leftovers from an earlier run so old segments cannot join the new loops.
        DeleteTempDrawing(paperid)
        Dim ptOps As Func.GirderBreakClass = New Func.GirderBreakClass()
        ptOps.CadObj = Me.CadObj
        ptOps.fno = Me.GetRealCNO(paperid, BaseComponet.TCNO)
        While i <= ZlGjCol.Count
            cur = ZlGjCol.Item(i)
            ' Objects that no longer resolve are skipped.
            tempobj = CadObj.GetObjValue(cur.fno, cur.fid)
            If tempobj Is Nothing Then
                i = i + 1
                Continue While
            End If
            If TypeOf (tempobj) Is CadLib.UnionBlock Then
                Dim j As Integer
                For j = 1 To CType(tempobj, CadLib.UnionBlock).data.Count
                    If TypeOf (CType(tempobj, CadLib.UnionBlock).data.Item(j)) Is CadLib.PolyLineBlock Then
                        Dim ps() As CadLib.PointDouble = CType(CType(tempobj, CadLib.UnionBlock).data.Item(j), CadLib.PolyLineBlock).ps
                        Dim ii As Integer
                        ' Each consecutive point pair becomes a separate segment, so a polyline
                        ' with n points gives n-1 segments.
                        For ii = 0 To ps.Length - 2
                            ptOps.DrawLine(ps(ii), ps(ii + 1), 0)
                        Next
                        Continue For
                    End If
                    If TypeOf (CType(tempobj, CadLib.UnionBlock).data.Item(j)) Is CadLib.EllipseBlock Then
                        ' Ellipses need no loop tracing and go straight into the result.
                        col.Add(CType(tempobj, CadLib.UnionBlock).data.Item(j))
                        Continue For
                    End If

                    If TypeOf (CType(tempobj, CadLib.UnionBlock).data.Item(j)) Is CadLib.ArcBlock Then
                        Dim pt As CadLib.PointDouble = Func.ComponentMath.GetOriginPtByMbr(CType(CType(tempobj, CadLib.UnionBlock).data.Item(j), CadLib.ArcBlock).DblMbr)
                        Dim r As Double = Func.ComponentMath.GetRadiusByMbr(CType(CType(tempobj, CadLib.UnionBlock).data.Item(j), CadLib.ArcBlock).DblMbr)

                        ' Angles are subtracted from 360 and start and end swap, so StartAng 30
                        ' with EndAng 90 is redrawn from 270 to 330.
                        Dim ang1 As Double = 360 - CType(CType(tempobj, CadLib.UnionBlock).data.Item(j), CadLib.ArcBlock).EndAng
                        Dim ang2 As Double = 360 - CType(CType(tempobj, CadLib.UnionBlock).data.Item(j), CadLib.ArcBlock).StartAng
                        ptOps.DrawArc(pt, r, ang1, ang2, 0)
                        Continue For
                    End If


                Next
            Else
                If TypeOf (tempobj) Is CadLib.EllipseBlock Then
                    col.Add(CType(tempobj, CadLib.EllipseBlock))
                Else
                    ' Any other object is drawn by GirderBreakClass from its fno and fid.
                    ptOps.GirderLines(cur.fno, cur.fid)
                End If

            End If

            i = i + 1
        End While
        Dim close As New Func.CloseClass
        Dim blockcollection() As Collection = Nothing

        ' CalParam must run before GetAllClose; each returned Collection is one closed loop of
        ' UserPoint records.
        close.CalParam(CadObj, ptOps.fno)
        close.GetAllClose(CadObj, ptOps.fno, blockcollection)
        ' With no loops, col holds only the ellipses collected above.
        If blockcollection Is Nothing OrElse blockcollection.Length = 0 Then
            DeleteTempDrawing(paperid)
            Return
        End If
        For i = 0 To blockcollection.Length - 1
            CreateUnion(blockcollection(i), col)
        Next
        DeleteTempDrawing(paperid)
    End Sub
    ''' <summary>
    ''' Rebuilds one closed loop as a shape and appends it to objcol. The edge from point i-1 to
    ''' point i lies on the object with point i's fid, looked up on the first point's fno. Straight
    ''' edges become segments between the two points, and curved edges become arcs cut from the
    ''' source arc's circle. Collinear segments are then merged; a loop made only of arcs becomes an
    ''' EllipseBlock with the first arc's MBR, and any other loop becomes a UnionBlock.
    ''' </summary>
    Private Sub CreateUnion(ByVal col As Collection, ByRef objcol As Collection)
        Dim firstpt As Func.UserPoint = col.Item(1)
        Dim tempid As Integer
        Dim fno As Integer = firstpt.fno
        Dim tempobj As CadLib.GraphicsBlock = Nothing
        Dim i As Integer
        Dim polyarr() As CadLib.PolyLineBlock = Nothing
        Dim ArcArr() As CadLib.ArcBlock = Nothing
        Dim ang1, ang2 As Double
        Dim holePt As CadLib.PointDouble '圆弧圆心点
        Dim pt3 As CadLib.PointDouble
        Dim pt As CadLib.PointDouble
        Dim r As Double
        '画出一个封闭的图元
        For i = 2 To col.Count
            tempid = CType(col(i), Func.UserPoint).fid
            tempobj = CadObj.GetObjValue(fno, tempid)
            If TypeOf (tempobj) Is CadLib.PolyLineBlock Then
                pt = CType(col(i - 1), Func.UserPoint).Pt
                pt3 = CType(col(i), Func.UserPoint).Pt
                tempobj = Func.LayerObjectClass.ConstructGraphy(pt, pt3)
                ' Edges that ConstructGraphy returns as Nothing are left out of the loop.
                If tempobj Is Nothing Then
                    Continue For
                End If
                If polyarr Is Nothing Then
                    ReDim polyarr(0)
                Else
                    ReDim Preserve polyarr(polyarr.Length)
                End If
                polyarr(polyarr.Length - 1) = tempobj

            Else
                pt = CType(col(i - 1), Func.UserPoint).Pt
                pt3 = CType(col(i), Func.UserPoint).Pt
                holePt = Func.ComponentMath.GetOriginPtByMbr(tempobj.DblMbr)
                'holePt=取圆弧圆心点
                r = Func.ComponentMath.GetRadiusByMbr(tempobj.DblMbr)

                ang1 = 0
                ang2 = 0
                ' Angles come from where the two loop points sit on the source arc, so only the
                ' part between them is kept.
                Func.LayerObjectClass.GetBegEndPtAngle(pt, pt3, CType(tempobj, CadLib.ArcBlock), ang1, ang2)
                tempobj = Func.LayerObjectClass.ConstructGraphy(holePt, r, ang1, ang2)
                If ArcArr Is Nothing Then
                    ReDim ArcArr(0)
                Else
                    ReDim Preserve ArcArr(ArcArr.Length)
                End If
                ArcArr(ArcArr.Length - 1) = tempobj

            End If
        Next

        ZuHeLines(polyarr)
        If polyarr Is Nothing And ArcArr IsNot Nothing Then
            Dim obj As New CadLib.EllipseBlock
            obj.DblMbr = ArcArr(0).DblMbr
            objcol.Add(obj)
            Return
        End If
        Dim tempunionobj As CadLib.UnionBlock
        tempunionobj = Func.LayerObjectClass.ConstructGraphy(polyarr, ArcArr)
        objcol.Add(tempunionobj)
    End Sub
    ''' <summary>
    ''' Performs the same rebuild as the tail of CreateUnion, but for an existing UnionBlock. It
    ''' sorts the members into segments and arcs, dropping other types, and merges collinear
    ''' segments. It then appends an EllipseBlock from the first arc's MBR when there are no
    ''' segments, or a new UnionBlock otherwise.
    ''' </summary>
    Private Sub ZuUnionObj(ByVal obj As CadLib.UnionBlock, ByRef col As Collection)
        Dim i As Integer
        Dim tempobj As CadLib.GraphicsBlock = Nothing
        Dim polyarr() As CadLib.PolyLineBlock = Nothing, ArcArr() As CadLib.ArcBlock = Nothing
        For i = 1 To obj.data.Count
            If TypeOf (obj.data(i)) Is CadLib.PolyLineBlock Then
                If polyarr Is Nothing Then
                    ReDim polyarr(0)
                Else
                    ReDim Preserve polyarr(polyarr.Length)
                End If
                polyarr(polyarr.Length - 1) = obj.data(i)
            ElseIf TypeOf (obj.data(i)) Is CadLib.ArcBlock Then
                If ArcArr Is Nothing Then
                    ReDim ArcArr(0)
                Else
                    ReDim Preserve ArcArr(ArcArr.Length)
                End If
                ArcArr(ArcArr.Length - 1) = obj.data(i)
            End If
        Next

        ZuHeLines(polyarr)
        If polyarr Is Nothing And ArcArr IsNot Nothing Then
            Dim tempobj1 As New CadLib.EllipseBlock
            tempobj1.DblMbr = ArcArr(0).DblMbr
            col.Add(tempobj1)
            Return
        End If

        obj = Func.LayerObjectClass.ConstructGraphy(polyarr, ArcArr)
        col.Add(obj)
    End Sub
    ''' <summary>
    ''' Merges segments that lie on one line and share an endpoint, replacing lines with the merged
    ''' array; only ps(0) and ps(1) of each segment are read. On a match, the shared end of the kept
    ''' segment moves to the far end of the new one. For example, kept (0,0)-(10,0) and new
    ''' (10,0)-(20,0): line1(0) equals line2(1), so the kept segment becomes (0,0)-(20,0) and the
    ''' new one is dropped. Nothing, or a single segment, returns unchanged.
    ''' </summary>
    Private Sub ZuHeLines(ByRef lines() As CadLib.PolyLineBlock)
        If lines Is Nothing Then Return
        If lines.Length <= 1 Then Return
        Dim iscomb As Boolean
        Dim cc() As CadLib.PolyLineBlock = Nothing
        iscomb = False
        Dim i As Integer
        Dim j As Integer
        Dim line1(), line2() As CadLib.PointDouble
        For i = 0 To lines.Length - 1
            If cc Is Nothing OrElse cc.Length = 0 Then
                ReDim cc(0)
                cc(0) = lines(0)
            Else
                iscomb = False
                line1 = lines(i).ps

                ' There is no exit after a match, so one segment can extend more than one kept
                ' segment.
                For j = 0 To cc.Length - 1
                    line2 = cc(j).ps
                    If IsOnTheSameLine(line1(0), line1(1), line2(0), line2(1)) Then
                        If Func.ComponentMath.IsSamePoint(line1(0), line2(0)) Then
                            line2(0) = line1(1)
                            ' line2 is the array read from cc(j).ps, so the point changes in that
                            ' array before it is stored back.
                            cc(j).ps = line2
                            iscomb = True
                        ElseIf Func.ComponentMath.IsSamePoint(line1(0), line2(1)) Then
                            line2(1) = line1(1)
                            cc(j).ps = line2

                            iscomb = True

                        ElseIf Func.ComponentMath.IsSamePoint(line1(1), line2(0)) Then
                            line2(0) = line1(0)
                            cc(j).ps = line2

                            iscomb = True
                        ElseIf Func.ComponentMath.IsSamePoint(line1(1), line2(1)) Then
                            line2(1) = line1(0)
                            cc(j).ps = line2

                            iscomb = True
                        End If
                    End If
                Next
                ' A segment that joined nothing is kept as its own entry.
                If Not iscomb Then
                    ReDim Preserve cc(cc.Length)
                    cc(cc.Length - 1) = lines(i)
                End If

            End If
        Next
        lines = cc
    End Sub
    ''' <summary>
    ''' True when the two segments are parallel and linept0 lies within 2 units of the line through
    ''' pt0 and pt1; otherwise the function ends without a Return and gives False.
    ''' </summary>
    Private Function IsOnTheSameLine(ByVal pt0 As CadLib.PointDouble, ByVal pt1 As CadLib.PointDouble, ByVal linept0 As CadLib.PointDouble, ByVal linept1 As CadLib.PointDouble) As Boolean
        If Func.ComponentMath.IsParallel(pt0, pt1, linept0, linept1) Then
            Dim r As Double = Func.ComponentMath.GetPtToLine(pt0, pt1, linept0)
            If r <= 2 Then
                Return True
            End If
        End If
    End Function
    '目的 找出与主线相连的线
    '要求   col 中存放的是Zb 对象
    Private Sub BzSelectBzLine(ByRef col As Collection, ByVal groupline As Collection)
        ' Wraps every shape in groupline in a Zb with the leader chain that GetobjLines finds for
        ' it; a shape with no crossing leader gets lines = Nothing. Because GetobjLines removes
        ' the lines it takes, shapes earlier in groupline claim shared lines first.
        Dim iii As Integer = 1
        Dim singlepole As Zb
        Dim cc() As LineShape = Nothing
        While iii <= groupline.Count
            cc = Nothing
            GetobjLines(groupline(iii), cc)
            singlepole = Nothing
            singlepole.lines = cc
            singlepole.zlineObj = groupline(iii)
            col.Add(singlepole)
            iii = iii + 1
        End While
    End Sub
    ''' <summary>
    ''' Measures the distance from a shape to an annotation's MBR. When the shape has leader lines,
    ''' only the most recently chained line is measured. Without lines, a closed polyline (at least
    ''' four points, first equal to last) is measured by its nearest segment, an ellipse by centre
    ''' distance minus radius, and a UnionBlock by the nearest segment of its ordered points. For an
    ''' open polyline or any other type, len keeps the value the caller passed in.
    ''' </summary>
    Protected Sub GetMinlen(ByRef len As Double, ByVal tempobj As CadLib.GraphicsBlock, ByVal lines() As LineShape, ByVal mbr As CadLib.MBRVar)
        Dim line As LineShape
        Dim ps() As CadLib.PointDouble = Nothing
        If lines Is Nothing OrElse lines.Length = 0 Then
            If TypeOf tempobj Is CadLib.PolyLineBlock Then
                If CType(tempobj, CadLib.PolyLineBlock).ps.Length >= 4 AndAlso Func.ComponentMath.IsSamePoint(CType(tempobj, CadLib.PolyLineBlock).ps(0), CType(tempobj, CadLib.PolyLineBlock).ps(CType(tempobj, CadLib.PolyLineBlock).ps.Length - 1)) Then
                    GetMinLenpsToMBR(len, CType(tempobj, CadLib.PolyLineBlock).ps, mbr)
                End If
            ElseIf TypeOf (tempobj) Is CadLib.EllipseBlock Then
                Dim pt As CadLib.PointDouble
                Dim r As Double
                pt = Func.ComponentMath.GetOriginPtByMbr(tempobj.DblMbr)
                r = Func.ComponentMath.GetRadiusByMbr(tempobj.DblMbr)
                len = Func.ComponentMath.PtToMbrMinlen(pt, mbr)
                ' A point inside or on the radius counts as 0. For example, a centre 500 away with
                ' radius 200 gives 300, and with radius 600 gives 0.
                If len <= r Then
                    len = 0
                Else
                    len = len - r
                End If
            ElseIf TypeOf (tempobj) Is CadLib.UnionBlock Then
                Dim unionblock As CadLib.UnionBlock = CType(tempobj, CadLib.UnionBlock)
                Dim returnlength As Double
                Func.ComponentMath.GetUnionOrderPS(unionblock, ps)
                GetMinLenpsToMBR(len, ps, mbr)


            End If
        Else
            line = lines((lines.Length - 1))
            len = Func.ComponentMath.GetLineToMbrMinLength(line.Pt1, line.pt2, mbr)
        End If

    End Sub
    ''' <summary>
    ''' Shortest distance from a point chain to the MBR, taken over consecutive segments only, so
    ''' the last point does not link back to the first. Empty input gives 0 and a single point gives
    ''' the point distance. For example, segments at 40, 15 and 70 give 15.
    ''' </summary>
    Private Sub GetMinLenpsToMBR(ByRef len As Double, ByVal ps() As CadLib.PointDouble, ByVal mbr As CadLib.MBRVar)
        If ps Is Nothing OrElse ps.Length = 0 Then
            len = 0
            Return
        End If
        If ps.Length = 1 Then
            len = Func.ComponentMath.PtToMbrMinlen(ps(0), mbr)
            Return
        End If
        Dim tt As Integer
        Dim tl, l As Double
        l = Func.ComponentMath.GetLineToMbrMinLength(ps(0), ps(1), mbr)
        For tt = 1 To ps.Length - 2
            tl = Func.ComponentMath.GetLineToMbrMinLength(ps(tt), ps(tt + 1), mbr)
            If tl < l Then
                l = tl
            End If
        Next
        len = l
    End Sub
    '目的 获得所有与实施的框跨与集合zbzlinecol中的线段
    Protected Sub GetobjLines(ByVal obj As CadLib.GraphicsBlock, ByRef lines() As LineShape)
        'obj 在这里是聚合线或多枝线或圆
        Dim tempLine As LineShape
        ' Collects the leader chain for one shape into lines. The first line in zbzlinecol that
        ' crosses the shape starts the chain, tested by IsSectRectBreak against the points of
        ' polylines and UnionBlocks, or by IsLineBreakEllipse for ellipses. Any line sharing an
        ' endpoint with the last chained line is then appended, and the scan restarts after each
        ' addition. Every taken line leaves zbzlinecol. An empty zbzlinecol, no crossing line or
        ' another shape type leaves lines as Nothing.
        Dim i As Integer = 1
        Dim tempLine1 As LineShape
        Dim lastLine As LineShape
        Dim ps() As CadLib.PointDouble = Nothing
        Dim firstf As Boolean '开始找第一根线
        lines = Nothing
        If zbzlinecol.Count = 0 Then Return

        If TypeOf obj Is CadLib.PolyLineBlock Then
            ps = CType(obj, CadLib.PolyLineBlock).ps
            While i <= zbzlinecol.Count
                tempLine1 = zbzlinecol(i)
                Dim ptbegin As CadLib.PointDouble = tempLine1.Pt1
                tempLine = zbzlinecol(i)

                If Func.ComponentMath.IsSectRectBreak(ptbegin, tempLine.pt2, ps) Then
                    ReDim lines(0)
                    lines(0) = zbzlinecol(i)
                    zbzlinecol.Remove(i)
                    Exit While
                End If
                i = i + 1
            End While

            '设计成多枝线 Union
        ElseIf TypeOf (obj) Is CadLib.UnionBlock Then
            Dim unionblock As CadLib.UnionBlock = CType(obj, CadLib.UnionBlock)
            Dim returnlength As Double
            Func.ComponentMath.GetUnionOrderPS(unionblock, ps)
            i = 1
            While i <= zbzlinecol.Count
                tempLine = zbzlinecol(i)
                Dim ptbegin As CadLib.PointDouble = tempLine.Pt1
                tempLine1 = zbzlinecol(i)
                If Func.ComponentMath.IsSectRectBreak(ptbegin, tempLine1.pt2, ps) Then
                    ReDim lines(0)
                    lines(0) = zbzlinecol(i)
                    zbzlinecol.Remove(i)
                    Exit While
                End If
                i = i + 1
            End While

        ElseIf TypeOf (obj) Is CadLib.EllipseBlock Then

            i = 1
            While i <= zbzlinecol.Count
                If IsLineBreakEllipse(CType(obj, CadLib.EllipseBlock), CType(zbzlinecol(i), LineShape).Pt1, CType(zbzlinecol(i), LineShape).pt2) Then
                    ReDim lines(0)
                    lines(0) = zbzlinecol(i)
                    zbzlinecol.Remove(i)
                    Exit While
                End If
                i = i + 1
            End While
        End If
        firstf = False
' Restart point: the scan begins again from the first item after every addition.
circcircle:
        firstf = False
        If lines Is Nothing Then Return
        ' Only the last chained line is compared, so a line touching only an earlier line of the
        ' chain is not added.
        tempLine = lines((lines.Length - 1))
        i = 1
        While i <= zbzlinecol.Count
            tempLine1 = zbzlinecol(i)
            If Func.ComponentMath.IsSamePoint(tempLine1.Pt1, tempLine.Pt1) OrElse _
            Func.ComponentMath.IsSamePoint(tempLine1.Pt1, tempLine.pt2) OrElse _
            Func.ComponentMath.IsSamePoint(tempLine1.pt2, tempLine.Pt1) OrElse _
            Func.ComponentMath.IsSamePoint(tempLine1.pt2, tempLine.pt2) Then
                ReDim Preserve lines(lines.Length)
                lines(lines.Length - 1) = tempLine1
                zbzlinecol.Remove(i)
                firstf = True
                GoTo circcircle
            End If
            i = i + 1
        End While

    End Sub
    ''' <summary>
    ''' Turns the first leader line of obj that has an annotation within MAXLen into a pole. Lines
    ''' crossing a polyline, UnionBlock or ellipse are tried in order, and any line counts for other
    ''' types. For each line, the nearest ComText is found using that single line. With no
    ''' annotation in range the line is put back and the scan goes on; otherwise the chain is grown,
    ''' a pole is added to lastPolesCol and the method returns.
    ''' </summary>
    Protected Sub GetobjLines(ByVal obj As CadLib.GraphicsBlock, ByVal ZFSignCol As Collection, ByRef lastPolesCol As Collection, ByRef NoNameZlineCol As Collection)

        Dim tempLine As LineShape
        Dim i As Integer = 1
        Dim tempLine1 As LineShape
        Dim lastLine As LineShape
        Dim ps() As CadLib.PointDouble = Nothing
        Dim lines() As LineShape = Nothing

        Dim tempzb As Zb
        ' With no leader lines, nothing is added to either output collection.
        If zbzlinecol.Count = 0 Then Return

        If TypeOf obj Is CadLib.PolyLineBlock Then
            ps = CType(obj, CadLib.PolyLineBlock).ps

        ElseIf TypeOf (obj) Is CadLib.UnionBlock Then
            Dim unionblock As CadLib.UnionBlock = CType(obj, CadLib.UnionBlock)
            Dim returnlength As Double
            Func.ComponentMath.GetUnionOrderPS(unionblock, ps)
        End If
        '设计成多枝线 UnionBlock
        i = 1
        While i <= zbzlinecol.Count
            If TypeOf obj Is CadLib.PolyLineBlock OrElse TypeOf obj Is CadLib.UnionBlock Then
                tempLine1 = zbzlinecol(i)
                Dim ptbegin As CadLib.PointDouble = tempLine1.Pt1
                tempLine = zbzlinecol(i)

                If Func.ComponentMath.IsSectRectBreak(ptbegin, tempLine.pt2, ps) Then
                    GoTo haveObj
                End If
            ElseIf TypeOf (obj) Is CadLib.EllipseBlock Then
                If IsLineBreakEllipse(CType(obj, CadLib.EllipseBlock), CType(zbzlinecol(i), LineShape).Pt1, CType(zbzlinecol(i), LineShape).pt2) Then
                    GoTo haveObj
                End If
            Else
                GoTo haveObj
            End If

            i = i + 1
            Continue While
haveObj:
            ReDim lines(0)
            lines(0) = zbzlinecol(i)
            zbzlinecol.Remove(i)
            tempzb = Nothing
            tempzb.lines = lines
            tempzb.zlineObj = obj
            Dim singlepole As ComText
            Dim minlen1 As Double
            Dim minlen As Double
            Dim ZFSignMBR As New CadLib.MBRVar
            Dim isComPole As Boolean = False
            Dim iMinSingle As Integer = 1
            Dim ii As Integer
            For ii = 1 To ZFSignCol.Count
                singlepole = ZFSignCol(ii)
                ZFSignMBR = singlepole.MBR
                minlen = 0
                ' lines holds only this one line here, so GetMinlen measures just that line.
                GetMinlen(minlen, obj, lines, ZFSignMBR)
                If minlen <= MAXLen Then
                    If Not isComPole Then
                        isComPole = True
                        minlen1 = minlen
                        iMinSingle = ii
                    ElseIf minlen1 > minlen Then
                        iMinSingle = ii
                        minlen1 = minlen
                    End If
                End If
            Next

            If Not isComPole Then '大样引出的标注找不到最近的指引线
                ' Put back with Before:=i, which is its old slot because removal shifted the next
                ' item into i; then i steps past it.
                If i > zbzlinecol.Count Then
                    zbzlinecol.Add(lines(0))
                Else
                    zbzlinecol.Add(lines(0), Before:=i)
                End If
                i = i + 1
                Continue While
            Else
                Dim lastpole As pole
                Dim firstf1 As Boolean
                Dim tempLine11 As LineShape
' Grows the chain as in the other overload, restarting the scan after each added line.
circcircle:
                firstf1 = False
                If lines Is Nothing Then Return
                tempLine1 = lines((lines.Length - 1))
                ii = 1
                While ii <= zbzlinecol.Count
                    tempLine11 = zbzlinecol(ii)
                    If Func.ComponentMath.IsSamePoint(tempLine11.Pt1, tempLine1.Pt1) OrElse _
                    Func.ComponentMath.IsSamePoint(tempLine11.Pt1, tempLine1.pt2) OrElse _
                    Func.ComponentMath.IsSamePoint(tempLine11.pt2, tempLine1.Pt1) OrElse _
                    Func.ComponentMath.IsSamePoint(tempLine11.pt2, tempLine1.pt2) Then
                        ReDim Preserve lines(lines.Length)
                        lines(lines.Length - 1) = tempLine11
                        zbzlinecol.Remove(ii)
                        firstf1 = True
                        GoTo circcircle
                    End If
                    ii = ii + 1
                End While
                lastpole = Nothing
                ' The chosen annotation stays in ZFSignCol; minlen1 is the distance measured with
                ' the single first line, before the chain grew.
                lastpole.zBzStr = ZFSignCol(iMinSingle)
                lastpole.zlineObj = obj
                lastpole.minlen = minlen1
                lastpole.lines = lines
                lastPolesCol.Add(lastpole)
                Return
            End If
        End While
        ' Reached when no line found an annotation: obj goes to NoNameZlineCol with the last line
        ' tried, or Nothing if none crossed it.
        tempzb = Nothing
        tempzb.lines = lines
        tempzb.zlineObj = obj
        NoNameZlineCol.Add(tempzb)
    End Sub
    ''' <summary>
    ''' True when segment pt1-pt2 meets the circle built from the centre and radius of the ellipse's
    ''' MBR. The full 0-360 circle is intersected with the line, and a hit counts only if it lies on
    ''' the segment, so a segment wholly inside or outside the circle gives False.
    ''' </summary>
    Private Function IsLineBreakEllipse(ByVal obj As CadLib.EllipseBlock, ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble) As Boolean
        Dim pts() As CadLib.PointDouble = Nothing
        Dim pt As CadLib.PointDouble
        Dim i As Integer
        Dim r As Double
        r = Func.ComponentMath.GetRadiusByMbr(obj.DblMbr)
        pt = Func.ComponentMath.GetOriginPtByMbr(obj.DblMbr)
        Func.ComponentMath.GetArcLineIntersectPt(pt1, pt2, pt, r, 0, 360, pts)
        If pts Is Nothing OrElse pts.Length = 0 Then
            Return False
        End If
        For i = 0 To pts.Length - 1
            If Func.ComponentMath.IsOnSect(pts(i), pt1, pt2) Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Smallest distance from pt to any vertex of ps; ps must hold at least one point because ps(0)
    ''' is read first. For example, vertices at 5, 3 and 8 give 3.
    ''' </summary>
    Private Function GetMinlen(ByVal pt As CadLib.PointDouble, ByVal ps() As CadLib.PointDouble) As Double
        Dim r As Double
        Dim i As Integer
        Dim tr As Double
        r = Func.ComponentMath.CalcDistance(pt, ps(0))
        For i = 1 To ps.Length - 1
            tr = Func.ComponentMath.CalcDistance(pt, ps(i))
            If tr < r Then
                r = tr
            End If
        Next
        Return r
    End Function
End Class
