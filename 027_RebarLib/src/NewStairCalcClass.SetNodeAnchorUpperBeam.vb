' Builds the anchorage node where a stair's top bar ends at a supporting beam or at the stair run
' itself, as points plus a label for the bar. Each entry function looks up a length formula for
' the given style from the calculation settings and evaluates it through GetCalcMGValue. It then
' places the anchor end along the anchor direction, in Revit feet (value / 304.8). Where the
' formula runs past the usable support, the bar is clamped and a bent leg is added. A leg that is
' too short for the hook rule is dropped. The points, label text and display key are packed into a
' NodeCalcClass, or Nothing when no anchorage fits.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Imports RebarEngine
Imports Func
Imports RebarFunc

''' <summary>
''' 楼梯计算类
''' </summary>
''' <remarks></remarks>
Partial Public Class NewStairCalcClass
    Inherits BaseGraphy

#Region "字段"
    '梯段保护层厚度
    '计算设置名称前缀
#End Region


#Region "计算锚固支座上右端上筋"

    ''' <summary>
    ''' Produces a straight anchor along lineVert, clamped to the support width less cover, plus an
    ''' optional leg downward into the beam. The leg length comes from a second (JSS) formula.
    ''' Returns Nothing when the girder width can't be found, or when the formula or the clamped
    ''' length is zero or negative.
    ''' </summary>
    Private Function Set_Node_AnchorUpperBeam(ByRef anchorBegXyz As Autodesk.Revit.DB.XYZ, reinInfo As ReinInfoAnalyClass, lineVert As XYZ, _
                       style As String, girderInfo As GirderInfoClass, isAddHook As Boolean, _
                       isUpperRib As Boolean) As NodeCalcClass
        '计算支座宽
        Dim girderWidth As Double = 0
        '获取转换的支座宽
        If Not CalcGirderWidth(anchorBegXyz, lineVert, girderInfo, girderWidth) Then
            Return Nothing
        End If

        ' The cover used for clamping depends on the girder's profile, with tdbhc passed in as
        ' well; it is subtracted from the girder width below.
        Dim girderBhc As Double = GetGirderBhc(girderInfo.colProfile, tdbhc)

        Dim mgStr As String = ""
        Dim formulateStr As String = ""

        ' Each style maps to a pair of settings: an MG length formula and a JSS formula for the
        ' bent leg. Some keys are prefixed with mCalcName and some are not, so the Case value must
        ' match the style string exactly.
        Select Case style
            '上直锚
            Case mCalcName & CalcStairSet.AnchorSet.上部筋直锚长度水平段长度范围
                mgStr = GetCalcSetValueByName(mCalcName & CalcStairSet.AnchorSet.上部筋直锚长度水平段长度最小值_MG)
                formulateStr = GetCalcSetValueByName(mCalcName & CalcStairSet.AnchorSet.上部筋直锚长度水平段长度最小值_JSS)
                '上部筋15d弯锚
            Case CalcStairSet.AnchorSet.上部筋15d弯锚
                mgStr = GetCalcSetValueByName(CalcStairSet.AnchorSet.上部筋15d弯锚MG)
                formulateStr = GetCalcSetValueByName(CalcStairSet.AnchorSet.上部筋15d弯锚JSS)
                '梯段上部筋锚固
            Case mCalcName & CalcStairSet.AnchorSet.梯段上部附加筋a
                mgStr = GetCalcSetValueByName(mCalcName & CalcStairSet.AnchorSet.梯段上部筋锚固MG)
                formulateStr = GetCalcSetValueByName(mCalcName & CalcStairSet.AnchorSet.梯段上部筋锚固JSS)
                '附加筋
            Case CalcStairSet.AnchorSet.梯板上部钢筋锚固_中间层_入倒棱
                mgStr = GetCalcSetValueByName(CalcStairSet.AnchorSet.梯段上部附加筋a_MG)
                formulateStr = GetCalcSetValueByName(CalcStairSet.AnchorSet.梯段上部附加筋a_JSS)
                '顶层梯板上部筋
            Case mCalcName & CalcStairSet.AnchorSet.顶层梯板上部筋a
                mgStr = GetCalcSetValueByName(mCalcName & CalcStairSet.AnchorSet.梯板上部筋长算式MG)
                formulateStr = GetCalcSetValueByName(mCalcName & CalcStairSet.AnchorSet.梯板上部筋长算式JSS)
                '非顶层梯板上部筋
            Case CalcStairSet.AnchorSet.非顶层梯板上部筋
                mgStr = GetCalcSetValueByName(CalcStairSet.AnchorSet.非顶层梯板上部筋MG)
                formulateStr = GetCalcSetValueByName(CalcStairSet.AnchorSet.非顶层梯板上部筋JSS)
                '平台板上部筋
            Case mCalcName & CalcStairSet.AnchorSet.平台板上部筋左边的计算
                mgStr = GetCalcSetValueByName(mCalcName & CalcStairSet.AnchorSet.平台板上部筋MG)
                formulateStr = GetCalcSetValueByName(mCalcName & CalcStairSet.AnchorSet.平台板上部筋JSS)
                '公共部件边框梁的上部筋
            Case CalcStairSet.AnchorSet.公共梯板上部筋伸入平台板内长度
                mgStr = FormatString(GetCalcSetValueByName(CalcStairSet.AnchorSet.公共部件边框梁的上部筋MG))
                formulateStr = FormatString(GetCalcSetValueByName(CalcStairSet.AnchorSet.公共部件边框梁的上部筋JSS))
                '公共部件基础梁的上部筋
            Case mCalcName & CalcStairSet.AnchorSet.公共部件基础梁的上部筋
                mgStr = GetCalcSetValueByName(mCalcName & CalcStairSet.AnchorSet.公共部件基础梁的上部筋MG)
                formulateStr = GetCalcSetValueByName(mCalcName & CalcStairSet.AnchorSet.公共部件基础梁的上部筋JSS)
                '附加钢筋
            Case CalcStairSet.AnchorSet.附加筋和加密区i
                mgStr = GetCalcSetValueByName(CalcStairSet.AnchorSet.附加筋和加密区i_MG)
                formulateStr = GetCalcSetValueByName(CalcStairSet.AnchorSet.附加筋和加密区i_JSS)
            Case mCalcName & CalcStairSet.AnchorSet.公共梯板上部钢筋伸入平台板内长度i, mCalcName & CalcStairSet.AnchorSet.公共梯板下部钢筋伸入平台板内长度i
                mgStr = GetCalcSetValueByName(mCalcName & CalcStairSet.AnchorSet.公共梯板上部筋伸入平台板内长度MG)
                formulateStr = GetCalcSetValueByName(mCalcName & CalcStairSet.AnchorSet.公共梯板上部筋伸入平台板内长度JSS)
            Case mCalcName & CalcStairSet.AnchorSet.边缘构件内钢筋锚固c, mCalcName & CalcStairSet.AnchorSet.附加筋a5
                mgStr = GetCalcSetValueByName(mCalcName & CalcStairSet.AnchorSet.上部附加筋MG)
                formulateStr = GetCalcSetValueByName(mCalcName & CalcStairSet.AnchorSet.上部附加筋JSS)
            Case mCalcName & CalcStairSet.AnchorSet.平台板上部筋右边的计算
                mgStr = GetCalcSetValueByName(mCalcName & CalcStairSet.AnchorSet.平台板上部筋右边的计算MG)
                formulateStr = GetCalcSetValueByName(mCalcName & CalcStairSet.AnchorSet.平台板上部筋右边的计算JSS)
            Case mCalcName & CalcStairSet.AnchorSet.公共部件边框梁的中部筋
                mgStr = GetCalcSetValueByName(mCalcName & CalcStairSet.AnchorSet.公共部件边框梁的中部筋MG)
                formulateStr = GetCalcSetValueByName(mCalcName & CalcStairSet.AnchorSet.公共部件边框梁的中部筋JSS)

        End Select

        ' The formula variables c, LengthRange and zjLS are all bound to the computed girder
        ' width, and zjd to the bar diameter, so a formula can refer to the support size.
        Dim mapCalc As New JssMapData({MathValue.c, CalcKey.LengthRange, commonKey.zjLS, commonKey.zjd}, _
                                       {girderWidth, girderWidth, girderWidth, reinInfo.zj}, False)
        Dim cv As JssResult = GetCalcMGValue(FormatString(mgStr), reinInfo.zj, reinInfo.lb, mapCalc)

        Dim reJsj As String = cv.Express
        ' Lengths are rounded to whole millimetres before any comparison.
        Dim reValue As Double = Math.Round(cv.Value)
        If reValue <= 0 Then
            Return Nothing
        End If

        ' The JSS result is the requested length of the downward leg; a zero or negative value
        ' means no leg is tried.
        Dim jsstr As JssResult = GetCalcMGValue(FormatString(formulateStr), reinInfo.zj, reinInfo.lb, mapCalc)
        Dim r As String = jsstr.Express
        Dim range As Double = Math.Round(jsstr.Value)

        '计算结果大于获取的范围的情况
        If reValue > girderWidth - girderBhc Then
            ' Clamps the straight run to the usable width and records it in the label as min(...).
            ' For example, with width 200, cover 20 and a formula result of 250, the run becomes
            ' 180 and the label becomes min(expr,200-20).
            reValue = girderWidth - girderBhc
            reJsj = MathValue.min & "(" & reJsj & "," & girderWidth & "-" & girderBhc & ")"
        End If
        '此种情况说明 锚固长度小于 保护层厚度
        If reValue <= 0 Then
            ' Reached when the cover is at least the girder width, so there is no room for any
            ' anchorage.
            Return Nothing
        End If


        ' Straight end point: anchorBegXyz moved reValue millimetres along lineVert, converted to
        ' feet.
        Dim newXyz = ThreeDCalcClass.GetExpendPt(anchorBegXyz, lineVert, reValue / 304.8)

        Dim endXyz As XYZ = Nothing
        If range > 0 Then
            endXyz = ThreeDCalcClass.GetExpendPt(newXyz, -XYZ.BasisZ, range / 304.8)
            ' A trial leg is dropped straight down by the requested length and tested against the
            ' girder solid. If the segment crosses the solid, the leg is shortened to end one
            ' cover above the first crossing.
            Dim intersectXyzs = GraphicOperation.GetOrderIntersectXyz(Line.CreateBound(endXyz, newXyz), girderInfo.solid)

            If intersectXyzs IsNot Nothing AndAlso intersectXyzs.Count > 0 Then
                endXyz = ThreeDCalcClass.GetExpendPt(intersectXyzs(0), XYZ.BasisZ, girderBhc / 304.8)
                range = Math.Round(ThreeDCalcClass.CalcDistance(endXyz, newXyz))
                ' After shortening, the label shows the measured leg length as a number instead of
                ' the JSS expression. Without a crossing, r keeps the expression text.
                r = CStr(range)
            End If

            ' The leg is kept only if it is over 25 mm and at least 4.5d with a hook, or at least
            ' 3d without one. For example, with d = 10 and no hook, a leg of 28 is dropped and a
            ' leg of 40 is kept.
            If range > 25 AndAlso ((isAddHook AndAlso range >= 4.5 * reinInfo.zj) OrElse Not isAddHook AndAlso range >= 3 * reinInfo.zj) Then
            Else
                endXyz = Nothing
            End If
        End If

        Dim calcFbefore As XYZ() = Nothing
        Dim tuduanLenText As String = ""
        Dim dDsp As String = ""
        ' One point means a straight anchor with the cDsp display; two points mean straight run
        ' plus leg, labelled with both parts joined by addSymbal.
        If ThreeDCalcClass.IsXYZDblNothing(endXyz) Then
            calcFbefore = {newXyz}
            tuduanLenText = reJsj
            dDsp = CalcStairSet.AnchorSet.cDsp
        Else
            calcFbefore = {newXyz, endXyz}
            tuduanLenText = reJsj & CalcParam.addSymbal & r
            dDsp = CalcStairSet.AnchorSet.shuxianDsp
        End If

        Dim nodeCalc As NodeCalcClass = New NodeCalcClass(calcFbefore, tuduanLenText, dDsp)
        Return nodeCalc

    End Function

    ''' <summary>
    ''' 获取支座处伸入长，紧贴支座锚固垂直上弯 ,同时出现分布筋和上弯长度，排布判断是否不一样，可能是少了一段上弯分布筋长度
    ''' </summary>
    ''' <param name="anchorBegXyz"></param>
    ''' <param name="lineVert"></param>
    ''' <param name="girderInfo"></param>
    ''' <param name="isAddHook"></param>
    ''' <param name="isUpperRib"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Set_Node_AnchorUpperBeam_NoBend(ByRef anchorBegXyz As Autodesk.Revit.DB.XYZ, reinInfo As ReinInfoAnalyClass, lineVert As XYZ, _
                       style As String, girderInfo As GirderInfoClass, isAddHook As Boolean, _
                       isUpperRib As Boolean) As NodeCalcClass
        '计算支座宽
        Dim girderWidth As Double = 0
        '获取转换的支座宽
        If Not CalcGirderWidth(anchorBegXyz, lineVert, girderInfo, girderWidth) Then
            Return Nothing
        End If

        Dim girderBhc As Double = GetGirderBhc(girderInfo.colProfile, tdbhc)

        Dim mgStr As String = ""

        ' The same style keys as the bent variant, each mapped to its straight-section (_直段_) MG
        ' setting.
        Select Case style
            '上直锚
            Case mCalcName & CalcStairSet.AnchorSet.上部筋直锚长度水平段长度范围
                mgStr = GetCalcSetValueByName(mCalcName & CalcStairSet.AnchorSet.顶层梯板上部筋直锚长度水平段长度范围_新_直段_MG)
                '上部筋15d弯锚
            Case CalcStairSet.AnchorSet.上部筋15d弯锚
                mgStr = GetCalcSetValueByName(CalcStairSet.AnchorSet.上部筋15d弯锚_直段_MG)
                '梯段上部筋锚固
            Case mCalcName & CalcStairSet.AnchorSet.梯段上部附加筋a
                mgStr = GetCalcSetValueByName(mCalcName & CalcStairSet.AnchorSet.梯段上部筋锚固_直段_MG)
                '附加筋
            Case CalcStairSet.AnchorSet.梯板上部钢筋锚固_中间层_入倒棱
                mgStr = GetCalcSetValueByName(CalcStairSet.AnchorSet.梯段上部筋长算式_直段_MG)
                '平台板上部筋
            Case mCalcName & CalcStairSet.AnchorSet.平台板上部筋左边的计算
                mgStr = GetCalcSetValueByName(mCalcName & CalcStairSet.AnchorSet.平台板上部筋_直段_MG)
                '公共部件边框梁的上部筋
            Case CalcStairSet.AnchorSet.公共梯板上部筋伸入平台板内长度
                mgStr = GetCalcSetValueByName(CalcStairSet.AnchorSet.公共部件边框梁的上部筋_直段_MG)
                '公共部件基础梁的上部筋
            Case mCalcName & CalcStairSet.AnchorSet.公共部件基础梁的上部筋
                mgStr = GetCalcSetValueByName(mCalcName & CalcStairSet.AnchorSet.公共部件基础梁的上部筋MG_直段)
                '附加钢筋
            Case CalcStairSet.AnchorSet.附加筋和加密区i
                mgStr = GetCalcSetValueByName(CalcStairSet.AnchorSet.附加筋和加密区i_直段_MG)
            Case mCalcName & CalcStairSet.AnchorSet.平台板上部筋右边的计算
                mgStr = GetCalcSetValueByName(mCalcName & CalcStairSet.AnchorSet.平台板上部筋右边的计算_直段_MG)
            Case mCalcName & CalcStairSet.AnchorSet.公共部件边框梁的中部筋
                mgStr = GetCalcSetValueByName(mCalcName & CalcStairSet.AnchorSet.公共部件边框梁的中部筋_直段_MG)
                '顶层梯板上部筋
            Case mCalcName & CalcStairSet.AnchorSet.顶层梯板上部筋a
                mgStr = GetCalcSetValueByName(mCalcName & CalcStairSet.AnchorSet.梯板上部筋长算式_直段_MG)
                '非顶层梯板上部筋
            Case CalcStairSet.AnchorSet.非顶层梯板上部筋
                mgStr = GetCalcSetValueByName(CalcStairSet.AnchorSet.非顶层梯板上部筋_直段_MG)

            Case mCalcName & CalcStairSet.AnchorSet.公共梯板上部钢筋伸入平台板内长度i, mCalcName & CalcStairSet.AnchorSet.公共梯板下部钢筋伸入平台板内长度i
                mgStr = GetCalcSetValueByName(mCalcName & CalcStairSet.AnchorSet.公共梯板上部筋伸入平台板内长度MG)
            Case mCalcName & CalcStairSet.AnchorSet.边缘构件内钢筋锚固c, mCalcName & CalcStairSet.AnchorSet.附加筋a5
                mgStr = GetCalcSetValueByName(mCalcName & CalcStairSet.AnchorSet.上部附加筋_直段_MG)

        End Select

        Dim mapCalc As New JssMapData({MathValue.c, CalcKey.LengthRange, commonKey.zjLS, commonKey.zjd}, _
                                       {girderWidth, girderWidth, girderWidth, reinInfo.zj}, False)
        Dim cv As JssResult = GetCalcMGValue(FormatString(mgStr), reinInfo.zj, reinInfo.lb, mapCalc)

        Dim reJsj As String = cv.Express
        ' Rounded total anchor length; zero or negative gives no node.
        Dim reValue As Double = Math.Round(cv.Value)
        If reValue <= 0 Then
            Return Nothing
        End If


        Dim points As XYZ() = Nothing
        Dim tuduanLenText As String = ""
        ' The display key is cDsp in every outcome of this function.
        Dim dDsp As String = CalcStairSet.AnchorSet.cDsp

        '计算结果大于获取的范围的情况

        If reValue <= girderWidth - girderBhc Then
            ' The whole length fits inside the support, so only the straight end point is
            ' returned, labelled with the formula text.
            Dim startOxyz As XYZ = ThreeDCalcClass.GetExpendPt(anchorBegXyz, lineVert, reValue / 304.8)
            points = {startOxyz}
            tuduanLenText = reJsj
        Else
            '起始点长度
            Dim resultLinePoint As XYZ = ThreeDCalcClass.GetExpendPt(anchorBegXyz, lineVert, (girderWidth - girderBhc) / 304.8)
            ' The excess over width minus cover becomes the downward leg. For example, width 300,
            ' cover 25 and total 400 give a straight run of 275 and a leg of 125.
            Dim resultLineLen As Double = reValue - (girderWidth - girderBhc)

            Dim endXyz As XYZ = ThreeDCalcClass.GetExpendPt(resultLinePoint, -XYZ.BasisZ, resultLineLen / 304.8)
            '兼容漕口暗梁高度与梁高或者墙厚的情况，要延伸与梁底或者墙底
            Dim intersectXyzs = GraphicOperation.GetOrderIntersectXyz(Line.CreateBound(resultLinePoint, endXyz), girderInfo.solid)

            If intersectXyzs IsNot Nothing AndAlso intersectXyzs.Count > 0 Then
                ' When the trial leg crosses the girder solid, it is cut to one cover above the
                ' first crossing and its length is re-measured.
                endXyz = ThreeDCalcClass.GetExpendPt(intersectXyzs(0), XYZ.BasisZ, girderBhc / 304.8)
                resultLineLen = Math.Round(ThreeDCalcClass.CalcDistance(endXyz, resultLinePoint))
            End If

            '此段长度过短时不设弯折段
            If resultLineLen > 25 AndAlso ((isAddHook AndAlso resultLineLen >= 4.5 * reinInfo.zj) OrElse Not isAddHook AndAlso resultLineLen >= 3 * reinInfo.zj) Then
            Else
                ' The same rule as the bent variant: over 25 mm and at least 4.5d with a hook, or
                ' 3d without. With d = 12 and a hook, a leg of 125 passes because it is at least
                ' 54.
                endXyz = Nothing
            End If

            If Not ThreeDCalcClass.IsXYZDblNothing(endXyz) Then
                ' If snapping changed the leg, the label becomes the actual total (leg plus
                ' straight run) as a number; otherwise the formula text stays.
                If resultLineLen + girderWidth - girderBhc <> reValue Then
                    reJsj = CStr(resultLineLen + girderWidth - girderBhc)
                End If
                points = {resultLinePoint, endXyz}
                tuduanLenText = reJsj
            Else
                ' With the leg dropped, only the clamped straight end remains, and the label is
                ' the numeric width minus cover.
                points = {resultLinePoint}
                '直段长度默认为 = 锚固直段 + 曲折段-保护层
                '锚固直段 = 锚固长度 - 曲折段保护层  曲折段 = hc - 保护层 ，锚固长度 = 锚固直段 + 曲折段
                '因为锚固长度 < 锚固直段 + hc 所以可以达到保护层时的长度不变还是 = 锚固长度
                tuduanLenText = CStr(girderWidth - girderBhc)
            End If
        End If

        If points Is Nothing Then
            Return Nothing
        End If

        Dim nodeCalc As NodeCalcClass = New NodeCalcClass(points, tuduanLenText, dDsp)
        Return nodeCalc

    End Function


    ''' <summary>
    ''' Evaluates a formula with beam variables bound: zjLS to hb, beamHB to bhc, both girder_walkBX
    ''' and girder_walkBW to h, and zjd to the diameter. The raw unrounded value and expression are
    ''' returned through the ByRef arguments.
    ''' </summary>
    Private Sub CalcMgValue(mgStr As String, zj As Double, lb As String, hb As String, bhc As String, h As String, ByRef reValue As Double, ByRef reJsj As String)

        ' ChangeMgdjMultipleD rewrites the formula using the diameter, lb and the class settings
        ' tqd, kzdj and djjtmjbfl before evaluation.
        Dim mgdj As String = ChangeMgdjMultipleD(mgStr, zj, lb, tqd, kzdj, djjtmjbfl)

        Dim jssMap As New JssMapData({commonKey.zjLS, CalcKey.beamHB, CalcKey.girder_walkBX, CalcKey.girder_walkBW, commonKey.zjd}, _
                                        {hb, bhc, h, h, zj}, False)
        Dim cv As JssResult = JSSRegexClass.GetCalcValue(mgdj, jssMap)
        reValue = cv.Value
        reJsj = cv.Express
    End Sub

    ''' <summary>
    ''' 获取梯板计算值 可能计算出的是钢筋面积
    ''' </summary>
    ''' <param name="value">梯板钢筋算式</param>
    ''' <param name="zj">钢筋直径</param>
    ''' <param name="lb"></param>
    ''' <param name="jssMap"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetCalcMGValue(value As String, zj As Double, lb As String, jssMap As JssMapData) As JssResult
        ' Shared evaluator for the anchor functions: the same ChangeMgdjMultipleD rewrite as
        ' CalcMgValue, then evaluation against the caller's variable map. The result is returned
        ' unrounded, and callers round it.
        Dim mgdj As String = ChangeMgdjMultipleD(value, zj, lb, tqd, kzdj, djjtmjbfl)
        Dim cv As JssResult = JSSRegexClass.GetCalcValue(mgdj, jssMap)

        Return cv
    End Function

#End Region


#Region "计算梯段上部筋锚固"

    ''' <summary>
    ''' 梯段上部筋锚固
    ''' </summary>
    ''' <param name="lineVert">梯段板锚固方向</param>
    ''' <param name="reinInfo">梯板筋</param>
    ''' <param name="stairRun">梯段板信息</param>
    ''' <param name="style">计算起点或终点</param>
    ''' <param name="isAddHook">是否有上部弯钩</param>
    ''' <param name="reLen">返回上部筋长度</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Set_BT_AnchorUpperStairRun(anchorXyz As XYZ, lineVert As XYZ, reinInfo As ReinInfoAnalyClass, _
                                                stairRun As StairRunClass, _
                                                ByVal style As String, isAddHook As Boolean, ByRef reLen As Double) As NodeCalcClass
        '取得标注公式
        Dim mgStr As String = ""

        ' Picks the anchor-length formula for anchoring into the stair run itself rather than into
        ' a beam.
        Select Case style
            Case mCalcName & CalcStairSet.AnchorSet.梯段上部附加筋a
                mgStr = GetCalcSetValueByName(mCalcName & CalcStairSet.AnchorSet.上部筋锚固长度范围MG)
                '梯板上部钢筋锚固>hc且≥5d,下部钢筋锚固>hc
            Case CalcStairSet.AnchorSet.梯板上部钢筋锚固_中间层_入倒棱
                mgStr = GetCalcSetValueByName(CalcStairSet.AnchorSet.梯板上部筋直锚长度范围mg)
            Case mCalcName & CalcStairSet.AnchorSet.公共部件基础梁的上部筋
                mgStr = GetCalcSetValueByName(mCalcName & CalcStairSet.AnchorSet.梯板上部筋锚固长度MG)
            Case CalcStairSet.AnchorSet.附加筋和加密区i
                mgStr = GetCalcSetValueByName(CalcStairSet.AnchorSet.上部筋_入_西北MG)
                '附加钢筋
            Case mCalcName & CalcStairSet.AnchorSet.附加筋a5, mCalcName & CalcStairSet.AnchorSet.边缘构件内钢筋锚固c
                mgStr = GetCalcSetValueByName(mCalcName & CalcStairSet.AnchorSet.梯段上部筋直锚长度2MG)
                '顶层梯板上部筋
            Case mCalcName & CalcStairSet.AnchorSet.顶层梯板上部筋a
                mgStr = FormatString(GetCalcSetValueByName(mCalcName & CalcStairSet.AnchorSet.顶层梯板上部筋锚固MG))
                '非顶层梯板上部筋
            Case CalcStairSet.AnchorSet.非顶层梯板上部筋
                mgStr = FormatString(GetCalcSetValueByName(CalcStairSet.AnchorSet.非顶层梯板上部筋锚固MG))
        End Select
        ' Formatting is applied to every branch; some branches were already formatted once.
        mgStr = FormatString(mgStr)


        ' Only zjd (the bar diameter) is bound here, so these formulas cannot refer to a support
        ' width.
        Dim mapCalc As New JssMapData(commonKey.zjd, reinInfo.zj, False)
        Dim cv As JssResult = GetCalcMGValue(mgStr, reinInfo.zj, reinInfo.lb, mapCalc)
        Dim reJsj As String = cv.Express
        Dim reValue As Double = Math.Round(cv.Value)
        If reValue <= 0 Then
            Return Nothing
        End If

        '先计算梯段板锚固方向与竖直方向的夹角
        Dim a As Double = lineVert.AngleTo(XYZ.BasisZ)
        '计算水平方向的向量
        Dim unitVecH As XYZ = New XYZ(lineVert.X, lineVert.Y, 0)
        '计算cosA
        Dim cosA As Double = Math.Cos(a)

        '获取锚固方向的相交的交点
        Dim backXyz As XYZ = GraphicOperation.GetTheClosestIntersection(Line.CreateBound(ThreeDCalcClass.GetExpendPt(anchorXyz, unitVecH, 10), anchorXyz),
                                     stairRun.solid)

        ' The probe segment runs from a point offset 10 along the horizontal projection of
        ' lineVert back to anchorXyz. If it meets no face of the stair-run solid, there is nothing
        ' to anchor against.
        If ThreeDCalcClass.IsXYZDblNothing(backXyz) Then
            Return Nothing
        End If


        '计算实际锚固长度：交点沿水平方向回退 (保护层 + 钢筋直径) / cosA
        backXyz = ThreeDCalcClass.GetExpendPt(backXyz, -unitVecH, (tdbhc + reinInfo.zj) / cosA / 304.8)

        ' The hit point was pulled back horizontally by (cover + diameter) / cosA, where a is the
        ' angle between lineVert and vertical. For example, cover 15, d = 10 and cosA = 0.5 give a
        ' pull-back of 50 mm. The available length is the distance from anchorXyz to that point.
        Dim actualAnchorLen As Double = Math.Round(ThreeDCalcClass.CalcDistance(backXyz, anchorXyz))

        Dim points As XYZ() = Nothing
        Dim tuduanLenText As String = ""
        Dim dDsp As String = CalcStairSet.AnchorSet.zhuxyanhouduanDsp
        ' If the formula needs more than the available length, the bar is cut at the available
        ' point and the shortfall is turned along lineVert.
        If reValue > actualAnchorLen Then
            '切断点
            Dim cutPoint As XYZ = backXyz
            '弯钩长度
            Dim hookLen As Double = reValue - actualAnchorLen
            ' The turned part is kept only if it is over 25 mm and at least 4.5d with a hook, or
            ' 3d without.
            If hookLen > 25 AndAlso ((isAddHook AndAlso hookLen >= 4.5 * reinInfo.zj) OrElse Not isAddHook AndAlso hookLen >= 3 * reinInfo.zj) Then
                '求向下的弯钩 公用部分 起点
                Dim hookBackXyz As XYZ = ThreeDCalcClass.GetExpendPt(cutPoint, lineVert, hookLen / 304.8)
                ' The label keeps the formula text, because straight part plus turn equals the
                ' formula length.
                points = {cutPoint, hookBackXyz}
                tuduanLenText = reJsj
            Else
                points = {cutPoint}
                ' Without the turn, the label is the measured available length, not the formula
                ' value.
                tuduanLenText = CStr(actualAnchorLen)
            End If

        Else
            ' The formula length fits, so the end point lies reValue along the horizontal
            ' projection of lineVert.
            Dim newXyz As XYZ = ThreeDCalcClass.GetExpendPt(anchorXyz, unitVecH, reValue / 304.8)
            points = {newXyz}
            tuduanLenText = reJsj
        End If

        If points Is Nothing Then
            Return Nothing
        Else
            ' reLen receives the rounded formula length, even when the placed geometry is shorter.
            ' It is written only when a node is returned.
            reLen = reValue
            Return New NodeCalcClass(points, tuduanLenText, dDsp)
        End If

    End Function

#End Region


End Class
