''' <summary>
''' Places girders over door and window openings in the drawing, and later rebuilds them when a
''' length setting changes. It builds on QFGGirderClass. Init checks that a component row is
''' current, shows the 过梁 pen codes on the three girder layers, and calls SetInitState to turn on
''' point selection for the three opening layers. LeftClick adds picked openings to the selection.
''' RightClick turns each one into a girder: GetDoortoWallFid finds the host wall,
''' GetQFGLUpDownHeight and IsOver block duplicates, and GetCrossGirderPt trims straight ends.
''' RedrawLCh moves girder ends that still sit at the old bearing length.
''' </summary>
Public Class CrossGirderClass
    Inherits ComponentLib.QFGGirderClass
    ''' <summary>
    ''' Any key, including the 0 that Init and RightClick pass in, abandons the command by resetting
    ''' state; the key code is not inspected.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub
    Public Overrides Sub Init()
        ' With no current component row there is no type to draw from, so the user is asked to add
        ' a component first and the command backs out.
        If Not IsCurRow() Then
            MsgBox("请先添加构件！")
            KeyPress(0) '标记为0表示没有选中有效的菜单项目
            Return
        End If
        InitLayer("圈,反,过梁")

        Dim allLayerName(1) As Integer
        ' The 过梁 pen code and the code after it are shown together; for example, a returned code
        ' of 40 makes codes 40 and 41 visible.
        allLayerName(0) = Func.DBOperationClass.GetLayPenCode("过梁")
        allLayerName(1) = allLayerName(0) + 1
        ' The same pair of pen codes is switched on for all three girder layers, and one repaint
        ' then shows the result.
        Func.LayerVisibleClass.SetLayerVisible(CadObj, RealQFGLCNO, allLayerName, True)
        Func.LayerVisibleClass.SetLayerVisible(CadObj, RealQFGLCNO1, allLayerName, True)
        Func.LayerVisibleClass.SetLayerVisible(CadObj, RealQFGLFCNO, allLayerName, True)
        CadObj.Repaint()

        ' The selection tool is armed only after the layers are visible, so the user sees existing
        ' girders while picking openings.
        SetInitState()
    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' RightClick finishes a pick: with a non-empty selection it places girders, and with
        ' nothing selected it cancels through KeyPress(0).
        If CadObj.SelectFid IsNot Nothing AndAlso CadObj.SelectFid.Length > 0 Then
            Dim selectFid() As Integer = Nothing
            ' FilterFid writes the accepted ids into selectFid; a Nothing result ends the click
            ' before any drawing step is opened.
            Me.FilterFid(CadObj.SelectFid, selectFid)
            If selectFid Is Nothing Then
                Return
            End If
            ' A single NewStep covers every girder added in the loop below.
            CadObj.NewStep()

            ' The bearing length per side comes from the type's 单边搁置长度 property; text that is not
            ' numeric leaves it 0, and numeric text is rounded by CInt, so "120.6" becomes 121.
            Dim ggljulirel As Integer = 0
            Dim ggtempjulirel As String = Func.DBOperationClass.GetInsProperPapram(GetCurType, "单边搁置长度")
            If IsNumeric(ggtempjulirel) Then
                ggljulirel = CInt(ggtempjulirel)
            End If
            Dim pubid As Integer = Func.DBOperationClass.GetPubId(GetCurType)
            For i As Integer = 0 To selectFid.Length - 1
                'SelectFno(0)表示选中的图层值
                Dim lockret As Integer = IsRight(Func.LayerObjectClass.Swalefno((CadObj.SelectFno(0)), DoorClass.MCNO), selectFid(i), pubid, Func.PaperClass.GetFloorHeight(Func.PaperClass.Getlayerfrom(CadObj.CurPaper)))
                ' IsRight is evaluated on the opening layer paired with the first selected layer
                ' number and the current paper's floor height. A result of 2 skips the opening
                ' silently, 1 asks whether to place a girder whose top passes the beam bottom, and
                ' any other value goes ahead.
                If lockret = 2 Then
                    Continue For
                End If
                If lockret = 1 AndAlso MsgBox("过梁顶超过梁底，是否还需要布置", MsgBoxStyle.YesNo, "过梁判断") = MsgBoxResult.No Then
                    Continue For
                End If

                ' The opening is read by id from the MCNO opening layer; an id with no object
                ' there is skipped.
                Dim doorgraphy As CadLib.GraphicsBlock = Me.CadObj.GetObjValue(Me.GetRealCNO(DoorClass.MCNO), selectFid(i))
                If doorgraphy Is Nothing Then
                    Continue For
                End If
                Dim layerPenCode As Integer = Func.DBOperationClass.GetLayPenCode("过梁")
                Dim upheight As Integer = 0
                Dim downHeight As Integer = 0
                ' The new girder's bottom is the opening top and its top adds the beam height; the
                ' floor height argument is passed as 0 here.
                GetQFGLUpDownHeight(Me.GetRealCNO(DoorClass.MCNO), selectFid(i), pubid, 0, upheight, downHeight)

                ' A girder already on RealQFGLCNO with the same pen code that overlaps this
                ' opening both in plan and in height counts as a duplicate.
                If (IsOver(doorgraphy, upheight, downHeight, RealQFGLCNO, layerPenCode)) Then
                    MsgBox("重复布置")
                    Continue For
                End If

                If TypeOf doorgraphy Is CadLib.PolyLineBlock Then
                    Dim walfid As Integer
                    Dim walfno As Integer

                    ' GetDoortoWallFid fills its second argument with the wall layer and its third
                    ' with the wall id. Here walfid holds the layer and walfno holds the id, and
                    ' GetCrossGirderPt takes them in that same order. If no wall contains the
                    ' opening, the id is left at 0.
                    GetDoortoWallFid(selectFid(i), walfid, walfno)

                    ' The girder width comes from GetFLWidth using the fifth cell (index 4) of the
                    ' current grid row; a width of 0 skips the opening.
                    Dim FLwid As Integer = GetFLWidth(Func.DBOperationClass.GetPubId(GetCurType), g_ProperParam.gridComponent.CurrentRow.Cells.Item(4).Value, GetRealCNO(WallClass.QCNO), walfno)
                    If FLwid = 0 Then
                        Continue For
                    End If
                    Dim pline As New CadLib.PolyLineBlock
                    Me.CadObj.GetObjValue(pline, GetRealCNO(DoorClass.MCNO), selectFid(i))
                    Dim lineps(1) As CadLib.PointDouble
                    ' GetCrossGirderPt writes the two centre-line end points into lineps. They are
                    ' the opening ends pushed out by the bearing length, or pulled back to the
                    ' wall ends or crossing wall edges when the host wall is too short.
                    If (GetCrossGirderPt(walfid, walfno, CadObj.GetRealFno(DoorClass.MCNO), selectFid(i), ggljulirel, lineps(0), lineps(1))) Then
                        Continue For
                    End If
                    Dim ps1(), ps2() As CadLib.PointDouble
                    ps1 = Nothing
                    ps2 = Nothing
                    ' The centre line is offset by half the width on each side to form the girder
                    ' outline; a width of 240 gives 120 on each side.
                    Func.GraphySizeClass.GetGirderPs(lineps(0), lineps(1), FLwid / 2, ps1, ps2)
                    Me.ApendQFGGirder(ps1, ps2, GetCurType())
                ElseIf TypeOf doorgraphy Is CadLib.ArcBlock Then
                    Dim arcgraphy As New CadLib.ArcBlock
                    ' For arc openings, 360 minus EndAng is the start angle and 360 minus StartAng
                    ' is the end angle. The bearing length is converted to an angle on the arc's
                    ' radius and added at both ends.
                    Me.CadObj.GetObjValue(arcgraphy, GetRealCNO(DoorClass.MCNO), selectFid(i))
                    '根据弧的外包矩形与距离转换成角度
                    Dim walfid As Integer
                    Dim walfno As Integer

                    GetDoortoWallFid(selectFid(i), walfid, walfno)

                    Dim FLwid As Integer = GetFLWidth(Func.DBOperationClass.GetPubId(GetCurType), g_ProperParam.gridComponent.CurrentRow.Cells.Item(4).Value, GetRealCNO(WallClass.QCNO), walfno)
                    If FLwid = 0 Then
                        Continue For
                    End If
                    '计算出搁置长度对应的圆弧的角度
                    Dim ljangle As Double = GetArcAngleByLength(Func.ComponentMath.GetRadiusByMbr(arcgraphy.DblMbr), ggljulirel)

                    ' Worked example: with StartAng 30, EndAng 90 and ljangle 5, the girder arc
                    ' runs from (360-90)-5 = 265 to (360-30)+5 = 335 degrees.
                    Me.ApendArcQFGGirder(Func.ComponentMath.GetOriginPtByMbr(arcgraphy.DblMbr), Func.ComponentMath.GetRadiusByMbr(arcgraphy.DblMbr), (360 - arcgraphy.EndAng) + (-ljangle), (360 - arcgraphy.StartAng) + ljangle, FLwid / 2, GetCurType())
                Else
                    ' Openings that are neither polylines nor arcs get no girder.
                    Continue For
                End If
            Next i
            ' Re-arming the tool also clears the selection, so the next pick starts empty.
            SetInitState()
        Else 'SelectFid为空
            KeyPress(0)
        End If
    End Sub
    ''' <summary>
    ''' Derives the height band of a new girder over an opening. The bottom is the value
    ''' GetMCDUDHeight writes into walupheigt, and the top adds params(0) from the map info for
    ''' pubid. Example: an opening top of 2100 with params(0) = 200 gives down 2100 and up 2300.
    ''' Without map info, both outputs keep the caller's values, which are 0 in RightClick.
    ''' </summary>
    Private Sub GetQFGLUpDownHeight(ByVal cfno As Integer, ByVal fid As Integer, ByVal pubid As Integer, ByVal floorHeigt As Integer, ByRef upheight As Integer, ByRef downHeight As Integer)
        Dim params() As Integer = Nothing
        Func.DBOperationClass.GetMapInfoById(pubid, params)
        If params Is Nothing Then
            Return
        End If
        Dim nupdowheight As Integer = params(0) '梁顶标高

        Dim graphyrec As New CadLib.GraphyRec
        Me.CadObj.GetRecByfid(cfno, fid, graphyrec)
        Dim walupheigt As Integer = 0
        Func.UpDownHeightClass.GetMCDUDHeight(Me.CadObj, cfno, fid, floorHeigt, walupheigt, 0)

        downHeight = walupheigt
        upheight = walupheigt + nupdowheight
    End Sub

    '判断是否已经布置,
    Private Function IsOver(ByVal Graphy As CadLib.GraphicsBlock, ByVal upheight As Integer, ByVal downHeight As Integer, ByVal fno As Integer, ByVal penCode As Integer) As Boolean
        ' Searches layer fno inside the opening's bounding box for objects of the same shape and
        ' pen code that coincide in plan: IsLineAtLine for lines, IsArcAtArc for arcs. It returns
        ' True at the first one whose height band from GetQFGUDHeight crosses the new band
        ' according to IsCross, and False when the box holds nothing.
        If Graphy Is Nothing Then
            Return False
        End If
        Dim lockret As Boolean
        ' Floor height is taken from the paper that owns layer fno, so existing girders are
        ' measured on their own floor.
        Dim nfloorHeigth As Integer = Func.PaperClass.GetFloorHeight(Func.PaperClass.Getlayerfrom(Func.LayerObjectClass.GetPaperIdByFno(fno)))
        Dim mbr As New CadLib.MBRVar
        Func.LayerObjectClass.GetMbrValue(Graphy, mbr)
        Dim fids() As Integer = Nothing
        Me.CadObj.GetLayerObj(fno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids, True)
        If fids Is Nothing OrElse fids.Length = 0 Then
            Return False
        End If
        ' Polyline openings are compared against polyline girders; the Else branch treats the
        ' opening as an arc.
        If TypeOf Graphy Is CadLib.PolyLineBlock Then
            Dim ps(1) As CadLib.PointDouble
            ps = CType(Graphy, CadLib.PolyLineBlock).ps
            For Each obfid As Integer In fids
                Dim graphyOb As CadLib.GraphicsBlock = Me.CadObj.GetObjValue(fno, obfid)
                If graphyOb Is Nothing Then
                    Continue For
                End If
                If TypeOf graphyOb Is CadLib.PolyLineBlock And graphyOb.PenCode = penCode Then
                    Dim curps(1) As CadLib.PointDouble
                    curps = CType(graphyOb, CadLib.PolyLineBlock).ps
                    ' Only girders whose line coincides with the opening line go on to the height
                    ' test; plan overlap alone does not make a duplicate.
                    If Func.ComponentMath.IsLineAtLine(curps(0), curps(1), ps(0), ps(1)) Then
                        Dim ret As Boolean = False
                        Dim upHeight1 As Integer = 0
                        Dim DownHeight1 As Integer = 0
                        Me.GetQFGUDHeight(fno, obfid, nfloorHeigth, upHeight1, DownHeight1)
                        If Me.IsCross(upheight, downHeight, upHeight1, DownHeight1, ret) Then
                            Return True
                        End If
                    End If
                End If
            Next
        Else
            Dim arc1 As CadLib.ArcBlock = CType(Graphy, CadLib.ArcBlock)
            For Each obfid As Integer In fids
                Dim graphyOb As CadLib.GraphicsBlock = Me.CadObj.GetObjValue(fno, obfid)
                If graphyOb Is Nothing Then
                    Continue For
                End If
                If TypeOf graphyOb Is CadLib.ArcBlock And graphyOb.PenCode = penCode Then
                    Dim arc2 As New CadLib.ArcBlock
                    arc2 = CType(graphyOb, CadLib.ArcBlock)
                    '如果两个弧形相交
                    If Func.ComponentMath.IsArcAtArc(Func.ComponentMath.GetOriginPtByMbr(arc1.DblMbr), Func.ComponentMath.GetRadiusByMbr(arc1.DblMbr), 360 - arc1.EndAng, 360 - arc1.StartAng, Func.ComponentMath.GetOriginPtByMbr(arc2.DblMbr), Func.ComponentMath.GetRadiusByMbr(arc2.DblMbr), 360 - arc2.EndAng, 360 - arc2.StartAng) Then
                        Dim upHeight1 As Integer = 0
                        Dim DownHeight1 As Integer = 0
                        Me.GetQFGUDHeight(fno, obfid, nfloorHeigth, upHeight1, DownHeight1)
                        If Me.IsCross(upheight, downHeight, upHeight1, DownHeight1, lockret) Then
                            Return True
                        End If
                    End If
                End If
            Next
        End If
    End Function
    '获取构件顶高或底高
    Private Sub GetQFGUDHeight(ByVal fno As Integer, ByVal fid As Integer, ByVal floorheight As Integer, ByRef upHeight As Integer, ByRef dowHeight As Integer)
        ' Gets the top and bottom of an existing object, chosen by its class name. Ring and
        ' reverse beams (圈梁, 反梁) are measured against the first crossing wall on the paired QCNO
        ' layer. Sills and lintels (窗台, 过梁) are measured against the first crossing opening on the
        ' paired MCNO layer. Wall posts (墙构造柱) are measured directly. Any other name, or an empty
        ' search, leaves the outputs as they came in.
        Dim graphy As CadLib.GraphicsBlock = Me.CadObj.GetObjValue(fno, fid)
        Dim mbr As New CadLib.MBRVar
        Func.LayerObjectClass.GetMbrValue(graphy, mbr)
        Dim GraphyOb As CadLib.GraphicsBlock
        Dim rec1 As New CadLib.GraphyRec
        GraphyOb = Me.CadObj.GetObjValue(fno, fid, rec1)
        Dim fNumName As String = Func.DBOperationClass.GetClassName(rec1.type)
        If fNumName = "圈梁" Or fNumName = "反梁" Then
            ' Swalefno gives the QCNO-based layer that pairs with fno, and the search for the
            ' supporting wall happens there.
            Dim QCfno As Integer = Func.LayerObjectClass.Swalefno(fno, WallClass.QCNO)
            Dim QCfid As Integer = 0
            Dim Qcfids() As Integer = Nothing
            Me.CadObj.GetLayerObj(QCfno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, Qcfids, True)
            If Qcfids Is Nothing Then
                Return
            End If
            If Qcfids.Length = 0 Then
                Return
            End If
            For Each fidQC As Integer In Qcfids
                Dim Qc As CadLib.GraphicsBlock = Me.CadObj.GetObjValue(QCfno, fidQC)
                Dim graphyret As CadLib.GraphicsBlock = Func.LayerObjectClass.GetCrossPartObj(Qc, GraphyOb)
                If graphyret Is Nothing Then
                    Continue For
                End If
                ' Only the first wall that GetCrossPartObj reports as crossing is used. If none
                ' crosses, QCfid stays 0 and is still passed on to GetQFUDHeight.
                QCfid = fidQC
                Exit For
            Next
            Func.UpDownHeightClass.GetQFUDHeight(Me.CadObj, fno, fid, floorheight, QCfno, QCfid, upHeight, dowHeight)
        ElseIf fNumName = "窗台" Or fNumName = "过梁" Then  '或是门窗台
            ' Openings are searched on the MCNO-based layer paired with fno, in the same way as
            ' walls above.
            Dim MCfno As Integer = Func.LayerObjectClass.Swalefno(fno, DoorClass.MCNO)
            Dim MCfid As Integer = 0
            Dim Mcfids() As Integer = Nothing
            Me.CadObj.GetLayerObj(MCfno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, Mcfids, True)
            If Mcfids Is Nothing Then
                Return
            End If
            If Mcfids.Length = 0 Then
                Return
            End If
            For Each fidMC As Integer In Mcfids
                Dim Mc As CadLib.GraphicsBlock = Me.CadObj.GetObjValue(MCfno, fidMC)
                Dim graphyret As CadLib.GraphicsBlock = Func.LayerObjectClass.GetCrossPartObj(Mc, GraphyOb)
                If graphyret Is Nothing Then
                    Continue For
                End If
                ' As with walls, the first crossing opening wins, and MCfid stays 0 when none
                ' crosses.
                MCfid = fidMC
                Exit For
            Next
            Func.UpDownHeightClass.GetGCUDHeight(Me.CadObj, fno, fid, floorheight, MCfno, MCfid, upHeight, dowHeight)
        ElseIf fNumName = "墙构造柱" Then   '或是圈梁的构造柱
            Func.UpDownHeightClass.GetPoleUDHeight(Me.CadObj, fno, fid, floorheight, upHeight, dowHeight)

        End If
    End Sub
    ''' <summary>
    ''' Computes the two end points of a straight girder. Each end starts as the opening end moved
    ''' outward by gzlen. If the host wall leaves less than gzlen beyond an opening end, that end is
    ''' reset from walls touching the host's end: it becomes the valid crossing with their edge
    ''' lines nearest the opposite wall end, or the wall end itself when no wall touches it.
    ''' </summary>
    Private Function GetCrossGirderPt(ByVal wfno As Integer, ByVal wfid As Integer, ByVal mfno As Integer, ByVal mfid As Integer, ByVal gzlen As Integer, ByRef CrossPt1 As CadLib.PointDouble, ByRef CrossPt2 As CadLib.PointDouble) As Boolean
        Dim doorGraphy As CadLib.GraphicsBlock = Me.CadObj.GetObjValue(mfno, mfid)
        Dim WalGraphy As CadLib.GraphicsBlock = Me.CadObj.GetObjValue(wfno, wfid)

        If TypeOf WalGraphy Is CadLib.PolyLineBlock Then
            Dim WLdi(1) As CadLib.PointDouble
            WalGraphy.GetBegEndPoint(WLdi(0), WLdi(1))
            Dim doordi(1) As CadLib.PointDouble
            doorGraphy.GetBegEndPoint(doordi(0), doordi(1))

            '将点从上至下，从左到右排列
            Func.ComponentMath.OrderLineArc(WLdi, WalGraphy)
            ' Both point pairs are sorted the same way, so doordi(0) faces WLdi(0) and doordi(1)
            ' faces WLdi(1); len1, len2 and the neighbour groups rely on this pairing.
            Func.ComponentMath.OrderLineArc(doordi, doorGraphy)

            CrossPt1 = Func.ComponentMath.GetExtendPt(doordi(1), doordi(0), gzlen)
            CrossPt2 = Func.ComponentMath.GetExtendPt(doordi(0), doordi(1), gzlen)
            Dim doorleftfids As New Collection
            Dim doorrightids As New Collection
            ' Example: with the wall starting at (0,0), the opening starting at (150,0) and gzlen
            ' 240, len1 is 150 < 240, so the first end must be recomputed.
            Dim len1 As Double = Func.ComponentMath.CalcDistance(WLdi(0), doordi(0))
            Dim len2 As Double = Func.ComponentMath.CalcDistance(WLdi(1), doordi(1))

            ' When both sides have at least gzlen of wall, the simple extended points are kept.
            If len1 < gzlen OrElse len2 < gzlen Then
                Dim mbr As CadLib.MBRVar = Nothing
                Func.LayerObjectClass.GetMbrValue(WLdi, mbr)
                Dim fids() As Integer = Nothing
                ' Candidate neighbours are searched on the wall layer inside the box spanned by
                ' the host wall's two end points.
                Me.CadObj.GetLayerObj(wfno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids, True)
                ' Walls other than the host that share an end point with WLdi(0) go into the left
                ' group, and those sharing WLdi(1) go into the right group.
                For i As Integer = 0 To fids.Length - 1
                    If fids(i) = wfid Then
                        Continue For
                    End If
                    Dim walobj As CadLib.GraphicsBlock = Me.CadObj.GetObjValue(wfno, fids(i))
                    Dim startp As New CadLib.PointDouble, endp As New CadLib.PointDouble
                    walobj.GetBegEndPoint(startp, endp)
                    If Func.ComponentMath.IsSamePoint(startp, WLdi(0)) OrElse Func.ComponentMath.IsSamePoint(endp, WLdi(0)) Then
                        doorleftfids.Add(fids(i))
                    ElseIf Func.ComponentMath.IsSamePoint(startp, WLdi(1)) OrElse Func.ComponentMath.IsSamePoint(endp, WLdi(1)) Then
                        doorrightids.Add(fids(i))
                    End If
                Next
                If len1 < gzlen Then

                    If doorleftfids.Count > 0 Then
                        Dim curlen As Double = Double.MaxValue
                        Dim i As Integer = 0
                        For Each fidtemp As Integer In doorleftfids
                            i = fidtemp
                            ' Layers wfno + 1 and wfno + 2 hold the two edge lines of a wall under
                            ' the same id. The first edge is tried, and the second is used when
                            ' the crossing with the host line does not pass IsBreakLine on the
                            ' first.
                            Dim WalEdge As CadLib.GraphicsBlock = Me.CadObj.GetObjValue(wfno + 1, i)
                            Dim WEstartp As New CadLib.PointDouble, WEendp As New CadLib.PointDouble
                            WalEdge.GetBegEndPoint(WEstartp, WEendp)
                            Dim wal1Ptc As CadLib.PointDouble = Func.ComponentMath.GetTowLineIntersecPt(WLdi(0), WLdi(1), WEstartp, WEendp)
                            ' A crossing farther than gzlen from the opening end lies beyond the
                            ' bearing reach and is ignored.
                            If Func.ComponentMath.CalcDistance(wal1Ptc, doordi(0)) > gzlen Then
                                '如果已经超出选择的墙
                                Continue For
                            End If
                            If Func.ComponentMath.IsBreakLine(WEstartp, WEendp, wal1Ptc) = False Then
                                WalEdge = Me.CadObj.GetObjValue(wfno + 2, i)
                                WalEdge.GetBegEndPoint(WEstartp, WEendp)
                                wal1Ptc = Func.ComponentMath.GetTowLineIntersecPt(WLdi(0), WLdi(1), WEstartp, WEendp)
                                If Func.ComponentMath.CalcDistance(wal1Ptc, doordi(0)) > gzlen Then
                                    Continue For
                                End If
                                If Func.ComponentMath.IsBreakLine(WEstartp, WEendp, wal1Ptc) = False Then
                                    Continue For
                                End If
                            End If
                            ' Among accepted crossings, the one nearest WLdi(1) wins; for example,
                            ' crossings 3000 and 3120 away from it give 3000.
                            If Func.ComponentMath.CalcDistance(WLdi(1), wal1Ptc) < curlen Then
                                curlen = Func.ComponentMath.CalcDistance(WLdi(1), wal1Ptc)
                                CrossPt1 = wal1Ptc
                            End If
                        Next
                    Else
                        ' With no wall touching the host's first end, the girder end stops at that
                        ' wall end.
                        CrossPt1 = WLdi(0)
                    End If
                End If
                If len2 < gzlen Then

                    ' This mirrors the left side: crossings are measured from doordi(1), and the
                    ' one nearest WLdi(0) is kept.
                    If doorrightids.Count > 0 Then
                        Dim curlen As Double = Double.MaxValue
                        Dim i As Integer = 0
                        For Each fidtemp As Integer In doorrightids
                            i = fidtemp
                            Dim WalEdge As CadLib.GraphicsBlock = Me.CadObj.GetObjValue(wfno + 1, i)
                            Dim WEstartp As New CadLib.PointDouble, WEendp As New CadLib.PointDouble
                            WalEdge.GetBegEndPoint(WEstartp, WEendp)
                            Dim wal1Ptc As CadLib.PointDouble = Func.ComponentMath.GetTowLineIntersecPt(WLdi(0), WLdi(1), WEstartp, WEendp)
                            If Func.ComponentMath.CalcDistance(wal1Ptc, doordi(1)) > gzlen Then
                                '如果已经超出选择的墙
                                Continue For
                            End If
                            If Func.ComponentMath.IsBreakLine(WEstartp, WEendp, wal1Ptc) = False Then
                                WalEdge = Me.CadObj.GetObjValue(wfno + 2, i)
                                WalEdge.GetBegEndPoint(WEstartp, WEendp)
                                wal1Ptc = Func.ComponentMath.GetTowLineIntersecPt(WLdi(0), WLdi(1), WEstartp, WEendp)
                                If Func.ComponentMath.CalcDistance(wal1Ptc, doordi(1)) > gzlen Then
                                    Continue For
                                End If
                                If Func.ComponentMath.IsBreakLine(WEstartp, WEendp, wal1Ptc) = False Then
                                    Continue For
                                End If
                            End If
                            If Func.ComponentMath.CalcDistance(WLdi(0), wal1Ptc) < curlen Then
                                curlen = Func.ComponentMath.CalcDistance(WLdi(0), wal1Ptc)
                                CrossPt2 = wal1Ptc
                            End If
                        Next
                    Else
                        ' With no wall touching the host's second end, the girder end stops at
                        ' that wall end.
                        CrossPt2 = WLdi(1)
                    End If
                End If
            Else
                Return False
            End If
        ElseIf TypeOf WalGraphy Is CadLib.ArcBlock Then
        Else
            Return False
        End If
    End Function

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' Picks the object under the click and adds it to the selection on the three opening
        ' layers only; RightClick then uses the accumulated selection.
        CadObj.GetSelectedObj()

        Dim CNOArry(2) As Integer
        CNOArry(0) = Me.GetRealCNO(DoorClass.MCNO)
        CNOArry(1) = Me.GetRealCNO(DoorClass.MCNO1)
        CNOArry(2) = Me.GetRealCNO(DoorClass.MFCNO)
        AddSelectObj(CNOArry, CadObj.SelectFid, False)
    End Sub
    Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        ' A girder is stored under one id on layer fno and on the two layers after it, so all
        ' three are removed; the method reports True in every case.
        CadObj.DeleteObject(fno, fid)
        CadObj.DeleteObject(fno + 1, fid)
        CadObj.DeleteObject(fno + 2, fid)
        Return True
    End Function

    Public Overrides Sub Leave()
        ' Clearing the tool state and repainting removes any selection marks left by this command.
        ClearState()
        CadObj.Repaint()
    End Sub


    '在重新spark中自动调用，重新排列所有的构件
    Public Sub RedrawLCh(ByVal InputCadObj As CadLib.CadCore, ByVal type As Integer, ByVal vaule As Integer, ByVal oldValue As Integer)
        ' Rebuilds every girder of one type after the bearing length changes from oldValue to
        ' vaule. Each end that still sits where oldValue would have put it is moved to the vaule
        ' position. An end that was trimmed against a wall keeps its point. A girder matching
        ' neither old end is left unchanged. CadObj stays set to the supplied core after the call.
        Me.CadObj = InputCadObj
        Dim mcno As Integer = Me.GetRealCNO(Func.DBOperationClass.GetPaperId(type), QFGGirderClass.QFGLCNO)
        Dim mfids() As Integer = Nothing
        ' Girder ids on the type's QFGLCNO layer are collected with GetFidsByField, using field
        ' index 2 and the type.
        Me.CadObj.GetFidsByField(mcno, mfids, 2, type)
        If mfids Is Nothing Then
            Return
        End If
        If mfids.Length = 0 Then
            Return
        End If
        Dim rec As New CadLib.GraphyRec
        Dim mfid As Integer
        Dim mfno As Integer
        Dim ljulirel As Integer = 0
        ljulirel = vaule
        For i As Integer = 0 To mfids.Length - 1
            ' A girder with no resolvable opening, or an opening with no wall, is skipped.
            If GetDoorPfid(mcno, mfids(i), mfno, mfid) = False Then
                Continue For
            End If
            Dim walfno As Integer
            Dim walfid As Integer
            If GetWallfid(mfno, mfid, walfno, walfid) = False Then
                Continue For
            End If
            ' Width here is the wall thickness from GetWallPlyByFid, unlike RightClick, which uses
            ' GetFLWidth; a thickness of 0 skips the girder.
            Dim walwidth As Integer = Me.GetWallPlyByFid(walfno, walfid)
            If walwidth = 0 Then
                Continue For
            End If
            Dim obj As CadLib.GraphicsBlock = Me.CadObj.GetObjValue(mfno, mfid)
            If TypeOf obj Is CadLib.PolyLineBlock Then
                Dim extendps(1) As CadLib.PointDouble
                ' The new and old extended points are built the same way from the opening's two
                ' points, so an untouched end matches its old point exactly.
                extendps(0) = Func.ComponentMath.GetExtendPt(DirectCast(obj, CadLib.PolyLineBlock).ps(1), DirectCast(obj, CadLib.PolyLineBlock).ps(0), ljulirel)
                extendps(1) = Func.ComponentMath.GetExtendPt(DirectCast(obj, CadLib.PolyLineBlock).ps(0), DirectCast(obj, CadLib.PolyLineBlock).ps(1), ljulirel)
                Dim orgextendps(1) As CadLib.PointDouble
                orgextendps(0) = Func.ComponentMath.GetExtendPt(DirectCast(obj, CadLib.PolyLineBlock).ps(1), DirectCast(obj, CadLib.PolyLineBlock).ps(0), oldValue)
                orgextendps(1) = Func.ComponentMath.GetExtendPt(DirectCast(obj, CadLib.PolyLineBlock).ps(0), DirectCast(obj, CadLib.PolyLineBlock).ps(1), oldValue)

                Dim lineobj As CadLib.GraphicsBlock = Me.CadObj.GetObjValue(mcno, mfids(i))
                Dim pt1 As New CadLib.PointDouble, pt2 As New CadLib.PointDouble
                lineobj.GetBegEndPoint(pt1, pt2)
                Dim PtCount As Integer = 0
                ' PtCount is a two-bit flag: 1 means the first old end was found on the girder, 2
                ' means the second, and 3 means both.
                If Func.ComponentMath.IsSamePoint(pt1, orgextendps(0)) OrElse Func.ComponentMath.IsSamePoint(pt2, orgextendps(0)) Then
                    PtCount += 1
                End If
                If Func.ComponentMath.IsSamePoint(pt1, orgextendps(1)) OrElse Func.ComponentMath.IsSamePoint(pt2, orgextendps(1)) Then
                    PtCount += 2
                End If
                ' With only the first end at its old extension, the second end keeps the girder's
                ' current point and the first moves. For example, if pt1 matches, extendps(1)
                ' becomes pt2.
                If PtCount = 1 Then
                    If Func.ComponentMath.IsSamePoint(pt1, orgextendps(0)) Then
                        extendps(1) = pt2
                    Else
                        extendps(1) = pt1
                    End If
                ElseIf PtCount = 2 Then
                    If Func.ComponentMath.IsSamePoint(pt1, orgextendps(1)) Then
                        extendps(0) = pt2
                    Else
                        extendps(0) = pt1
                    End If
                ElseIf PtCount = 3 Then
                    ' When both ends sit at their old extensions, both take the new extended
                    ' points.
                    extendps(0) = extendps(0)
                    extendps(1) = extendps(1)
                ElseIf PtCount = 0 Then
                    Continue For
                End If
                Dim ps As CadLib.PointDouble() = Nothing
                Dim ps1 As CadLib.PointDouble() = Nothing
                ' The outline is rebuilt as a band of half the wall thickness on each side and
                ' written back to the same id with EditL.
                Func.GraphySizeClass.GetGirderPs(extendps(0), extendps(1), walwidth / 2, ps, ps1)
                Me.EditL(ps, ps1, mcno, mfids(i), type)
            Else
                ' Arc girders follow the same rule, but the old and new lengths are turned into
                ' angles and the end points are placed on the circle at start minus angle and end
                ' plus angle.
                Dim angle As Double = GetArcAngleByLength(Func.ComponentMath.GetRadiusByMbr(CType(obj, CadLib.ArcBlock).DblMbr), ljulirel)
                Dim origin As CadLib.PointDouble = Func.ComponentMath.GetOriginPtByMbr(obj.DblMbr)
                Dim Raduis As Double = Func.ComponentMath.GetRadiusByMbr(obj.DblMbr)
                Dim startangle As Double = 360 - CType(obj, CadLib.ArcBlock).EndAng
                Dim endangle As Double = 360 - CType(obj, CadLib.ArcBlock).StartAng
                Dim extendps(1) As CadLib.PointDouble
                extendps(0) = Func.ComponentMath.GetExtendPt(origin, startangle - angle, Raduis)
                extendps(1) = Func.ComponentMath.GetExtendPt(origin, endangle + angle, Raduis)
                Dim orgextendps(1) As CadLib.PointDouble
                angle = GetArcAngleByLength(Func.ComponentMath.GetRadiusByMbr(CType(obj, CadLib.ArcBlock).DblMbr), oldValue)
                orgextendps(0) = Func.ComponentMath.GetExtendPt(origin, startangle - angle, Raduis)
                orgextendps(1) = Func.ComponentMath.GetExtendPt(origin, endangle + angle, Raduis)

                Dim lineobj As CadLib.GraphicsBlock = Me.CadObj.GetObjValue(mcno, mfids(i))
                Dim pt1 As New CadLib.PointDouble, pt2 As New CadLib.PointDouble
                lineobj.GetBegEndPoint(pt1, pt2)
                Dim PtCount As Integer = 0
                If Func.ComponentMath.IsSamePoint(pt1, orgextendps(0)) OrElse Func.ComponentMath.IsSamePoint(pt2, orgextendps(0)) Then
                    PtCount += 1
                End If
                If Func.ComponentMath.IsSamePoint(pt1, orgextendps(1)) OrElse Func.ComponentMath.IsSamePoint(pt2, orgextendps(1)) Then
                    PtCount += 2
                End If
                If PtCount = 1 Then
                    If Func.ComponentMath.IsSamePoint(pt1, orgextendps(0)) Then
                        extendps(1) = pt2
                    Else
                        extendps(1) = pt1
                    End If
                ElseIf PtCount = 2 Then
                    If Func.ComponentMath.IsSamePoint(pt1, orgextendps(1)) Then
                        extendps(0) = pt2
                    Else
                        extendps(0) = pt1
                    End If
                ElseIf PtCount = 3 Then
                    extendps(0) = extendps(0)
                    extendps(1) = extendps(1)
                ElseIf PtCount = 0 Then
                    Continue For
                End If
                ' The chosen end points are converted back to angles about the arc centre before
                ' EditArcL rewrites the girder.
                startangle = Func.ComponentMath.GetLineAngle(extendps(0), origin)
                endangle = Func.ComponentMath.GetLineAngle(extendps(1), origin)
                EditArcL(origin, Raduis, startangle, endangle, walwidth / 2, mcno, mfids(i), type)
            End If
        Next
    End Sub

    Private Sub SetInitState()
        ' Resizes and fills the class-level CNOArry; LeftClick uses its own local array of the
        ' same name.
        ReDim Me.CNOArry(2)
        CNOArry(0) = Me.GetRealCNO(DoorClass.MCNO)
        CNOArry(1) = Me.GetRealCNO(DoorClass.MCNO1)
        CNOArry(2) = Me.GetRealCNO(DoorClass.MFCNO)
        ' Point selection is limited to the three opening layers, so only openings can be picked.
        CadObj.SetTool(CadLib.ToolInfo.PointSelect, CNOArry, True)
        CadObj.SetTipInfo(CadLib.TipType.Normal, "请选择门窗洞", "")
        CadObj.SetCursor(CadLib.CursorType.Default)
        CadObj.ResetTracePS()
        CadObj.Repaint()
        ' The selection is cleared last, so this call also discards any picks made before it.
        CadObj.ClearSelected(True)
    End Sub

    ''' <summary>
    ''' Finds the wall containing opening dfid. It searches the QCNO wall layer inside the opening's
    ''' bounding box and returns the first wall that WallContainDoor accepts. wfno is set once the
    ''' opening exists; when no wall matches, wfid keeps its incoming value.
    ''' </summary>
    Private Sub GetDoortoWallFid(ByVal dfid As Integer, ByRef wfno As Integer, ByRef wfid As Integer)
        Dim Graphy As CadLib.GraphicsBlock = Me.CadObj.GetObjValue(Me.GetRealCNO(DoorClass.MCNO), dfid)
        If Graphy Is Nothing Then
            Return
        End If
        Dim mbr As New CadLib.MBRVar
        Func.LayerObjectClass.GetMbrValue(Graphy, mbr)
        Dim fids() As Integer = Nothing
        wfno = GetRealCNO(WallClass.QCNO)
        Me.CadObj.GetLayerObj(wfno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids, True)
        If fids Is Nothing Then
            Return
        End If
        For i As Integer = 0 To fids.Length - 1
            Dim wallgraphy As CadLib.GraphicsBlock = Me.CadObj.GetObjValue(wfno, fids(i))
            If wallgraphy Is Nothing Then
                Continue For
            End If

            If Func.LayerObjectClass.WallContainDoor(wallgraphy, Graphy) Then
                wfid = fids(i)
                Return
            End If
        Next
    End Sub

End Class
