' Lays out stair-run (ET) reinforcement in a Revit model. For each bar position it shifts a base
' line sideways, finds where the bar meets the run, beam and landing solids, builds the bar's
' polyline and hook sides, and passes the result to CalcNewRebar. Arrange_Standard_ET and
' Arrange_Non_Standard_ET drive the sequence: they call the per-bar layout routines first, then
' feed the fbjArr points those routines return by reference into Set_Stair_Fbj or Set_Stair_CT_Fbj
' for the matching distribution bars. Drawing lengths are in millimetres and are divided by 304.8
' to get Revit's internal feet. Class fields such as name, index, tdbhc, tbHou and ptbbhc are
' shared by every routine.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Func.ThreeDCalcClass
Imports RebarEngine
Imports RebarFunc.GraphicOperation
Imports RevitCXConversionLib.TransformGraphy
Imports System.Math

Partial Public Class NewStairCalcClass
    Inherits BaseGraphy

    '--------------------------------------------------------------以下为ET的计算---------------------------------

    Private Sub Arrange_New_SWSX_DT_TBSBZJ2(ByVal gjxx As String, ByVal gjName As String, ByVal startXyz As XYZ, ByVal endXyz As XYZ,
                                     ByVal style As String, ByVal stairRun As StairRunClass, ByVal para As StairCalcParaClass,
                                     ByVal PreLandClass As StairLandClass, ByVal NextLandClass As StairLandClass,
                                     ByRef fbjArr() As XYZ)
        ' Lays out one bar set along the run. Each bar is anchored at its lower end either into
        ' the beam below or onto the previous landing, and is optionally extended through the next
        ' landing. fbjArr receives the distribution-bar points of the chosen bar. Nothing is
        ' created when AnalyzeRebarInfo fails.
        Dim remainGj As RemainGjClass = Nothing
        Dim remainGjLen As Double = 0
        Dim arrLen As Integer = 0
        Dim downTdTbUpQbjl As String = GetTDUpQBJL() '取图面上的'弯-直-弯'之间的弯到筋尾部的距离
        Dim reinInfoArr() As ReinInfoAnalyClass = Nothing
        If Not AnalyzeRebarInfo(tdbhc, gjxx, stairRun.tdWidth, downTdTbUpQbjl, reinInfoArr, remainGjLen, remainGj, 2) Then Exit Sub
        ' arrLen is the bar count of the first spec; every position up to arrLen-1 is tried, but
        ' positions whose intersections fail are skipped.
        arrLen = reinInfoArr(0).gs
        SetTheStartOffset(startXyz, endXyz, para.moveVert, downTdTbUpQbjl) '将起始和终止点平移到靠近梯板的一边
        ' The formula string is evaluated through SetNumericalCalculationFormula at calcAccuracy
        ' and is passed as hsb to every bar; it uses the first spec's JM only.
        Dim hsb As String = MyBase.SetNumericalCalculationFormula(calcAccuracy,
                                                           "√" & stairRun.tdWidth & "²-" & downTdTbUpQbjl & "²+2×" & reinInfoArr(0).JM)
        Dim sttrt As String = "√" & stairRun.tbWidth & "²+(" & stairRun.tbWidth & "+" & stairRun.tbHeight & ")²"
        ' Horizontal projection of the run direction, so probes into beams and landings run level
        ' instead of along the slope.
        Dim lineVert As XYZ = New XYZ(para.lineVert.X, para.lineVert.Y, 0)
        Dim hook1 As RebarHookOrientation = Autodesk.Revit.DB.Structure.RebarHookOrientation.Right
        Dim hook2 As RebarHookOrientation = Autodesk.Revit.DB.Structure.RebarHookOrientation.Right
        ' Starts at Double.MaxValue so the first bar that reaches the next landing always
        ' qualifies in either comparison below.
        Dim minLen As Double = Double.MaxValue '用于存储最小值的
        For i As Integer = 0 To arrLen - 1
            ' Hook sides are reset on each pass because the checks further down only ever switch
            ' hook2 to Left.
            hook1 = Autodesk.Revit.DB.Structure.RebarHookOrientation.Right
            hook2 = Autodesk.Revit.DB.Structure.RebarHookOrientation.Right
            ' Even positions use reinInfoArr(0) and odd positions reinInfoArr(1), so the two specs
            ' alternate across the width.
            Dim index As Integer = i Mod 2
            Dim reinInfo As ReinInfoAnalyClass = reinInfoArr(index)
            Dim isAddHook As Boolean = CheckIsAddHook(isHook, reinInfo.lb)
            ' Offset of this bar from the start line in millimetres; e.g. 150 mm becomes 150 /
            ' 304.8 ≈ 0.492 ft, applied to both ends.
            Dim moveLen As Double = RemainGjClass.CalcLayoutMoveLen(i, arrLen, reinInfo.zj, remainGjLen, remainGj)
            Dim startMovedXyz As XYZ = GetExpendPt(startXyz, para.moveVert, moveLen / 304.8)
            Dim endMovedXyz As XYZ = GetExpendPt(endXyz, para.moveVert, moveLen / 304.8)
            ' Probes 3 ft back against the run direction from the shifted start to find the first
            ' face of the run solid.
            Dim inLinePt As XYZ = GetExpendPt(startMovedXyz, -para.lineVert, 3)
            Dim intersectionPt As XYZ =
                GetTheClosestIntersection(Line.CreateBound(startMovedXyz, inLinePt), stairRun.solid)
            If IsXYZDblNothing(intersectionPt) Then Continue For '如果梯板和梁不相交的话,直接continue
            ' Moves the hit point up the run by cover plus bar diameter measured across the slope;
            ' e.g. tdbhc 15, zj 10 and SinValue 0.5 give 50 mm, about 0.164 ft.
            intersectionPt = GetExpendPt(intersectionPt, para.lineVert, (tdbhc + reinInfo.zj) / para.SinValue / 304.8)
            ' Probes 4 ft horizontally backwards to find where the level line leaves the run
            ' solid, which gives the height of the joint with the beam.
            Dim outLinePt As XYZ = GetExpendPt(intersectionPt, -lineVert, 4)
            Dim outPt As XYZ = GetTheClosestIntersection(Line.CreateBound(intersectionPt, outLinePt), stairRun.solid)
            If IsXYZDblNothing(outPt) Then Continue For
            Dim dhPtArr() As XYZ = Nothing '获取吊筋的点
            Dim fbjPtArr() As XYZ = Nothing '获取分布筋的点
            Dim nodeCalc As NodeCalcClass = Nothing
            If PreLandClass Is Nothing Then '前面为梁的时候
                Dim crossHeight As Double = Round(CalcDistance(intersectionPt, outPt)) '梯板与梁相交线的高度值
                ' The bar bends into the beam only if the joint is deep enough: below cover, it
                ' must exceed 4.5 diameters with a hook or reach 3 diameters without one. E.g. zj
                ' 12, tdbhc 15 and crossHeight 80 give 65 > 54, so a hooked bar keeps the bend.
                If (isAddHook AndAlso crossHeight - tdbhc > 4.5 * reinInfo.zj) OrElse
                    (Not isAddHook AndAlso crossHeight - tdbhc >= 3 * reinInfo.zj) Then
                    ' Pulls the outer point back horizontally by the cover so the bent leg stays
                    ' inside the beam.
                    outPt = GetExpendPt(outPt, lineVert, tdbhc / 304.8)
                    fbjPtArr = {outPt, intersectionPt, endMovedXyz}
                    ' dhPtArr keeps the bent leg only when the joint height exceeds JM; otherwise
                    ' it starts at the joint point while fbjPtArr still keeps the bend.
                    If crossHeight > reinInfo.JM Then
                        dhPtArr = {outPt, intersectionPt, endMovedXyz}
                    Else
                        dhPtArr = {intersectionPt, endMovedXyz}
                    End If
                Else
                    fbjPtArr = {intersectionPt, endMovedXyz}
                    dhPtArr = {intersectionPt, endMovedXyz}
                End If
            Else '当前面为休息平台的时候的端点坐标
                Dim landTopZ As Double = PreLandClass.maxZ - (tbHou + ptbbhc + reinInfo.zj) / 304.8 '楼层板最大高度-图面上的楼层板厚-平台板的保护层-分布筋直径
                ' The Z gap divided by CosValue turns the vertical gap into a length along the
                ' run, already in feet because both Z values are.
                Dim landMoveLen As Double = (landTopZ - intersectionPt.Z) / para.CosValue '梯板和梁相交点距离板最大高度的长度
                Dim endPt As XYZ = GetExpendPt(intersectionPt, para.lineVert, landMoveLen)
                Dim dist As Double = Round(CalcDistance(outPt, intersectionPt)) '平台板和梯板之间的直段距离
                ' A short straight step means the landing face lies within cover plus diameter of
                ' the run, so the anchor starts from a point moved back down the run instead of
                ' from outPt.
                If dist < (tdbhc + reinInfo.zj) / para.SinValue Then '如果这段距离小于梯板的保护层-当前图元板的保护层-分布筋的直径
                    intersectionPt = GetExpendPt(intersectionPt, -para.lineVert, (tdbhc + reinInfo.zj) / para.SinValue / 304.8)
                    fbjPtArr = {intersectionPt, endMovedXyz}
                    nodeCalc = Set_Node_AnchorLowerLand(intersectionPt, -para.lineVert, reinInfo, PreLandClass, style, isAddHook)
                Else '如果大于的话
                    fbjPtArr = {outPt, intersectionPt, endMovedXyz}
                    nodeCalc = Set_Node_AnchorLowerLand(outPt, -lineVert, reinInfo, PreLandClass, style, isAddHook)
                End If
                ' The hanger-point list runs from the landing-top point to the bar's current upper
                ' end.
                dhPtArr = {endPt, fbjPtArr(fbjPtArr.Length - 1)}
            End If

            Dim startPt As XYZ = Nothing
            Dim nextSoupNode As NodeCalcClass = Nothing
            '找到最终的入梁的分布筋端点
            If Not (NextLandClass Is Nothing) Then
                ' With a next landing, the upper end slides along the run to the landing top less
                ' thickness, cover and diameter; e.g. a 0.4 ft rise at CosValue 0.8 moves it 0.5
                ' ft, or 152.4 mm.
                Dim maxZ As Double = NextLandClass.maxZ - (tbHou + ptbbhc + reinInfo.zj) / 304.8 '休息平台最大高度减去结构面层-板自身厚度-分布筋直径
                Dim moveLenZ As Double = (maxZ - endMovedXyz.Z) / para.CosValue * 304.8
                endMovedXyz = GetExpendPt(endMovedXyz, para.lineVert, moveLenZ / 304.8)    '这里z轴的点可能已经变了,所以判断的时候要重新求一次平台板的最大高点
                ' The level probe reaches four times the landing's maxMbrLen past the end so that
                ' it crosses the landing.
                Dim landInlinePt As XYZ = GetExpendPt(endMovedXyz, lineVert, NextLandClass.maxMbrLen * 4 / 304.8)
                Dim newLine As Line = Line.CreateBound(landInlinePt, endMovedXyz)
                Dim inters As XYZ = GetTheClosestIntersection(newLine, NextLandClass.solid)  '与平台板的交点
                If Not IsXYZDblNothing(inters) Then
                    Dim beamStartPt As XYZ = Nothing
                    Dim girderClass As GirderInfoClass = Nothing '顶部相交的梁或板
                    Dim newStairLandingGirderColl As Collection = GetStairLandingGirder(NextLandClass, XYToPointDouble(endMovedXyz), XYToPointDouble(landInlinePt)) '获取休息平台板上的梁集合
                    Dim upIntersectEle As XYZ = Nothing
                    ' If a beam on the landing is hit, the bar ends at the beam with an upper
                    ' anchor node, and upIntersectEle keeps whichever of the beam point and
                    ' landing intersection is closer to the end.
                    If GetCurveToSolidRemote(newStairLandingGirderColl, Line.CreateBound(endMovedXyz, landInlinePt), girderClass, beamStartPt) Then
                        startPt = beamStartPt
                        Dim direc As XYZ = startPt - endMovedXyz
                        nextSoupNode = Set_Node_AnchorUpperBeam(startPt, reinInfo, direc, style, girderClass, isAddHook, True)
                        If CalcDistance(endMovedXyz, startPt) > CalcDistance(endMovedXyz, inters) Then
                            upIntersectEle = inters
                        Else
                            upIntersectEle = startPt
                        End If
                    Else
                        ' Without a beam, the end point is the landing intersection pulled back by
                        ' the landing cover.
                        startPt = GetExpendPt(inters, -lineVert, ptbbhc / 304.8)
                        upIntersectEle = startPt
                    End If
                    Dim dimeLen As Double = Round(CalcDistance(endMovedXyz, upIntersectEle))
                    ' When JudgeLangShape is true the shortest reach over the landing wins,
                    ' otherwise the longest; fbjArr is rebuilt only for a bar that beats minLen.
                    If JudgeLangShape(NextLandClass) Then
                        If dimeLen < minLen Then
                            minLen = dimeLen
                            ' Grows dhPtArr by one slot, overwrites the old last point with the
                            ' shifted end and appends the landing point; e.g. {joint, end} becomes
                            ' {joint, shifted end, landing point}.
                            ReDim Preserve dhPtArr(dhPtArr.Length)
                            dhPtArr(dhPtArr.Length - 1) = upIntersectEle
                            dhPtArr(dhPtArr.Length - 2) = endMovedXyz
                            '获取分布筋布置点
                            fbjArr = GetMoveFbjArr(dhPtArr, -para.moveVert, moveLen)
                        End If
                    Else
                        If dimeLen > minLen OrElse minLen = Double.MaxValue Then
                            minLen = dimeLen
                            ReDim Preserve dhPtArr(dhPtArr.Length)
                            dhPtArr(dhPtArr.Length - 1) = upIntersectEle
                            dhPtArr(dhPtArr.Length - 2) = endMovedXyz
                            '获取分布筋布置点
                            fbjArr = GetMoveFbjArr(dhPtArr, -para.moveVert, moveLen)
                        End If
                    End If
                End If
            End If
            '获取分布筋布置点
            If fbjArr Is Nothing Then fbjArr = GetMoveFbjArr(dhPtArr, -para.moveVert, moveLen)
            ' Replaces the last point with endMovedXyz, which may have been moved to the landing
            ' level above.
            fbjPtArr(fbjPtArr.Length - 1) = endMovedXyz
            Dim rebarCurve As List(Of XYZ) = fbjPtArr.ToList
            ' startPt stays Nothing when there is no next landing or no intersection, so the curve
            ' then ends at endMovedXyz.
            If Not IsXYZDblNothing(startPt) Then
                rebarCurve.Add(startPt)
            End If
            Dim jsjCbx As String = ""
            Dim jsjCby As String = ""
            ' SetRebarJsJ fills jsjCbx and jsjCby from the curve and from the lower and upper
            ' anchor nodes.
            SetRebarJsJ(rebarCurve, jsjCbx, jsjCby, nodeCalc, nextSoupNode) '设置JSJ

            If Not nodeCalc Is Nothing Then
                ' hook2 turns Left when the lower node is straight, or when its first leg is
                ' horizontal (angle to Z within 0.0001 rad of π/2). The four-point test below can
                ' also turn it Left.
                If nodeCalc.arrXyz.Length = 2 Then '如果只有两个点的话,代表没有弯锚
                    hook2 = Autodesk.Revit.DB.Structure.RebarHookOrientation.Left
                Else
                    Dim dirc As XYZ = nodeCalc.arrXyz(0) - fbjPtArr(0)
                    Dim angle As Double = dirc.AngleTo(XYZ.BasisZ)
                    If Abs(angle - Math.PI / 2) < 0.0001 Then
                        hook2 = Autodesk.Revit.DB.Structure.RebarHookOrientation.Left
                    End If
                End If
            End If
            Dim curveNum As Integer = rebarCurve.Count
            ' A two-point upper node is not counted as an extra leg, so the count drops by one
            ' before the four-point test.
            If Not (nextSoupNode Is Nothing) AndAlso nextSoupNode.arrXyz.Length = 2 Then
                curveNum = curveNum - 1
            End If
            If curveNum = 4 Then
                hook2 = Autodesk.Revit.DB.Structure.RebarHookOrientation.Left
            End If
            ' rebarName depends on the class-level name set by the caller.
            Dim rebarName As String = name & gjName
            CalcNewRebar(reinInfo.gjxx, rebarName, gjName, reinInfo.zj, reinInfo.lb, ClassName,
                         ClassName, reinInfo.djType, rebarCurve, jsjCbx, jsjCby, reinInfo.barType, 1,
                         hsb, 0, Nothing, isAddHook, "", "", RebarStyle.Standard, hook1, hook2, False, Nothing, True)
        Next
        ' Offsets the collected distribution points by downTdTbUpQbjl toward -moveVert, opposite
        ' to the direction passed to SetTheStartOffset.
        SetFbjArrOffset(fbjArr, -para.moveVert, downTdTbUpQbjl)
    End Sub
    Private Sub Arrange_Non_Standard_ET(ByVal stairRun As StairRunClass,
                                        ByVal calcPara As StairCalcParaClass, ByVal paraCol As Collection, ByVal style As String)
        ' Runs the bar groups of an irregular run in order: lower bars, upper bars over them,
        ' straight bottom bars and distribution bars when a landing exists, then the run's own
        ' bottom bars with distribution bars. Each layout step fills fbjArr for the next
        ' distribution call, so fbjArr is cleared between groups.
        Dim PreLandClass As StairLandClass = stairRun.nextLandClass
        Dim fbjArr() As XYZ = Nothing
        Dim startXyz As XYZ = Nothing
        Dim endXyz As XYZ = Nothing
        ' Cover measured across the slope, in feet, offsets the base line for the first groups.
        Dim offsetLen As Double = tdbhc / calcPara.SinValue / 304.8
        CalcStartAndEndXyz(offsetLen, calcPara, startXyz, endXyz, 0)

        Dim downGjxx As String = paraCol.Item("41062").ToString
        Arrange_New_ET_TBSBZJ1(downGjxx, "下钢筋", style, startXyz, endXyz, stairRun, calcPara, PreLandClass, fbjArr)
        ' Upper bars are placed only when the lower-bar layout produced distribution points.
        If Not (fbjArr Is Nothing) Then
            Dim upGjxx As String = paraCol.Item("40504").ToString
            Set_Stair_CT_Fbj(upGjxx, "上钢筋", startXyz, fbjArr, stairRun, PreLandClass, calcPara, False)
        End If
        Dim fbjGjxx As String = paraCol.Item("40436").ToString
        fbjArr = Nothing
        If Not (PreLandClass Is Nothing) Then
            Dim downGjxx2 As String = paraCol.Item("41408").ToString
            Arrange_New_stairRun_SDPBDJ(downGjxx2, "上休息平台的直段底筋", style, startXyz, endXyz, stairRun, calcPara, PreLandClass, fbjArr)
            If Not (fbjArr Is Nothing) Then
                Set_Stair_Fbj(fbjGjxx, "分布筋", startXyz, fbjArr(1), fbjArr(0), New Double() {tdbhc, 0}, stairRun, calcPara,
                              PreLandClass, 2, True, XYZ.BasisZ)
            End If
        End If
        ' For the run's own bottom bars, the offset is offsetHeight less the slope cover, and
        ' CalcDiffLen(tbHou, calcPara) is passed as the extra argument.
        offsetLen = (calcPara.offsetHeight - tdbhc / calcPara.SinValue) / 304.8
        CalcStartAndEndXyz(offsetLen, calcPara, startXyz, endXyz, CalcDiffLen(tbHou, calcPara))
        Dim PrePoint As XYZ = Nothing
        Dim downGjxx3 As String = paraCol.Item("41444").ToString
        Arrange_StairRun_CT_TBDJ(downGjxx3, "梯板的下钢筋", style, startXyz, endXyz, stairRun, calcPara, PreLandClass, PrePoint)
        ' Distribution bars for this group run from PrePoint to layPt; layPt starts at endXyz and
        ' is extended up the run to a landing level when one is known.
        If Not (IsXYZDblNothing(PrePoint)) Then
            Dim layPt As XYZ = endXyz
            If Not (fbjArr Is Nothing) Then
                ' The vertical gap to the straight-bar point becomes a length along the slope in
                ' millimetres, then feet; e.g. 0.3 ft at CosValue 0.75 gives 121.92 mm.
                Dim lenDif As Double = (fbjArr(1).Z - endXyz.Z) / calcPara.CosValue * 304.8
                layPt = GetExpendPt(layPt, calcPara.lineVert, lenDif / 304.8)
            Else
                If Not (PreLandClass Is Nothing) Then
                    ' Without straight bars, the landing level is taken as maxZ less the landing
                    ' Height, the cover and a further 6 mm.
                    Dim maxZ As Double = PreLandClass.maxZ - (PreLandClass.Height + ptbbhc + 6) / 304.8
                    Dim lenDif As Double = (maxZ - endXyz.Z) / calcPara.CosValue * 304.8
                    layPt = GetExpendPt(layPt, calcPara.lineVert, lenDif / 304.8)
                End If
            End If
            Set_Stair_Fbj(fbjGjxx, "分布筋", startXyz, PrePoint, layPt, New Double() {tdbhc, 0},
                          stairRun, calcPara, Nothing, 1, True, Nothing)
        End If
    End Sub

    Private Sub Arrange_New_ET_TBSBZJ1(ByVal gjxx As String, ByVal gjName As String, ByVal style As String, ByVal startXyz As XYZ, ByVal endXyz As XYZ,
                                       ByVal stairRun As StairRunClass, ByVal para As StairCalcParaClass,
                                       ByVal NextLandClass As StairLandClass, ByRef fbjArr() As XYZ)

        ' Lays out the straight lower bars of a run. Each bar goes from the shifted start to the
        ' shifted end and may get a lower anchor into the beam under the run. With a next landing,
        ' it is lengthened to the landing level and ends at the landing intersection. fbjArr gets
        ' three points with a landing and two without.
        Dim remainGj As RemainGjClass = Nothing
        Dim remainGjLen As Double = 0
        Dim arrLen As Integer = 0
        Dim downTdTbUpQbjl As String = GetTDUpQBJL() '取图面上的'弯-直-弯'之间的弯到筋尾部的距离
        Dim reinInfoArr() As ReinInfoAnalyClass = Nothing
        If Not AnalyzeRebarInfo(tdbhc, gjxx, stairRun.tdWidth, downTdTbUpQbjl, reinInfoArr, remainGjLen, remainGj, 2) Then Exit Sub
        arrLen = reinInfoArr(0).gs
        SetTheStartOffset(startXyz, endXyz, para.moveVert, downTdTbUpQbjl) '将起始和终止点平移到靠近梯板的一边
        Dim hsb As String = MyBase.SetNumericalCalculationFormula(calcAccuracy,
                                                 "√" & stairRun.tdWidth & "²-" & downTdTbUpQbjl & "²+2×" & reinInfoArr(0).JM)

        Dim lineVert As XYZ = New XYZ(para.lineVert.X, para.lineVert.Y, 0)
        Dim hook1 As RebarHookOrientation = RebarHookOrientation.Right
        Dim hook2 As RebarHookOrientation = RebarHookOrientation.Right
        Dim minLen As Double = Double.MaxValue '用于存储最小值
        For i As Integer = 0 To arrLen - 1
            hook1 = RebarHookOrientation.Right
            hook2 = RebarHookOrientation.Right
            ' Alternates the two specs by position parity, as in the upper-bar routine.
            Dim index As Integer = i Mod 2
            Dim reinInfo As ReinInfoAnalyClass = reinInfoArr(index)
            Dim isAddHook As Boolean = CheckIsAddHook(isHook, reinInfo.lb)
            Dim moveLen As Double = RemainGjClass.CalcLayoutMoveLen(i, arrLen, reinInfo.zj, remainGjLen, remainGj)
            Dim startMovedXyz As XYZ = GetExpendPt(startXyz, para.moveVert, moveLen / 304.8)
            Dim endMovedXyz As XYZ = GetExpendPt(endXyz, para.moveVert, moveLen / 304.8)
            Dim nodeCalc As NodeCalcClass = Nothing
            ' Anchoring needs the lower girder to be registered in IntersectEleDic and the bar
            ' line to meet its solid; style equal to mCalcName & "跨中" gets the bent anchor, any
            ' other style the straight one.
            If IsCanGetGirderInfo(stairRun.DownGrider) Then '如果梯板下部直接相交梁的类型
                Dim upGirderClass As GirderInfoClass = IntersectEleDic.Item(stairRun.DownGrider.Id.IntegerValue)
                If WhetherAnchorGirder(startMovedXyz, endMovedXyz, upGirderClass.solid) Then
                    If style.Equals(mCalcName & "跨中") Then
                        nodeCalc = Set_Node_AnchorLowerBeam(startMovedXyz, reinInfo, -para.lineVert,
                                                            style, upGirderClass, isAddHook, True)
                    Else
                        nodeCalc = Set_Node_AnchorLowerBeam_NoBend(startMovedXyz, reinInfo, -para.lineVert,
                                                            style, upGirderClass, isAddHook, True)
                    End If
                End If
            End If
            Dim startPt As XYZ = Nothing
            If Not (NextLandClass Is Nothing) Then
                Dim maxZ As Double = NextLandClass.maxZ - (tbHou + ptbbhc + reinInfo.zj) / 304.8 '休息平台最大高度减去结构面层-板自身厚度-分布筋直径
                ' Same landing-level adjustment as in the upper-bar routine: the Z gap divided by
                ' CosValue, converted to millimetres and back.
                Dim moveLenZ As Double = (maxZ - endMovedXyz.Z) / para.CosValue * 304.8
                endMovedXyz = GetExpendPt(endMovedXyz, para.lineVert, moveLenZ / 304.8)    '这里z轴的点可能已经变了,所以判断的时候要重新求一次平台板的最大高点
                Dim inlinePt As XYZ = GetExpendPt(endMovedXyz, lineVert, NextLandClass.maxMbrLen * 4 / 304.8)
                Dim newLine As Line = Line.CreateBound(inlinePt, endMovedXyz)
                Dim inters As XYZ = GetTheClosestIntersection(newLine, NextLandClass.solid)  '与平台板的交点
                ' A bar whose level probe misses the landing is skipped, so no rebar is created at
                ' that position.
                If IsXYZDblNothing(inters) Then Continue For
                startPt = inters
                Dim dimeLen As Double = Round(CalcDistance(endMovedXyz, inters))
                If JudgeLangShape(NextLandClass) Then
                    If dimeLen < minLen Then
                        minLen = dimeLen
                        fbjArr = {startMovedXyz, endMovedXyz, inters}
                    End If
                Else
                    If dimeLen > minLen OrElse minLen = Double.MaxValue Then
                        minLen = dimeLen
                        fbjArr = {startMovedXyz, endMovedXyz, inters}
                    End If
                End If
            Else
                ' Without a landing, every bar overwrites fbjArr, so the last position processed
                ' supplies the points.
                fbjArr = {startMovedXyz, endMovedXyz}
            End If
            Dim rebarCurve As List(Of XYZ) = New List(Of XYZ)
            rebarCurve.Add(startMovedXyz)
            rebarCurve.Add(endMovedXyz)
            If Not IsXYZDblNothing(startPt) Then
                rebarCurve.Add(startPt)
            End If
            Dim jsjCbx As String = ""
            Dim jsjCby As String = ""
            ' Only a lower anchor node is passed, since this routine never builds an upper one.
            SetRebarJsJ(rebarCurve, jsjCbx, jsjCby, nodeCalc, Nothing) '设置JSJ
            Dim rebarName As String = name & gjName
            CalcNewRebar(reinInfo.gjxx, rebarName, gjName, reinInfo.zj, reinInfo.lb, ClassName,
                         ClassName, reinInfo.djType, rebarCurve, jsjCbx, jsjCby, reinInfo.barType, 1,
                         hsb, 0, Nothing, isAddHook, "", "", RebarStyle.Standard, hook1, hook2, False, Nothing, True)
        Next
        SetFbjArrOffset(fbjArr, -para.moveVert, downTdTbUpQbjl)
    End Sub

    '生成标准ET的钢筋
    Private Sub Arrange_Standard_ET(ByVal etClass As RunEtTypeClass)
        ' Builds a standard ET from a RunEtTypeClass that pairs a previous run with the next one.
        ' Order: upper bars on the next run, lower bars on the previous run, straight bottom bars
        ' on the landing between them, then the previous run's bottom bars, each followed by its
        ' distribution bars. Bar definitions come from gjxxColl, loaded for the previous run.
        Dim preRunClass As StairRunClass = etClass.preRunClass
        Dim preCalcPara As StairCalcParaClass = etClass.preCalcPara
        Dim nextRunClass As StairRunClass = etClass.nextRunClass
        Dim nextCalcPara As StairCalcParaClass = etClass.nextCalcPara
        ' index and name are class fields; name prefixes every rebar created below.
        index = etClass.index
        name = "第" & index
        Dim style As String = mCalcName & "跨中"
        ' Short runs use the 短筋 style instead of the mid-span one.
        If preRunClass.note = "短跑" Then style = "短筋"
        Dim gjxxColl As Collection = Nothing
        LoadStairRunRebarInfo(preRunClass, gjxxColl)
        Dim PreLandClass As StairLandClass = preRunClass.nextLandClass
        Dim startXyz As XYZ = Nothing
        Dim endXyz As XYZ = Nothing
        Dim fbjArr() As XYZ = Nothing
        Dim offsetLen As Double = tdbhc / preCalcPara.SinValue / 304.8
        ' The upper-bar base line comes from the next run's parameters and is then refined by
        ' CalcStartAndEnd for that run.
        CalcStartAndEndXyz(offsetLen, nextCalcPara, startXyz, endXyz, 0)
        CalcStartAndEnd(nextRunClass, nextCalcPara, startXyz, endXyz)
        Dim downGjxx As String = gjxxColl.Item("40504").ToString
        ' Keeps the next run's start point, because startXyz is reassigned below and the landing
        ' segments must later end there.
        Dim PreEndXyz As XYZ = startXyz
        Dim downGjxx1 As String = gjxxColl.Item("41026").ToString
        Arrange_New_SWSX_TBSBZJ2(downGjxx1, "上钢筋1", style, startXyz, endXyz, nextRunClass, nextCalcPara, PreLandClass, fbjArr)
        If Not (fbjArr Is Nothing) Then
            Set_Stair_Fbj(downGjxx, "上钢筋", startXyz, fbjArr(0), fbjArr(1), New Double() {0, tdbhc}, nextRunClass, nextCalcPara,
                          Nothing, 1, False, Nothing)
        End If

        fbjArr = Nothing
        CalcStartAndEndXyz(offsetLen, preCalcPara, startXyz, endXyz, 0)

        Dim downGjxx2 As String = gjxxColl.Item("41062").ToString
        Arrange_New_Standard_ET_TBSBZJ1(downGjxx2, "下钢筋", style, startXyz, endXyz, preRunClass, preCalcPara, PreLandClass, nextRunClass, nextCalcPara, fbjArr)
        If Not (fbjArr Is Nothing) Then
            ' The third distribution point is rebuilt from PreEndXyz, moved along the next run to
            ' fbjArr(1)'s height; e.g. a 0.5 ft gap at CosValue 0.8 gives 190.5 mm.
            Dim lenDif As Double = (fbjArr(1).Z - PreEndXyz.Z) / nextCalcPara.CosValue * 304.8
            fbjArr(2) = GetExpendPt(PreEndXyz, nextCalcPara.lineVert, lenDif / 304.8)
            ' Two segments: along the previous run from fbjArr(0) to fbjArr(1), then across the
            ' landing from fbjArr(1) to fbjArr(2) with type 3 and BasisZ.
            Set_Stair_Fbj(downGjxx, "上钢筋", startXyz, fbjArr(0), fbjArr(1), New Double() {tdbhc, 0}, preRunClass, preCalcPara,
                          Nothing, 1, False, Nothing)
            Set_Stair_Fbj(downGjxx, "上钢筋", startXyz, fbjArr(1), fbjArr(2), New Double() {0, 0}, preRunClass, preCalcPara,
                          PreLandClass, 3, False, XYZ.BasisZ)
        End If
        Dim fbjGjxx As String = gjxxColl.Item("40436").ToString

        fbjArr = Nothing
        If Not (PreLandClass Is Nothing) Then
            Dim downGjxx3 As String = gjxxColl.Item("41408").ToString
            Arrange_New_Standard_ET_TBXBZJ2(downGjxx3, "上休息平台的直段底筋", style, startXyz, endXyz, preRunClass, preCalcPara, PreLandClass, nextRunClass, nextCalcPara, fbjArr)
        End If

        ' The previous run's bottom bars use offsetHeight less the slope cover, with CalcDiffLen
        ' applied for tbHou.
        offsetLen = (preCalcPara.offsetHeight - tdbhc / preCalcPara.SinValue) / 304.8
        CalcStartAndEndXyz(offsetLen, preCalcPara, startXyz, endXyz, CalcDiffLen(tbHou, preCalcPara))
        If Not (fbjArr Is Nothing) Then
            Dim lenDif As Double = (fbjArr(1).Z - endXyz.Z) / preCalcPara.CosValue * 304.8
            ' The landing segment end is recomputed from the new endXyz so the distribution bars
            ' follow the bottom layer.
            fbjArr(2) = GetExpendPt(endXyz, preCalcPara.lineVert, lenDif / 304.8)
            Set_Stair_Fbj(fbjGjxx, "分布筋", startXyz, fbjArr(0), fbjArr(1), New Double() {tdbhc, 0}, preRunClass, preCalcPara,
                          Nothing, 1, True, Nothing)
            Set_Stair_Fbj(fbjGjxx, "分布筋", startXyz, fbjArr(1), fbjArr(2), New Double() {0, 0}, preRunClass, preCalcPara,
                          PreLandClass, 3, True, XYZ.BasisZ)
        End If

        Dim downGjxx4 As String = gjxxColl.Item("41444").ToString

        Dim PrePoint1 As XYZ = Nothing

        Arrange_StairRun_CT_TBDJ(downGjxx4, "梯板的下钢筋", style, startXyz, endXyz, preRunClass, preCalcPara, PreLandClass, PrePoint1)
        ' These distribution bars end at layPt. It is raised to fbjArr(1)'s height when straight
        ' bars exist; otherwise it goes to the landing maxZ less (Height minus ptbbhc).
        If Not (IsXYZDblNothing(PrePoint1)) Then
            Dim layPt As XYZ = endXyz
            If Not (fbjArr Is Nothing) Then
                Dim lenDif As Double = (fbjArr(1).Z - endXyz.Z) / preCalcPara.CosValue * 304.8
                layPt = GetExpendPt(endXyz, preCalcPara.lineVert, lenDif / 304.8)
            Else
                If Not (PreLandClass Is Nothing) Then
                    Dim maxZ As Double = PreLandClass.maxZ - (PreLandClass.Height - ptbbhc) / 304.8
                    Dim lenDif As Double = (maxZ - endXyz.Z) / preCalcPara.CosValue * 304.8
                    layPt = GetExpendPt(endXyz, preCalcPara.lineVert, lenDif / 304.8)
                End If
            End If
            Set_Stair_Fbj(fbjGjxx, "分布筋", startXyz, PrePoint1, layPt, New Double() {tdbhc, 0}, preRunClass, preCalcPara,
                          Nothing, 1, True, Nothing)
        End If

    End Sub

End Class
