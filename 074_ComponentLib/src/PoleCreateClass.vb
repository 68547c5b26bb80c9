Imports CadLib

''' <summary>
''' Places a column at each crossing of the selected grid lines and skips any crossing that already
''' has a column.
''' </summary>
Public Class PoleCreateClass
    Inherits PoleClass


    Public Overrides Sub Init()


        ' A component row must be current, because its id and Cells(4) area id drive the column
        ' shape.
        If Not IsCurRow() Then
            MsgBox("请先增构件")
            KeyPress(0)
            Exit Sub
        End If
        '设置当前图层为柱大样层
        InitLayer("柱")

        ' Makes the column layers visible. SetInitState then replaces CNOArry with the grid layer
        ' alone for selection.
        ReDim CNOArry(1)
        CNOArry(0) = RealZCNO
        CNOArry(1) = RealZFCNO
        Func.LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)
        SetInitState()

        CadObj.Repaint(1)

    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)

        KeyPress(0)
    End Sub

    ''' <summary>
    ''' Every selected pair (i, k&gt;i) is tried, so 4 selected lines give 6 pairs. Fewer than two
    ''' selections do nothing.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        CadObj.GetSelectedObj()
        If CadObj.SelectFid Is Nothing Then Exit Sub

        If CadObj.SelectFid.Length < 2 Then
            Exit Sub
        End If

        Dim Angle As Double
        Dim bBrokenArc As Boolean = False

        CadObj.NewStep()

        ' Angle is passed ByRef and rewritten by each intersection lookup. A pair that sets no
        ' angle keeps the previous pair's angle.
        Angle = 0
        For i As Integer = 0 To CadObj.SelectFid.Length - 2
            Dim rec1 As New CadLib.GraphyRec
            CadObj.GetRecByfid(CadObj.SelectFno(i), CadObj.SelectFid(i), rec1)
            ' IsArcAxesType looks up prj_axes by id, so the negated record type is used as that
            ' id.
            bBrokenArc = IsArcAxesType(-1 * rec1.type)

            For k As Integer = i + 1 To CadObj.SelectFid.Length - 1
                Dim arcAxesType1 As Integer = 0
                Dim arcAxesType2 As Integer = 0
                Dim rec As New CadLib.GraphyRec
                CadObj.GetRecByfid(CadObj.SelectFno(i), CadObj.SelectFid(i), rec)
                arcAxesType1 = rec.type

                CadObj.GetRecByfid(CadObj.SelectFno(k), CadObj.SelectFid(k), rec)
                arcAxesType2 = rec.type
                ''如果为同一轴网就取交点

                If arcAxesType1 <> arcAxesType2 Then
                    Continue For
                End If

                ' On an arc grid, two lines or two arcs are skipped, so only a line paired with an
                ' arc gives a crossing.
                If bBrokenArc Then
                    If TypeOf (CadObj.GetObjValue(CadObj.SelectFno(i), CadObj.SelectFid(i))) Is CadLib.PolyLineBlock And TypeOf (CadObj.GetObjValue(CadObj.SelectFno(k), CadObj.SelectFid(k))) Is CadLib.PolyLineBlock Then

                        Continue For
                    End If
                    If TypeOf (CadObj.GetObjValue(CadObj.SelectFno(i), CadObj.SelectFid(i))) Is CadLib.ArcBlock And TypeOf (CadObj.GetObjValue(CadObj.SelectFno(k), CadObj.SelectFid(k))) Is CadLib.ArcBlock Then

                        Continue For
                    End If

                    Dim CurPt As CadLib.PointDouble
                    CurPt = New CadLib.PointDouble


                    CurPt = GetInterPtByAxesfid(CadObj.SelectFno(i), CadObj.SelectFid(i), CadObj.SelectFno(k), CadObj.SelectFid(k), Angle)


                    If Func.ComponentMath.IsPtDblNothing(CurPt) Then
                        Continue For
                    End If

                    Dim pols() As CadLib.PointDouble = Nothing
                    Dim paras() As Integer = Nothing
                    Dim mbr As New CadLib.MBRVar
                    ' Area id 2 is treated as round: the footprint is a full circle whose radius
                    ' is half of paras(0), e.g. 600 gives 300. Any other id gives a polygon
                    ' rotated by Angle.
                    If PubModule.g_ProperParam.gridComponent.CurrentRow.Cells(4).Value <> 2 Then
                        Func.GraphySizeClass.GetPolePs(CurPt, Angle, pols, Func.DBOperationClass.GetPubId(GetCurType), PubModule.g_ProperParam.gridComponent.CurrentRow.Cells(4).Value, -1) ''获取矩形构件两点
                        Func.LayerObjectClass.GetMbrValue(pols, mbr) ''然后获取它的外接矩形

                    Else
                        Func.DBOperationClass.GetMapInfoById(Func.DBOperationClass.GetPubId(GetCurType), paras)
                        If paras Is Nothing Then
                            ' Exit Sub ends the whole click. Remaining pairs are not processed and
                            ' SetInitState is not called.
                            Exit Sub
                        End If

                        Func.LayerObjectClass.GetMbrValue(CurPt, paras(0) / 2, 0, 360, mbr)

                    End If

                    Dim blks() As CadLib.GraphicsBlock = Nothing


                    ' Any block on the column layer inside the footprint's bounding box counts as
                    ' an existing column, and the crossing is skipped.
                    Func.LayerObjectClass.GetGraphyByMBR(CadObj, mbr, RealZCNO, blks)

                    If blks IsNot Nothing Then
                        Continue For
                    End If

                    If Not pols Is Nothing Then
                        ApendPole(CurPt, Angle, pols, GetCurType, -1)
                    ElseIf Not paras Is Nothing Then
                        ApendArcPole(CurPt, paras(0) / 2, GetCurType, -1)
                    End If
                Else
                    Dim CurPt As CadLib.PointDouble
                    CurPt = New CadLib.PointDouble


                    CurPt = GetInterPtByAxesfid(CadObj.SelectFno(i), CadObj.SelectFid(i), CadObj.SelectFno(k), CadObj.SelectFid(k), Angle)


                    If Func.ComponentMath.IsPtDblNothing(CurPt) Then
                        Continue For
                    End If

                    Dim IsZDYArea As Boolean = False
                    Dim pols() As CadLib.PointDouble = Nothing
                    Dim paras() As Integer = Nothing
                    Dim mbr As New CadLib.MBRVar

                    Dim areaId As Integer
                    areaId = PubModule.g_ProperParam.gridComponent.CurrentRow.Cells(4).Value
                    ' Custom-area columns are added with angle 0, get their own NewStep, and
                    ' bypass the existing-column check below.
                    If Func.ZDYAreaClass.IsZDYArea(areaId) Then
                        Dim blk1 As CadLib.UnionBlock = Nothing
                        Func.ZDYAreaClass.GetZDYgraphy(CurPt, Func.DBOperationClass.GetPubId(GetCurType), areaId, 0, blk1, -1)
                        CadObj.NewStep()
                        ApendPole(CurPt, 0, blk1, GetCurType, -1)
                    Else
                        If areaId <> 2 Then
                            Func.GraphySizeClass.GetPolePs(CurPt, Angle, pols, Func.DBOperationClass.GetPubId(GetCurType), areaId, -1) ''获取矩形构件两点
                            Func.LayerObjectClass.GetMbrValue(pols, mbr) ''然后获取它的外接矩形

                        Else
                            Func.DBOperationClass.GetMapInfoById(Func.DBOperationClass.GetPubId(GetCurType), paras)
                            If paras Is Nothing Then
                                Exit Sub
                            End If

                            Func.LayerObjectClass.GetMbrValue(CurPt, paras(0) / 2, 0, 360, mbr)

                        End If

                        Dim blks() As CadLib.GraphicsBlock = Nothing


                        Func.LayerObjectClass.GetGraphyByMBR(CadObj, mbr, RealZCNO, blks)

                        If blks IsNot Nothing Then
                            Continue For
                        End If

                        If Not pols Is Nothing Then
                            ApendPole(CurPt, Angle, pols, GetCurType, -1)
                        ElseIf Not paras Is Nothing Then
                            ApendArcPole(CurPt, paras(0) / 2, GetCurType, -1)
                        End If
                    End If


                End If



            Next
        Next
        ' Restores grid selection so the next click starts a new pick.
        SetInitState()
    End Sub

    ''' <summary>
    ''' Any axestype other than 1 counts as arc. An id with no row counts as straight.
    ''' </summary>
    Private Function IsArcAxesType(ByVal type As Integer) As Boolean
        'type:1-直线轴网,2-弧形轴网
        Dim ds As DataSet = Nothing
        Dim sql As String
        sql = "select axestype from prj_axes where id=?"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(type, Nothing, Nothing, Nothing)
        g_db.QueryInterfacePara(sql, ds, "查轴网类型出错！")
        If ds.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        If CInt(ds.Tables(0).Rows(0).Item("axestype")) = 1 Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Overrides Sub KeyPress(ByVal key As Integer)

        ResetState()
    End Sub

    ''' <summary>
    ''' Returns the crossing of two grid graphics or Nothing. It returns Nothing when either is
    ''' missing, both are the same graphic, both are arcs, or no candidate passes the checks. Angle
    ''' receives the column rotation.
    ''' </summary>
    Private Function GetInterPtByAxesfid(ByVal fno1 As Integer, ByVal fid1 As Integer, ByVal fno2 As Integer, ByVal fid2 As Integer, ByRef Angle As Double) As CadLib.PointDouble
        Dim blk1 As CadLib.GraphicsBlock = CadObj.GetObjValue(fno1, fid1)
        Dim blk2 As CadLib.GraphicsBlock = CadObj.GetObjValue(fno2, fid2)
        If blk1 Is Nothing Then
            Return Nothing
        End If
        If blk2 Is Nothing Then
            Return Nothing
        End If
        If Func.LayerObjectClass.IsSameGraphy(blk1, blk2) Then
            Return Nothing
        End If

        If TypeOf (blk1) Is CadLib.PolyLineBlock Then
            Dim p1s(1) As CadLib.PointDouble
            p1s = DirectCast(blk1, CadLib.PolyLineBlock).ps
            If TypeOf (blk2) Is CadLib.PolyLineBlock Then
                ' Each direction is folded into [0,180), the larger is kept and 90 is subtracted.
                ' Lines at 30 and 120 give 30, and lines at 0 and 90 give 0.
                Dim angle1 As Double = Func.ComponentMath.GetLineAngle(p1s(0), p1s(1))
                If angle1 >= 180 Then
                    angle1 -= 180
                End If
                Angle = Func.ComponentMath.GetLineAngle(DirectCast(blk2, CadLib.PolyLineBlock).ps(0), DirectCast(blk2, CadLib.PolyLineBlock).ps(1))

                If Angle >= 180 Then Angle = Angle - 180
                If Angle < angle1 Then Angle = angle1

                Angle = Angle - 90

                Dim pt As CadLib.PointDouble = Func.ComponentMath.GetTowLineIntersecPt(p1s(0), p1s(1), DirectCast(blk2, CadLib.PolyLineBlock).ps(0), DirectCast(blk2, CadLib.PolyLineBlock).ps(1))

                ' The computed point is returned only when IsLineLineBreak accepts it for both
                ' segments.
                If Func.ComponentMath.IsLineLineBreak(p1s(0), p1s(1), DirectCast(blk2, CadLib.PolyLineBlock).ps(0), DirectCast(blk2, CadLib.PolyLineBlock).ps(1), pt) Then
                    Return pt
                Else
                    Return Nothing
                End If
            Else
                Dim ParaPts() As CadLib.PointDouble = Nothing
                Dim OutOriPt As CadLib.PointDouble = Func.ComponentMath.GetOriginPtByMbr(blk2.DblMbr)
                Dim r As Double = Func.ComponentMath.GetRadiusByMbr(blk2.DblMbr)
                ' Arc angles are passed as 360 minus the stored value, with the end angle first:
                ' stored 30 becomes 330.
                Dim EndAng As Double = 360 - (DirectCast(blk2, CadLib.ArcBlock).EndAng)
                Dim StartAng As Double = 360 - (DirectCast(blk2, CadLib.ArcBlock).StartAng)
                Func.ComponentMath.GetArcLineIntersectPt(p1s(0), p1s(1), OutOriPt, r, EndAng, StartAng, ParaPts)

                If ParaPts Is Nothing Then
                    Return Nothing
                End If

                ' The first candidate accepted by both IsBreakArc and IsBreakLine wins. Angle
                ' becomes the line's direction folded into [0,180).
                For m As Integer = 0 To ParaPts.Length - 1

                    If Func.ComponentMath.IsBreakArc(Func.ComponentMath.GetOriginPtByMbr(blk2.DblMbr), Func.ComponentMath.GetRadiusByMbr(blk2.DblMbr), 360 - (DirectCast(blk2, CadLib.ArcBlock).EndAng), 360 - (DirectCast(blk2, CadLib.ArcBlock).StartAng), ParaPts(m)) And Func.ComponentMath.IsBreakLine(p1s(0), p1s(1), ParaPts(m)) Then
                        Angle = Func.ComponentMath.GetLineAngle(p1s(0), p1s(1))
                        If Angle >= 180 Then
                            Angle = Angle - 180
                        End If
                        Return ParaPts(m)
                    End If
                Next
            End If
        ElseIf TypeOf (blk1) Is CadLib.ArcBlock Then
            ' Mirrors the line-then-arc case with the roles swapped. Only the line gives the
            ' angle.
            If TypeOf (blk2) Is CadLib.PolyLineBlock Then

                Dim p2s(1) As CadLib.PointDouble
                p2s = DirectCast(blk2, CadLib.PolyLineBlock).ps

                Dim ParaPts() As CadLib.PointDouble = Nothing
                Dim OutOriPt As CadLib.PointDouble = Func.ComponentMath.GetOriginPtByMbr(blk1.DblMbr)
                Dim r As Double = Func.ComponentMath.GetRadiusByMbr(blk1.DblMbr)
                Dim EndAng As Double = 360 - (DirectCast(blk1, CadLib.ArcBlock).EndAng)
                Dim StartAng As Double = 360 - (DirectCast(blk1, CadLib.ArcBlock).StartAng)
                Func.ComponentMath.GetArcLineIntersectPt(p2s(0), p2s(1), OutOriPt, r, EndAng, StartAng, ParaPts)

                If ParaPts Is Nothing Then
                    Return Nothing
                End If

                For m As Integer = 0 To ParaPts.Length - 1

                    If Func.ComponentMath.IsBreakArc(OutOriPt, r, EndAng, StartAng, ParaPts(m)) And Func.ComponentMath.IsBreakLine(p2s(0), p2s(1), ParaPts(m)) Then
                        Angle = Func.ComponentMath.GetLineAngle(p2s(0), p2s(1))
                        If Angle >= 180 Then
                            Angle = Angle - 180
                        End If
                        Return ParaPts(m)
                    End If
                Next
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
        Return Nothing
    End Function

    Private Sub filterfids(ByVal fno As Integer, ByVal fids() As Integer, ByRef col As Collection)

    End Sub

    ''' <summary>
    ''' 选择构件初始状态设置
    ''' </summary>
    Private Sub SetInitState()

        ' Limits selection to the grid layer of the current paper's grid drawing.
        ReDim CNOArry(0)
        Dim postId As Integer = Func.PaperClass.GetAxesPaperId(CadObj.CurPaper)
        CNOArry(0) = GetRealCNO(postId, AxesClass.FNO)
        CadObj.SetTool(0, CNOArry, True)
        CadObj.SetTipInfo(CadLib.TipType.HintMsg, "请拾取点", "")
        CadObj.SetStatusTip("请框选轴网")
        CadObj.SetCursor(CadLib.CursorType.Selection)

    End Sub
End Class
