' Lays out the bottom-layer bars of a DT-type stair run and the outlines that the bent bars
' follow. Arrange_16G_DT and Arrange_SWSX_DT are the entry points. Each computes a sloped
' start/end base line and calls segment routines in a fixed order: the flat part, the next
' landing, the previous landing and then the sloped run. Each segment routine creates one bar per
' layout position through CalcNewRebar and hands back fbjArr, a two- or three-point outline that
' the Set_Stair_*Fbj calls then fill with bars. fbjArr is reset between stages, and fbj_spbhou
' from the next-landing stage adjusts the sloped stage's last point, so the stage order matters.
Option Strict Off
Imports System.Math
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports RebarEngine
Imports Func.ThreeDCalcClass
Imports RebarFunc
Imports RebarFunc.GraphicOperation
Imports RevitCXConversionLib.TransformGraphy
Imports CxGeometryLib
Imports RevitLib.LineFunc
Imports CadLib.DimensionApi
Imports GraphicsMathLib

Partial Public Class NewStairCalcClass
    Inherits BaseGraphy

    '底筋参数

#Region "底层"

#Region "踢板"

    ''' <summary>
    ''' 安排新出图的TBSBZJ-2
    ''' </summary>
    ''' <param name="gjxx"></param>
    ''' <param name="gjName"></param>
    ''' <param name="style"></param>
    ''' <param name="startXyz"></param>
    ''' <param name="endXyz"></param>
    ''' <param name="stairRun"></param>
    ''' <param name="para"></param>
    ''' <param name="NextLandClass"></param>
    ''' <remarks></remarks>
    Private Sub Arrange_New_CTa_TBSBZJ(ByVal gjxx As String, ByVal gjName As String, ByVal style As String, ByVal startXyz As XYZ, ByVal endXyz As XYZ,
                                       ByVal stairRun As StairRunClass, ByVal para As StairCalcParaClass, ByVal NextLandClass As StairLandClass,
                                       ByRef fbjArr() As XYZ)
        ' Places NumCount bars across the run width, each with an optional turn-up leg at the
        ' start and an optional leg into the next landing, and returns through fbjArr the outline
        ' chosen among the bars.
        Dim remain As RemainGjClass = Nothing  '定义钢筋布置类
        Dim layoutLen As Double = 0
        Dim NumCount As Integer = 0   '个数
        Dim defaultGj As String = GetTDUpQBJL()  '获取默认钢筋
        Dim reinInfoAnalyArr() As ReinInfoAnalyClass = Nothing  '钢筋信息数组
        Dim aLayGjAttri As Double = 0  '宽度内钢筋间的距离，用于修正实际布置的钢筋层数
        '1.分析钢筋信息
        If AnalyzeRebarInfo(tdbhc, gjxx, stairRun.tdWidth, defaultGj, reinInfoAnalyArr, aLayGjAttri, remain, 2) = False Then Exit Sub
        ' The loop reads entry i Mod 2, so with more than one bar the analysis array must hold at
        ' least two entries even though the count comes only from the first.
        NumCount = reinInfoAnalyArr(0).gs
        '2.安排起点和终点的偏移位置
        SetTheStartOffset(startXyz, endXyz, para.moveVert, defaultGj)
        ' For example, tdWidth 1200 and defaultGj "15" give "TB1200 - 15*2-" followed by the first
        ' entry's JM.
        Dim calFormula As String = SetNumericalCalculationFormula(calcAccuracy, "TB" & stairRun.tdWidth & " - " & defaultGj & "*2-" & reinInfoAnalyArr(0).JM)
        ' Z is dropped so this is the horizontal projection of the run direction; it is used for
        ' the turn-up leg and the probe toward the landing.
        Dim lineVert As New XYZ(para.lineVert.X, para.lineVert.Y, 0)  '水平线方向计算
        Dim hookOri_s As RebarHookOrientation = RebarHookOrientation.Left  '起点弯钩方向
        Dim hookOri_e As RebarHookOrientation = RebarHookOrientation.Left   '终点弯钩方向
        ' Double.MaxValue marks "no distance recorded yet"; the non-L-shaped branch below tests
        ' for it explicitly.
        Dim maxDis As Double = Double.MaxValue '定义最大距离用于倒筋
        For i As Integer = 0 To NumCount - 1
            ' Reset for every bar because a bar with a turn-up leg switches both hooks to Right.
            hookOri_s = RebarHookOrientation.Left
            hookOri_e = RebarHookOrientation.Left
            Dim nIndex As Integer = i Mod 2   '定义钢筋信息数组的序列
            Dim aReinInfoAnaly As ReinInfoAnalyClass = reinInfoAnalyArr(nIndex)
            Dim isAddHook As Boolean = CheckIsAddHook(isHook, aReinInfoAnaly.lb)
            ' reDis is this bar's lateral offset in millimetres; dividing by 304.8 converts it to
            ' Revit's internal feet for GetExpendPt.
            Dim reDis As Double = RemainGjClass.CalcLayoutMoveLen(i, NumCount, aReinInfoAnaly.zj, layoutLen, remain)
            Dim newSaturatedPt As XYZ = GetExpendPt(startXyz, para.moveVert, reDis / 304.8) '起始边基点
            Dim newEndSaturatedPt As XYZ = GetExpendPt(endXyz, para.moveVert, reDis / 304.8) '终边基点

            Dim begNode As NodeCalcClass = Nothing
            Dim endNode As NodeCalcClass = Nothing  '定义节点的值
            Dim turnUpPt As XYZ = Nothing '起始边上翻90度的起点
            '计算起点如果 平板段弯曲往上
            Dim spLen As Double = GetStairRunSPLen(startXyz, New XYZ(para.startXyz.X, para.startXyz.Y, startXyz.Z), stairRun.solid)  '获取PB下表面到TB20距离
            ' A turn-up is only tried when this length exceeds twice tdbhc, e.g. tdbhc 15 needs
            ' spLen above 30.
            If spLen > (2 * tdbhc) Then
                ' Probes 2 internal units straight up from the shifted start to find the surface
                ' above it in the run solid.
                Dim SPBendPt As XYZ = GetExpendPt(newSaturatedPt, New XYZ(0, 0, 1), 2)
                Dim intPt As XYZ = GetTheClosestIntersection(Line.CreateBound(newSaturatedPt, SPBendPt), stairRun.solid)
                If IsXYZDblNothing(intPt) = False Then
                    ' Target top elevation is the hit point lowered by tbHou plus tdbhc
                    ' millimetres.
                    Dim tbTopElev As Double = intPt.Z - (tbHou + tdbhc) / 304.8  '计算出当前踏步板上表面的Z坐标值
                    ' The vertical gap is divided by CosValue to turn it into a distance along the
                    ' slope, e.g. a 0.1 gap with CosValue 0.8 moves the start 0.125 along
                    ' lineVert.
                    Dim topOffset As Double = (tbTopElev - newSaturatedPt.Z) / para.CosValue  '计算出具体偏移量
                    newSaturatedPt = GetExpendPt(newSaturatedPt, para.lineVert, topOffset)

                    ' Length of the turn-up leg in mm: spLen plus the rise gained by the slope
                    ' shift (topOffset·SinValue, in mm), minus tdbhc, rounded.
                    Dim spTopLen As Double = Math.Round(spLen + topOffset * para.SinValue * 304.8 - tdbhc)
                    ' The turn-up point lies horizontally behind the shifted start, so the bar
                    ' bends there before running up the slope.
                    turnUpPt = GetExpendPt(newSaturatedPt, -lineVert, (spTopLen) / 304.8)
                End If
            End If

            '改变后的终边坐标
            Dim endLandOriXYZ As XYZ = Nothing
            '改变后的梯板终边坐标
            If NextLandClass IsNot Nothing Then
                ' Target elevation under the landing top: tbHou, ptbbhc and this bar's diameter zj
                ' below NextLandClass.maxZ, all in millimetres.
                Dim landBotElev As Double = NextLandClass.maxZ - (tbHou + ptbbhc + aReinInfoAnaly.zj) / 304.8
                ' Vertical gap over CosValue gives the slide along the slope, computed in mm and
                ' converted back on the next step.
                Dim endOffset As Double = (landBotElev - newEndSaturatedPt.Z) / para.CosValue * 304.8
                '改变后的终边的基点
                newEndSaturatedPt = GetExpendPt(newEndSaturatedPt, para.lineVert, endOffset / 304.8)

                ' The probe reaches four times the landing's maxMbrLen beyond the end, so the line
                ' crosses the landing solid and any girder under it.
                Dim pt01 As XYZ = GetExpendPt(newEndSaturatedPt, lineVert, NextLandClass.maxMbrLen * 4 / 304.8)
                Dim line1 As Line = Line.CreateBound(pt01, newEndSaturatedPt)
                Dim intPt As XYZ = GetTheClosestIntersection(line1, NextLandClass.solid)
                If IsXYZDblNothing(intPt) = False Then
                    '暂时处理起点坐标
                    Dim landTbTopXYZ As XYZ = Nothing
                    Dim supportGirder As GirderInfoClass = Nothing
                    Dim landLenXYZ As XYZ = Nothing

                    ' Girders are searched only between the plan (XY) positions of the end point
                    ' and the probe point.
                    Dim girColl As Collection = GetStairLandingGirder(NextLandClass, XYToPointDouble(newEndSaturatedPt), XYToPointDouble(pt01))

                    Dim newEndPt As XYZ = Nothing
                    ' With a supporting girder, the bar anchors at the girder point through an
                    ' upper-beam node, and the outline end takes whichever is nearer: the girder
                    ' point or the landing intersection.
                    If GetCurveToSolidRemote(girColl, Line.CreateBound(newEndSaturatedPt, pt01), supportGirder, landTbTopXYZ) = True Then
                        endLandOriXYZ = landTbTopXYZ
                        landLenXYZ = (endLandOriXYZ - newEndSaturatedPt)
                        endNode = Set_Node_AnchorUpperBeam(endLandOriXYZ, aReinInfoAnaly, landLenXYZ, style, supportGirder, isAddHook, True)
                        If CalcDistance(newEndSaturatedPt, endLandOriXYZ) > CalcDistance(newEndSaturatedPt, intPt) Then
                            newEndPt = intPt
                        Else
                            newEndPt = endLandOriXYZ
                        End If
                    Else
                        ' Without a girder, the bar ends ptbbhc millimetres short of the landing
                        ' intersection, measured horizontally back toward the run.
                        endLandOriXYZ = GetExpendPt(intPt, -lineVert, ptbbhc / 304.8)
                        newEndPt = endLandOriXYZ
                    End If
                    Dim distance As Double = Math.Round(CalcDistance(newEndSaturatedPt, newEndPt))
                    ' The outline comes from the bar with the shortest leg when JudgeLangShape is
                    ' true and from the longest otherwise, e.g. legs 300, 250 and 280 keep 250 or
                    ' 300.
                    If JudgeLangShape(NextLandClass) = True Then
                        If distance < maxDis Then
                            maxDis = distance
                            fbjArr = {newSaturatedPt, newEndSaturatedPt, newEndPt}
                        End If
                    Else
                        If distance > maxDis OrElse maxDis = Double.MaxValue Then
                            maxDis = distance
                            fbjArr = {newSaturatedPt, newEndSaturatedPt, newEndPt}
                        End If
                    End If
                End If
            Else
                ' With no next landing the two-point outline is overwritten on each pass, so the
                ' last bar's points remain.
                fbjArr = {newSaturatedPt, newEndSaturatedPt}
            End If

            '钢筋信息
            Dim posList As New List(Of XYZ)
            ' The turn-up point goes first, so the polyline runs turn-up, start, end and then the
            ' landing point; such bars get Right hooks at both ends.
            If IsXYZDblNothing(turnUpPt) = False Then
                hookOri_s = RebarHookOrientation.Right
                hookOri_e = RebarHookOrientation.Right
                posList.Add(turnUpPt)  '对PB段增加弯曲
            End If

            posList.Add(newSaturatedPt)   '起点
            posList.Add(newEndSaturatedPt) '终点

            ' Set only when the landing probe hit the solid, with or without a girder.
            If IsXYZDblNothing(endLandOriXYZ) = False Then
                posList.Add(endLandOriXYZ)
            End If

            '梯板筋起点的节点延伸方向的坐标和终点的节点延伸方向的坐标
            Dim leftXyz As String = ""
            Dim rightXyz As String = ""
            ' Fills leftXyz and rightXyz from the point list and the begin and end nodes; begNode
            ' is never set in this method.
            Me.SetRebarJsJ(posList, leftXyz, rightXyz, begNode, endNode)

            Dim aNewGjName As String = name & gjName
            ' Passes layoutLen and False in the third-from-last flag, whereas
            ' Arrange_New_StairRun_TBDJ passes 0 and True.
            Me.CalcNewRebar(aReinInfoAnaly.gjxx, aNewGjName, gjName, aReinInfoAnaly.zj, aReinInfoAnaly.lb, Me.ClassName, Me.ClassName, _
                                 aReinInfoAnaly.djType, posList, leftXyz, rightXyz, aReinInfoAnaly.barType, 1,
                                  calFormula, layoutLen, Nothing, isAddHook, My.Resources.endHook_normal, My.Resources.basicHook_normal,
                                  RebarStyle.Standard, hookOri_s, hookOri_e, False, Nothing, True)   '首先计算钢筋量的信息
        Next

        '完成偏移
        SetFbjArrOffset(fbjArr, -para.moveVert, defaultGj)
    End Sub

#End Region


#Region "底筋"
    ''' <summary>
    ''' 排出DT型踏步板底筋
    ''' </summary>
    ''' <param name="stairRun"></param>
    ''' <param name="calcPara"></param>
    ''' <param name="paraCol"></param>
    ''' <param name="style"></param>
    ''' <remarks></remarks>
    Private Sub Arrange_16G_DT(ByVal stairRun As StairRunClass, ByVal calcPara As StairCalcParaClass, ByVal paraCol As Collection, Optional ByVal style As String = "16G101-2-DT")
        '(1)获取踏步长度
        Dim len As Double = Math.Round(stairRun.len)
        ' Each existing landing adds its rounded CalcLnLength to the run length, e.g. len 3000
        ' with landings of 400 and 500 gives 3900.
        Dim landRunLen As Double = 0  '相邻的PLB宽度
        Dim PreLandClass1 As StairLandClass = stairRun.PreLandClass  '获取上一跑
        Dim nextLandClass As StairLandClass = stairRun.nextLandClass  '获取下一跑
        '判断PLB是否存在，如果存在，则计算单个的PLB宽度
        If PreLandClass1 IsNot Nothing Then
            landRunLen += Math.Round(CalcLnLength(calcPara, stairRun, PreLandClass1, True))
        End If
        If nextLandClass IsNot Nothing Then
            landRunLen += Math.Round(CalcLnLength(calcPara, stairRun, nextLandClass, False))  '计算PLB宽度
        End If
        len += landRunLen  '增加长度

        '(2)定位起点和终点
        Dim newSaturatedPt As XYZ = Nothing '起始边基点
        Dim newEndSaturatedPt As XYZ = Nothing '终边基点
        ' tdbhc measured across the slope is turned into a vertical offset by dividing by
        ' SinValue, e.g. 20 mm with SinValue 0.5 gives 40 mm before conversion to feet.
        Dim offsetHeight As Double = tdbhc / calcPara.SinValue / 304.8
        '计算起点和终点
        CalcStartAndEndXyz(offsetHeight, calcPara, newSaturatedPt, newEndSaturatedPt, 0)

        '第一部分：平板段布筋
        Dim fbjArr() As XYZ = Nothing
        ' paraCol is a VB Collection, so these fixed positions are 1-based keys into the parameter
        ' list.
        Dim spbdjParaStr As String = paraCol(123).ToString   '获取平板段底筋参数信息
        Arrange_StairRun_SDPBFWJ(spbdjParaStr, InputGJType.SDTB.ToString, len, style, newSaturatedPt, newEndSaturatedPt, stairRun, calcPara, nextLandClass, fbjArr)
        ' The cut-bend bars are only placed when the flat-part stage produced an outline.
        If fbjArr IsNot Nothing Then
            '第四部分：梯板断弯
            Dim dtdbjParaStr As String = paraCol(86).ToString   '获取梯板断底筋参数信息
            Set_Stair_CT_Fbj(dtdbjParaStr, InputGJType.DTB.ToString, newSaturatedPt, fbjArr, stairRun, nextLandClass, calcPara, False)
        End If
        Dim ctdbjParaStr = paraCol(60).ToString   '获取踏步板底筋参数信息
        ' Cleared so a stale outline from the first stage cannot drive the landing checks below.
        fbjArr = Nothing
        ' Stays Nothing unless the next-landing stage returns an outline; the sloped stage then
        ' aligns its last point to it.
        Dim fbj_spbhou As XYZ = Nothing  '平板厚所在的顶部界标，没有踏步板的情况下，只有平板的情况下
        '第二部分：TB-40踏步板段
        If nextLandClass IsNot Nothing Then
            Dim tbbdjParaStr As String = paraCol(124).ToString   '获取踏步板底筋参数信息
            Arrange_New_stairRun_SDPBDJ(tbbdjParaStr, InputGJType.SDTBBD.ToString, style, newSaturatedPt, newEndSaturatedPt, stairRun, calcPara, nextLandClass, fbjArr)
            If fbjArr IsNot Nothing Then
                ' The outline is passed in reversed order (point 1 then point 0) with offsets
                ' {tdbhc, 0} and mode 2, anchored to the next landing.
                fbj_spbhou = fbjArr(1)
                Set_Stair_Fbj(ctdbjParaStr, InputGJType.TBDJ.ToString, newSaturatedPt, fbjArr(1), fbjArr(0), {tdbhc, 0}, stairRun, calcPara, nextLandClass, 2, True, XYZ.BasisZ)
            End If
        End If

        '第三部分：PB-20平板段
        Dim pbdjParaStr As String = paraCol(80).ToString   '获取平板段底筋参数信息
        ' Cleared again so the previous-landing check sees only this stage's result.
        fbjArr = Nothing
        Dim ntbParaStr As String = paraCol(129).ToString  '平板段信息
        Set_New_StairRun_BT_XDPBFWJ(ntbParaStr, InputGJType.XDPB.ToString, len, style, newSaturatedPt, newEndSaturatedPt, stairRun, calcPara, PreLandClass1, fbjArr)
        If fbjArr IsNot Nothing Then
            ' Placed as a single plain segment (mode 1, no landing), with the tdbhc offset on the
            ' second end.
            Set_Stair_Fbj(pbdjParaStr, InputGJType.PBDJ.ToString, newSaturatedPt, fbjArr(0), fbjArr(1), {0, tdbhc}, stairRun, calcPara, Nothing, 1, False, Nothing)
        End If
        fbjArr = Nothing
        ' The previous-landing stage reuses the flat-part parameters ntbParaStr and fbjArr, which
        ' is overwritten here.
        If PreLandClass1 IsNot Nothing Then
            Arrange_New_SWSX_TBSBZJ1(ntbParaStr, InputGJType.XDPB.ToString, style, newSaturatedPt, newEndSaturatedPt, stairRun, calcPara, PreLandClass1, fbjArr)
            If fbjArr IsNot Nothing Then
                Set_Stair_Fbj(pbdjParaStr, InputGJType.PBDJ.ToString, newSaturatedPt, fbjArr(0), fbjArr(1), {tdbhc, 0}, stairRun, calcPara, PreLandClass1, 2, False, XYZ.BasisZ)
            End If
        End If


        '第五部分：TB-20踏步板梯板段（除了最后一条0号线，要其他所有的梯板钢筋，放到最后一个）
        offsetHeight = (calcPara.offsetHeight - tdbhc / calcPara.SinValue) / 304.8
        ' The base line is rebuilt lower, using calcPara.offsetHeight minus the earlier
        ' tdbhc/SinValue share, plus CalcDiffLen's shift for tbHou.
        CalcStartAndEndXyz(offsetHeight, calcPara, newSaturatedPt, newEndSaturatedPt, CalcDiffLen(tbHou, calcPara))
        fbjArr = Nothing
        Dim parastr = paraCol(66).ToString   '获取踏步板段的底筋布置
        Arrange_New_StairRun_TBDJ(parastr, InputGJType.TBDJ.ToString, style, newSaturatedPt, newEndSaturatedPt, stairRun, calcPara, PreLandClass1, nextLandClass, fbjArr)
        If fbjArr IsNot Nothing Then
            ' Only the last outline point is adjusted; the others are kept as the stage returned
            ' them.
            Dim endXyz As XYZ = fbjArr(fbjArr.Length - 1)
            If IsXYZDblNothing(fbj_spbhou) = False Then
                '计算偏移的距离
                Dim diffZ As Double = (fbj_spbhou.Z - endXyz.Z) / calcPara.CosValue * 304.8
                endXyz = GetExpendPt(endXyz, calcPara.lineVert, diffZ / 304.8)
            ElseIf nextLandClass IsNot Nothing Then
                ' Fallback when the landing stage gave no outline: the target is below the landing
                ' by its Height plus ptbbhc plus 6 mm, measured from the new end base point.
                Dim landBotElev As Double = nextLandClass.maxZ - (nextLandClass.Height + ptbbhc + 6) / 304.8
                Dim endOffset As Double = (landBotElev - newEndSaturatedPt.Z) / calcPara.CosValue * 304.8
                endXyz = GetExpendPt(endXyz, calcPara.lineVert, endOffset / 304.8)
            End If

            fbjArr(fbjArr.Length - 1) = endXyz
            ' The outline may hold two or three points; Set_StairRun_DT_Fbj chooses the placement
            ' for each case.
            Set_StairRun_DT_Fbj(ctdbjParaStr, InputGJType.TBDJ.ToString, newSaturatedPt, fbjArr, stairRun, PreLandClass1, calcPara, True)
        End If
    End Sub


    ''' <summary>
    ''' 排出DT型楼梯的梯板段的底筋布置
    ''' </summary>
    ''' <param name="gjxx"></param>
    ''' <param name="gjName"></param>
    ''' <param name="runOriXyz"></param>
    ''' <param name="fbjArr"></param>
    ''' <param name="stairRun"></param>
    ''' <param name="stairLand"></param>
    ''' <param name="isTowardUp"></param>
    ''' <remarks></remarks>
    Private Sub Set_StairRun_DT_Fbj(ByVal gjxx As String, ByVal gjName As String, ByVal runOriXyz As XYZ,
                                    ByVal fbjArr() As XYZ, ByVal stairRun As StairRunClass, ByVal stairLand As StairLandClass,
                                    ByVal para As StairCalcParaClass, ByVal isTowardUp As Boolean)
        '如果fbjArr的数量为2，则表示是PB-20或者steel，未改成DT的情况
        If fbjArr.Length = 2 Then
            ' Two points give one plain segment with zero end offsets and no landing.
            Set_Stair_Fbj(gjxx, gjName, runOriXyz, fbjArr(0), fbjArr(1), New Double() {0, 0}, stairRun, para, Nothing, 1, isTowardUp, Nothing)
        Else
            ' Any other length is treated as three points: the first segment anchors to stairLand
            ' with mode 2 and tdbhc at its start, and the second is plain.
            Set_Stair_Fbj(gjxx, gjName, runOriXyz, fbjArr(0), fbjArr(1), {tdbhc, 0}, stairRun, para, stairLand, 2, isTowardUp, XYZ.BasisZ)
            Set_Stair_Fbj(gjxx, gjName, runOriXyz, fbjArr(1), fbjArr(2), New Double() {0, 0}, stairRun, para, Nothing, 1, isTowardUp, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' 安排踏步板的底筋
    ''' </summary>
    ''' <param name="gjxx"></param>
    ''' <param name="gjName"></param>
    ''' <param name="style"></param>
    ''' <param name="startXyz"></param>
    ''' <param name="endXyz"></param>
    ''' <param name="stairRun"></param>
    ''' <param name="para"></param>
    ''' <param name="NextLandClass"></param>
    ''' <remarks></remarks>
    Private Sub Arrange_New_StairRun_TBDJ(ByVal gjxx As String, ByVal gjName As String, ByVal style As String, ByVal startXyz As XYZ, ByVal endXyz As XYZ,
                                          ByVal stairRun As StairRunClass, ByVal para As StairCalcParaClass, ByVal PreLandClass As StairLandClass,
                                          ByVal NextLandClass As StairLandClass, ByRef fbjArr() As XYZ)
        ' Places the sloped run's bottom bars, each with an optional leg turning down at the start
        ' (into the previous landing or the run), and an end anchored into the next landing. It
        ' returns an outline built from the first bar's start and the recorded leg distance.
        Dim remain As RemainGjClass = Nothing  '定义钢筋布置类
        Dim layoutLen As Double = 0
        Dim NumCount As Integer = 0   '个数
        Dim defaultGj As String = Me.GetTDBottomQBJL()  '获取默认钢筋
        Dim reinInfoAnalyArr() As ReinInfoAnalyClass = Nothing  '钢筋信息数组
        Dim aLayGjAttri As Double = 0  '宽度内钢筋间的距离，用于修正实际布置的钢筋层数
        '1.分析钢筋信息
        If AnalyzeRebarInfo(tdbhc, gjxx, stairRun.tdWidth, defaultGj, reinInfoAnalyArr, aLayGjAttri, remain, 2) = False Then Exit Sub
        NumCount = reinInfoAnalyArr(0).gs
        '2.安排起点和终点的偏移位置
        SetTheStartOffset(startXyz, endXyz, para.moveVert, defaultGj)
        Dim calFormula As String = SetNumericalCalculationFormula(calcAccuracy, "TB" & stairRun.tdWidth & " - " & defaultGj & "*2-" & reinInfoAnalyArr(0).JM)

        Dim lineVert As New XYZ(para.lineVert.X, para.lineVert.Y, 0)  '水平线方向计算

        Dim hookOri_s As RebarHookOrientation = RebarHookOrientation.Left  '起点弯钩方向
        Dim hookOri_e As RebarHookOrientation = RebarHookOrientation.Left   '终点弯钩方向
        ' Only leg distances above 100 are recorded; if none qualifies the outline has two points.
        Dim maxDis As Double = Double.MaxValue '最大倒筋
        ' Taken from the first bar that reaches the outline step, then kept for the remaining
        ' bars.
        Dim spbOriPt As XYZ = Nothing   '平分板的点
        For i As Integer = 0 To NumCount - 1
            hookOri_s = RebarHookOrientation.Left
            hookOri_e = RebarHookOrientation.Left
            Dim nIndex As Integer = i Mod 2   '定义钢筋信息数组的序列
            Dim aReinInfoAnaly As ReinInfoAnalyClass = reinInfoAnalyArr(nIndex)
            Dim isAddHook As Boolean = CheckIsAddHook(isHook, aReinInfoAnaly.lb)
            Dim reDis As Double = RemainGjClass.CalcLayoutMoveLen(i, NumCount, aReinInfoAnaly.zj, layoutLen, remain)
            Dim newSaturatedPt As XYZ = GetExpendPt(startXyz, para.moveVert, reDis / 304.8) '起始边基点
            Dim newEndSaturatedPt As XYZ = GetExpendPt(endXyz, para.moveVert, reDis / 304.8) '终边基点

            Dim turnDownPt As XYZ = Nothing '起始边下翻90度的起点
            Dim begNode As NodeCalcClass = Nothing
            Dim endNode As NodeCalcClass = Nothing  '定义节点的值
            Dim intPt As XYZ = Nothing
            ' With no previous landing, a turn-down leg is added only when spLen exceeds tdbhc
            ' plus 25, e.g. tdbhc 20 needs more than 45, and the leg is then spLen minus tdbhc
            ' long.
            If PreLandClass Is Nothing Then  '上一个梯板不存在
                Dim outPt As New XYZ(para.startXyz.X, para.startXyz.Y, startXyz.Z)
                Dim spLen As Double = GetStairRunSPLen(startXyz, outPt, stairRun.solid)  '获取PB下表面到TB40下表面的距离
                If spLen > (tdbhc + 25) Then
                    turnDownPt = GetExpendPt(newSaturatedPt, -lineVert, (spLen - tdbhc) / 304.8)
                    spLen -= tdbhc
                    intPt = turnDownPt
                End If
            Else
                ' Target elevation for the start under the previous landing: its maxZ lowered by
                ' its Height minus tdbhc, in millimetres.
                Dim landBotElev As Double = PreLandClass.maxZ - (PreLandClass.Height - tdbhc) / 304.8
                ' The positive height difference over CosValue gives how far the start slides down
                ' the slope, opposite to lineVert.
                Dim startOffset As Double = (newSaturatedPt.Z - landBotElev) / para.CosValue * 304.8
                '改变后的起始边坐标
                newSaturatedPt = GetExpendPt(newSaturatedPt, -para.lineVert, startOffset / 304.8)

                ' The probe runs back horizontally by tbWidth plus the landing's maxMbrLen (mm)
                ' and one extra internal unit, so it crosses the landing.
                Dim statPoint As XYZ = GetExpendPt(newSaturatedPt, -lineVert, (stairRun.tbWidth + PreLandClass.maxMbrLen) / 304.8 + 1)
                Dim landLine As Line = Line.CreateBound(statPoint, newSaturatedPt)
                '边界点
                Dim landPt As XYZ = GetTheClosestIntersection(landLine, PreLandClass.solid)
                ' If the landing is not hit, no bar is created at this position and spbOriPt
                ' cannot be taken from it.
                If IsXYZDblNothing(landPt) Then Continue For
                Dim girderColl As Collection = GetStairLandingGirder(PreLandClass, XYToPointDouble(newSaturatedPt), XYToPointDouble(statPoint))
                Dim landTbBotXYZ As XYZ = Nothing
                Dim supportGirder As GirderInfoClass = Nothing
                ' With a girder, the leg ends at the girder point through a lower-beam node, and
                ' intPt is the nearer of that point and the landing intersection.
                If GetCurveToSolidRemote(girderColl, Line.CreateBound(newSaturatedPt, statPoint), supportGirder, landTbBotXYZ) = True Then
                    turnDownPt = landTbBotXYZ
                    Dim landLenXYZ As XYZ = turnDownPt - newSaturatedPt
                    begNode = Set_Node_AnchorLowerBeam_NoBend(turnDownPt, aReinInfoAnaly, landLenXYZ, style, supportGirder, isAddHook, False)
                    If CalcDistance(newSaturatedPt, turnDownPt) > CalcDistance(newSaturatedPt, landPt) Then
                        intPt = landPt
                    Else
                        intPt = turnDownPt
                    End If
                Else
                    ' Without a girder, the leg ends ptbbhc millimetres from the landing
                    ' intersection, measured forward along the run.
                    turnDownPt = GetExpendPt(landPt, lineVert, ptbbhc / 304.8)
                    intPt = landPt
                End If
            End If

            '改变后的梯板终边坐标
            If NextLandClass IsNot Nothing Then
                ' The end slides up the slope by tdbhc/SinValue millimetres before the
                ' upper-landing anchor node is built from it.
                newEndSaturatedPt = GetExpendPt(newEndSaturatedPt, para.lineVert, tdbhc / para.SinValue / 304.8)  '先向上偏移，然后添加一个小角度，即将压入踏步板的厚底

                endNode = Set_Node_AnchorUpperLand(newEndSaturatedPt, para.lineVert, aReinInfoAnaly, NextLandClass, style, isAddHook)  '将双C+4D设置为延伸长度的二次布置

            End If
            Dim NewHookOriList As New List(Of XYZ)    '将弯钩的点串起来
            If IsXYZDblNothing(turnDownPt) = False Then
                NewHookOriList.Add(turnDownPt) '起点
            End If
            NewHookOriList.Add(newSaturatedPt)
            NewHookOriList.Add(newEndSaturatedPt)
            ' Steps back against moveVert by this bar's reDis, so the outline starts on the line
            ' the bars were offset from.
            If IsXYZDblNothing(spbOriPt) Then
                spbOriPt = GetExpendPt(newSaturatedPt, -para.moveVert, reDis / 304.8) '起始边基点
            End If
            If IsXYZDblNothing(intPt) = False Then
                ' Compared with 100 in the units CalcDistance returns; the kept value is later
                ' divided by 304.8 to offset the outline.
                Dim distance As Double = CalcDistance(intPt, newSaturatedPt)
                '为钢筋倒角添加思路
                If distance > 100 Then
                    ' As in the kick-plate routine, JudgeLangShape keeps the shortest qualifying
                    ' leg and otherwise the longest.
                    If JudgeLangShape(PreLandClass) = True Then
                        If distance < maxDis Then
                            maxDis = distance
                        End If
                    Else
                        If maxDis = Double.MaxValue OrElse distance > maxDis Then
                            maxDis = distance
                        End If
                    End If
                End If
            End If

            ' Hooks depend on the polyline's point count and on how many points each anchor node
            ' carries; see Set_DT_TBDJ_HookOri.
            Set_DT_TBDJ_HookOri(hookOri_s, hookOri_e, NewHookOriList.Count, begNode, endNode)

            '梯板筋起点的节点延伸方向的坐标和终点的节点延伸方向的坐标
            Dim leftXyz As String = ""
            Dim rightXyz As String = ""
            Me.SetRebarJsJ(NewHookOriList, leftXyz, rightXyz, begNode, endNode)

            Dim aNewGjName As String = name & gjName
            ' Passes 0 as the layout length and True in the third-from-last flag, unlike the
            ' kick-plate routine.
            Me.CalcNewRebar(aReinInfoAnaly.gjxx, aNewGjName, gjName, aReinInfoAnaly.zj, aReinInfoAnaly.lb, Me.ClassName, Me.ClassName, _
                                 aReinInfoAnaly.djType, NewHookOriList, leftXyz, rightXyz, aReinInfoAnaly.barType, 1,
                                 calFormula, 0, Nothing, isAddHook, My.Resources.endHook_normal, My.Resources.basicHook_normal,
                                  RebarStyle.Standard, hookOri_s, hookOri_e, True, Nothing, True)   '首先计算钢筋量的信息
        Next
        '安排斜翻筋
        If maxDis <> Double.MaxValue Then '满足反边筋的要求
            ' Three points: spbOriPt moved horizontally back by the recorded leg distance,
            ' spbOriPt itself, and endXyz as left by SetTheStartOffset.
            ReDim fbjArr(2)
            Dim anotherPt As XYZ = GetExpendPt(spbOriPt, -lineVert, maxDis / 304.8)
            fbjArr = {anotherPt, spbOriPt, endXyz}
        Else
            ' Two points when no leg was recorded; spbOriPt is still Nothing if every bar was
            ' skipped.
            ReDim fbjArr(1)
            fbjArr = {spbOriPt, endXyz}
        End If

        SetFbjArrOffset(fbjArr, -para.moveVert, defaultGj)
    End Sub

    ''' <summary>
    ''' A missing node counts as zero points. For 2 points, an end node of 2 points with no begin
    ''' node turns the start hook Right. For 3 points, exactly one node having 2 points turns the
    ''' end hook Right. All other cases leave the hooks as passed in.
    ''' </summary>
    Private Sub Set_DT_TBDJ_HookOri(ByRef sHooko As RebarHookOrientation, ByRef eHooko As RebarHookOrientation, ByVal oriNum As Integer,
                                ByVal begNode As NodeCalcClass,
                                ByVal endNode As NodeCalcClass)
        Dim begArrLen As Integer = 0
        Dim endArrLen As Integer = 0
        If begNode IsNot Nothing Then
            begArrLen = begNode.arrXyz.Length
        End If
        If endNode IsNot Nothing Then
            endArrLen = endNode.arrXyz.Length
        End If
        '为点数为2时
        If oriNum = 2 Then
            If endArrLen = 2 AndAlso begArrLen = 0 Then
                sHooko = RebarHookOrientation.Right
            End If
        ElseIf oriNum = 3 Then
            ' Both branches set only the end hook; when both nodes have 2 points, neither branch
            ' applies.
            If endArrLen = 2 AndAlso begArrLen <> 2 Then
                eHooko = RebarHookOrientation.Right
            ElseIf begArrLen = 2 AndAlso endArrLen <> 2 Then
                eHooko = RebarHookOrientation.Right
            End If
        End If
    End Sub


    ''' <summary>
    ''' 排出DT型楼梯的双网双向的SDTBBJ钢筋
    ''' </summary>
    ''' <param name="stairRun"></param>
    ''' <param name="calcPara"></param>
    ''' <param name="paraCol"></param>
    ''' <param name="style"></param>
    ''' <remarks></remarks>
    Private Sub Arrange_SWSX_DT(ByVal stairRun As StairRunClass, ByVal calcPara As StairCalcParaClass, ByVal paraCol As Collection, Optional ByVal style As String = "双网双向-DT")
        '(1)定位到起点和终点
        Dim PreLandClass As StairLandClass = stairRun.PreLandClass  '获取上一跑
        Dim nextLandClass As StairLandClass = stairRun.nextLandClass  '获取下一跑
        Dim fbjArr() As XYZ = Nothing
        '定义新起点和新终点
        Dim newSaturatedPt As XYZ = Nothing '起始边基点
        Dim newEndSaturatedPt As XYZ = Nothing '终边基点
        '定义平板所在的顶部的界标点
        Dim offsetHeight As Double = tdbhc / calcPara.SinValue / 304.8
        ' The base line is first offset by tdbhc/SinValue, then trimmed to the edges set by the
        ' adjacent runs.
        CalcStartAndEndXyz(offsetHeight, calcPara, newSaturatedPt, newEndSaturatedPt, 0)
        CalcStartAndEnd(stairRun, calcPara, newSaturatedPt, newEndSaturatedPt)  '定义上下跑指定的边线
        Dim parastr As String = paraCol(146).ToString '获取平板段钢筋的布置参数
        ' The first stage fills fbjArr with the outline used by the inner bottom-layer bars below.
        Arrange_New_SWSX_DT_TBSBZJ2(parastr, InputGJType.SWSXDT.ToString, newSaturatedPt, newEndSaturatedPt, style, stairRun, calcPara, PreLandClass, nextLandClass, fbjArr)

        '（5）排出底层内侧的双网双向部分
        Dim botLayerParaStr As String = paraCol(89).ToString
        If fbjArr IsNot Nothing Then
            ' The outline is reversed before dispatch, so with three points the landing-anchored
            ' segment starts from the former last point.
            Set_StairRun_DT_Fbj(botLayerParaStr, InputGJType.SWSXDTDC.ToString, newSaturatedPt, ReverseArr(fbjArr), stairRun, PreLandClass, calcPara, False)
        End If

        '(2)上一跑处理
        If PreLandClass IsNot Nothing Then
            ' parastr is reused for the previous-landing stage, which overwrites fbjArr.
            parastr = paraCol(147).ToString '获取平板段钢筋的布置参数
            Arrange_New_SWSX_TBSBZJ1(parastr, InputGJType.SWSXTBSB.ToString, style, newSaturatedPt, newEndSaturatedPt, stairRun, calcPara, PreLandClass, fbjArr)
            If fbjArr IsNot Nothing Then
                '执行上一跑SDPBWJ的节点布置
                Set_Stair_Fbj(botLayerParaStr, InputGJType.SWSXDTDC.ToString, newSaturatedPt, fbjArr(0), fbjArr(1), {tdbhc, 0}, stairRun, calcPara, PreLandClass, 2, False, XYZ.BasisZ)
            End If
        End If

        '（3）下一跑的处理
        Dim parastr2 As String = paraCol(87).ToString  '获取平板段信息
        ' Cleared so the sloped stage's adjustment relies only on the next-landing result.
        fbjArr = Nothing
        Dim fbj_spbhou As XYZ = Nothing  '平分板所在的顶部点
        If nextLandClass IsNot Nothing Then
            Dim sdpbdjParaStr As String = paraCol(126).ToString
            Arrange_New_stairRun_SDPBDJ(sdpbdjParaStr, InputGJType.SWSXDT.ToString, style, newSaturatedPt, newEndSaturatedPt, stairRun, calcPara, nextLandClass, fbjArr)
            If fbjArr IsNot Nothing Then
                fbj_spbhou = fbjArr(1)
                ' As in Arrange_16G_DT, points 1 and 0 are passed in reversed order with mode 2
                ' and anchored to the next landing.
                Set_Stair_Fbj(parastr2, InputGJType.SWSXDTDC.ToString, newSaturatedPt, fbjArr(1), fbjArr(0), {tdbhc, 0}, stairRun, calcPara, nextLandClass, 2, True, XYZ.BasisZ)
            End If
        End If

        '(4)排出TB-40梯板段（因为出图的形式呈错位分布，只有最下面的0号线才是排向TB-20，上面的一部分排向PB-20，所以TB-40全部在一个函数里实现）
        offsetHeight = (calcPara.offsetHeight - tdbhc / calcPara.SinValue) / 304.8
        ' Rebuilds the lower base line exactly as Arrange_16G_DT does before its sloped stage.
        CalcStartAndEndXyz(offsetHeight, calcPara, newSaturatedPt, newEndSaturatedPt, CalcDiffLen(tbHou, calcPara))
        fbjArr = Nothing
        Dim TBSBJParaStr As String = paraCol(127).ToString   '获取踏步板段的底筋布置
        Arrange_New_StairRun_TBDJ(TBSBJParaStr, InputGJType.TBDJ.ToString, style, newSaturatedPt, newEndSaturatedPt, stairRun, calcPara, PreLandClass, nextLandClass, fbjArr)
        If fbjArr IsNot Nothing Then
            Dim endXyz As XYZ = fbjArr(fbjArr.Length - 1)
            ' The last point aligns to the next-landing outline when there is one; otherwise it
            ' falls back to the landing's bottom elevation.
            If IsXYZDblNothing(fbj_spbhou) = False Then
                '计算偏移的距离
                Dim diffZ As Double = (fbj_spbhou.Z - endXyz.Z) / calcPara.CosValue * 304.8
                endXyz = GetExpendPt(endXyz, calcPara.lineVert, diffZ / 304.8)
            ElseIf nextLandClass IsNot Nothing Then
                Dim landBotElev As Double = nextLandClass.maxZ - (nextLandClass.Height + ptbbhc + 6) / 304.8
                Dim endOffset As Double = (landBotElev - newEndSaturatedPt.Z) / calcPara.CosValue * 304.8
                endXyz = GetExpendPt(endXyz, calcPara.lineVert, endOffset / 304.8)
            End If
            fbjArr(fbjArr.Length - 1) = endXyz

            ' Uses the next-landing parameter string parastr2 rather than the sloped-stage string,
            ' with isTowardUp True.
            Set_StairRun_DT_Fbj(parastr2, InputGJType.SWSXDTDC.ToString, newSaturatedPt, fbjArr, stairRun, PreLandClass, calcPara, True)
        End If
    End Sub
#End Region

#End Region


End Class
