' Builds the slab bars of a straight stair run that meets a landing at its upper end, using two
' routines that share one pattern. Each routine analyses the bar specification across the run
' width, applies the layout start offset, and then loops once per bar. Even bars take the first
' analysed entry and odd bars the second. For each bar it traces points from the run into the
' landing solid, or to a landing girder found by GetCurveToSolidRemote, builds end nodes, and
' creates the bar through CalcNewRebar. The ByRef fbjArr keeps the points of one chosen bar and is
' shifted back along -moveVert once the loop ends.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports RebarEngine
Imports Func
Imports RebarFunc
Imports RevitCXConversionLib
Imports System.Math

Partial Public Class NewStairCalcClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Each bar starts near endXyz, one bar diameter down along the slope, and drops through the
    ''' run depth. It then rises along lineVert until it reaches the height z_tbWzGj inside the
    ''' landing, and from there anchors into the landing solid or a landing girder. The routine
    ''' exits without creating bars when AnalyzeRebarInfo fails.
    ''' </summary>
    Private Sub Arrange_New_stairRun_SDPBDJ(gjxx As String, gjName As String, style As String,
                                            startXyz As XYZ, endXyz As XYZ, stairRun As StairRunClass, para As StairCalcParaClass,
                                            NextLandClass As StairLandClass, ByRef fbjArr() As XYZ)
        '顺打平板底筋
        Dim remainReinInfo As RemainGjClass = Nothing
        Dim remainLen As Double = 0
        Dim reinCount As Integer = 0
        ' The same layoutMoveType feeds the bar analysis, the start offset, the formula text and
        ' the final fbjArr offset.
        Dim layoutMoveType As String = GetTDUpQBJL()
        Dim analyReinArr() As ReinInfoAnalyClass = Nothing

        ' The loop reads analyReinArr(i Mod 2), so when there is more than one bar it relies on
        ' this call returning at least two entries.
        If AnalyzeRebarInfo(tdbhc, gjxx, stairRun.tdWidth, layoutMoveType,
                         analyReinArr, remainLen, remainReinInfo, 2) = False Then Exit Sub

        ' The bar count comes from the first analysed entry only.
        reinCount = analyReinArr(0).gs
        ' Applied once before the loop; SetFbjArrOffset at the end is called with the opposite
        ' direction, -moveVert.
        Call SetTheStartOffset(startXyz, endXyz, para.moveVert, layoutMoveType)

        ' For example, a clear width of 1200 gives the text "净宽1200-" followed by layoutMoveType,
        ' "-" and JM, which is passed unchanged to every bar.
        Dim JsbzCalcStr As String = SetNumericalCalculationFormula(calcAccuracy,
                                      "净宽" &
                                      stairRun.tdWidth &
                                      "-" & layoutMoveType &
                                      "-" & analyReinArr(0).JM)

        ' Horizontal projection of the run direction; Z is dropped so that extensions into the
        ' landing stay level.
        Dim p16Xyz As New XYZ(para.lineVert.X, para.lineVert.Y, 0)
        Dim currentTPState As RebarHookOrientation = RebarHookOrientation.Left
        Dim currentBPState As RebarHookOrientation = RebarHookOrientation.Left
        ' Double.MaxValue means no bar has been chosen for fbjArr yet.
        Dim lastlength As Double = Double.MaxValue
        For i = 0 To reinCount - 1

            currentTPState = RebarHookOrientation.Left
            currentBPState = RebarHookOrientation.Left
            ' Alternates the bar entries, so i = 0, 1, 2, 3 uses entries 0, 1, 0, 1.
            Dim index As Integer = i Mod 2
            Dim reinInfoAnaly As ReinInfoAnalyClass = analyReinArr(index)
            Dim isAddTpHook = CheckIsAddHook(isHook, reinInfoAnaly.lb)

            '计算靠近休板梁钢筋起点
            Dim z_tbWzGj As Double = NextLandClass.maxZ - (NextLandClass.Height - ptbbhc - reinInfoAnaly.zj) / 304.8

            '按底筋计算直梯段底筋起点
            Dim startPt As XYZ = ThreeDCalcClass.GetExpendPt(endXyz, -XYZ.BasisZ, reinInfoAnaly.zj / para.SinValue / 304.8)
            ' Length along the slope, in mm. For example, StrudDeep 150, tdbhc 15, zj 10 and
            ' SinValue 0.5 give (150 - 30 - 10) / 0.5 = 220.
            Dim bjVertLen As Double = Round((stairRun.StrudDeep - 2 * tdbhc - reinInfoAnaly.zj) / para.SinValue)
            Dim endPt As XYZ = ThreeDCalcClass.GetExpendPt(startPt, -XYZ.BasisZ, bjVertLen / 304.8)
            '计算布筋偏移距离
            Dim offSetLen As Double = RemainGjClass.CalcLayoutMoveLen(i, reinCount, reinInfoAnaly.zj, remainLen, remainReinInfo)
            ' Lateral shift of this bar across the run width; dividing by 304.8 converts mm to
            ' Revit feet.
            Dim movedStartPt As XYZ = ThreeDCalcClass.GetExpendPt(startPt, para.moveVert, offSetLen / 304.8)
            movedStartPt = ThreeDCalcClass.GetExpendPt(movedStartPt, para.lineVert, tdbhc / para.SinValue / 304.8) '上面有个tdbhc！！！！！

            '上平伸长度
            Dim tpBcLen As Double = Round((z_tbWzGj - movedStartPt.Z) / para.CosValue * 304.8)
            ' tpBcLen is the distance along lineVert needed to climb from movedStartPt to
            ' z_tbWzGj. For example, a height gap of 0.4 ft with CosValue 0.8 gives 0.4 / 0.8 ×
            ' 304.8 = 152.4, rounded to 152 mm.
            Dim tpBjEndPt As XYZ = ThreeDCalcClass.GetExpendPt(movedStartPt, para.lineVert, tpBcLen / 304.8)
            '底平伸长度
            Dim bpBcLen As Double = Round((z_tbWzGj - endPt.Z) / para.CosValue * 304.8)
            Dim bpBjEndPt As XYZ = ThreeDCalcClass.GetExpendPt(endPt, para.lineVert, bpBcLen / 304.8)
            ' endPt was derived from the unshifted startPt, so the lateral offset is applied here
            ' as well.
            bpBjEndPt = ThreeDCalcClass.GetExpendPt(bpBjEndPt, para.moveVert, offSetLen / 304.8)

            '上平伸节点
            Dim UpperBeamNode As NodeCalcClass = Nothing
            '平板节点
            Dim tbNode As NodeCalcClass = Nothing
            '上平伸筋点
            Dim tpStartPt As XYZ
            Dim endReinPtArr() As XYZ = Nothing
            Dim tbReinendPt As XYZ = Nothing

            '如果平板伸入TB的高度小于TB-TP的高度
            If tpBcLen > 0 Then
                '锚入平板
                Dim bpExpendPt As XYZ = ThreeDCalcClass.GetExpendPt(tpBjEndPt, p16Xyz, NextLandClass.maxMbrLen * 10 / 304.8)
                ' The test segment reaches maxMbrLen × 10 mm horizontally beyond tpBjEndPt into
                ' the landing.
                Dim bpExpendLine_Test As Line = Line.CreateBound(bpExpendPt, tpBjEndPt)
                Dim bpClosedPt As XYZ = GraphicOperation.GetTheClosestIntersection(bpExpendLine_Test, NextLandClass.solid)
                ' Skips a bar whose extension misses the landing solid entirely, so no rebar is
                ' made for it.
                If ThreeDCalcClass.IsXYZDblNothing(bpClosedPt) = True Then Continue For
                tpStartPt = bpClosedPt
                '上平伸节点
                Dim UpperBeamPt As XYZ = Nothing
                Dim tpGirderInfo As GirderInfoClass = Nothing
                Dim StairLandingColl As Collection = GetStairLandingGirder(NextLandClass, TransformGraphy.XYToPointDouble(tpBjEndPt), TransformGraphy.XYToPointDouble(bpExpendPt))
                ' When a landing girder lies on the extension, the bar ends at the girder point
                ' and gets a girder anchorage node.
                If GetCurveToSolidRemote(StairLandingColl, Line.CreateBound(tpBjEndPt, bpExpendPt), tpGirderInfo, UpperBeamPt) = True Then

                    tpStartPt = UpperBeamPt
                    Dim tpMbrVec As XYZ = tpStartPt - tpBjEndPt
                    UpperBeamNode = Set_Node_AnchorUpperBeam_NoBend(tpStartPt, reinInfoAnaly, tpMbrVec, style, tpGirderInfo, isAddTpHook, False)

                    ' tbReinendPt becomes whichever is nearer to tpBjEndPt: the girder point or
                    ' the landing face.
                    If ThreeDCalcClass.CalcDistance(tpBjEndPt, tpStartPt) > ThreeDCalcClass.CalcDistance(tpBjEndPt, bpClosedPt) Then
                        tbReinendPt = bpClosedPt
                    Else
                        tbReinendPt = tpStartPt
                    End If
                Else

                    ' Without a girder, the end is pulled back from the landing face by ptbbhc mm
                    ' horizontally.
                    tpStartPt = ThreeDCalcClass.GetExpendPt(bpClosedPt, -p16Xyz, ptbbhc / 304.8)
                    tbReinendPt = tpStartPt
                End If
                ' A three-point bar runs from the shifted run start, to the bend at the target
                ' height, to the landing end.
                endReinPtArr = {movedStartPt, tpBjEndPt, tpStartPt}

                '设置平板节点吊齐
                tbNode = Set_Node_SDPBDJ_AnchorStairRun(movedStartPt, -para.lineVert, 0, reinInfoAnaly,
                                                        NextLandClass, style, isAddTpHook, 0)
                '设置上平伸节点吊齐
                Dim lastLen_UpperNode As Double = Round(ThreeDCalcClass.CalcDistance(tpBjEndPt, tbReinendPt))

                ' When JudgeLangShape is true, the bar with the shortest landing leg is kept;
                ' otherwise the longest is kept. On a tie, the earlier bar stays.
                If JudgeLangShape(NextLandClass) = True Then
                    If lastLen_UpperNode < lastlength Then
                        lastlength = lastLen_UpperNode
                        fbjArr = {bpBjEndPt, tbReinendPt}
                    End If
                Else
                    If lastLen_UpperNode > lastlength OrElse lastlength = Double.MaxValue Then
                        lastlength = lastLen_UpperNode
                        fbjArr = {bpBjEndPt, tbReinendPt}
                    End If
                End If

            Else

                '锚入平板
                Dim tpExpendPt As XYZ = ThreeDCalcClass.GetExpendPt(tpBjEndPt, p16Xyz, NextLandClass.maxMbrLen * 10 / 304.8)
                Dim tpExpendLine_Test As Line = Line.CreateBound(tpExpendPt, tpBjEndPt)

                ' The intersections are ordered along the test line; an entry and an exit are both
                ' needed, or the bar is skipped.
                Dim tpClosedPtArr As List(Of XYZ) = GraphicOperation.GetOrderIntersectXyz(tpExpendLine_Test, NextLandClass.solid)
                If tpClosedPtArr.Count < 2 Then Continue For
                Dim closePt As XYZ = tpClosedPtArr(0)
                ' The last intersection, lastPt, becomes the start of a straight two-point bar,
                ' and the first serves as the landing face for the end.
                Dim lastPt As XYZ = tpClosedPtArr(tpClosedPtArr.Count - 1)
                tpStartPt = closePt
                Dim secondPt As XYZ = Nothing
                '上平伸节点
                Dim tpGirderInfo As GirderInfoClass = Nothing
                Dim StairLandingColl As Collection = GetStairLandingGirder(NextLandClass, TransformGraphy.XYToPointDouble(tpBjEndPt), TransformGraphy.XYToPointDouble(tpExpendPt))
                If GetCurveToSolidRemote(StairLandingColl, Line.CreateBound(tpBjEndPt, tpExpendPt), tpGirderInfo, secondPt) = True Then
                    tpStartPt = secondPt
                    Dim tpMbrVec As XYZ = tpStartPt - tpBjEndPt
                    UpperBeamNode = Set_Node_AnchorUpperBeam_NoBend(tpStartPt, reinInfoAnaly, tpMbrVec, style, tpGirderInfo, isAddTpHook, False)
                    If ThreeDCalcClass.CalcDistance(tpBjEndPt, tpStartPt) > ThreeDCalcClass.CalcDistance(tpBjEndPt, closePt) Then
                        tbReinendPt = closePt
                    Else
                        tbReinendPt = tpStartPt
                    End If

                Else

                    tpStartPt = ThreeDCalcClass.GetExpendPt(closePt, -p16Xyz, ptbbhc / 304.8)
                    tbReinendPt = tpStartPt
                End If
                endReinPtArr = {lastPt, tpStartPt}

                ' The anchorage length already available from the bend point to lastPt is passed
                ' to the node, which reports bjLen back.
                Dim bpMBRLen As Double = Round(ThreeDCalcClass.CalcDistance(tpBjEndPt, lastPt))

                Dim bjLen As Double = 0
                tbNode = Set_Node_SDPBDJ_AnchorStairRun(lastPt, -para.lineVert, bpMBRLen, reinInfoAnaly,
                                                        NextLandClass, style, isAddTpHook, bjLen)
                Dim fbjStartPt As XYZ = bpBjEndPt
                ' When bjLen is shorter than the distance from lastPt to bpBjEndPt, the recorded
                ' start of fbjArr moves back from lastPt by only bjLen.
                If bjLen < ThreeDCalcClass.CalcDistance(lastPt, bpBjEndPt) Then
                    fbjStartPt = ThreeDCalcClass.GetExpendPt(lastPt, -p16Xyz, bjLen / 304.8)
                End If
                '设置上平伸节点吊齐
                Dim lastLen_UpperNode As Double = Round(ThreeDCalcClass.CalcDistance(lastPt, tbReinendPt))

                If JudgeLangShape(NextLandClass) = True Then
                    If lastLen_UpperNode < lastlength Then
                        lastlength = lastLen_UpperNode
                        fbjArr = {fbjStartPt, tbReinendPt}
                    End If
                Else
                    If lastLen_UpperNode > lastlength OrElse lastlength = Double.MaxValue Then
                        lastlength = lastLen_UpperNode
                        fbjArr = {fbjStartPt, tbReinendPt}
                    End If
                End If
            End If

            Dim tpJsJ As String = ""
            Dim bpJsJ As String = ""

            Dim pointList As List(Of XYZ) = endReinPtArr.ToList
            ' SetRebarJsJ fills the two end texts from the point list and the nodes, and it may
            ' change pointList.
            SetRebarJsJ(pointList, tpJsJ, bpJsJ, tbNode, UpperBeamNode)

            ' Hook orientation is adjusted only for three-point bars. An upper node with exactly
            ' two points flips the top hook; any other case flips the bottom hook.
            If pointList.Count = 3 Then

                Dim upJsJ As Integer = 0
                If UpperBeamNode IsNot Nothing Then

                    upJsJ = UpperBeamNode.arrXyz.Length
                End If

                If upJsJ = 2 Then
                    currentTPState = RebarHookOrientation.Right
                Else
                    currentBPState = RebarHookOrientation.Right
                End If
            End If

            ' One rebar is created per bar, named from name & gjName.
            Call CalcNewRebar(reinInfoAnaly.gjxx, name & gjName, gjName, reinInfoAnaly.zj, reinInfoAnaly.lb, ClassName, ClassName, reinInfoAnaly.djType,
                              pointList, tpJsJ, bpJsJ, reinInfoAnaly.barType, 1,
                              JsbzCalcStr, remainLen, Nothing, isAddTpHook, , , RebarStyle.Standard,
                              currentTPState, currentBPState, False, Nothing, True)
        Next


        ' fbjArr keeps whatever the caller passed if no bar was chosen during the loop.
        Call SetFbjArrOffset(fbjArr, -para.moveVert, layoutMoveType)


    End Sub


    ''' <summary>
    ''' Bars start JsResultLen below endXyz on the slope. When a landing is given, each bar climbs
    ''' into it and anchors like the bottom bars. With no landing, each bar stops at the shifted
    ''' endXyz. The length comes from a formula selected by style.
    ''' </summary>
    Private Sub Arrange_StairRun_SDPBFWJ(gjxx As String, gjName As String, LN As Double, style As String,
                                         startXyz As XYZ, endXyz As XYZ, stairRun As StairRunClass,
                                         para As StairCalcParaClass, NextLandClass As StairLandClass,
                                         ByRef fbjArr() As XYZ)

        '族内平板伸入直梯段钢筋
        Dim remainReinInfo As RemainGjClass = Nothing
        Dim remainLen As Double = 0
        Dim reinCount As Integer = 0
        Dim layoutMoveType As String = GetTDUpQBJL()
        Dim analyReinArr() As ReinInfoAnalyClass = Nothing

        If AnalyzeRebarInfo(tdbhc, gjxx, stairRun.tdWidth, layoutMoveType,
                         analyReinArr, remainLen, remainReinInfo, 2) = False Then Exit Sub

        reinCount = analyReinArr(0).gs
        ' The largest bar diameter feeds the formula variable W.
        Dim maxReinZj As Double = GetMaxReinZJ(analyReinArr)
        Call SetTheStartOffset(startXyz, endXyz, para.moveVert, layoutMoveType)
        Dim JsbzCalcStr As String = SetNumericalCalculationFormula(calcAccuracy,
                                      "净宽" &
                                      stairRun.tdWidth &
                                      "-" & layoutMoveType &
                                      "-" & analyReinArr(0).JM)
        Dim tbGjStr As String = "净宽" &
                                stairRun.tbWidth & "-" &
                                stairRun.tbWidth & "-" &
                                stairRun.tbHeight & "-" & "休板宽"

        Dim p16Xyz As New XYZ(para.lineVert.X, para.lineVert.Y, 0)
        Dim currentTPState As RebarHookOrientation = RebarHookOrientation.Left
        Dim currentBPState As RebarHookOrientation = RebarHookOrientation.Left
        Dim calcName As String = "QNAPBFWJX"
        Dim nextCalcName As String = "ZTDQNAQBSKJ"
        ' This is the default formula; styles not listed in the Select keep it.
        Dim tbFwjStr As String = GetCalcSetValueByName(mCalcName & calcName)
        Select Case style
            Case mCalcName & "QNAQPBFWGJ"
                tbFwjStr = GetCalcSetValueByName(mCalcName & calcName)
            Case mCalcName & "ZTDQNAJSHTB"
                tbFwjStr = GetCalcSetValueByName(mCalcName & nextCalcName)
            Case mCalcName & "ZTDSTAQBDTB"
                tbFwjStr = GetCalcSetValueByName(mCalcName & "STQBDX")
            Case mCalcName & "STAQZTDQB"
                tbFwjStr = GetCalcSetValueByName(mCalcName & "STAQZTQBDX")
        End Select

        ' This cap is the run length measured along the slope. For example, len 3000 with SinValue
        ' 0.6 gives 5000.
        Dim lazjLen As Double = Round(stairRun.len / para.SinValue)
        ' Maps the formula variables to LN, the rounded run length and maxReinZj.
        Dim JssDataList As JssMapData = New JssMapData({"梯板配筋", "$U2.u$", "W"}, New Object() {LN, Round(stairRun.len), maxReinZj}, False)
        Dim JsResultLen As Double = 0
        Dim JsResultStr As String = ""
        CalcFormulaValue(tbFwjStr, JssDataList, JsResultLen, JsResultStr)

        ' A formula containing "l" in any case is treated as a horizontal length and converted to
        ' slope length. For example, 1200 with SinValue 0.6 becomes 2000, and tbGjStr is appended
        ' to its text.
        If tbFwjStr.ToLower.Contains("l") OrElse tbFwjStr.ToLower.Contains("lan") Then
            JsResultLen = Round(JsResultLen / para.SinValue)
            JsResultStr = JsResultStr & "-" & tbGjStr

        End If

        ' When capped, the formula text is replaced by the plain number.
        If JsResultLen > lazjLen Then
            JsResultLen = lazjLen
            JsResultStr = CStr(JsResultLen)
        End If

        ' The end moves up the slope by tdbhc / SinValue once, before the loop, and only when a
        ' landing exists.
        If NextLandClass IsNot Nothing Then endXyz = ThreeDCalcClass.GetExpendPt(endXyz, para.lineVert, tdbhc / para.SinValue / 304.8)
        Dim lastlength As Double = Double.MaxValue
        For i = 0 To reinCount - 1

            currentTPState = RebarHookOrientation.Left
            currentBPState = RebarHookOrientation.Left
            Dim index As Integer = i Mod 2
            Dim reinInfoAnaly As ReinInfoAnalyClass = analyReinArr(index)
            Dim isAddTpHook = CheckIsAddHook(isHook, reinInfoAnaly.lb)
            '计算布筋偏移距离
            Dim offSetLen As Double = RemainGjClass.CalcLayoutMoveLen(i, reinCount, reinInfoAnaly.zj, remainLen, remainReinInfo)
            '计算靠近休板梁钢筋起点
            Dim movedStartPt As XYZ = ThreeDCalcClass.GetExpendPt(startXyz, para.moveVert, offSetLen / 304.8)
            Dim movedEndPt As XYZ = ThreeDCalcClass.GetExpendPt(endXyz, para.moveVert, offSetLen / 304.8)
            '下平伸筋点
            Dim bpPt As XYZ = ThreeDCalcClass.GetExpendPt(movedEndPt, -para.lineVert, JsResultLen / 304.8)
            ' The start node is built at bpPt using the downward bevel direction and the run
            ' depth.
            Dim tbBeginNode As NodeCalcClass = Set_FwjWz(bpPt, -para.bevalVert, stairRun.StrudDeep)
            '上平板节点
            Dim FwjStr As String = ""
            Dim FwjStr_fbj As String = ""
            '上平板节点
            Dim UpperBeamNode As NodeCalcClass = Nothing
            Dim endReinPtArr() As XYZ = Nothing
            If NextLandClass IsNot Nothing Then
                '计算平板靠近直梯段钢筋终点
                Dim z_tbWzGj As Double = NextLandClass.maxZ - (tbHou + ptbbhc + reinInfoAnaly.zj) / 304.8
                '上平伸长度
                Dim tpBcLen As Double = (z_tbWzGj - movedEndPt.Z) / para.CosValue * 304.8
                '上平伸终点
                Dim tpBjEndPt As XYZ = movedEndPt
                Dim tpStartPt As XYZ = Nothing
                ' When movedEndPt already reaches z_tbWzGj, so that tpBcLen ≤ 0, the bend point
                ' stays at movedEndPt.
                If tpBcLen > 0 Then tpBjEndPt = ThreeDCalcClass.GetExpendPt(movedEndPt, para.lineVert, tpBcLen / 304.8)
                '锚入平板
                Dim tpExpendPt As XYZ = ThreeDCalcClass.GetExpendPt(tpBjEndPt, p16Xyz, 2 * NextLandClass.maxMbrLen / 304.8)
                ' The test segment reaches twice maxMbrLen horizontally into the landing.
                Dim tpExpendLine_Test As Line = Line.CreateBound(tpExpendPt, tpBjEndPt)
                Dim closePt As XYZ = GraphicOperation.GetTheClosestIntersection(tpExpendLine_Test, NextLandClass.solid)
                If ThreeDCalcClass.IsXYZDblNothing(closePt) = True Then Continue For
                '上平伸节点
                Dim UpperBeamPt As XYZ = Nothing
                Dim tpGirderInfo As GirderInfoClass = Nothing
                Dim StairLandingColl As Collection = GetStairLandingGirder(NextLandClass, TransformGraphy.XYToPointDouble(tpBjEndPt), TransformGraphy.XYToPointDouble(tpExpendPt))
                Dim tbReinFinal As XYZ = Nothing
                If GetCurveToSolidRemote(StairLandingColl, Line.CreateBound(tpBjEndPt, tpExpendPt), tpGirderInfo, UpperBeamPt) = True Then
                    tpStartPt = UpperBeamPt
                    Dim tpMbrVec As XYZ = tpStartPt - tpBjEndPt
                    ' Unlike the bottom bars, the girder node here is built by
                    ' Set_Node_AnchorUpperBeam with a final True.
                    UpperBeamNode = Set_Node_AnchorUpperBeam(tpStartPt, reinInfoAnaly, tpMbrVec, style, tpGirderInfo, isAddTpHook, True)
                    If ThreeDCalcClass.CalcDistance(tpBjEndPt, tpStartPt) > ThreeDCalcClass.CalcDistance(tpBjEndPt, closePt) Then
                        tbReinFinal = closePt
                    Else
                        tbReinFinal = tpStartPt
                    End If
                Else
                    tpStartPt = ThreeDCalcClass.GetExpendPt(closePt, -p16Xyz, ptbbhc / 304.8)
                    tbReinFinal = tpStartPt

                End If
                '延伸1000改为平板的最大跨径
                endReinPtArr = {bpPt, tpBjEndPt, tpStartPt}
                ' Sum of the two landing-side legs. For example, 300 + 400 gives 700.
                Dim lastLen_Fwj As Double = Round(ThreeDCalcClass.CalcDistance(tpBjEndPt, movedEndPt) + ThreeDCalcClass.CalcDistance(tpBjEndPt, tpStartPt))
                ' A zero formula result gives the text "700" with marker "X"; otherwise the text
                ' is the formula text, "+", and 700, with marker "T".
                If JsResultLen = 0 Then
                    FwjStr = CStr(lastLen_Fwj)
                    FwjStr_fbj = "X"
                Else
                    FwjStr = JsResultStr & "+" & CStr(lastLen_Fwj)
                    FwjStr_fbj = "T"
                End If
                Dim lastLen_pbGirder As Double = Round(ThreeDCalcClass.CalcDistance(tpBjEndPt, tbReinFinal))
                '锚入起始端平板1500处要有非布筋,末端平板长度满足锚固值就不需要画到非布筋点。
                If JudgeLangShape(NextLandClass) = True Then
                    If lastLen_pbGirder < lastlength Then
                        lastlength = lastLen_pbGirder
                        fbjArr = {bpPt, tpBjEndPt, tbReinFinal}
                    End If
                Else
                    If lastLen_pbGirder > lastlength OrElse lastlength = Double.MaxValue Then
                        lastlength = lastLen_pbGirder
                        fbjArr = {bpPt, tpBjEndPt, tbReinFinal}
                    End If

                End If
            Else
                ' Without a landing, every bar overwrites fbjArr, so the last bar wins.
                FwjStr = JsResultStr
                FwjStr_fbj = "T"
                endReinPtArr = {bpPt, movedEndPt}
                fbjArr = {bpPt, movedEndPt}
            End If

            '15-02-094  解决钢筋MBA单个端部钢筋结点数小于2个报错。分析报错机制，移除中间样条点，将只剩下（起点，终点）添加替换非布筋点
            If ThreeDCalcClass.IsSameXYZ(endReinPtArr(0), endReinPtArr(1)) Then
                ' The points repeat when bpPt and the bend point coincide, that is, when
                ' JsResultLen is 0 and no climb was needed.
                Dim tempPt As List(Of XYZ) = endReinPtArr.ToList
                Dim tempfbj As List(Of XYZ) = fbjArr.ToList
                ' Only the duplicated middle point is removed, so the start point stays.
                tempPt.RemoveAt(1)
                ' The matching fbjArr point is dropped only when its first two entries coincide.
                If tempfbj.Count > 1 AndAlso tempfbj(1).IsAlmostEqualTo(tempfbj(0)) Then tempfbj.RemoveAt(1)
                endReinPtArr = tempPt.ToArray
                fbjArr = tempfbj.ToArray
            End If
            Dim pointList As New List(Of XYZ)
            pointList = endReinPtArr.ToList
            SetRebarJsJ(pointList, FwjStr, FwjStr_fbj, tbBeginNode, UpperBeamNode)
            ' A bar left with fewer than two points is not created. It also clears fbjArr and
            ' resets lastlength, so the choice restarts with later bars.
            If pointList.Count < 2 Then
                fbjArr = Nothing
                lastlength = Double.MaxValue
            Else
                Dim gjName_JSJ As String = name & gjName
                '00-KJ - 0301：楼梯内生成的钢筋，在添加到数据库之前加上唯一性的标记，区别梯段筋和其他所有钢筋。
                Call CalcNewRebar(reinInfoAnaly.gjxx, gjName_JSJ, gjName, reinInfoAnaly.zj, reinInfoAnaly.lb, ClassName, ClassName, reinInfoAnaly.djType,
                                  pointList, FwjStr, FwjStr_fbj, reinInfoAnaly.barType, 1,
                                  JsbzCalcStr, remainLen, Nothing, isAddTpHook, , , RebarStyle.Standard,
                                  currentTPState, currentBPState, False, Nothing, True)
            End If
        Next
        ' If the last bar cleared fbjArr, it is passed on as Nothing.
        Call SetFbjArrOffset(fbjArr, -para.moveVert, layoutMoveType)
    End Sub

End Class
