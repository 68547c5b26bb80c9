' Places stair-run reinforcement in Revit for the partial NewStairCalcClass. Two routines step a
' bar set across the run width, find each bar's end points by intersecting probe lines with run or
' landing solids, attach anchorage nodes and pass the point list to CalcNewRebar. A third routine
' runs a whole CT layout: it calls placement routines in order and feeds each one's returned
' fbjArr points into the matching distribution-bar call. Class fields such as tdbhc, tbHou,
' ptbbhc, isHook and name are shared by all routines. Millimetre values are divided by 304.8 to
' get Revit's internal feet.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Func
Imports RebarFunc
Imports RevitCXConversionLib

Partial Public Class NewStairCalcClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Places bars that run from the lower landing up the slope to the shifted start line, and
    ''' returns through fbjArr the end points of one chosen bar for later distribution bars.
    ''' </summary>
    Private Sub Arrange_New_SWSX_TBSBZJ1(gjxx As String, gjName As String, style As String,
                                     startXyz As XYZ, endXyz As XYZ, ByVal stairRun As StairRunClass, ByVal para As StairCalcParaClass,
                                     ByVal PreLandClass As StairLandClass, ByRef fbjArr() As XYZ)
        Dim remainGjClass As RebarEngine.RemainGjClass = Nothing
        Dim totalRemainLen As Double = 0
        Dim totalCount As Integer = 0
        Dim tdUpQbjl As String = GetTDUpQBJL()

        Dim rebarInfoArr As ReinInfoAnalyClass() = Nothing
        ' If analysis fails, nothing is placed and fbjArr is left as passed in; the bar count
        ' comes from the first entry's gs.
        If Not AnalyzeRebarInfo(tdbhc, gjxx, stairRun.tdWidth, tdUpQbjl, rebarInfoArr, totalRemainLen, remainGjClass, 2) Then Exit Sub
        totalCount = rebarInfoArr(0).gs
        ' The start points are offset by tdUpQbjl before stepping; SetFbjArrOffset at the end
        ' applies the opposite direction (-para.moveVert) to the returned points.
        SetTheStartOffset(startXyz, endXyz, para.moveVert, tdUpQbjl)

        Dim backLen As String = SetNumericalCalculationFormula(calcAccuracy, "砼墙" & stairRun.tdWidth & "-" & tdUpQbjl &
                  "=" & rebarInfoArr(0).JM)
        Dim gjDesc As String = "砼墙" & stairRun.tbWidth & "/" & stairRun.tbWidth & "H=" & stairRun.tbHeight &
                  "/L'"
        Dim vecOfLines As XYZ = New XYZ(para.lineVert.X, para.lineVert.Y, 0)
        Dim hook1 As RebarHookOrientation = RebarHookOrientation.Left
        Dim hook2 As RebarHookOrientation = RebarHookOrientation.Left
        ' Double.MaxValue works as a "no bar chosen yet" marker for the shortest/longest selection
        ' further down.
        Dim totalLen As Double = Double.MaxValue
        For i As Integer = 0 To totalCount - 1
            hook1 = RebarHookOrientation.Left
            hook2 = RebarHookOrientation.Left
            ' Bars alternate between entries 0 and 1 of rebarInfoArr, so the array needs two
            ' entries whenever totalCount is above one.
            Dim index As Integer = i Mod 2
            Dim du As ReinInfoAnalyClass = rebarInfoArr(index)
            Dim isAddHook1 As Boolean = CheckIsAddHook(isHook, du.lb)
            '先计算上端点垂直向下的偏移
            Dim zPoint As Double = PreLandClass.maxZ - (tbHou + ptbbhc + du.zj) / 304.8
            ' The vertical drop from startXyz down to zPoint is divided by CosValue to get a
            ' length along the slope, rounded to whole millimetres; a drop of 0.5 ft with CosValue
            ' 0.8 gives 190.5, which Math.Round (round-half-to-even) turns into 190.
            Dim zMoveLen As Double = System.Math.Round((startXyz.Z - zPoint) / para.CosValue * 304.8)
            Dim startXyzVert As XYZ = ThreeDCalcClass.GetExpendPt(startXyz, -para.lineVert, zMoveLen / 304.8)
            '再计算平行感觉偏移向量偏移点
            Dim moveLen As Double = RebarEngine.RemainGjClass.CalcLayoutMoveLen(i, totalCount, du.zj, totalRemainLen, remainGjClass)
            Dim startPt As XYZ = ThreeDCalcClass.GetExpendPt(startXyz, para.moveVert, moveLen / 304.8)
            Dim startVertPt As XYZ = ThreeDCalcClass.GetExpendPt(startXyzVert, para.moveVert, moveLen / 304.8)
            ' The probe line runs from one maxMbrLen on one side of the bar point to twice that on
            ' the other, so it crosses the whole landing solid.
            Dim p11 As XYZ = ThreeDCalcClass.GetExpendPt(startVertPt, -vecOfLines, 2 * PreLandClass.maxMbrLen / 304.8)
            Dim p12 As XYZ = ThreeDCalcClass.GetExpendPt(startVertPt, vecOfLines, PreLandClass.maxMbrLen / 304.8)
            Dim tempLine As Curve = Line.CreateBound(p12, p11)
            Dim intersectL As List(Of XYZ) = GraphicOperation.GetOrderIntersectXyz(tempLine, PreLandClass.solid)
            ' Fewer than two ordered hits means the probe missed the landing, and that bar is
            ' skipped; p2 and p4 are the first and last hits.
            If intersectL.Count < 2 Then Continue For
            Dim p2 As XYZ = intersectL(0)
            Dim p4 As XYZ = intersectL(intersectL.Count - 1)

            Dim p1 As XYZ = Nothing
            Dim endToPt As XYZ = Nothing
            Dim landJsInfo As NodeCalcClass = Nothing

            Dim girdergirder As Collection = GetStairLandingGirder(PreLandClass, TransformGraphy.XYToPointDouble(p2), TransformGraphy.XYToPointDouble(p11))
            Dim intersectPt As XYZ = Nothing
            Dim girderInfo As GirderInfoClass = Nothing
            Dim rebarCurve1 As Curve = Line.CreateBound(p2, p11)
            ' If the probe toward p11 hits a landing girder, the lower end stops at the hit point
            ' and is anchored into that beam.
            If GetCurveToSolidRemote(girdergirder, rebarCurve1, girderInfo, intersectPt) Then
                p1 = intersectPt
                Dim tempp1 As XYZ = p1 - p2
                landJsInfo = Set_Node_AnchorLowerBeam(p1, du, tempp1, style, girderInfo, isAddHook1, False)
                If ThreeDCalcClass.CalcDistance(p2, p1) > ThreeDCalcClass.CalcDistance(p2, p4) Then
                    endToPt = p4
                Else
                    endToPt = p1
                End If
            Else
                ' With no girder, the lower end runs ptbbhc millimetres past the far landing face
                ' p4.
                p1 = ThreeDCalcClass.GetExpendPt(p4, vecOfLines, ptbbhc / 304.8)
                endToPt = p4
            End If

            '第一跑
            Dim extendLen As Double = 0
            ' extendLen comes back from the upper anchorage calculation and limits how far up the
            ' slope p3 may sit.
            Dim stairRunJs As NodeCalcClass = Set_BT_AnchorUpperStairRun(p2, para.lineVert, du, stairRun, style, isAddHook1, extendLen)
            Dim p3 As XYZ = startVertPt
            ' p3 stays at the slope point unless the anchorage length is shorter than the distance
            ' from p2, in which case it is pulled back to p2 plus extendLen.
            If extendLen < ThreeDCalcClass.CalcDistance(p2, startVertPt) Then
                p3 = ThreeDCalcClass.GetExpendPt(p2, vecOfLines, extendLen / 304.8)
            End If
            '筛查最长的配筋
            Dim totalLenTemp As Double = System.Math.Round(ThreeDCalcClass.CalcDistance(p1, startVertPt))
            ' For landings that JudgeLangShape accepts, the shortest bar supplies fbjArr;
            ' otherwise the longest does. The MaxValue test lets the first bar win, because no
            ' length is greater than MaxValue.
            If JudgeLangShape(PreLandClass) Then
                If totalLenTemp < totalLen Then
                    fbjArr = {p1, p3}
                    totalLen = totalLenTemp
                End If
            Else
                If totalLen = Double.MaxValue OrElse totalLenTemp > totalLen Then
                    fbjArr = {p1, p3}
                    totalLen = totalLenTemp
                End If
            End If
            Dim pts As New List(Of XYZ)
            pts.Add(p1)
            pts.Add(p2)
            Dim strJsj1 As String = ""
            Dim strJsj2 As String = ""
            ' SetRebarJsJ fills in the anchorage texts and can add node points to pts, which the
            ' hook choice below then checks.
            SetRebarJsJ(pts, strJsj1, strJsj2, landJsInfo, stairRunJs)
            ' Four points flips the second hook. Three points flips the first hook only when the
            ' run node has exactly two points.
            If pts.Count = 4 Then
                hook2 = RebarHookOrientation.Right
            Else
                If pts.Count = 3 AndAlso stairRunJs IsNot Nothing AndAlso stairRunJs.arrXyz.Length = 2 Then
                    hook1 = RebarHookOrientation.Right
                End If
            End If
            Dim rebarName As String = name & gjName
            CalcNewRebar(du.gjxx, rebarName, gjName, du.zj, du.lb, ClassName, ClassName, du.djType, pts, strJsj1, strJsj2, du.barType, 1, backLen,
                         0, Nothing, isAddHook1, gjDesc, gjDesc, RebarStyle.Standard, hook1, hook2, False, Nothing, True)
        Next
        ' Undoes the start offset from the top on the returned representative points.
        SetFbjArrOffset(fbjArr, -para.moveVert, tdUpQbjl)
    End Sub

    ''' <summary>
    ''' Places bars along the slope from the run's lower end to the upper girder, handling both a
    ''' run with no lower landing and one that rests on a landing. It stores the first bar's
    ''' reporting points in fbjArr.
    ''' </summary>
    Private Sub Arrange_New_SWSX_TBSBZJ2(gjxx As String, gjName As String, style As String,
                                     startXyz As XYZ, endXyz As XYZ, ByVal stairRun As StairRunClass, ByVal para As StairCalcParaClass,
                                     ByVal PreLandClass As StairLandClass, ByRef fbjArr() As XYZ)
        Dim remainGjClass As RebarEngine.RemainGjClass = Nothing
        Dim totalRemainLen As Double = 0
        Dim totalCount As Integer = 0
        Dim tdUpQbjl As String = GetTDUpQBJL()

        Dim rebarInfoArr As ReinInfoAnalyClass() = Nothing
        If Not AnalyzeRebarInfo(tdbhc, gjxx, stairRun.tdWidth, tdUpQbjl, rebarInfoArr, totalRemainLen, remainGjClass, 2) Then Exit Sub
        totalCount = rebarInfoArr(0).gs
        SetTheStartOffset(startXyz, endXyz, para.moveVert, tdUpQbjl)

        Dim backLen As String = SetNumericalCalculationFormula(calcAccuracy, "砼墙" & stairRun.tdWidth & "-" & tdUpQbjl &
                  "=" & rebarInfoArr(0).JM)
        Dim gjDesc As String = "砼墙" & stairRun.tbWidth & "/" & stairRun.tbWidth & "H=" & stairRun.tbHeight &
                  "/L'"

        Dim vecOfLines As XYZ = New XYZ(para.lineVert.X, para.lineVert.Y, 0)
        Dim hook1 As RebarHookOrientation = RebarHookOrientation.Left
        Dim hook2 As RebarHookOrientation = RebarHookOrientation.Left
        '增加剪力墙生成斜二道
        For i As Integer = 0 To totalCount - 1
            hook1 = RebarHookOrientation.Left
            hook2 = RebarHookOrientation.Left
            Dim index As Integer = i Mod 2
            Dim du As ReinInfoAnalyClass = rebarInfoArr(index)
            Dim isAddHook1 As Boolean = CheckIsAddHook(isHook, du.lb)
            '第一跑
            Dim moveLen As Double = RebarEngine.RemainGjClass.CalcLayoutMoveLen(i, totalCount, du.zj, totalRemainLen, remainGjClass)
            Dim startPt As XYZ = ThreeDCalcClass.GetExpendPt(startXyz, para.moveVert, moveLen / 304.8)
            Dim endPt As XYZ = ThreeDCalcClass.GetExpendPt(endXyz, para.moveVert, moveLen / 304.8)
            ' A 3 ft probe down the slope finds where the bar line leaves the run solid; if there
            ' is no hit, the bar is skipped.
            Dim startPt1 As XYZ = ThreeDCalcClass.GetExpendPt(startPt, -para.lineVert, 3)
            Dim p1 As XYZ = GraphicOperation.GetTheClosestIntersection(Line.CreateBound(startPt, startPt1), stairRun.solid)
            If ThreeDCalcClass.IsXYZDblNothing(p1) Then Continue For
            ' The hit is moved back up the slope by cover plus diameter over SinValue; tdbhc 20,
            ' zj 12 and SinValue 0.5 give 64 mm.
            p1 = ThreeDCalcClass.GetExpendPt(p1, para.lineVert, (tdbhc + du.zj) / para.SinValue / 304.8)
            Dim p2 As XYZ = ThreeDCalcClass.GetExpendPt(p1, -vecOfLines, 4)
            ' A horizontal 4 ft probe back from p1 finds the run's lower face at p3; with no hit,
            ' the bar is skipped.
            Dim p3 As XYZ = GraphicOperation.GetTheClosestIntersection(Line.CreateBound(p1, p2), stairRun.solid)
            If ThreeDCalcClass.IsXYZDblNothing(p3) Then Continue For
            '计算上端点连接点
            Dim stairGirderInfo As GirderInfoClass = Nothing
            Dim upJs As NodeCalcClass = Nothing
            ' The upper anchorage is built only when an upper girder is available, looked up in
            ' IntersectEleDic by its element id.
            If IsCanGetGirderInfo(stairRun.UpGrider) Then
                stairGirderInfo = IntersectEleDic(stairRun.UpGrider.Id.IntegerValue)
                upJs = Set_Node_AnchorUpperBeam(endPt, du, para.lineVert, style, stairGirderInfo, isAddHook1, True)
            End If
            Dim fbjArrRelative As XYZ() = Nothing
            Dim fbjArrAbsolute As XYZ() = Nothing
            '计算是不是直梯
            '进行下端梁端梯
            Dim landJsInfo As NodeCalcClass = Nothing
            If PreLandClass Is Nothing Then
                Dim distance As Double = System.Math.Round(ThreeDCalcClass.CalcDistance(p1, p3))
                ' Without a landing, the horizontal tail from p3 is kept only if it is long enough
                ' after cover: more than 4.5 diameters with a hook, at least 3 diameters without.
                ' For zj 12 that is more than 54 mm or at least 36 mm.
                If (isAddHook1 AndAlso distance - tdbhc > 4.5 * du.zj) OrElse
                    (Not isAddHook1 AndAlso distance - tdbhc >= 3 * du.zj) Then
                    p3 = ThreeDCalcClass.GetExpendPt(p3, vecOfLines, tdbhc / 304.8)
                    fbjArrAbsolute = {p3, p1, endPt}
                    '人为规定，如果超高值大于du。JM，则按绝对坐标出图,否则相对坐标
                    If distance > du.JM Then
                        fbjArrRelative = {p3, p1, endPt}
                    Else
                        fbjArrRelative = {p1, endPt}
                    End If
                Else
                    fbjArrAbsolute = {p1, endPt}
                    fbjArrRelative = {p1, endPt}
                End If
            Else
                ' With a landing, the target level sits below its top by the landing thickness,
                ' cover and half a bar diameter, and is projected along the slope to p1Vert.
                Dim zPoint As Double = PreLandClass.maxZ - (tbHou + ptbbhc + du.zj / 2) / 304.8
                Dim zMoveLen As Double = (zPoint - p1.Z) / para.CosValue * 304.8
                Dim p1Vert As XYZ = ThreeDCalcClass.GetExpendPt(p1, para.lineVert, zMoveLen / 304.8)
                Dim jljs As Double = System.Math.Round(ThreeDCalcClass.CalcDistance(p3, p1))
                ' A short horizontal leg pulls p1 down the slope and anchors along the slope into
                ' the landing; otherwise the bar keeps the p3 leg and anchors horizontally.
                If jljs < (tdbhc + du.zj) / para.SinValue Then
                    p1 = ThreeDCalcClass.GetExpendPt(p1, -para.lineVert, (tdbhc + du.zj) / para.SinValue / 304.8)
                    fbjArrAbsolute = {p1, endPt}
                    landJsInfo = Set_Node_AnchorLowerLand(p1, -para.lineVert, du, PreLandClass,
                                                          style, isAddHook1)
                Else
                    fbjArrAbsolute = {p3, p1, endPt}
                    landJsInfo = Set_Node_AnchorLowerLand(p3, -vecOfLines, du, PreLandClass,
                                                          style, isAddHook1)
                End If
                ' The reported points always end at endPt, but start from the level-projected
                ' point instead of the actual lower end.
                fbjArrRelative = {p1Vert, fbjArrAbsolute(fbjArrAbsolute.Length - 1)}
            End If
            ' Only the first bar placed sets fbjArr, because later bars see it already assigned.
            If fbjArr Is Nothing Then fbjArr = fbjArrRelative
            Dim fbjList As New List(Of XYZ)
            fbjList = fbjArrAbsolute.ToList()
            Dim strJsj1 As String = ""
            Dim strJsj2 As String = ""
            SetRebarJsJ(fbjList, strJsj1, strJsj2, landJsInfo, upJs)
            ' The second hook flips when the landing anchorage has exactly two points.
            If landJsInfo IsNot Nothing AndAlso landJsInfo.arrXyz.Length = 2 Then hook2 = RebarHookOrientation.Right
            Dim rebarName As String = name & gjName
            CalcNewRebar(du.gjxx, rebarName, gjName, du.zj, du.lb, ClassName, ClassName, du.djType, fbjList, strJsj1, strJsj2, du.barType, 1,
                         backLen,
                         0, Nothing, isAddHook1, gjDesc, gjDesc, RebarStyle.Standard, hook1, hook2, False, Nothing, True)
        Next
        SetFbjArrOffset(fbjArr, -para.moveVert, tdUpQbjl)
    End Sub

    ''' <summary>
    ''' Runs the 16G CT stair layout in order: lower and upper distribution bars on the upper plane,
    ''' the top bars with their distribution bars, slab bottom bars when a next landing exists, and
    ''' finally the lower-plane bottom bars. Each bar set's fbjArr output decides where its
    ''' distribution bars go.
    ''' </summary>
    Private Sub Arrange_16G_CT(ByVal stairRun As StairRunClass, ByVal calcPara As StairCalcParaClass,
                               ByVal paraCol As Collection, Optional ByVal style As String = "16G101-2-CT")

        ' With a following landing, the bar length is the run length plus the computed landing
        ' span, rounded.
        Dim fsLen As Double = System.Math.Round(stairRun.len)
        Dim nextLand As StairLandClass = stairRun.nextLandClass
        If nextLand IsNot Nothing Then
            fsLen = System.Math.Round(CalcLnLength(calcPara, stairRun, nextLand, False) + stairRun.len)
        End If

        Dim startXyz As XYZ = Nothing
        Dim endXyz As XYZ = Nothing
        '计算偏移标高所在点
        Dim offsetHeight As Double = tdbhc / calcPara.SinValue / 304.8
        CalcStartAndEndXyz(offsetHeight, calcPara, startXyz, endXyz, 0)
        '进行上平跑下分布筋平行底梁的分布筋绘制
        Dim fbjArr As XYZ() = Nothing
        Dim gjxx1 As String = paraCol("下方布筋信息").ToString()
        Dim vertical As String = FormatString(GetCalcSetValueByName(mCalcName & "板分布筋等级"))
        Set_StairRun_LowerFWJ(gjxx1, "公共基础分布筋", vertical, fsLen, style,
                                  startXyz, endXyz, stairRun,
                                  calcPara, fbjArr)
        ' Distribution bars are placed only if the main bar call returned representative points.
        If fbjArr IsNot Nothing Then
            Dim gjxx2 As String = paraCol("上分布筋信息").ToString()
            Set_Stair_Fbj(gjxx2, "公共基础上分布筋", startXyz,
                          fbjArr(0), fbjArr(1), {tdbhc, tdbhc},
                          stairRun, calcPara, Nothing, 1, False, Nothing)
        End If
        '进行上平跑上铁的绘制
        fbjArr = Nothing
        Dim gjxx As String = paraCol("上铁信息").ToString()
        Arrange_StairRun_SDPBFWJ(gjxx, "公共基础上铁",
                                 fsLen, style, startXyz, endXyz, stairRun,
                               calcPara, nextLand, fbjArr)
        If fbjArr IsNot Nothing Then
            Dim gjxx2 As String = paraCol("下铁信息").ToString()
            Set_Stair_CT_Fbj(gjxx2, "公共基础下铁",
                          startXyz, fbjArr, stairRun, nextLand, calcPara, False)
        End If

        '先进行现浇板下层配筋
        Dim fbjGjxx As String = paraCol("下分布筋信息").ToString()
        ' fbjArr is cleared so the bottom-slab call can fill it; the lower-plane step later reads
        ' it to decide the end point.
        fbjArr = Nothing
        If nextLand IsNot Nothing Then
            Dim downGjxx As String = paraCol("板下层配筋").ToString()
            Arrange_New_stairRun_SDPBDJ(downGjxx, "公共基础板下层钢筋", style, startXyz,
                                             endXyz, stairRun, calcPara, nextLand, fbjArr)
            If fbjArr IsNot Nothing Then
                ' The points are passed reversed with BasisZ, so these distribution bars are laid
                ' from fbjArr(1) toward fbjArr(0).
                Set_Stair_Fbj(fbjGjxx, "公共基础下铁",
                              startXyz, fbjArr(1), fbjArr(0), {tdbhc, 0},
                              stairRun, calcPara, nextLand, 2, True, XYZ.BasisZ)
            End If
        End If

        '进行下平跑钢筋的绘制
        '计算偏移标高所在点
        offsetHeight = (calcPara.offsetHeight - tdbhc / calcPara.SinValue) / 304.8
        ' Recomputes start and end for the lower plane, using the run's offsetHeight minus the
        ' cover term and a length difference based on tbHou.
        CalcStartAndEndXyz(offsetHeight, calcPara, startXyz, endXyz, CalcDiffLen(tbHou, calcPara))
        Dim p1 As XYZ = Nothing
        Dim gjxx3 As String = paraCol("下铁信息").ToString()
        Arrange_StairRun_CT_TBDJ(gjxx3, "公共基础下铁", style, startXyz,
                               endXyz, stairRun, calcPara, nextLand, p1)
        ' The distribution bars for the lower-plane bars need the returned point p1; if it is
        ' empty they are skipped.
        If Not ThreeDCalcClass.IsXYZDblNothing(p1) Then
            Dim p2 As XYZ = endXyz
            If fbjArr IsNot Nothing Then
                ' If the slab bottom bars produced points, the end is moved along the slope to the
                ' elevation of fbjArr(1).
                Dim moveLen As Double = (fbjArr(1).Z - endXyz.Z) / calcPara.CosValue * 304.8
                p2 = ThreeDCalcClass.GetExpendPt(p2, calcPara.lineVert, moveLen / 304.8)
            ElseIf nextLand IsNot Nothing Then
                ' Otherwise, when a next landing exists, the end is moved along the slope to a
                ' level below the landing top.
                Dim zpoint As Double = nextLand.maxZ - (nextLand.Height + ptbbhc + 6) / 304.8
                Dim moveLen As Double = (zpoint - endXyz.Z) / calcPara.CosValue * 304.8
                p2 = ThreeDCalcClass.GetExpendPt(p2, calcPara.lineVert, moveLen / 304.8)
            End If
            Set_Stair_Fbj(fbjGjxx, "公共基础下铁", startXyz,
                          p1, p2, {tdbhc, 0},
                          stairRun, calcPara, Nothing, 1, True, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Places distribution bars for CT top bars using the two- or three-point array returned by the
    ''' top-bar routine.
    ''' </summary>
    Private Sub Set_Stair_CT_Fbj(gjxx As String, gjName As String, runOriXyz As XYZ, fbjArr() As XYZ,
                                 stairRun As StairRunClass, stairLand As StairLandClass, para As StairCalcParaClass,
                                 ByVal isTowardUp As Boolean)
        ' Arrays that are not two points long are read as three points, giving two distribution
        ' segments that meet at fbjArr(1).
        If fbjArr.Length = 2 Then
            Dim vecBase As XYZ = fbjArr(0) - fbjArr(1)
            Dim angBase As Double = vecBase.AngleTo(XYZ.BasisZ)
            ' A segment at right angles to Z, within 0.0001 rad, is horizontal. It is laid
            ' reversed with the landing and BasisZ; a sloped segment is laid forward without them.
            If System.Math.Abs(angBase - System.Math.PI / 2) < 0.0001 Then
                Set_Stair_Fbj(gjxx, gjName, runOriXyz, fbjArr(1), fbjArr(0), {tdbhc, 0}, stairRun, para, stairLand, 1, isTowardUp, XYZ.BasisZ)
            Else
                Set_Stair_Fbj(gjxx, gjName, runOriXyz, fbjArr(0), fbjArr(1), {tdbhc, 0}, stairRun, para, Nothing, 1, isTowardUp, Nothing)
            End If
        Else
            Set_Stair_Fbj(gjxx, gjName, runOriXyz, fbjArr(0), fbjArr(1), {tdbhc, 0}, stairRun, para, Nothing, 1, isTowardUp, Nothing)
            ' The second segment runs from the third point back to the shared middle point, as a
            ' horizontal landing-style segment.
            Set_Stair_Fbj(gjxx, gjName, runOriXyz, fbjArr(2), fbjArr(1), {tdbhc, 0}, stairRun, para, stairLand, 2, isTowardUp, XYZ.BasisZ)
        End If

    End Sub
End Class
