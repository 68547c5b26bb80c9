' Lays out stair rebar for one stair run. Two routines place bars that run up from the current run
' and bend toward or over the next landing. Arrange_FT drives a whole run by calling a series of
' bar routines and then placing distribution bars. Each placement routine spreads bars across the
' run width with RemainGjClass.CalcLayoutMoveLen and alternates between two parsed bar specs. It
' builds each bar polyline from solid intersections, attaches anchor nodes and passes the result
' to CalcNewRebar. Each routine also returns the end points of its shortest bar through fbjArr,
' which Arrange_FT stores in a dictionary (partly through AssortFTFbj) and later feeds to
' Set_Stair_Fbj and Set_Stair_HXPJ, so the main bars must be laid out first.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports RebarEngine
Imports RebarFunc
Imports RevitLib.RevitTools
Imports RevitLib.RevitTools.Levels
Imports XYZFunc

Partial Public Class NewStairCalcClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Bars go up the slope to a bend, then horizontally to where the next run begins, then along
    ''' the next run. fbjArr receives the shortest bar's segment on the next run.
    ''' </summary>
    Private Sub Arrange_New_Standard_ET_TBXBZJ2(gjxx As String, gjName As String, style As String, startXyz As XYZ, endXyz As XYZ, stairRun As StairRunClass, para As StairCalcParaClass, NextLandClass As StairLandClass, nextStairRun As StairRunClass, nextPara As StairCalcParaClass, ByRef fbjArr As XYZ())
        Dim remainGj As RemainGjClass = Nothing
        Dim remainLen As Double = 0
        Dim rebarCount As Integer = 0
        Dim startDistance As String = GetTDBottomQBJL()
        Dim reinInfoArr As ReinInfoAnalyClass() = Nothing
        ' AnalyzeRebarInfo turns gjxx, the run width and the start distance into bar specs and
        ' leftover spacing data. When it fails, nothing is placed and fbjArr is left as passed in.
        If Not AnalyzeRebarInfo(tdbhc, gjxx, stairRun.tdWidth, startDistance, reinInfoArr, remainLen, remainGj, 2) Then Return
        rebarCount = reinInfoArr(0).gs
        ' Both ends are shifted across the width by the start distance. SetFbjArrOffset after the
        ' loop removes this shift from fbjArr.
        SetTheStartOffset(startXyz, endXyz, para.moveVert, CDbl(startDistance))
        Dim formula As String = MyBase.SetNumericalCalculationFormula(calcAccuracy, "" & CStr(stairRun.tdWidth) & "" & startDistance & "" & CStr(reinInfoArr(0).JM))
        Dim flatVert As XYZ = New XYZ(para.lineVert.X, para.lineVert.Y, 0)
        Dim startHook As RebarHookOrientation = RebarHookOrientation.Left
        Dim endHook As RebarHookOrientation = RebarHookOrientation.Left
        Dim minDistance As Double = Double.MaxValue
        For index As Integer = 0 To rebarCount - 1
            ' Bars alternate between the first two specs: even indexes use reinInfoArr(0) and odd
            ' indexes use reinInfoArr(1). The bar count always comes from the first spec.
            Dim reinInfo As ReinInfoAnalyClass = reinInfoArr(index Mod 2)
            Dim addHook As Boolean = CheckIsAddHook(isHook, reinInfo.lb)
            Dim begXyz As XYZ = startXyz
            Dim finXyz As XYZ = endXyz
            ' Moves the bar line off the run surface by the cover plus the bar diameter.
            CalcNewBegAndEndXyz(tdbhc + reinInfo.zj, para, begXyz, finXyz)
            ' Target level for the horizontal leg: the landing top lowered by its height minus the
            ' cover and the diameter. Millimetres are converted to Revit's feet by 304.8.
            Dim landZ As Double = NextLandClass.maxZ - (NextLandClass.Height - ptbbhc - reinInfo.zj) / 304.8
            ' Dividing the height gap by CosValue gives a length along lineVert. For example, a
            ' 0.4 ft gap with CosValue 0.8 gives 0.5 ft. A result of zero or less means the bar
            ' end is already at or above landZ.
            Dim extendLen As Double = (landZ - finXyz.Z) / para.CosValue
            Dim moveLen As Double = RemainGjClass.CalcLayoutMoveLen(index, rebarCount, reinInfo.zj, remainLen, remainGj)
            Dim movedEnd As XYZ = Func.ThreeDCalcClass.GetExpendPt(finXyz, para.moveVert, moveLen / 304.8)
            Dim bendXyz As XYZ = Func.ThreeDCalcClass.GetExpendPt(movedEnd, para.lineVert, extendLen)
            ' If the bend still sits below landZ after the sideways shift, it is extended again
            ' with a 0.015 ft margin. extendLen then holds this second extension, and the anchor
            ' choice below tests it.
            If bendXyz.Z < landZ Then
                extendLen = (landZ - bendXyz.Z) / para.CosValue + 0.015
                bendXyz = Func.ThreeDCalcClass.GetExpendPt(bendXyz, para.lineVert, extendLen)
            End If
            ' Horizontal probe from the bend, longer than twice the landing member length plus one
            ' foot. It is later intersected with the stair solid to find where the next run
            ' starts.
            Dim farXyz As XYZ = Func.ThreeDCalcClass.GetExpendPt(bendXyz, flatVert, 2 * NextLandClass.maxMbrLen / 304.8 + 1)
            Dim flatCurve As Curve = Line.CreateBound(bendXyz, farXyz)
            Dim anchorNode As NodeCalcClass = Nothing
            Dim anchorXyz As XYZ = Nothing
            Dim anchorPts As XYZ() = Nothing
            Dim runPts As List(Of XYZ)
            Dim topXyz, farRunXyz, endRunXyz As XYZ
            Dim girderNode As NodeCalcClass
            Dim runLen As Double
            Dim rebarPts As List(Of XYZ)
            Dim startJsj, endJsj, rebarName As String
            ' With a positive extension, the bar anchors at its shifted end with zero straight
            ' length. Otherwise, the anchor is the last point where a long horizontal line through
            ' the bend crosses the landing solid, and the rounded distance from the bend is passed
            ' as the straight length.
            If extendLen > 0 Then
                anchorXyz = movedEnd
                Dim anchorLen As Double = 0
                anchorNode = Set_Node_SDPBDJ_AnchorStairRun(movedEnd, -para.lineVert, 0, reinInfo, NextLandClass, style, addHook, anchorLen)
                anchorPts = New XYZ() {movedEnd, bendXyz}
            Else
                Dim lineStart As XYZ = Func.ThreeDCalcClass.GetExpendPt(bendXyz, flatVert, NextLandClass.maxMbrLen * 10 / 304.8)
                Dim lineEnd As XYZ = Func.ThreeDCalcClass.GetExpendPt(bendXyz, -flatVert, NextLandClass.maxMbrLen * 10 / 304.8)
                Dim landPts As List(Of XYZ) = GraphicOperation.GetOrderIntersectXyz(Line.CreateBound(lineStart, lineEnd), NextLandClass.solid)
                ' Fewer than two crossings means the line misses the landing, so this bar is
                ' skipped.
                If landPts.Count < 2 Then
                    Continue For
                End If
                anchorXyz = landPts(landPts.Count - 1)
                Dim straightLen As Double = Math.Round(Func.ThreeDCalcClass.CalcDistance(bendXyz, anchorXyz))
                Dim anchorLen As Double = 0
                anchorNode = Set_Node_SDPBDJ_AnchorStairRun(anchorXyz, -para.lineVert, straightLen, reinInfo, NextLandClass, style, addHook, anchorLen)
                anchorPts = New XYZ() {anchorXyz}
            End If
            If Func.ThreeDCalcClass.IsXYZDblNothing(anchorXyz) Then
                Continue For
            End If
            runPts = GraphicOperation.GetOrderIntersectXyz(flatCurve, stairSolid)
            If runPts Is Nothing OrElse runPts.Count = 0 Then
                Continue For
            End If
            ' The last crossing of the probe with the stair solid marks the next run. It is pulled
            ' back by the cover, divided by the next run's CosValue.
            topXyz = runPts(runPts.Count - 1)
            topXyz = Func.ThreeDCalcClass.GetExpendPt(topXyz, -flatVert, tdbhc / nextPara.CosValue / 304.8)
            ' Projects far along the next run, twice its length over SinValue, then casts back
            ' toward topXyz. The closest hit on the next run's solid becomes the bar's far end.
            farRunXyz = Func.ThreeDCalcClass.GetExpendPt(topXyz, nextPara.lineVert, 2 * nextStairRun.len / nextPara.SinValue / 304.8)
            endRunXyz = GraphicOperation.GetTheClosestIntersection(Line.CreateBound(farRunXyz, topXyz), nextStairRun.solid)
            girderNode = Nothing
            ' An upper-girder anchor is attached only when girder data exists and
            ' WhetherAnchorGirder accepts the segment. Otherwise girderNode stays Nothing.
            If IsCanGetGirderInfo(nextStairRun.UpGrider) Then
                Dim girderInfo As GirderInfoClass = IntersectEleDic(nextStairRun.UpGrider.Id.IntegerValue)
                If WhetherAnchorGirder(endRunXyz, topXyz, girderInfo.solid) Then girderNode = Set_Node_AnchorUpperBeam_NoBend(endRunXyz, reinInfo, nextPara.lineVert, style, girderInfo, addHook, False)
            End If
            runLen = Func.ThreeDCalcClass.CalcDistance(endRunXyz, topXyz)
            ' Only the shortest bar's next-run segment is kept, shifted back across the width by
            ' that bar's move length.
            If runLen < minDistance Then
                minDistance = runLen
                Dim fbjPts As XYZ() = New XYZ() {endRunXyz, topXyz, Nothing}
                fbjArr = GetMoveFbjArr(fbjPts, -para.moveVert, moveLen)
            End If
            ' AndAlso binds tighter than OrElse. So the end hook is Right when the bar was
            ' extended, or when the anchor node holds exactly two points; otherwise it is Left.
            If extendLen > 0 OrElse anchorNode IsNot Nothing AndAlso anchorNode.arrXyz.Length = 2 Then endHook = RebarHookOrientation.Right Else endHook = RebarHookOrientation.Left
            ' Points are ordered as the anchor points, then topXyz, then endRunXyz. SetRebarJsJ
            ' fills the joint strings from both nodes.
            rebarPts = anchorPts.ToList()
            rebarPts.Add(topXyz)
            rebarPts.Add(endRunXyz)
            startJsj = ""
            endJsj = ""
            SetRebarJsJ(rebarPts, startJsj, endJsj, anchorNode, girderNode)
            rebarName = name & gjName
            CalcNewRebar(reinInfo.gjxx, rebarName, gjName, reinInfo.zj, reinInfo.lb, ClassName, ClassName, reinInfo.djType, rebarPts, startJsj, endJsj, reinInfo.barType, 1, formula, remainLen, Nothing, addHook, "", "", RebarStyle.Standard, startHook, endHook, True, Nothing, True)
        Next
        ' Applied even when no bar updated fbjArr during the loop.
        SetFbjArrOffset(fbjArr, -para.moveVert, CDbl(startDistance))
    End Sub

    ''' <summary>
    ''' Bars run from the start point up the slope to the landing level, then horizontally to the
    ''' landing solid. They anchor into the down girder at the start and toward the next run at the
    ''' end.
    ''' </summary>
    Private Sub Arrange_New_Standard_ET_TBSBZJ1(gjxx As String, gjName As String, style As String, startXyz As XYZ, endXyz As XYZ, stairRun As StairRunClass, para As StairCalcParaClass, NextLandClass As StairLandClass, nextStairRun As StairRunClass, nextPara As StairCalcParaClass, ByRef fbjArr As XYZ())
        Dim remainGj As RemainGjClass = Nothing
        Dim remainLen As Double = 0
        Dim rebarCount As Integer = 0
        Dim startDistance As String = GetTDUpQBJL()
        Dim reinInfoArr As ReinInfoAnalyClass() = Nothing
        If Not AnalyzeRebarInfo(tdbhc, gjxx, stairRun.tdWidth, startDistance, reinInfoArr, remainLen, remainGj, 2) Then Return
        rebarCount = reinInfoArr(0).gs
        SetTheStartOffset(startXyz, endXyz, para.moveVert, CDbl(startDistance))
        Dim formula As String = MyBase.SetNumericalCalculationFormula(calcAccuracy, "" & CStr(stairRun.tdWidth) & "" & startDistance & "" & CStr(reinInfoArr(0).JM))
        Dim flatVert As XYZ = New XYZ(para.lineVert.X, para.lineVert.Y, 0)
        Dim rebarPts As List(Of XYZ) = New List(Of XYZ)
        Dim startJsj As String = ""
        Dim endJsj As String = ""
        Dim startHook As RebarHookOrientation = RebarHookOrientation.Left
        Dim endHook As RebarHookOrientation = RebarHookOrientation.Left
        Dim minDistance As Double = Double.MaxValue
        For index As Integer = 0 To rebarCount - 1
            ' Polyline, joint strings and hooks are reset per bar. Without this, the end hook,
            ' which below is only ever switched to Right, would carry over to the next bar.
            rebarPts = New List(Of XYZ)
            startJsj = ""
            endJsj = ""
            startHook = RebarHookOrientation.Left
            endHook = RebarHookOrientation.Left
            Dim reinInfo As ReinInfoAnalyClass = reinInfoArr(index Mod 2)
            Dim addHook As Boolean = CheckIsAddHook(isHook, reinInfo.lb)
            ' Here the sideways layout shift is applied to both ends before any geometry is built.
            Dim moveLen As Double = RemainGjClass.CalcLayoutMoveLen(index, rebarCount, reinInfo.zj, remainLen, remainGj)
            Dim begXyz As XYZ = Func.ThreeDCalcClass.GetExpendPt(startXyz, para.moveVert, moveLen / 304.8)
            Dim finXyz As XYZ = Func.ThreeDCalcClass.GetExpendPt(endXyz, para.moveVert, moveLen / 304.8)
            ' The horizontal leg sits below the landing top by tbHou, the cover and half the bar
            ' diameter, all converted from millimetres.
            Dim landZ As Double = NextLandClass.maxZ - (tbHou + ptbbhc + reinInfo.zj / 2) / 304.8
            Dim heightDiff As Double = landZ - finXyz.Z
            Dim bendXyz As XYZ = Func.ThreeDCalcClass.GetExpendPt(finXyz, para.lineVert, heightDiff / para.CosValue)
            Dim farXyz As XYZ = Func.ThreeDCalcClass.GetExpendPt(bendXyz, flatVert, 2 * NextLandClass.maxMbrLen / 304.8)
            ' Casting from beyond the bend back toward it, the closest hit on the landing solid
            ' ends the horizontal leg. A bar with no hit is skipped.
            Dim landXyz As XYZ = GraphicOperation.GetTheClosestIntersection(Line.CreateBound(farXyz, bendXyz), NextLandClass.solid)
            If Func.ThreeDCalcClass.IsXYZDblNothing(landXyz) Then Continue For
            Dim startNode As NodeCalcClass = Nothing
            Dim endNode As NodeCalcClass
            Dim runLen As Double
            Dim rebarName As String
            Dim girderInfo As GirderInfoClass
            If IsCanGetGirderInfo(stairRun.DownGrider) Then
                girderInfo = IntersectEleDic(stairRun.DownGrider.Id.IntegerValue)
                If WhetherAnchorGirder(begXyz, finXyz, girderInfo.solid) Then
                    ' When style equals mCalcName the bent lower-beam anchor is used; otherwise
                    ' the no-bend one is used.
                    If style = mCalcName & "" Then
                        startNode = Set_Node_AnchorLowerBeam(begXyz, reinInfo, -para.lineVert, style, girderInfo, addHook, True)
                    Else
                        startNode = Set_Node_AnchorLowerBeam_NoBend(begXyz, reinInfo, -para.lineVert, style, girderInfo, addHook, True)
                    End If
                End If
            End If
            Dim endLen As Double = 0
            ' The end node is always built, from the landing point along the next run's direction.
            endNode = Set_BT_AnchorUpperStairRun(landXyz, nextPara.lineVert, reinInfo, nextStairRun, style, addHook, endLen)
            ' The sloped segment from begXyz to bendXyz is measured, and only the shortest one is
            ' kept in fbjArr.
            runLen = Func.ThreeDCalcClass.CalcDistance(begXyz, bendXyz)
            If runLen < minDistance Then
                minDistance = runLen
                Dim fbjPts As XYZ() = New XYZ() {begXyz, bendXyz, Nothing}
                fbjArr = GetMoveFbjArr(fbjPts, -para.moveVert, moveLen)
            End If
            rebarPts.Add(begXyz)
            rebarPts.Add(bendXyz)
            rebarPts.Add(landXyz)
            If endNode IsNot Nothing AndAlso endNode.arrXyz.Length = 2 Then endHook = RebarHookOrientation.Right
            SetRebarJsJ(rebarPts, startJsj, endJsj, startNode, endNode)
            rebarName = name & gjName
            CalcNewRebar(reinInfo.gjxx, rebarName, gjName, reinInfo.zj, reinInfo.lb, ClassName, ClassName, reinInfo.djType, rebarPts, startJsj, endJsj, reinInfo.barType, 1, formula, remainLen, Nothing, addHook, "", "", RebarStyle.Standard, startHook, endHook, True, Nothing, True)
        Next
        SetFbjArrOffset(fbjArr, -para.moveVert, CDbl(startDistance))
    End Sub

    Private Sub Arrange_FT(stairRun As StairRunClass, calcPara As StairCalcParaClass, paraCol As Collection, Optional style As String = "16G101-2")
        ' runLen is the rounded run length plus a rounded ln length for each landing that exists.
        ' A missing landing adds nothing.
        Dim runLen As Double = Math.Round(stairRun.len)
        Dim lnLen As Double = 0
        Dim preLand As StairLandClass = stairRun.PreLandClass
        Dim nextLand As StairLandClass = stairRun.nextLandClass
        If preLand IsNot Nothing Then lnLen += Math.Round(CalcLnLength(calcPara, stairRun, preLand, True))
        If nextLand IsNot Nothing Then lnLen += Math.Round(CalcLnLength(calcPara, stairRun, nextLand, False))
        runLen += lnLen
        Dim fbjDic As Dictionary(Of String, XYZ()) = New Dictionary(Of String, XYZ())
        Dim startXyz As XYZ = Nothing
        Dim endXyz As XYZ = Nothing
        ' The first start and end points are offset by the cover over SinValue, converted from
        ' millimetres.
        Dim offsetLen As Double = tdbhc / calcPara.SinValue / 304.8
        CalcStartAndEndXyz(offsetLen, calcPara, startXyz, endXyz, 0)
        Dim fbjArr As XYZ() = Nothing
        Dim sdpbfwjGjxx As String = paraCol("").ToString()
        Arrange_StairRun_SDPBFWJ(sdpbfwjGjxx, "", runLen, style, startXyz, endXyz, stairRun, calcPara, nextLand, fbjArr)
        If fbjArr IsNot Nothing Then AssortFTFbj(fbjArr, New String() {"", ""}, fbjDic)
        fbjArr = Nothing
        Dim bendXyz As XYZ = Nothing
        Dim xdpbfwjGjxx, tbdjGjxx As String
        If nextLand IsNot Nothing Then
            Dim sdpbdjGjxx As String = paraCol("").ToString()
            Arrange_New_stairRun_SDPBDJ(sdpbdjGjxx, "", style, startXyz, endXyz, stairRun, calcPara, nextLand, fbjArr)
            If fbjArr IsNot Nothing Then
                ' The second returned point is kept as bendXyz so the TBDJ bars below can be
                ' stretched to the same height.
                bendXyz = fbjArr(1)
                fbjDic.Add("", ReverseArr(fbjArr))
            End If
        End If
        ' Start and end are recomputed before the next group, so each later arrange call works
        ' from the points set just before it.
        CalcStartAndEnd(stairRun, calcPara, startXyz, endXyz)
        fbjArr = Nothing
        xdpbfwjGjxx = paraCol("").ToString()
        Set_New_StairRun_BT_XDPBFWJ(xdpbfwjGjxx, "", runLen, style, startXyz, endXyz, stairRun, calcPara, preLand, fbjArr)
        If fbjArr IsNot Nothing Then fbjDic.Add("", fbjArr)
        fbjArr = Nothing
        If preLand IsNot Nothing Then
            Dim tbsbzjGjxx As String = paraCol("").ToString()
            Arrange_New_SWSX_TBSBZJ1(tbsbzjGjxx, "", style, startXyz, endXyz, stairRun, calcPara, preLand, fbjArr)
            If fbjArr IsNot Nothing Then fbjDic.Add("", fbjArr)
        End If
        ' Offset for the TBDJ bars: offsetHeight minus the cover over SinValue, with
        ' CalcDiffLen(tbHou, calcPara) passed as an extra argument.
        offsetLen = (calcPara.offsetHeight - tdbhc / calcPara.SinValue) / 304.8
        CalcStartAndEndXyz(offsetLen, calcPara, startXyz, endXyz, CalcDiffLen(tbHou, calcPara))
        fbjArr = Nothing
        tbdjGjxx = paraCol("").ToString()
        Arrange_New_StairRun_TBDJ(tbdjGjxx, "", style, startXyz, endXyz, stairRun, calcPara, preLand, nextLand, fbjArr)
        If fbjArr IsNot Nothing Then
            Dim lastXyz As XYZ = fbjArr(fbjArr.Length - 1)
            If Not Func.ThreeDCalcClass.IsXYZDblNothing(bendXyz) Then
                ' Stretches the last returned point along lineVert until it reaches bendXyz's
                ' height. The length is computed in millimetres and then converted back, so a 0.4
                ' ft rise with CosValue 0.8 moves the point 0.5 ft.
                Dim extendLen As Double = (bendXyz.Z - lastXyz.Z) / calcPara.CosValue * 304.8
                lastXyz = Func.ThreeDCalcClass.GetExpendPt(lastXyz, calcPara.lineVert, extendLen / 304.8)
            ElseIf nextLand IsNot Nothing Then
                ' Without a bend point, the target level is below the next landing top by its
                ' height, the cover and 6 mm. The gap is measured from endXyz.
                Dim landZ As Double = nextLand.maxZ - (nextLand.Height + ptbbhc + 6) / 304.8
                Dim landExtendLen As Double = (landZ - endXyz.Z) / calcPara.CosValue * 304.8
                lastXyz = Func.ThreeDCalcClass.GetExpendPt(lastXyz, calcPara.lineVert, landExtendLen / 304.8)
            End If
            fbjArr(fbjArr.Length - 1) = lastXyz
            AssortFTFbj(ReverseArr(fbjArr), New String() {"", ""}, fbjDic)
        End If
        ' Each block below runs only when its key is in fbjDic. Every call receives startXyz as
        ' last set for the TBDJ bars.
        If fbjDic.ContainsKey("") Then
            fbjDic.TryGetValue("", fbjArr)
            Dim preHxpjGjxx As String = paraCol("").ToString()
            Set_Stair_HXPJ(preHxpjGjxx, "", startXyz, fbjArr(0), fbjArr(1), stairRun, calcPara, preLand, style, False)
        End If
        If fbjDic.ContainsKey("") Then
            fbjDic.TryGetValue("", fbjArr)
            Dim xdFbjGjxx As String = paraCol("").ToString()
            Set_Stair_Fbj(xdFbjGjxx, "", startXyz, fbjArr(0), fbjArr(1), New Double() {0, tdbhc}, stairRun, calcPara, Nothing, 1, False, Nothing)
        End If
        If fbjDic.ContainsKey("") Then
            fbjDic.TryGetValue("", fbjArr)
            Dim nextHxpjGjxx As String = paraCol("").ToString()
            Set_Stair_HXPJ(nextHxpjGjxx, "", startXyz, fbjArr(0), fbjArr(1), stairRun, calcPara, nextLand, style, False)
        End If
        If fbjDic.ContainsKey("") Then
            fbjDic.TryGetValue("", fbjArr)
            Dim sdFbjGjxx As String = paraCol("").ToString()
            ' {tdbhc, 0} mirrors the {0, tdbhc} passed for the other face's pair.
            Set_Stair_Fbj(sdFbjGjxx, "", startXyz, fbjArr(0), fbjArr(1), New Double() {tdbhc, 0}, stairRun, calcPara, Nothing, 1, False, Nothing)
        End If
        If fbjDic.ContainsKey("") Then
            fbjDic.TryGetValue("", fbjArr)
            Dim tbPreHxpjGjxx As String = paraCol("").ToString()
            ' The Set_Stair_HXPJ calls in this group pass True as the last argument; the earlier
            ' ones pass False.
            Set_Stair_HXPJ(tbPreHxpjGjxx, "", startXyz, fbjArr(0), fbjArr(1), stairRun, calcPara, preLand, style, True)
        End If
        If fbjDic.ContainsKey("") Then
            fbjDic.TryGetValue("", fbjArr)
            Dim tbFbjGjxx As String = paraCol("").ToString()
            ' This pair is passed in reverse order, with a Double array of two zeros.
            Set_Stair_Fbj(tbFbjGjxx, "", startXyz, fbjArr(1), fbjArr(0), New Double(1) {}, stairRun, calcPara, Nothing, 1, True, Nothing)
        End If
        If fbjDic.ContainsKey("") Then
            fbjDic.TryGetValue("", fbjArr)
            Dim tbNextHxpjGjxx As String = paraCol("").ToString()
            Set_Stair_HXPJ(tbNextHxpjGjxx, "", startXyz, fbjArr(0), fbjArr(1), stairRun, calcPara, nextLand, style, True)
        End If
    End Sub

    ''' <summary>
    ''' Files a returned point array into dic and returns without change for Nothing.
    ''' </summary>
    Private Sub AssortFTFbj(fbjArr As XYZ(), keyArr As String(), ByRef dic As Dictionary(Of String, XYZ()))
        If fbjArr Is Nothing Then Return
        ' A two-point array that is horizontal, within 0.0001 rad of perpendicular to BasisZ, is
        ' stored reversed under keyArr(1). Any other two-point array goes under keyArr(0)
        ' unchanged.
        If fbjArr.Length = 2 Then
            Dim lineVec As XYZ = fbjArr(0) - fbjArr(1)
            Dim angle As Double = lineVec.AngleTo(XYZ.BasisZ)
            If Math.Abs(angle - Math.PI / 2) < 0.0001 Then
                dic.Add(keyArr(1), New XYZ() {fbjArr(1), fbjArr(0)})
            Else
                dic.Add(keyArr(0), fbjArr)
            End If
        Else
            ' Longer arrays are split at point 1: points 0 and 1 go under keyArr(0), and points 2
            ' and 1 go under keyArr(1), so both pairs end at the shared point. At least three
            ' points are required.
            dic.Add(keyArr(0), New XYZ() {fbjArr(0), fbjArr(1)})
            dic.Add(keyArr(1), New XYZ() {fbjArr(2), fbjArr(1)})
        End If
    End Sub

End Class
