' Runs an interactive command that makes an offset copy of one edge of a board-edge component and
' rebuilds the component around it. At step 0 a left click picks the edge. At step 1 the offset
' distance is taken either as typed text or as the distance between two clicks. At step 2 a click
' picks the side, and each stored edge is then offset and written back. Stepcount, stepCounts,
' OffLength and the index-aligned SelectObjs/selectfids arrays carry state between clicks, and
' SetInitState returns all of them to step 0. Straight edges go through GetLineBoardObj and every
' other edge through GetArcBoardObj, after which EditBoard copies the parameter item, replaces the
' graphics and moves the label.
Imports CadLib
Imports Func
Imports System.Math
Public Class OffBoarddClass
    Inherits BoardClass
    ''' <summary>
    ''' Offset distance set at step 1, either parsed from typed text or measured between two clicks.
    ''' Both offset builders read it at step 2.
    ''' </summary>
    Private OffLength As Double = 0
    ''' <summary>
    ''' Pieces picked at step 0, kept index-aligned with selectfids. Both arrays are Nothing until a
    ''' pick succeeds, and SetInitState clears them.
    ''' </summary>
    Private SelectObjs() As GraphicsBlock = Nothing
    ''' <summary>
    ''' Component id for the entry of SelectObjs at the same index. It is used to reread the whole
    ''' component and to write the rebuilt one back.
    ''' </summary>
    Private selectfids As Integer() = Nothing
    ''' <summary>
    ''' Phase of the command: 0 while picking, 1 while waiting for the distance, 2 while waiting for
    ''' the side click.
    ''' </summary>
    Private Stepcount As Integer = 0
    ''' <summary>
    ''' Counts clicks inside step 1: it is 0 before the first distance point and 1 after it, so the
    ''' next click is the one that measures.
    ''' </summary>
    Private stepCounts As Integer = 0
    Public Overrides Sub Init()
        SetInitState()
    End Sub
    Public Overrides Sub TextEnter(Value1 As String, Value2 As String)
        ' A typed distance is taken only at step 1 and ends that step at once, even after one of
        ' the two distance clicks. Text that is not a number is ignored.
        If Stepcount = 1 Then
            If Not IsNumeric(Value1) Then Exit Sub
            Stepcount = 2
            OffLength = CDbl(Value1)
            CadObj.SetTipInfo(TipType.Session, "请选择方向", "")
            CadObj.SetTool(ToolInfo.DrawLineParal, Nothing, True)
            CadObj.Repaint(1)
        End If
    End Sub

    ''' <summary>
    ''' Any key press abandons the command through ResetState, whatever step it is at.
    ''' </summary>
    Public Overrides Sub KeyPress(key As Integer)
        ResetState()
    End Sub
    ''' <summary>
    ''' A right click is routed through KeyPress, so it resets exactly like a key.
    ''' </summary>
    Public Overrides Sub RightClick(X As Integer, Y As Integer, ByRef ret As Boolean)
        ''判断右键，重置状态
        KeyPress(0)
    End Sub
    Public Overrides Sub LeftClick(X As Integer, Y As Integer, ByRef ret As Boolean)
        ' Step 0: only the first selected id and the first traced point are used, so a
        ' multi-selection still yields at most one picked piece.
        If Stepcount = 0 Then
            CadObj.GetSelectedObj()
            If CadObj.SelectFid Is Nothing = False Then
                If CadObj.SelectFid.Length = 0 Then
                    Return
                End If
                ' The click point is handed on so that GetPartObj can pick the piece of the
                ' component that was clicked, not the whole component.
                GetSelectObj(RealPBCNO, CadObj.SelectFid(0), CadObj.TraceReal(0))
                ' Traced points and the selection are cleared before step 1, so the points read
                ' there come from the distance clicks rather than from this picking click.
                CadObj.ResetTracePS()
                CadObj.ClearSelected(True)
                CadObj.Repaint(1)
                ' If no piece was found, the command stays at step 0 and waits for another pick.
                If SelectObjs Is Nothing Then Return
                CadObj.SetTipInfo(TipType.Value, "请选择偏移的距离", "0")
                CadObj.SetTool(ToolInfo.DrawLeng, Nothing, True)
                Stepcount = 1
            End If
        ElseIf Stepcount = 1 Then
            ' The first distance click only moves the prompt on. Its point is read back from
            ' TraceReal(0) when the second click arrives.
            If stepCounts = 0 Then
                CadObj.SetTipInfo(TipType.Session, "下一点", "")
                stepCounts = 1
            Else
                Stepcount = 2
                ' The distance between the two traced points becomes the offset. Only a typed
                ' value can end step 1 after a single click.
                OffLength = CalcDistance(CadObj.TraceReal(0), CadObj.TraceReal(1))
                CadObj.SetTipInfo(TipType.Session, "请选择方向", "")
                CadObj.SetTool(ToolInfo.DrawLineParal, Nothing, True)
            End If
        ElseIf Stepcount = 2 Then
            ' Step 2: the click point TraceReal(0) is the side marker passed to the builders for
            ' every stored piece.
            CadObj.NewStep()
            ' SelectObjs cannot be Nothing here, because step 1 is only entered after it has been
            ' filled.
            For I As Integer = 0 To SelectObjs.Length - 1
                Dim reObj As UnionBlock = Nothing
                ' An entry is skipped without touching the drawing in two cases. One is a False
                ' result, meaning the component is missing or is not a UnionBlock. The other is a
                ' Nothing result, meaning no member was collected.
                If GetOffBoardObj(RealPBCNO, selectfids(I), SelectObjs(I), CadObj.TraceReal(0), reObj) = False Then
                    Continue For
                End If
                If reObj Is Nothing Then
                    Continue For
                End If
                EditBoard(reObj, RealPBCNO, selectfids(I))
            Next
            ' Going back to step 0 lets the command be repeated on another edge without restarting
            ' it.
            SetInitState()
            CadObj.Repaint(1)
        End If
    End Sub
    ''' <summary>
    ''' 获取选择的偏移的对象
    ''' </summary>
    ''' <param name="fno"></param>
    ''' <param name="fid"></param>
    ''' <param name="pt"></param>
    ''' <remarks></remarks>
    Private Sub GetSelectObj(ByVal fno As Integer, ByVal fid As Integer, ByVal pt As PointDouble)
        ' The whole component must exist. Otherwise nothing is appended and LeftClick stays at
        ' step 0.
        Dim selectObj As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If selectObj Is Nothing Then
            Return
        End If
        Dim reObj As GraphicsBlock = Nothing
        ' Only a non-Nothing piece from GetPartObj is stored; the id stored with it is the whole
        ' component's id.
        GetPartObj(fno, fid, pt, reObj)
        If reObj Is Nothing = False Then
            If SelectObjs Is Nothing Then
                ' The first pick creates both arrays with one slot each.
                ReDim selectfids(0), SelectObjs(0)
            Else
                ' Both arrays grow by one slot in the same statement, so index i in SelectObjs and
                ' selectfids keeps naming the same pick.
                ReDim Preserve SelectObjs(SelectObjs.Length), selectfids(selectfids.Length)
            End If
            SelectObjs(SelectObjs.Length - 1) = reObj
            selectfids(selectfids.Length - 1) = fid
        End If
    End Sub
    ''' <summary>
    ''' 获取板边线偏移的对象
    ''' </summary>
    ''' <param name="selectObj">选择的板边线对象</param>
    ''' <param name="reObj">返回的偏移对象</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetOffBoardObj(fno As Integer, fid As Integer, selectObj As GraphicsBlock, pt As PointDouble, ByRef reObj As UnionBlock) As Boolean
        If selectObj Is Nothing Then
            Return False
        End If
        ' Pieces that are PolyLineBlock are treated as straight lines. Any other piece goes to the
        ' arc builder, which casts it to ArcBlock.
        If TypeOf selectObj Is PolyLineBlock Then
            Return GetLineBoardObj(fno, fid, selectObj, pt, reObj)
        Else
            Return GetArcBoardObj(fno, fid, selectObj, pt, reObj)
        End If
    End Function
    ''' <summary>
    ''' 获取圆弧的偏移对象
    ''' </summary>
    ''' <param name="fno"></param>
    ''' <param name="fid"></param>
    ''' <param name="selectObj"></param>
    ''' <param name="pt"></param>
    ''' <param name="reObj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetArcBoardObj(fno As Integer, fid As Integer, selectObj As GraphicsBlock, pt As PointDouble, ByRef reObj As UnionBlock) As Boolean
        ''获取偏移后的半径，起点，末点
        reObj = Nothing
        If selectObj Is Nothing Then
            Return False
        End If
        ' Centre and radius both come from the piece's bounding rectangle DblMbr, not from fields
        ' of the arc.
        Dim CirCP As PointDouble = GetOriginPtByMbr(selectObj.DblMbr)
        Dim Radius As Double = GetRadiusByMbr(selectObj.DblMbr)
        ' The stored angles are mirrored as 360 minus the angle and swapped, so start stays below
        ' end. For example, StartAng 30 and EndAng 90 become 270 and 330. sp and Ep are the arc's
        ' end points on the old radius and identify the neighbouring edges below.
        Dim StartAng As Double = 360 - CType(selectObj, ArcBlock).EndAng
        Dim EndAng As Double = 360 - CType(selectObj, ArcBlock).StartAng
        Dim sp As PointDouble = GetExtendPt(CirCP, StartAng, Radius)
        Dim Ep As PointDouble = GetExtendPt(CirCP, EndAng, Radius)
        ' The side click is compared with the radius: a click inside the circle shrinks the arc,
        ' and a click on or outside it grows the arc.
        Dim Len As Double = CalcDistance(CirCP, pt)
        '偏移线的弧
        Dim OffobjGra As GraphicsBlock = Nothing
        Dim OffradOutWord As Double = 0
        ' Example: with radius 100 and OffLength 20, a click 60 from the centre gives 80 and a
        ' click 150 away gives 120. With OffLength 150, an inside click gives Abs(100 - 150) = 50.
        If Len < Radius Then
            OffradOutWord = Abs(Radius - OffLength)
        Else
            OffradOutWord = Radius + OffLength
        End If
        OffobjGra = ConstructGraphy(CirCP, OffradOutWord, StartAng, EndAng)
        Dim osp, oep As PointDouble

        ' osp and oep lie at the same angles as sp and Ep but on the new radius. They are where
        ' connecting lines and the rebuilt arc end.
        osp = GetExtendPt(CirCP, StartAng, OffradOutWord)
        oep = GetExtendPt(CirCP, EndAng, OffradOutWord)
        Dim pts() As PointDouble = Nothing
        ' The whole component is reread by id, because the rebuild works on all its members. Only
        ' a UnionBlock can be rebuilt; anything else returns False.
        Dim objValue As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If objValue Is Nothing Then Return False
        Dim ptstart, ptend As PointDouble
        If TypeOf objValue Is UnionBlock Then
            Dim uni As UnionBlock = objValue
            ' The members are walked from 1 to Count, and reObj is built from scratch. Members
            ' touching neither arc end are copied unchanged, and the original arc is left out.
            ' Line members touching an arc end are either kept and joined by a connector or cut to
            ' the new circle.
            For i As Integer = 1 To uni.data.Count
                Dim tempGra As GraphicsBlock = uni.data(i)
                tempGra.GetBegEndPoint(ptstart, ptend)
                ' The original arc, recognised by its two end points in this order, is left out so
                ' the offset arc can take its place.
                If IsSamePoint(ptstart, sp) AndAlso IsSamePoint(ptend, Ep) Then Continue For
                Dim pttemp As PointDouble
                ' An edge whose start lies on either arc end is handled here, and ptend is its far
                ' end.
                If IsSamePoint(sp, ptstart) = True Or IsSamePoint(Ep, ptstart) = True Then  ''板边线的起点在偏移弧的起点或终点上
                    ' A non-line member touching an arc end has no branch here and is dropped from
                    ' reObj.
                    If TypeOf uni.data(i) Is PolyLineBlock Then    ''板边线只考虑直线
                        ' pttemp is where this edge, taken from its far end, meets the circle of
                        ' the new radius. IsPtDblNothing marks that no such point was found.
                        pttemp = GetArcLinePt(ptend, 0, CirCP, OffradOutWord, ptstart)
                        If IsPtDblNothing(pttemp) Then     ''板边线没有和偏移的弧相交
                            ''添加
                            If IsSamePoint(sp, ptstart) Then   ''板边线的起点和偏移弧的起点重合
                                If reObj Is Nothing Then
                                    reObj = New UnionBlock
                                    reObj.data.Add(tempGra)
                                    tempGra = ConstructGraphy(sp, osp)
                                    reObj.data.Add(tempGra)
                                Else
                                    reObj.data.Add(tempGra)
                                    tempGra = ConstructGraphy(sp, osp)
                                    reObj.data.Add(tempGra)
                                End If
                                '获取偏移弧的点
                                If pts Is Nothing Then
                                    ReDim pts(0)
                                    pts(0) = osp
                                Else
                                    ReDim Preserve pts(1)
                                    pts(1) = osp
                                    ' Here osp arrives second, so the arc runs from pts(1) to
                                    ' pts(0). That is the offset start to the offset end, the same
                                    ' order as StartAng to EndAng.
                                    Dim angleend As Double = GetLineAngle(pts(1), CirCP)
                                    Dim anglestart As Double = GetLineAngle(pts(0), CirCP)
                                    tempGra = ConstructGraphy(CirCP, OffradOutWord, angleend, anglestart)
                                    '添加
                                    If reObj Is Nothing Then
                                        reObj = New UnionBlock
                                        reObj.data.Add(tempGra)
                                    Else
                                        reObj.data.Add(tempGra)
                                    End If
                                End If
                            Else   ''板边线的起点和偏移弧的终点重合
                                If reObj Is Nothing Then
                                    reObj = New UnionBlock
                                    reObj.data.Add(tempGra)
                                    tempGra = ConstructGraphy(Ep, oep)
                                    reObj.data.Add(tempGra)
                                Else
                                    reObj.data.Add(tempGra)
                                    tempGra = ConstructGraphy(Ep, oep)
                                    reObj.data.Add(tempGra)
                                End If
                                '获取偏移弧的点
                                If pts Is Nothing Then
                                    ReDim pts(0)
                                    pts(0) = oep
                                Else
                                    ReDim Preserve pts(1)
                                    pts(1) = oep
                                    ' Here oep arrives second, so pts(0) is the start-side point
                                    ' and the arc runs from pts(0) to pts(1), keeping the
                                    ' start-to-end order.
                                    Dim anglestart As Double = GetLineAngle(pts(0), CirCP)
                                    Dim angleend As Double = GetLineAngle(pts(1), CirCP)
                                    tempGra = ConstructGraphy(CirCP, OffradOutWord, anglestart, angleend)
                                    '添加
                                    If reObj Is Nothing Then
                                        reObj = New UnionBlock
                                        reObj.data.Add(tempGra)
                                    Else
                                        reObj.data.Add(tempGra)
                                    End If
                                End If
                            End If
                        Else    ''板边线和偏移的弧有相交点
                            ' With a meeting point, the point itself becomes an arc end, so the
                            ' arc is cut or extended to the edge instead of being joined by a
                            ' connector.
                            If pts Is Nothing Then
                                ReDim pts(0)
                                pts(0) = pttemp
                            Else
                                ReDim Preserve pts(1)
                                pts(1) = pttemp
                                Dim anglestart, angleend As Double
                                anglestart = 0 : angleend = 0
                                '获取偏移弧的点
                                If IsSamePoint(sp, ptstart) Then
                                    anglestart = GetLineAngle(pts(1), CirCP)
                                    angleend = GetLineAngle(pts(0), CirCP)
                                Else
                                    anglestart = GetLineAngle(pts(0), CirCP)
                                    angleend = GetLineAngle(pts(1), CirCP)
                                End If
                                tempGra = ConstructGraphy(CirCP, OffradOutWord, anglestart, angleend)
                                '添加
                                If reObj Is Nothing Then
                                    reObj = New UnionBlock
                                    reObj.data.Add(tempGra)
                                Else
                                    reObj.data.Add(tempGra)
                                End If
                            End If
                            '添加板边线
                            If IsSamePoint(ptend, pttemp) Then Continue For
                            tempGra = ConstructGraphy(ptend, pttemp)
                            '添加
                            If reObj Is Nothing Then
                                reObj = New UnionBlock
                                reObj.data.Add(tempGra)
                            Else
                                reObj.data.Add(tempGra)
                            End If
                        End If
                    End If
                ElseIf IsSamePoint(sp, ptend) = True Or IsSamePoint(Ep, ptend) = True Then  ''板边线的终点在偏移弧的起点或终点上
                    If TypeOf uni.data(i) Is PolyLineBlock Then
                        pttemp = GetArcLinePt(ptstart, 0, CirCP, OffradOutWord, ptend)
                        If IsPtDblNothing(pttemp) Then     ''板边线没有和偏移的弧相交
                            ''添加
                            If IsSamePoint(sp, ptend) Then   ''板边线的终点和偏移弧的起点重合
                                If reObj Is Nothing Then
                                    reObj = New UnionBlock
                                    reObj.data.Add(tempGra)
                                    tempGra = ConstructGraphy(sp, osp)
                                    reObj.data.Add(tempGra)
                                Else
                                    reObj.data.Add(tempGra)
                                    tempGra = ConstructGraphy(sp, osp)
                                    reObj.data.Add(tempGra)
                                End If
                                '获取偏移弧的点
                                If pts Is Nothing Then
                                    ReDim pts(0)
                                    pts(0) = osp
                                Else
                                    ReDim Preserve pts(1)
                                    pts(1) = osp
                                    Dim angleend As Double = GetLineAngle(pts(1), CirCP)
                                    Dim anglestart As Double = GetLineAngle(pts(0), CirCP)
                                    tempGra = ConstructGraphy(CirCP, OffradOutWord, angleend, anglestart)
                                    '添加
                                    If reObj Is Nothing Then
                                        reObj = New UnionBlock
                                        reObj.data.Add(tempGra)
                                    Else
                                        reObj.data.Add(tempGra)
                                    End If
                                End If
                            Else   ''板边线的终点和偏移弧的终点重合
                                If reObj Is Nothing Then
                                    reObj = New UnionBlock
                                    reObj.data.Add(tempGra)
                                    tempGra = ConstructGraphy(Ep, oep)
                                    reObj.data.Add(tempGra)
                                Else
                                    reObj.data.Add(tempGra)
                                    tempGra = ConstructGraphy(Ep, oep)
                                    reObj.data.Add(tempGra)
                                End If
                                '获取偏移弧的点
                                If pts Is Nothing Then
                                    ReDim pts(0)
                                    pts(0) = oep
                                Else
                                    ReDim Preserve pts(1)
                                    pts(1) = oep
                                    Dim anglestart As Double = GetLineAngle(pts(0), CirCP)
                                    Dim angleend As Double = GetLineAngle(pts(1), CirCP)
                                    tempGra = ConstructGraphy(CirCP, OffradOutWord, anglestart, angleend)
                                    '添加
                                    If reObj Is Nothing Then
                                        reObj = New UnionBlock
                                        reObj.data.Add(tempGra)
                                    Else
                                        reObj.data.Add(tempGra)
                                    End If
                                End If
                            End If
                        Else    ''板边线和偏移的弧有相交点
                            If pts Is Nothing Then
                                ReDim pts(0)
                                pts(0) = pttemp
                            Else
                                ReDim Preserve pts(1)
                                pts(1) = pttemp

                                Dim anglestart, angleend As Double
                                anglestart = 0 : angleend = 0
                                '获取偏移弧的点
                                If IsSamePoint(sp, ptend) Then
                                    anglestart = GetLineAngle(pts(1), CirCP)
                                    angleend = GetLineAngle(pts(0), CirCP)
                                Else
                                    anglestart = GetLineAngle(pts(0), CirCP)
                                    angleend = GetLineAngle(pts(1), CirCP)
                                End If
                                tempGra = ConstructGraphy(CirCP, OffradOutWord, anglestart, angleend)
                                '添加
                                If reObj Is Nothing Then
                                    reObj = New UnionBlock
                                    reObj.data.Add(tempGra)
                                Else
                                    reObj.data.Add(tempGra)
                                End If
                            End If
                            '添加板边线
                            If IsSamePoint(ptstart, pttemp) Then Continue For
                            tempGra = ConstructGraphy(ptstart, pttemp)
                            '添加
                            If reObj Is Nothing Then
                                reObj = New UnionBlock
                                reObj.data.Add(tempGra)
                            Else
                                reObj.data.Add(tempGra)
                            End If
                        End If
                    End If
                Else
                    ' Members touching neither arc end pass through unchanged.
                    If reObj Is Nothing Then
                        reObj = New UnionBlock
                        reObj.data.Add(tempGra)
                    Else
                        reObj.data.Add(tempGra)
                    End If
                End If
            Next
        Else
            Return False
        End If
        ' True is returned even when reObj is still Nothing; LeftClick checks for that separately.
        Return True
    End Function
    ''' <summary>
    ''' 获取直线的偏移对象
    ''' </summary>
    ''' <param name="fno"></param>
    ''' <param name="fid"></param>
    ''' <param name="selectObj"></param>
    ''' <param name="pt"></param>
    ''' <param name="reObj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetLineBoardObj(fno As Integer, fid As Integer, selectObj As GraphicsBlock, pt As PointDouble, ByRef reObj As UnionBlock) As Boolean
        reObj = Nothing
        If selectObj Is Nothing Then
            Return False
        End If
        Dim SP, EP As PointDouble
        ' SP and EP are the selected line's end points. They identify the neighbouring edges
        ' below.
        selectObj.GetBegEndPoint(SP, EP)
        Dim SPOffset, EPOffset As PointDouble
        SPOffset = New PointDouble : EPOffset = New PointDouble
        ' The side click pt goes into EnsurEddyAngle, and its result is turned by 90 degrees to
        ' give the offset direction. The side the copy lands on therefore follows pt.
        Dim angle As Double = EnsurEddyAngle(SP, EP, pt)
        angle += 90.0#
        ' Both ends move the same distance along the same angle. The resulting tempobj is used
        ' only to find where neighbours meet the offset line.
        SPOffset = GetExtendPt(SP, angle, OffLength)
        EPOffset = GetExtendPt(EP, angle, OffLength)
        Dim tempobj As GraphicsBlock = ConstructGraphy(SPOffset, EPOffset)
        Dim pts() As PointDouble = Nothing
        ' The whole component is reread by id. Only a UnionBlock can be rebuilt; anything else
        ' returns False.
        Dim objValue As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If objValue Is Nothing Then Return False
        Dim ptstart, ptend As PointDouble
        If TypeOf objValue Is UnionBlock Then
            Dim uni As UnionBlock = objValue
            For i As Integer = 1 To uni.data.Count
                Dim tempGra As GraphicsBlock = uni.data(i)
                tempGra.GetBegEndPoint(ptstart, ptend)
                ' The original line, matched by both end points in stored order, is left out so
                ' the offset line replaces it.
                If IsSamePoint(ptstart, SP) AndAlso IsSamePoint(ptend, EP) Then Continue For
                Dim pttemp As PointDouble
                ' An edge whose start lies on either end of the selected line is handled here, and
                ' ptend is its far end.
                If IsSamePoint(SP, ptstart) = True Or IsSamePoint(EP, ptstart) = True Then         ''板边线的起点在偏移线的起点或终点上
                    ' A non-line member touching a line end has no branch here and is dropped from
                    ' reObj.
                    If TypeOf uni.data(i) Is PolyLineBlock Then    ''板边线只考虑直线
                        ' pttemp is where the offset line and this edge meet. IsPtDblNothing marks
                        ' that no meeting point was found.
                        pttemp = GetTowGraphyPt(tempobj, tempGra)
                        If IsPtDblNothing(pttemp) Then     ''板边线没有和偏移的线相交
                            ''添加
                            If IsSamePoint(SP, ptstart) Then   ''板边线的起点和偏移线的起点重合
                                If reObj Is Nothing Then
                                    reObj = New UnionBlock
                                    reObj.data.Add(tempGra)
                                    tempGra = ConstructGraphy(SP, SPOffset)
                                    reObj.data.Add(tempGra)
                                Else
                                    reObj.data.Add(tempGra)
                                    tempGra = ConstructGraphy(SP, SPOffset)
                                    reObj.data.Add(tempGra)
                                End If
                                '获取偏移线的点
                                If pts Is Nothing Then
                                    ReDim pts(0)
                                    pts(0) = SPOffset
                                Else
                                    ReDim Preserve pts(1)
                                    pts(1) = SPOffset
                                    '添加
                                    tempGra = ConstructGraphy(pts(0), pts(1))
                                    If reObj Is Nothing Then
                                        reObj = New UnionBlock
                                        reObj.data.Add(tempGra)
                                    Else
                                        reObj.data.Add(tempGra)
                                    End If
                                End If
                            Else   ''板边线的起点和偏移线的终点重合
                                If reObj Is Nothing Then
                                    reObj = New UnionBlock
                                    reObj.data.Add(tempGra)
                                    tempGra = ConstructGraphy(EP, EPOffset)
                                    reObj.data.Add(tempGra)
                                Else
                                    reObj.data.Add(tempGra)
                                    tempGra = ConstructGraphy(EP, EPOffset)
                                    reObj.data.Add(tempGra)
                                End If
                                '获取偏移线的点
                                If pts Is Nothing Then
                                    ReDim pts(0)
                                    pts(0) = EPOffset
                                Else
                                    ReDim Preserve pts(1)
                                    pts(1) = EPOffset
                                    '添加
                                    tempGra = ConstructGraphy(pts(0), pts(1))
                                    If reObj Is Nothing Then
                                        reObj = New UnionBlock
                                        reObj.data.Add(tempGra)
                                    Else
                                        reObj.data.Add(tempGra)
                                    End If
                                End If
                            End If
                        Else    ''板边线和偏移的线有相交点
                            ' A meeting point becomes an end of the offset line directly, so the
                            ' line is cut or extended to that neighbour.
                            If pts Is Nothing Then
                                ReDim pts(0)
                                pts(0) = pttemp
                            Else
                                ReDim Preserve pts(1)
                                pts(1) = pttemp
                                tempGra = ConstructGraphy(pts(0), pts(1))
                                If reObj Is Nothing Then
                                    reObj = New UnionBlock
                                    reObj.data.Add(tempGra)
                                Else
                                    reObj.data.Add(tempGra)
                                End If
                            End If
                            '添加板边线
                            If IsSamePoint(ptend, pttemp) Then Continue For
                            tempGra = ConstructGraphy(ptend, pttemp)
                            '添加
                            If reObj Is Nothing Then
                                reObj = New UnionBlock
                                reObj.data.Add(tempGra)
                            Else
                                reObj.data.Add(tempGra)
                            End If
                        End If
                    End If
                ElseIf IsSamePoint(SP, ptend) = True Or IsSamePoint(EP, ptend) = True Then   ''板边线的终点在偏移线的起点或终点上
                    If TypeOf uni.data(i) Is PolyLineBlock Then
                        pttemp = GetTowGraphyPt(tempobj, tempGra)
                        If IsPtDblNothing(pttemp) Then     ''板边线没有和偏移的线相交
                            ''添加
                            If IsSamePoint(SP, ptend) Then   ''板边线的终点和偏移线的起点重合
                                If reObj Is Nothing Then
                                    reObj = New UnionBlock
                                    reObj.data.Add(tempGra)
                                    tempGra = ConstructGraphy(SP, SPOffset)
                                    reObj.data.Add(tempGra)
                                Else
                                    reObj.data.Add(tempGra)
                                    tempGra = ConstructGraphy(SP, SPOffset)
                                    reObj.data.Add(tempGra)
                                End If
                                '获取偏移线的点
                                If pts Is Nothing Then
                                    ReDim pts(0)
                                    pts(0) = SPOffset
                                Else
                                    ReDim Preserve pts(1)
                                    pts(1) = SPOffset
                                    '添加
                                    tempGra = ConstructGraphy(pts(0), pts(1))
                                    If reObj Is Nothing Then
                                        reObj = New UnionBlock
                                        reObj.data.Add(tempGra)
                                    Else
                                        reObj.data.Add(tempGra)
                                    End If
                                End If
                            Else   ''板边线的终点和偏移线的终点重合
                                If reObj Is Nothing Then
                                    reObj = New UnionBlock
                                    reObj.data.Add(tempGra)
                                    tempGra = ConstructGraphy(EP, EPOffset)
                                    reObj.data.Add(tempGra)
                                Else
                                    reObj.data.Add(tempGra)
                                    tempGra = ConstructGraphy(EP, EPOffset)
                                    reObj.data.Add(tempGra)
                                End If
                                '获取偏移线的点
                                If pts Is Nothing Then
                                    ReDim pts(0)
                                    pts(0) = EPOffset
                                Else
                                    ReDim Preserve pts(1)
                                    pts(1) = EPOffset
                                    '添加
                                    tempGra = ConstructGraphy(pts(0), pts(1))
                                    If reObj Is Nothing Then
                                        reObj = New UnionBlock
                                        reObj.data.Add(tempGra)
                                    Else
                                        reObj.data.Add(tempGra)
                                    End If
                                End If
                            End If
                        Else    ''板边线和偏移的线有相交点
                            If pts Is Nothing Then
                                ReDim pts(0)
                                pts(0) = pttemp
                            Else
                                ReDim Preserve pts(1)
                                pts(1) = pttemp
                                tempGra = ConstructGraphy(pts(0), pts(1))
                                If reObj Is Nothing Then
                                    reObj = New UnionBlock
                                    reObj.data.Add(tempGra)
                                Else
                                    reObj.data.Add(tempGra)
                                End If
                            End If
                            '添加板边线
                            If IsSamePoint(ptstart, pttemp) Then Continue For
                            tempGra = ConstructGraphy(ptstart, pttemp)
                            '添加
                            If reObj Is Nothing Then
                                reObj = New UnionBlock
                                reObj.data.Add(tempGra)
                            Else
                                reObj.data.Add(tempGra)
                            End If
                        End If
                    End If
                Else
                    ' Members touching neither end of the selected line are copied unchanged.
                    If reObj Is Nothing Then
                        reObj = New UnionBlock
                        reObj.data.Add(tempGra)
                    Else
                        reObj.data.Add(tempGra)
                    End If
                End If
            Next
        Else
            Return False
        End If
        ' True is returned even when reObj is still Nothing; LeftClick skips such results.
        Return True
    End Function
    ''' <summary>
    ''' 编辑工艺
    ''' </summary>
    ''' <param name="boardobj"></param>
    ''' <param name="fno"></param>
    ''' <param name="fid"></param>
    ''' <remarks></remarks>
    Private Sub EditBoard(ByVal boardobj As GraphicsBlock, fno As Integer, fid As Integer)
        '编辑参数
        Dim lay_cpt_status_id As Integer = EditBoardParam(fno, fid)
        Dim offpts() As PointDouble
        Dim recTemp As New GraphyRec

        ''编辑图形
        CadObj.GetRecByfid(fno, fid, recTemp)
        recTemp.status = lay_cpt_status_id
        EditGraphy(boardobj, fno, fid, recTemp)
        offpts = Nothing
        ' The label position is derived from the new geometry's points, so the text follows the
        ' moved edge.
        LayerObjectClass.UnionTransPs(boardobj, offpts)
        Dim ptlab As PointDouble = GetLabLoction(offpts)
        ''编辑工艺字体
        EditFont(fno + 1, recTemp, CadObj, ptlab, ptlab)
    End Sub
    ''' <summary>
    ''' 编辑参数
    ''' </summary>
    ''' <param name="fno"></param>
    ''' <param name="fid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function EditBoardParam(ByVal fno As Integer, ByVal fid As Integer) As Integer
        Dim old_lay_cpt_status_id As Integer
        Dim type_id As Integer
        Dim sign As Integer
        Dim value1 As Integer
        Dim value2 As Integer

        Dim recTemp As New GraphyRec
        ' The component's current status is the key of its parameter item.
        CadObj.GetRecByfid(fno, fid, recTemp)
        old_lay_cpt_status_id = recTemp.status

        ' If no item exists for that key, 0 is returned and EditBoard stores 0 as the status.
        If LayParamClass.Getlay_cpt_itemIds(old_lay_cpt_status_id, type_id, sign, value1, value2) = False Then
            Return 0
        Else
            ' A copy is inserted under a new key, with the same type and values but sign set to 0.
            ' The existing item is not modified.
            old_lay_cpt_status_id = LayParamClass.GetLay_cpt_itemNextId       ''更新新的参数key
            LayParamClass.Insertlay_cpt_item(old_lay_cpt_status_id, type_id, 0, value1, value2) ''更新新的参数值

        End If
        ' The variable now holds the new key, not the old one.
        Return old_lay_cpt_status_id

    End Function
#Region "set"
    ''' <summary>
    ''' Called by Init and after each finished offset to return the command to step 0.
    ''' </summary>
    Private Sub SetInitState()
        ' The select tool gets a one-item list holding RealPBCNO, which limits picks to that.
        ReDim CNOArry(0)
        CNOArry(0) = RealPBCNO
        CadObj.SetTipInfo(TipType.Session, "请选择板边线构件", "")
        CadObj.SetStatusTip("请选择板边线构件")
        CadObj.SetTool(ToolInfo.SelectGraphyObj, CNOArry, True)
        CadObj.SetCursor(CursorType.Selection)
        CadObj.ResetTracePS()
        CadObj.ClearSelected(True)
        ' Both counters and both pick arrays are cleared, so the next LeftClick starts a fresh
        ' pick.
        Stepcount = 0
        stepCounts = 0
        SelectObjs = Nothing
        selectfids = Nothing
    End Sub
#End Region
End Class
