' Places reinforcement for a sloped stair run and the distribution bars that go with it.
' Arrange_SWSX_CT and Arrange_CTa each drive one pass. First they build a base line at one height
' and place the top bars. Then, when a landing follows, they place the landing-side bars. Last,
' they rebuild the base line at a second height and place the edge bars through
' Arrange_StairRun_CT_TBDJ. Each bar routine spreads bars across the run width, alternates two bar
' specs, anchors ends into the lower girder or next landing, and hands back the point or points
' where distribution bars start. Millimetre values are divided by 304.8 to get Revit's internal
' feet.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports RebarEngine
Imports Autodesk.Revit.DB.Architecture
Imports Func
Imports RebarFunc
Imports RevitCXConversionLib
Partial Public Class NewStairCalcClass
    Inherits BaseGraphy


#Region "剪刀梯"

    '新 剪刀梯-CT-通边点筋
    Private Sub Arrange_StairRun_CT_TBDJ(gjxx As String, gjName As String, style As String,
                                         startXyz As XYZ, endXyz As XYZ, stairRun As StairRunClass,
                                         para As StairCalcParaClass, NextLandClass As StairLandClass, ByRef reFbjXyz As XYZ)

        Dim remainGj As RemainGjClass = Nothing
        Dim remainGjGap As Double = 0
        Dim gs As Integer = 0
        ' The offset text is the bottom start distance; it shifts the base line here and the
        ' returned distribution point at the end.
        Dim offsetStr As String = GetTDBottomQBJL()

        Dim analyClassArr As ReinInfoAnalyClass() = Nothing
        ' If the bar text cannot be parsed, nothing is placed and reFbjXyz keeps the caller's
        ' value, which both callers test before use.
        If AnalyzeRebarInfo(tdbhc, gjxx, stairRun.tdWidth, offsetStr, analyClassArr, remainGjGap, remainGj, 2) = False Then Return
        gs = analyClassArr(0).gs
        ' The base line is shifted by the start distance before any per-bar move, so each bar
        ' offset is measured from the shifted line.
        Call SetTheStartOffset(startXyz, endXyz, para.moveVert, offsetStr)

        Dim formula As String = SetNumericalCalculationFormula(calcAccuracy, "净宽" & stairRun.tdWidth & "-起步距离" & offsetStr & "-弯折" & analyClassArr(0).JM)

        ' A horizontal copy of the slope direction, with Z dropped, used to run the extra leg out
        ' flat.
        Dim moveVert As XYZ = New XYZ(para.lineVert.X, para.lineVert.Y, 0)

        Dim begHook As RebarHookOrientation = RebarHookOrientation.Left
        Dim endHook As RebarHookOrientation = RebarHookOrientation.Left


        ' The search is seeded with the full base-line length and the start point, so startXyz is
        ' returned unless some bar gives a point strictly closer to endXyz.
        Dim minLen As Double = ThreeDCalcClass.CalcDistance(startXyz, endXyz)
        Dim FbjXyz As XYZ = startXyz

        For j As Integer = 0 To gs - 1
            begHook = RebarHookOrientation.Left
            endHook = RebarHookOrientation.Left

            ' Even bars use spec 0 and odd bars spec 1, so analyClassArr needs at least two
            ' entries.
            Dim tswj As Integer = j Mod 2
            Dim tswjModel As ReinInfoAnalyClass = analyClassArr(tswj)

            Dim isAddHook As Boolean = CheckIsAddHook(isHook, tswjModel.lb)

            Dim moveLen As Double = RemainGjClass.CalcLayoutMoveLen(j, gs, tswjModel.zj, remainGjGap, remainGj)

            Dim oneStartXyz As XYZ = ThreeDCalcClass.GetExpendPt(startXyz, para.moveVert, moveLen / 304.8)
            Dim oneEndXyz As XYZ = ThreeDCalcClass.GetExpendPt(endXyz, para.moveVert, moveLen / 304.8)

            Dim spStartXyz As XYZ = New XYZ(para.startXyz.X, para.startXyz.Y, startXyz.Z)
            ' An extra flat leg is added only when this length exceeds the slab cover plus 25 mm,
            ' and the leg runs back by their difference. For example, spLen 200 with tdbhc 120
            ' passes (200 > 145) and gives an 80 mm leg, about 0.262 ft.
            Dim spLen As Double = GetStairRunSPLen(startXyz, spStartXyz, stairRun.solid)
            Dim spXyz As XYZ = Nothing
            If spLen > tdbhc + 25 Then
                spXyz = ThreeDCalcClass.GetExpendPt(oneStartXyz, -moveVert, (spLen - tdbhc) / 304.8)
            End If

            Dim arrXyz As XYZ() = Nothing
            If ThreeDCalcClass.IsXYZDblNothing(spXyz) = True Then
                arrXyz = {oneStartXyz, oneEndXyz}
            Else
                arrXyz = {spXyz, oneStartXyz, oneEndXyz}
            End If

            '层间筋共用
            Dim begNode As NodeCalcClass = Nothing
            Dim endNode As NodeCalcClass = Nothing

            ' Bars for the -AT and -TBDBJ styles never get a lower-girder anchor node.
            If style <> mCalcName & "-AT" AndAlso style <> mCalcName & "-TBDBJ" Then
                If IsCanGetGirderInfo(stairRun.DownGrider) Then
                    Dim girderInfo As GirderInfoClass = IntersectEleDic(stairRun.DownGrider.Id.IntegerValue)

                    If JudgeAnchorLowerGirderXyz(arrXyz, girderInfo) = True Then
                        ' The anchor direction points from the second point back to the first, so
                        ' it points out past the bar start.
                        Dim lowVect As XYZ = arrXyz(0) - arrXyz(1)
                        begNode = Set_Node_AnchorLowerBeam_NoBend(arrXyz(0), tswjModel, lowVect, style, girderInfo, isAddHook, False)
                    End If
                End If
            End If

            If NextLandClass IsNot Nothing Then

                ' When a landing follows, the end is pushed up the slope by cover divided by the
                ' slope sine. For example, tdbhc 100 with SinValue 0.5 adds 200 mm along lineVert.
                oneEndXyz = ThreeDCalcClass.GetExpendPt(oneEndXyz, para.lineVert, tdbhc / para.SinValue / 304.8)
                arrXyz(arrXyz.Length - 1) = oneEndXyz
                endNode = Set_Node_AnchorUpperLand(oneEndXyz, para.lineVert, tswjModel, NextLandClass, style, isAddHook)
            End If


            Dim rebarPointList As List(Of XYZ) = New List(Of XYZ)
            If arrXyz IsNot Nothing Then
                rebarPointList = arrXyz.ToList
            Else
                If ThreeDCalcClass.IsXYZDblNothing(spXyz) = False Then
                    rebarPointList.Add(spXyz)
                End If
                rebarPointList.Add(oneStartXyz)
                rebarPointList.Add(oneEndXyz)
            End If

            ' Takes the point before the bar's last point and removes this bar's own side shift,
            ' so each bar is compared on the common base line.
            Dim oneFbjXyz As XYZ = ThreeDCalcClass.GetExpendPt(rebarPointList(rebarPointList.Count - 2), -para.moveVert, moveLen / 304.8)
            Dim len As Double = ThreeDCalcClass.CalcDistance(oneFbjXyz, endXyz)
            If len < minLen Then
                minLen = len
                FbjXyz = oneFbjXyz
            End If

            ' Hook sides are reset to Left for each bar and then flipped according to how many
            ' points the anchor nodes carry.
            Call Set_CT_TBDJ_HookOri(begHook, endHook, rebarPointList.Count, begNode, endNode)
            Dim sjj As String = ""
            Dim ejj As String = ""
            Call SetRebarJsJ(rebarPointList, sjj, ejj, begNode, endNode)
            Dim reinName As String = Me.name & gjName

            CalcNewRebar(tswjModel.gjxx, reinName, gjName, tswjModel.zj, tswjModel.lb, Me.ClassName, Me.ClassName, tswjModel.djType, rebarPointList, sjj, ejj, tswjModel.barType, 1, formula, remainGjGap, Nothing, isAddHook, StairRebarType.shoushen, StairRebarType.shoushen, RebarStyle.Standard, begHook, endHook, True, Nothing, True)
        Next

        ' The chosen point is shifted by the start distance against moveVert before it goes back
        ' to the caller.
        Call SetTheFBJStartOffset(FbjXyz, -para.moveVert, offsetStr)
        reFbjXyz = FbjXyz
    End Sub
    ''' <summary>
    ''' A missing node counts as zero points. Only a node of exactly two points changes a hook, and
    ''' only when the other node is not also of two points.
    ''' </summary>
    Private Sub Set_CT_TBDJ_HookOri(ByRef sHooko As RebarHookOrientation, ByRef eHooko As RebarHookOrientation, oriNum As Integer, begNode As NodeCalcClass, endNode As NodeCalcClass)
        Dim begBendNum As Integer = 0
        Dim endBendNum As Integer = 0

        If begNode IsNot Nothing Then begBendNum = begNode.arrXyz.Length
        If endNode IsNot Nothing Then endBendNum = endNode.arrXyz.Length

        ' For a straight two-point bar, the hook on the end opposite the two-point node turns
        ' Right.
        If oriNum = 2 Then
            If begBendNum = 2 AndAlso endBendNum <> 2 Then
                eHooko = RebarHookOrientation.Right
            ElseIf begBendNum <> 2 AndAlso endBendNum = 2 Then
                sHooko = RebarHookOrientation.Right
            End If
        ElseIf oriNum = 3 Then
            If begBendNum <> 2 AndAlso endBendNum = 2 Then
                eHooko = RebarHookOrientation.Right
            ElseIf begBendNum = 2 AndAlso endBendNum <> 2 Then
                eHooko = RebarHookOrientation.Right
            End If
        End If
    End Sub

    '剪刀梯-CT 首跑水平段筋、弯折筋、下弯水平段筋、下弯弯折筋范围计算(上方通长加筋+向下两个维护柱宽)
    '新增梯段钢筋上下分不同布置的情况
    '新增处理弯折筋比板底筋长，导致超过上方通长加筋而向下弯
    Private Sub Arrange_SWSX_CT(ByVal stairRun As StairRunClass, calcPara As StairCalcParaClass, ByVal paraCol As Collection, Optional style As String = "双网双向-CT")
        ' A null next landing skips the landing-side bars and leaves the edge bars without an
        ' upper anchor.
        Dim NextLandClass As StairLandClass = stairRun.nextLandClass

        Dim startXyzCalc As XYZ = Nothing
        Dim endXyzCalc As XYZ = Nothing
        ' The first base line sits one slab cover up, measured vertically. For example, tdbhc 100
        ' with SinValue 0.5 gives 200 mm, about 0.656 ft.
        Dim height As Double = tdbhc / calcPara.SinValue / 304.8
        CalcStartAndEndXyz(height, calcPara, startXyzCalc, endXyzCalc, 0)

        Dim FbjXyzArr As XYZ() = Nothing
        Dim CtTbsbMsg As String = paraCol(g_str_CtTbsbZjLayout).ToString
        ' The top bars return start, end and optional landing points, and these set where the CT
        ' distribution bars go.
        Arrange_New_SWSX_TBSBZJ(CtTbsbMsg, c1, style, startXyzCalc, endXyzCalc, stairRun, calcPara, NextLandClass, FbjXyzArr)
        If FbjXyzArr IsNot Nothing Then
            Dim AutoName As String = paraCol(g_str_CtFbjMsg).ToString
            Set_Stair_CT_Fbj(AutoName, c16, startXyzCalc, FbjXyzArr, stairRun, NextLandClass, calcPara, False)
        End If

        Dim c14 As String = paraCol(g_str_c14).ToString
        ' Cleared so that only the landing-side result below can steer the edge bars' distribution
        ' end.
        FbjXyzArr = Nothing
        If NextLandClass IsNot Nothing Then
            Dim c6CalcZG As String = paraCol(g_str_c6CalcZG).ToString
            Arrange_New_stairRun_SDPBDJ(c6CalcZG, c9CalcZg, style, startXyzCalc, endXyzCalc, stairRun, calcPara, NextLandClass, FbjXyzArr)
            If FbjXyzArr IsNot Nothing Then
                Set_Stair_Fbj(c14, g_str_sdFbjData, startXyzCalc, FbjXyzArr(1), FbjXyzArr(0), {tdbhc, 0}, stairRun, calcPara, NextLandClass, 2, True, XYZ.BasisZ)
            End If
        End If


        ' The edge bars use a second base line at the run offset height less the same cover.
        height = (calcPara.offsetHeight - tdbhc / calcPara.SinValue) / 304.8
        CalcStartAndEndXyz(height, calcPara, startXyzCalc, endXyzCalc, CalcDiffLen(tbHou, calcPara))

        Dim CtTbdjMsg As String = paraCol(g_str_CtTbdjMsg).ToString

        Dim tbdjFbj As XYZ = Nothing
        Arrange_StairRun_CT_TBDJ(CtTbdjMsg, c1, style, startXyzCalc, endXyzCalc, stairRun, calcPara, NextLandClass, tbdjFbj)
        If ThreeDCalcClass.IsXYZDblNothing(tbdjFbj) = False Then
            Dim zWzZ As XYZ = endXyzCalc
            If FbjXyzArr IsNot Nothing Then
                ' The Z gap to the landing-side bars' second point is turned into a length along
                ' the slope. For example, a gap of 0.5 ft with CosValue 0.8 moves 0.625 ft along
                ' lineVert.
                Dim len As Double = (FbjXyzArr(1).Z - endXyzCalc.Z) / calcPara.CosValue * 304.8
                zWzZ = ThreeDCalcClass.GetExpendPt(zWzZ, calcPara.lineVert, len / 304.8)
            Else
                If NextLandClass IsNot Nothing Then
                    ' With no landing-side result, the target height is the landing top less its
                    ' height, its cover and 6 mm.
                    Dim zz As Double = NextLandClass.maxZ - (NextLandClass.Height + ptbbhc + 6) / 304.8
                    Dim lene = (zz - endXyzCalc.Z) / calcPara.CosValue * 304.8
                    zWzZ = ThreeDCalcClass.GetExpendPt(zWzZ, calcPara.lineVert, lene / 304.8)
                End If
            End If
            ' One set of distribution bars runs from the edge-bar point to the computed upper end.
            Set_Stair_Fbj(c14, g_str_sdFbjData, startXyzCalc, tbdjFbj, zWzZ, {tdbhc, 0}, stairRun, calcPara, Nothing, 1, True, Nothing)
        End If

    End Sub

    Private Sub Arrange_New_SWSX_TBSBZJ(gjxx As String, gjName As String, style As String,
                                  startXyz As XYZ, endXyz As XYZ, stairRun As StairRunClass, para As StairCalcParaClass, NextLandClass As StairLandClass, ByRef fbjArr As XYZ())
        Dim remainGj As RemainGjClass = Nothing
        Dim remainGjGap As Double = 0
        Dim gs As Integer = 0
        ' The top bars use the upper start distance, not the bottom one.
        Dim smOffsetStr As String = GetTDUpQBJL()
        Dim analyClassArr As ReinInfoAnalyClass() = Nothing
        If AnalyzeRebarInfo(tdbhc, gjxx, stairRun.tdWidth, smOffsetStr, analyClassArr, remainGjGap, remainGj, 2) = False Then Return

        gs = analyClassArr(0).gs

        Call SetTheStartOffset(startXyz, endXyz, para.moveVert, smOffsetStr)

        Dim formula As String = SetNumericalCalculationFormula(calcAccuracy, "净宽" & stairRun.tdWidth & "-起步距离" & smOffsetStr & "-弯折" & analyClassArr(0).JM)

        Dim moveVert As XYZ = New XYZ(para.lineVert.X, para.lineVert.Y, 0)
        Dim begHook As RebarHookOrientation = RebarHookOrientation.Left
        Dim endHook As RebarHookOrientation = RebarHookOrientation.Left

        ' MaxValue marks that no landing point has been stored yet.
        Dim minLen As Double = Double.MaxValue

        For j As Integer = 0 To gs - 1
            begHook = RebarHookOrientation.Left
            endHook = RebarHookOrientation.Left

            Dim tswj As Integer = j Mod 2
            Dim tswjModel As ReinInfoAnalyClass = analyClassArr(tswj)

            Dim isAddHook As Boolean = CheckIsAddHook(isHook, tswjModel.lb)

            Dim moveLen As Double = RemainGjClass.CalcLayoutMoveLen(j, gs, tswjModel.zj, remainGjGap, remainGj)

            Dim oneStartXyz As XYZ = ThreeDCalcClass.GetExpendPt(startXyz, para.moveVert, moveLen / 304.8)
            Dim oneEndXyz As XYZ = ThreeDCalcClass.GetExpendPt(endXyz, para.moveVert, moveLen / 304.8)

            Dim begNode As NodeCalcClass = Nothing
            Dim endNode As NodeCalcClass = Nothing
            If IsCanGetGirderInfo(stairRun.DownGrider) Then
                Dim girderInfo As GirderInfoClass = IntersectEleDic(stairRun.DownGrider.Id.IntegerValue)

                ' A lower anchor is added only when the bar meets the lower girder's solid.
                If WhetherAnchorGirder(oneStartXyz, oneEndXyz, girderInfo.solid) Then
                    ' Styles whose name holds the column marker anchor straight into the girder,
                    ' and the rest anchor with a bend.
                    If style.Contains(StairRebarType.zhu) Then
                        begNode = Set_Node_AnchorLowerBeam_NoBend(oneStartXyz, tswjModel, -para.lineVert, style, girderInfo, isAddHook, True)
                    Else
                        begNode = Set_Node_AnchorLowerBeam(oneStartXyz, tswjModel, -para.lineVert, style, girderInfo, isAddHook, True)
                    End If
                End If
            End If


            Dim fbjXyz As XYZ = Nothing
            '到达下一休息板
            If NextLandClass IsNot Nothing Then
                '计算远端
                Dim length As Double = NextLandClass.maxZ - (tbHou + ptbbhc + tswjModel.zj) / 304.8
                ' The Z gap is converted to slope length by dividing by the slope cosine. For
                ' example, a 0.4 ft gap with CosValue 0.8 extends the bar by 0.5 ft.
                Dim maxLen As Double = (length - oneEndXyz.Z) / para.CosValue * 304.8
                oneEndXyz = ThreeDCalcClass.GetExpendPt(oneEndXyz, para.lineVert, maxLen / 304.8)
                ' A probe point is set flat ahead of the end by four times the landing's largest
                ' member length, far enough to cross the landing solid.
                Dim tsPt As XYZ = ThreeDCalcClass.GetExpendPt(oneEndXyz, moveVert, NextLandClass.maxMbrLen * 4 / 304.8)
                Dim tsLine As Line = Line.CreateBound(tsPt, oneEndXyz)
                ' If the probe line misses the landing solid, this bar gets no third point and
                ' does not update fbjArr.
                Dim solidInter As XYZ = GraphicOperation.GetTheClosestIntersection(tsLine, NextLandClass.solid)

                If ThreeDCalcClass.IsXYZDblNothing(solidInter) = False Then

                    Dim tjjDrijdjXyz As XYZ = Nothing

                    Dim tbjGirderInfo As GirderInfoClass = Nothing
                    Dim grider As Collection = GetStairLandingGirder(NextLandClass, TransformGraphy.XYToPointDouble(oneEndXyz),
                                                                     TransformGraphy.XYToPointDouble(tsPt))

                    Dim interPt As XYZ = Nothing

                    ' When a landing girder is found, the bar runs to its far point and anchors
                    ' there.
                    If GetCurveToSolidRemote(grider, Line.CreateBound(oneEndXyz, tsPt), tbjGirderInfo, tjjDrijdjXyz) = True Then
                        fbjXyz = tjjDrijdjXyz
                        Dim vect As XYZ = fbjXyz - oneEndXyz
                        endNode = Set_Node_AnchorUpperBeam(fbjXyz, tswjModel, vect, style, tbjGirderInfo, isAddHook, True)
                        ' The distribution point is whichever is nearer to the bar end, the girder
                        ' point or the solid hit.
                        If ThreeDCalcClass.CalcDistance(oneEndXyz, fbjXyz) > ThreeDCalcClass.CalcDistance(oneEndXyz, solidInter) Then
                            interPt = solidInter
                        Else
                            interPt = fbjXyz
                        End If
                    Else
                        '没有上挂梁
                        fbjXyz = ThreeDCalcClass.GetExpendPt(solidInter, -moveVert, ptbbhc / 304.8)
                        interPt = fbjXyz
                    End If

                    Dim fbjcd As Double = Math.Round(ThreeDCalcClass.CalcDistance(oneEndXyz, interPt))
                    ' For landings that pass this shape test, the shortest reach across the bars
                    ' is kept. Otherwise the longest is kept, and the first candidate is always
                    ' taken.
                    If JudgeLangShape(NextLandClass) = True Then
                        If fbjcd < minLen Then
                            '只有比最小的小的时候才替换
                            minLen = fbjcd
                            fbjArr = {oneStartXyz, oneEndXyz, interPt}
                        End If
                    Else
                        If fbjcd > minLen OrElse minLen = Double.MaxValue Then  '只在比max大的时候替换掉
                            minLen = fbjcd
                            fbjArr = {oneStartXyz, oneEndXyz, interPt}
                        End If
                    End If
                End If

            Else
                ' Without a landing, each bar overwrites the result, so the last bar's two points
                ' are returned.
                fbjArr = {oneStartXyz, oneEndXyz}
            End If

            '起步筋 双网双向起步筋
            Dim arrXyz As XYZ() = Nothing
            ' The bar has three points only when a landing end point was found above.
            If ThreeDCalcClass.IsXYZDblNothing(fbjXyz) = True Then
                arrXyz = {oneStartXyz, oneEndXyz}
            Else
                arrXyz = {oneStartXyz, oneEndXyz, fbjXyz}

            End If

            Dim lstArr As List(Of XYZ) = arrXyz.ToList

            Dim sjj As String = ""
            Dim ejj As String = ""
            Call SetRebarJsJ(lstArr, sjj, ejj, begNode, endNode)
            Dim reinName As String = Me.name & gjName
            CalcNewRebar(tswjModel.gjxx, reinName, gjName, tswjModel.zj, tswjModel.lb, Me.ClassName, Me.ClassName, tswjModel.djType, lstArr, sjj, ejj, tswjModel.barType, 1, formula, remainGjGap, Nothing, isAddHook, StairRebarType.shoushen, StairRebarType.shoushen, RebarStyle.Standard, begHook, endHook, False, Nothing, True)
        Next

        '向下偏移一个保护层
        Call SetFbjArrOffset(fbjArr, -para.moveVert, smOffsetStr)
    End Sub
#End Region


#Region "ct"

    '剪刀梯-CT 首跑水平段筋、弯折筋、下弯水平段筋、下弯弯折筋范围计算(上方通长加筋+向下两个维护柱宽)
    Private Sub Arrange_CTa(ByVal stairRun As StairRunClass, calcPara As StairCalcParaClass, ByVal paraCol As Collection, Optional style As String = "16G101-2")
        ' Follows the same steps and data hand-offs as Arrange_SWSX_CT, but places its top bars
        ' through Arrange_New_CTa_TBSBZJ and defaults the style to "16G101-2".
        Dim NextLandClass As StairLandClass = stairRun.nextLandClass

        Dim startXyzCalc As XYZ = Nothing
        Dim endXyzCalc As XYZ = Nothing
        Dim height As Double = tdbhc / calcPara.SinValue / 304.8
        CalcStartAndEndXyz(height, calcPara, startXyzCalc, endXyzCalc, 0)

        '新    CT 上方通长加筋(分梯段布筋) - 分梯段通长筋 c6Calc   底筋
        Dim FbjXyzArr As XYZ() = Nothing
        Dim CtTbsbMsg As String = paraCol(g_str_CtTbsbZjLayout).ToString
        Arrange_New_CTa_TBSBZJ(CtTbsbMsg, c1, style, startXyzCalc, endXyzCalc, stairRun, calcPara, NextLandClass, FbjXyzArr)
        If FbjXyzArr IsNot Nothing Then
            Dim AutoName As String = paraCol(g_str_CtFbjMsg).ToString
            Set_Stair_CT_Fbj(AutoName, c16, startXyzCalc, FbjXyzArr, stairRun, NextLandClass, calcPara, False)
        End If

        '上方通长加筋两端分布筋 分梯段通长筋   c14 ↑非模式 双网双向
        Dim c14 As String = paraCol(g_str_c14).ToString
        ' Cleared so that the landing-side result alone sets the edge bars' distribution end.
        FbjXyzArr = Nothing
        If NextLandClass IsNot Nothing Then
            Dim c6CalcZG As String = paraCol(g_str_c6CalcZG).ToString
            Arrange_New_stairRun_SDPBDJ(c6CalcZG, c9CalcZg, style, startXyzCalc, endXyzCalc, stairRun, calcPara, NextLandClass, FbjXyzArr)
            If FbjXyzArr IsNot Nothing Then
                Set_Stair_Fbj(c14, g_str_sdFbjData, startXyzCalc, FbjXyzArr(1), FbjXyzArr(0), {tdbhc, 0}, stairRun, calcPara, NextLandClass, 2, True, XYZ.BasisZ)
            End If
        End If

        ' The base line is rebuilt at the second height before the edge bars are placed.
        height = (calcPara.offsetHeight - tdbhc / calcPara.SinValue) / 304.8
        CalcStartAndEndXyz(height, calcPara, startXyzCalc, endXyzCalc, CalcDiffLen(tbHou, calcPara))

        '新 剪刀梯-CT-通边点筋
        Dim CtTbdjMsg As String = paraCol(g_str_CtTbdjMsg).ToString

        Dim tbdjFbj As XYZ = Nothing
        Arrange_StairRun_CT_TBDJ(CtTbdjMsg, c1, style, startXyzCalc, endXyzCalc, stairRun, calcPara, NextLandClass, tbdjFbj)
        If ThreeDCalcClass.IsXYZDblNothing(tbdjFbj) = False Then
            Dim zWzZ As XYZ = endXyzCalc
            If FbjXyzArr IsNot Nothing Then
                ' The landing-side bars' second point sets the upper end: the Z gap over the
                ' cosine gives the distance along the slope.
                Dim len As Double = (FbjXyzArr(1).Z - endXyzCalc.Z) / calcPara.CosValue * 304.8
                zWzZ = ThreeDCalcClass.GetExpendPt(zWzZ, calcPara.lineVert, len / 304.8)
            Else
                If NextLandClass IsNot Nothing Then
                    ' The fallback target sits 6 mm below the landing top less its height and
                    ' cover.
                    Dim zz As Double = NextLandClass.maxZ - (NextLandClass.Height + ptbbhc + 6) / 304.8
                    Dim lene = (zz - endXyzCalc.Z) / calcPara.CosValue * 304.8
                    zWzZ = ThreeDCalcClass.GetExpendPt(zWzZ, calcPara.lineVert, lene / 304.8)
                End If
            End If
            Set_Stair_Fbj(c14, g_str_sdFbjData, startXyzCalc, tbdjFbj, zWzZ, {tdbhc, 0}, stairRun, calcPara, Nothing, 1, True, Nothing)
        End If
    End Sub


#End Region

End Class
