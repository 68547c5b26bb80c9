' Generates the reinforcement for an AT-type stair flight in a Revit model, in two layouts. The
' 16G101 layout places separate bottom, lower and upper longitudinal bars. The double-mesh layout
' hands its top layer to another routine. Each Arrange_ method first derives a bar line from the
' flight geometry with CalcStartAndEndXyz and passes it by value to a bar-placing routine. That
' routine may set fbjArr to the two endpoints spanning the distribution bars, and Set_Stair_Fbj is
' called only when it did. The bar routines shift their line by a setting-driven starting distance
' minus the shared tdbhc, place bars alternately from two analysed groups, and undo that shift on
' fbjArr before returning.
Imports Autodesk.Revit.DB
Imports Func
Imports RebarEngine

Partial Public Class NewStairCalcClass
    Inherits BaseGraphy

#Region "全局变量"


    '钢筋锚入梁的底部长度
    Dim tdbhc As Integer

#End Region

#Region "获取需要用到的算量表达式"
    ''' <summary>
    ''' 获取梯段-底部纵筋锚固起步距离
    ''' </summary>
    ''' <returns></returns>
    Private Function GetTDBottomQBJL() As String
        ' Setting text goes through ReplaceChToEn before the blank test; a missing or whitespace
        ' value becomes "0", so SetTheStartOffset and the shape formulas get a number.
        Dim result = ReplaceChToEn(GetCalcSetValueByName("梯段-底部纵筋锚固起步距离"))
        If String.IsNullOrWhiteSpace(result) Then
            result = "0"
        End If
        Return result
    End Function

    ''' <summary>
    ''' 获取梯段-上部纵筋锚固起步距离
    ''' </summary>
    ''' <returns></returns>
    Private Function GetLandUpQBJL() As String
        ' Reads the setting named for the upper-bar bend length, with the same blank-to-"0" rule
        ' as the other getters.
        Dim result = ReplaceChToEn(GetCalcSetValueByName("梯段-上部纵筋锚固弯折长度"))
        If String.IsNullOrWhiteSpace(result) Then
            result = "0"
        End If
        Return result
    End Function
    ''' <summary>
    ''' 获取平台-下部纵筋锚固起步距离
    ''' </summary>
    ''' <returns></returns>
    Private Function GetLandBottomQBJL() As String
        ' Same normalise-then-default pattern, applied to the landing lower-bar setting.
        Dim result = ReplaceChToEn(GetCalcSetValueByName("平台-下部纵筋锚固起步距离"))
        If String.IsNullOrWhiteSpace(result) Then
            result = "0"
        End If
        Return result
    End Function
    ''' <summary>
    ''' 获取平台密筋根数
    ''' </summary>
    ''' <returns></returns>
    Private Function GetLandMJMGCD() As String
        ' No default is applied here, so a blank setting comes back as whatever ReplaceChToEn
        ' returns; the getter below behaves the same.
        Dim result = ReplaceChToEn(GetCalcSetValueByName("平台密筋根数"))
        Return result
    End Function
    ''' <summary>
    ''' 获取平台带筋根数
    ''' </summary>
    ''' <returns></returns>
    Private Function GetLandDJMGCD() As String
        Dim result = ReplaceChToEn(GetCalcSetValueByName("平台搭接密筋根数"))
        Return result
    End Function
#End Region

#Region "设置偏移和分布筋"

    '设置偏移
    Private Sub SetTheStartOffset(ByRef startXyz As XYZ, ByRef endXyz As XYZ, ByVal moveVert As XYZ, qbjl As Double)
        Dim offsetValue As Double
        ' The shift is the configured starting distance less tdbhc, in millimetres. For qbjl 50
        ' and tdbhc 15, both ends move 35 mm, which is 35/304.8 ≈ 0.1148 ft along moveVert. A
        ' difference of zero leaves the points untouched.
        offsetValue = qbjl - tdbhc

        If offsetValue <> 0 Then
            ' Both points move by the same amount, so the bar line keeps its direction and length;
            ' because they are ByRef, the caller's variables change.
            startXyz = ThreeDCalcClass.GetExpendPt(startXyz, moveVert, offsetValue / 304.8)

            endXyz = ThreeDCalcClass.GetExpendPt(endXyz, moveVert, offsetValue / 304.8)
        End If

    End Sub
    ''' <summary>
    ''' 设置分布筋位置偏移
    ''' </summary>
    Private Sub SetTheFBJStartOffset(ByRef moveXyz As XYZ, ByVal moveVert As XYZ, qbjl As Double)
        ' Single-point version of SetTheStartOffset with the same qbjl minus tdbhc rule; callers
        ' pass -moveVert to reverse an earlier forward shift.
        Dim offsetValue As Double
        offsetValue = qbjl - tdbhc

        If offsetValue <> 0 Then
            moveXyz = ThreeDCalcClass.GetExpendPt(moveXyz, moveVert, offsetValue / 304.8)
        End If

    End Sub

    ''' <summary>
    ''' Applies the starting-distance shift to each entry of a distribution endpoint array in place;
    ''' a Nothing array is ignored.
    ''' </summary>
    Private Sub SetFbjArrOffset(ByRef fbjArr() As XYZ, ByVal moveVert As XYZ, qbjl As Double)
        If fbjArr IsNot Nothing Then
            For i = 0 To fbjArr.Length - 1
                ' Entries that IsXYZDblNothing reports as empty are skipped, so they are never
                ' handed to GetExpendPt.
                If ThreeDCalcClass.IsXYZDblNothing(fbjArr(i)) Then Continue For
                ' Passing the array element ByRef lets SetTheFBJStartOffset replace it inside the
                ' array.
                SetTheFBJStartOffset(fbjArr(i), moveVert, qbjl)
            Next
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Places bottom bars along a line lowered by offsetHeight minus the slope-corrected tdbhc.
    ''' Then places lower and upper longitudinal bars along a line offset only by tdbhc. Each set is
    ''' followed by distribution bars when the bar routine reports their span.
    ''' </summary>
    Private Sub Arrange_16G_AT(stairRun As StairRunClass, calcPara As StairCalcParaClass,
                               paraCol As Collection, Optional style As String = "16G101-2-AT")

        Dim diffLen1, len2 As Double
        len2 = CalcDiffLen(tbHou, calcPara)
        ' tdbhc/SinValue turns a thickness measured normal to the slope into a vertical height.
        ' For example, tdbhc 20 and SinValue 0.5 give 40 mm, so with offsetHeight 100 the offset
        ' is 60/304.8 ≈ 0.197 ft.
        diffLen1 = (calcPara.offsetHeight - tdbhc / calcPara.SinValue) / 304.8
        Dim tdStartXyz, tdEndXyz As XYZ
        tdStartXyz = Nothing
        tdEndXyz = Nothing
        ' tdStartXyz and tdEndXyz are filled ByRef here. The bar routines receive them ByVal, so
        ' their own offsets do not reach these variables, and Set_Stair_Fbj later gets the
        ' unshifted start.
        CalcStartAndEndXyz(diffLen1, calcPara, tdStartXyz, tdEndXyz, len2)

        '梯段底部钢筋
        Dim fbjArr() As XYZ = Nothing
        Dim gjxx As String = paraCol("梯段底筋").ToString
        Set_New_StairRun_AT_TBDJ(gjxx, "梯段-底部纵筋", style, tdStartXyz, tdEndXyz, stairRun, calcPara, fbjArr)
        ' fbjArr stays Nothing when the bar routine exits early, for instance when
        ' AnalyzeRebarInfo fails, so no distribution bars are created without their longitudinal
        ' bars.
        If fbjArr IsNot Nothing Then
            Dim fbjgjxx As String = paraCol("梯段板-TB分布筋").ToString
            ' The two endpoints from fbjArr bound the distribution-bar run, and tdbhc is passed as
            ' both end values. This bottom TB set passes True, while the XF sets below pass False.
            Set_Stair_Fbj(fbjgjxx, "TB分布筋", tdStartXyz, fbjArr(0), fbjArr(1), {tdbhc, tdbhc},
                  stairRun,
                  calcPara, Nothing, 1, True, Nothing)
        End If

        '梯板下部纵筋
        diffLen1 = tdbhc / calcPara.SinValue / 304.8
        ' Recomputed with no len2 term, so the lower and upper bars share a line offset only by
        ' the slope-corrected tdbhc.
        CalcStartAndEndXyz(diffLen1, calcPara, tdStartXyz, tdEndXyz, 0)
        ' The length formula text is keyed by mCalcName, so each calculation name can carry its
        ' own lower-bar expression; FormatString normalises it before CalcFormulaValue evaluates
        ' it.
        Dim tyc As String = FormatString(GetCalcSetValueByName(mCalcName & "梯板下部纵筋low"))
        ' Cleared so endpoints left by the bottom-bar call cannot trigger another distribution set
        ' if the lower-bar routine exits early.
        fbjArr = Nothing
        Dim tyXxgjxx As String = paraCol("梯板下排纵筋").ToString
        ' stairRun.len is passed as LN, the variable the length formula may reference.
        Set_StairRun_LowerFWJ(tyXxgjxx, "梯段下部纵筋", tyc, stairRun.len, style, tdStartXyz, tdEndXyz, stairRun, calcPara, fbjArr)
        If fbjArr IsNot Nothing Then
            Dim fbjgjxx As String = paraCol("梯段板-XF分布筋").ToString
            Set_Stair_Fbj(fbjgjxx, "XF分布筋", tdStartXyz, fbjArr(0), fbjArr(1), {tdbhc, tdbhc},
                  stairRun,
                  calcPara, Nothing, 1, False, Nothing)

        End If

        '梯板上部纵筋
        fbjArr = Nothing
        ' Same line as the lower bars; only the formula key and the bar text differ, and fbjArr
        ' was reset just above for the same reason.
        tyc = FormatString(GetCalcSetValueByName(mCalcName & "梯板上部纵筋low"))
        Dim tySxgjxx As String = paraCol("梯板上排纵筋").ToString
        Set_StairRun_UpperFWJ(tySxgjxx, "梯段上部纵筋", tyc, stairRun.len, style, tdStartXyz, tdEndXyz, stairRun, calcPara, fbjArr)
        ' Upper bars reuse the XF distribution parameters, so an XF set can be placed once for
        ' each longitudinal layer.
        If fbjArr IsNot Nothing Then
            Dim fbjgjxx As String = paraCol("梯段板-XF分布筋").ToString
            Set_Stair_Fbj(fbjgjxx, "XF分布筋", tdStartXyz, fbjArr(0), fbjArr(1), {tdbhc, tdbhc},
                  stairRun,
                  calcPara, Nothing, 1, False, Nothing)
        End If

    End Sub
    ''' <summary>
    ''' Places short bars at the lower end of the flight. Each runs from its shifted start point up
    ''' the slope by the formula length, may anchor into the lower girder and bends at its inner
    ''' end. fbjArr returns the segment spanned by the distribution bars.
    ''' </summary>
    Private Sub Set_StairRun_LowerFWJ(gjxx As String, gjName As String, tyc As String, LN As Double, style As String,
                                startXyz As XYZ, endXyz As XYZ, stairRun As StairRunClass, para As StairCalcParaClass,
                                ByRef fbjArr() As XYZ)

        Dim startRemainGjClass As RemainGjClass = Nothing
        Dim startLayoutMoveLen As Double = 0
        Dim gs As Integer = 0
        ' Uses the starting distance from GetTDUpQBJL, the same one Set_StairRun_UpperFWJ uses.
        Dim qbjl As String = GetTDUpQBJL()

        Dim reinInfoAry() As ReinInfoAnalyClass = Nothing
        ' AnalyzeRebarInfo fills the groups, the layout start shift and the remainder helper. A
        ' False result places nothing and leaves fbjArr as the caller set it.
        If Not AnalyzeRebarInfo(tdbhc, gjxx, stairRun.tdWidth, qbjl, reinInfoAry, startLayoutMoveLen, startRemainGjClass, 2) Then Exit Sub

        ' The bar count comes from the first group; bars are then drawn alternately from groups 0
        ' and 1.
        gs = reinInfoAry(0).gs

        ' The largest bar diameter is what the formula sees as 梯板板厚 below.
        Dim maxZjValue = GetMaxReinZJ(reinInfoAry)

        ' startXyz and endXyz are ByVal here, so only this method's copies are shifted.
        SetTheStartOffset(startXyz, endXyz, para.moveVert, qbjl) '设置位置偏移

        ' Builds the shape length expression from the flight width, the starting distance and the
        ' first group's JM() text, and lets SetNumericalCalculationFormula apply calcAccuracy.
        Dim shapeFormula As String = SetNumericalCalculationFormula(calcAccuracy, 100 & "*" & stairRun.tdWidth & "/" & qbjl & "-" & reinInfoAry(0).JM()) '总长=净长+起弯长度*2

        Dim tbFbjShapeFormula = 100 & "*" & stairRun.tbWidth & "-" & stairRun.tbWidth & "-" & stairRun.tbHeight & ")*2+(" & stairRun.tbWidth & "-" & stairRun.tbHeight & ")"

        '设置梯段上部纵筋
        Dim dimLen As Double = System.Math.Round(stairRun.len / para.SinValue)

        Dim moveDis As Double = 0

        Dim wzStr As String = ""
        ' Only LN and 梯板板厚 are bound for the formula; moveDis receives its numeric value in
        ' millimetres and wzStr its text.
        Dim map As New JssMapData({"LN", "梯板板厚"}, {LN, maxZjValue}, False)
        CalcFormulaValue(tyc, map, moveDis, wzStr)
        ' A formula containing hp, in any case, yields a vertical length, so dividing by SinValue
        ' turns it into a length along the slope; for example, 300 with SinValue 0.5 becomes 600.
        If tyc.ToLower.Contains("hp") Then '如果是14G公式表达式则垂直方向的长度需要进行角度转换
            moveDis = System.Math.Round(moveDis / para.SinValue)
            wzStr = wzStr & "+" & tbFbjShapeFormula
        End If

        ' The bar cannot exceed the sloped flight length dimLen = len/SinValue; for example, len
        ' 2800 and SinValue 0.5 cap it at 5600.
        If moveDis > dimLen Then
            moveDis = dimLen
            wzStr = moveDis
        End If
        ' Lengths under 50 mm place nothing and leave fbjArr unchanged, since it is only assigned
        ' after this check.
        If moveDis < 50 Then Exit Sub

        Dim fbjMinLen As Double = moveDis
        ' The initial distribution span runs from the point moveDis up the slope to the line
        ' start. fbjMinLen starts at its length and drops as shorter bar segments are found.
        fbjArr = {ThreeDCalcClass.GetExpendPt(startXyz, para.lineVert, moveDis / 304.8), startXyz}

        Dim startHookOritation As Autodesk.Revit.DB.Structure.RebarHookOrientation = [Structure].RebarHookOrientation.Left
        Dim endHookOritation As Autodesk.Revit.DB.Structure.RebarHookOrientation = [Structure].RebarHookOrientation.Left

        For i = 0 To gs - 1

            ' i Mod 2 alternates bars between the two analysed groups, so reinInfoAry needs an
            ' entry at index 1 whenever gs is above 1.
            Dim groupIndex As Integer = i Mod 2
            Dim reinAnalyInfo As ReinInfoAnalyClass = reinInfoAry(groupIndex)
            Dim isAddhook As Boolean = CheckIsAddHook(isHook, reinAnalyInfo.lb)

            ' CalcLayoutMoveLen gives bar i's offset across the width from startLayoutMoveLen and
            ' the remainder helper; both ends move by it along moveVert.
            Dim layoutMoveLen As Double = RemainGjClass.CalcLayoutMoveLen(i, gs, reinAnalyInfo.zj, startLayoutMoveLen, startRemainGjClass)

            Dim lowerStartXyz, lowerEndXyz As XYZ
            lowerStartXyz = ThreeDCalcClass.GetExpendPt(startXyz, para.moveVert, layoutMoveLen / 304.8)
            lowerEndXyz = ThreeDCalcClass.GetExpendPt(endXyz, para.moveVert, layoutMoveLen / 304.8)

            Dim month1Endpt As XYZ '起始边的月筋位置
            ' The inner end sits moveDis along the slope from the shifted start, so every bar in
            ' this set has the same straight length.
            month1Endpt = ThreeDCalcClass.GetExpendPt(lowerStartXyz, para.lineVert, moveDis / 304.8)

            Dim startmonthJsj As NodeCalcClass = Nothing '起始月筋锚入梁
            ' The girder is fetched from IntersectEleDic only after IsCanGetGirderInfo passes. An
            ' anchor node pointing down the slope along -lineVert is added only when the bar
            ' segment meets the girder solid.
            If IsCanGetGirderInfo(stairRun.DownGrider) Then
                Dim gider As GirderInfoClass = IntersectEleDic(stairRun.DownGrider.Id.IntegerValue)
                If WhetherAnchorGirder(lowerStartXyz, month1Endpt, gider.solid) Then
                    startmonthJsj = Set_Node_AnchorLowerBeam(lowerStartXyz, reinAnalyInfo, -para.lineVert, style, gider, isAddhook, True)
                End If
            End If

            Dim tbstartJsj As NodeCalcClass '起始边弯折
            ' The inner end gets a bend along -bevalVert sized by StrudDeep.
            tbstartJsj = Set_FwjWz(month1Endpt, -para.bevalVert, stairRun.StrudDeep)

            Dim mindListXyz As New List(Of XYZ)
            mindListXyz.Add(lowerStartXyz)
            mindListXyz.Add(month1Endpt)

            ' When a bar segment is shorter than the current minimum, its ends replace fbjArr, in
            ' the same far-then-start order as the initial span.
            Dim fbjLen As Double = ThreeDCalcClass.CalcDistance(month1Endpt, lowerStartXyz)
            If fbjLen < fbjMinLen Then
                fbjMinLen = fbjLen
                fbjArr = {month1Endpt, lowerStartXyz}
            End If
            Dim startGjsxName As String = ""
            Dim endGjsxName As String = ""
            ' SetRebarJsJ combines the start anchor and end bend nodes with the point list and
            ' returns the names used for the two ends.
            SetRebarJsJ(mindListXyz, startGjsxName, endGjsxName, startmonthJsj, tbstartJsj)

            Dim rebarName As String = name & gjName
            ' Both hooks are Left, every bar of the set shares one shape formula, and no layout
            ' shift vector is passed.
            CalcNewRebar(reinAnalyInfo.gjxx, rebarName, gjName, reinAnalyInfo.zj, reinAnalyInfo.lb,
                              ClassName, ClassName, reinAnalyInfo.djType, mindListXyz,
                              startGjsxName, endGjsxName, reinAnalyInfo.barType, 1,
                              shapeFormula, 0, Nothing, isAddhook, "", "", [Structure].RebarStyle.Standard, startHookOritation, endHookOritation,
                              False, Nothing, True)
        Next

        ' Undoes the starting-distance shift applied at the top, so the returned span lies on the
        ' caller's unshifted line.
        SetFbjArrOffset(fbjArr, -para.moveVert, qbjl)
    End Sub
    ''' <summary>
    ''' Mirror of Set_StairRun_LowerFWJ at the upper end of the flight. Each bar runs from a bend
    ''' point moveDis down the slope to the shifted end point and may anchor into the upper girder
    ''' along +lineVert.
    ''' </summary>
    Private Sub Set_StairRun_UpperFWJ(gjxx As String, gjName As String, tyc As String, LN As Double, style As String,
                               startXyz As XYZ, endXyz As XYZ, stairRun As StairRunClass, para As StairCalcParaClass,
                               ByRef fbjArr() As XYZ)

        Dim startRemainGjClass As RemainGjClass = Nothing
        Dim startLayoutMoveLen As Double = 0
        Dim gs As Integer = 0
        Dim qbjl As String = GetTDUpQBJL()

        Dim reinInfoAry() As ReinInfoAnalyClass = Nothing
        If Not AnalyzeRebarInfo(tdbhc, gjxx, stairRun.tdWidth, qbjl, reinInfoAry, startLayoutMoveLen, startRemainGjClass, 2) Then Exit Sub

        gs = reinInfoAry(0).gs

        Dim maxZjValue = GetMaxReinZJ(reinInfoAry)

        '设置位置偏移
        SetTheStartOffset(startXyz, endXyz, para.moveVert, qbjl) '设置位置偏移

        Dim shapeFormula As String = SetNumericalCalculationFormula(calcAccuracy, 100 & "*" & stairRun.tdWidth & "/" & qbjl & "-" & reinInfoAry(0).JM()) '总长=净长+起弯长度*2

        Dim tbFbjShapeFormula = 100 & "*" & stairRun.tbWidth & "-" & stairRun.tbWidth & "-" & stairRun.tbHeight & ")*2+(" & stairRun.tbWidth & "-" & stairRun.tbHeight & ")"

        '设置梯段上部纵筋
        Dim dimLen As Double = System.Math.Round(stairRun.len / para.SinValue)

        Dim moveDis As Double = 0


        Dim wzStr As String = ""

        Dim map As New JssMapData({"LN", "梯板板厚"}, {LN, maxZjValue}, False)
        CalcFormulaValue(tyc, map, moveDis, wzStr)

        If tyc.ToLower.Contains("hp") Then '如果是14G公式表达式则垂直方向的长度需要进行角度转换
            moveDis = System.Math.Round(moveDis / para.SinValue)
            wzStr = wzStr & "+" & tbFbjShapeFormula
        End If

        If moveDis > dimLen Then
            moveDis = dimLen
            wzStr = moveDis
        End If
        If moveDis < 50 Then Exit Sub

        Dim fbjMinLen As Double = moveDis
        ' The initial distribution span runs from the end point to the point moveDis back down the
        ' slope from it.
        fbjArr = {endXyz, ThreeDCalcClass.GetExpendPt(endXyz, -para.lineVert, moveDis / 304.8)}

        Dim startHookOritation As Autodesk.Revit.DB.Structure.RebarHookOrientation = [Structure].RebarHookOrientation.Left
        Dim endHookOritation As Autodesk.Revit.DB.Structure.RebarHookOrientation = [Structure].RebarHookOrientation.Left

        For i = 0 To gs - 1

            Dim groupIndex As Integer = i Mod 2
            Dim reinAnalyInfo As ReinInfoAnalyClass = reinInfoAry(groupIndex)
            Dim isAddhook As Boolean = CheckIsAddHook(isHook, reinAnalyInfo.lb)

            Dim layoutMoveLen As Double = RemainGjClass.CalcLayoutMoveLen(i, gs, reinAnalyInfo.zj, startLayoutMoveLen, startRemainGjClass)

            Dim lowerStartXyz, lowerEndXyz As XYZ
            lowerStartXyz = ThreeDCalcClass.GetExpendPt(startXyz, para.moveVert, layoutMoveLen / 304.8)
            lowerEndXyz = ThreeDCalcClass.GetExpendPt(endXyz, para.moveVert, layoutMoveLen / 304.8)

            Dim month1Endpt As XYZ '起始边的月筋位置
            ' Measured back from the shifted end, so the bend sits first in the point list and the
            ' anchor last.
            month1Endpt = ThreeDCalcClass.GetExpendPt(lowerEndXyz, -para.lineVert, moveDis / 304.8)

            Dim tbstartJsj As NodeCalcClass = Set_FwjWz(month1Endpt, -para.bevalVert, stairRun.StrudDeep)

            Dim endmonthJsj As NodeCalcClass = Nothing '起始月筋锚入梁
            If IsCanGetGirderInfo(stairRun.UpGrider) Then
                Dim gider As GirderInfoClass = IntersectEleDic(stairRun.UpGrider.Id.IntegerValue)
                ' Anchoring is tested on the segment from the end point toward the bend point,
                ' against the upper girder solid.
                If WhetherAnchorGirder(lowerEndXyz, month1Endpt, gider.solid) Then
                    endmonthJsj = Set_Node_AnchorUpperBeam(lowerEndXyz, reinAnalyInfo, para.lineVert, style, gider, isAddhook, True)
                End If
            End If

            Dim mindListXyz As New List(Of XYZ)
            mindListXyz.Add(month1Endpt)
            mindListXyz.Add(lowerEndXyz)

            Dim fbjLen As Double = ThreeDCalcClass.CalcDistance(month1Endpt, lowerEndXyz)
            If fbjLen < fbjMinLen Then
                fbjMinLen = fbjLen
                fbjArr = {lowerEndXyz, month1Endpt}
            End If
            Dim startGjsxName As String = ""
            Dim endGjsxName As String = ""
            ' Node order here is bend first, anchor second, matching the point list month1Endpt
            ' then lowerEndXyz.
            SetRebarJsJ(mindListXyz, startGjsxName, endGjsxName, tbstartJsj, endmonthJsj)

            Dim rebarName As String = name & gjName
            CalcNewRebar(reinAnalyInfo.gjxx, rebarName, gjName, reinAnalyInfo.zj, reinAnalyInfo.lb,
                              ClassName, ClassName, reinAnalyInfo.djType, mindListXyz,
                              startGjsxName, endGjsxName, reinAnalyInfo.barType, 1,
                              shapeFormula, 0, Nothing, isAddhook, "", "", [Structure].RebarStyle.Standard, startHookOritation, endHookOritation,
                              False, Nothing, True)
        Next

        ' Same reversal of the starting-distance shift as in the lower bars.
        SetFbjArrOffset(fbjArr, -para.moveVert, qbjl)
    End Sub
    '梯段AT锚入梯梁-TB底筋
    Private Sub Set_New_StairRun_AT_TBDJ(gjxx As String, gjName As String, style As String,
                               startXyz As XYZ, endXyz As XYZ, stairRun As StairRunClass, para As StairCalcParaClass,
                               ByRef fbjArr() As XYZ)

        ' Places full-length bottom bars between the two girders. Each bar may gain an extra leg
        ' at the lower end and an anchor node at either girder. After the loop, fbjArr is built
        ' from the bar endpoints.
        Dim startRemainGjClass As RemainGjClass = Nothing
        Dim startLayoutMoveLen As Double = 0
        Dim gs As Integer = 0
        ' Uses the bottom starting distance, which defaults to "0" when blank.
        Dim qbjl As String = GetTDBottomQBJL()

        Dim reinInfoAry() As ReinInfoAnalyClass = Nothing
        If Not AnalyzeRebarInfo(tdbhc, gjxx, stairRun.tdWidth, qbjl, reinInfoAry, startLayoutMoveLen, startRemainGjClass, 2) Then Exit Sub

        gs = reinInfoAry(0).gs

        SetTheStartOffset(startXyz, endXyz, para.moveVert, qbjl) '设置位置偏移

        Dim shapeFormula As String = SetNumericalCalculationFormula(calcAccuracy, 100 & "*" & stairRun.tdWidth & "/" & qbjl & "-" & reinInfoAry(0).JM()) '总长=净长+起弯长度*2

        Dim tbFbjShapeFormula = 100 & "*" & stairRun.tbWidth & "-" & stairRun.tbWidth & "-" & stairRun.tbHeight & ")*2+(" & stairRun.tbWidth & "-" & stairRun.tbHeight & ")"
        Dim startHookOritation As Autodesk.Revit.DB.Structure.RebarHookOrientation = [Structure].RebarHookOrientation.Left
        Dim endHookOritation As Autodesk.Revit.DB.Structure.RebarHookOrientation = [Structure].RebarHookOrientation.Left

        ' diffVec is lineVert flattened to the horizontal plane; the extra leg at the lower end
        ' follows its reverse.
        Dim diffVec As XYZ = New XYZ(para.lineVert.X, para.lineVert.Y, 0) '保证发卡钢筋伸入梯梁中路的方向一致为lineVert
        ' The full line length is the starting upper bound for both nearest-point searches below.
        Dim longestLen As Double = ThreeDCalcClass.CalcDistance(startXyz, endXyz)

        Dim lowerLongestLen As Double = longestLen
        Dim upperLongestLen As Double = longestLen

        Dim lowerStartXyz, lowerEndXyz As XYZ
        lowerStartXyz = startXyz
        lowerEndXyz = endXyz

        For i = 0 To gs - 1
            ' Orientations are reset on each pass because the previous bar may have switched them
            ' to Right.
            startHookOritation = [Structure].RebarHookOrientation.Left
            endHookOritation = [Structure].RebarHookOrientation.Left
            Dim groupIndex As Integer = i Mod 2
            Dim reinAnalyInfo As ReinInfoAnalyClass = reinInfoAry(groupIndex)
            Dim isAddhook As Boolean = CheckIsAddHook(isHook, reinAnalyInfo.lb)

            Dim layoutMoveLen As Double = RemainGjClass.CalcLayoutMoveLen(i, gs, reinAnalyInfo.zj, startLayoutMoveLen, startRemainGjClass)
            Dim lowerMovestartXyz, lowerMoveEndXyz As XYZ
            lowerMovestartXyz = ThreeDCalcClass.GetExpendPt(startXyz, para.moveVert, layoutMoveLen / 304.8)
            lowerMoveEndXyz = ThreeDCalcClass.GetExpendPt(endXyz, para.moveVert, layoutMoveLen / 304.8)

            ' Takes para.startXyz's plan position at the bar line's height; GetStairRunSPLen
            ' measures against the flight solid from startXyz toward that point.
            Dim lowerFwBeginxyz As XYZ = New XYZ(para.startXyz.X, para.startXyz.Y, startXyz.Z) '梁内弯折起点
            Dim lowerFwSPLen As Double = GetStairRunSPLen(startXyz, lowerFwBeginxyz, stairRun.solid)
            Dim firstMiddlePt As XYZ = Nothing '上排纵筋内部弯折点
            ' A leg is added only when that length exceeds tdbhc plus 25 mm, and its length is
            ' that length less tdbhc. For example, 200 with tdbhc 20 passes (200 > 45) and gives a
            ' 180 mm leg, 180/304.8 ≈ 0.59 ft back along -diffVec.
            If lowerFwSPLen > (tdbhc + 25) Then '25是梁腹筋的位置
                firstMiddlePt = ThreeDCalcClass.GetExpendPt(lowerMovestartXyz, -diffVec, (lowerFwSPLen - tdbhc) / 304.8)
            End If

            Dim lowerSpPtAry() As XYZ = Nothing
            ' Without the leg the bar has two points; with it the leg point comes first, so in
            ' both cases index 0 is the lower free end.
            If ThreeDCalcClass.IsXYZDblNothing(firstMiddlePt) Then
                lowerSpPtAry = {lowerMovestartXyz, lowerMoveEndXyz}
            Else
                lowerSpPtAry = {firstMiddlePt, lowerMovestartXyz, lowerMoveEndXyz}
            End If
            Dim startJsj As NodeCalcClass = Nothing '起始月筋锚入梁
            Dim endJsj As NodeCalcClass = Nothing


            If IsCanGetGirderInfo(stairRun.DownGrider) Then
                Dim gider As GirderInfoClass = IntersectEleDic(stairRun.DownGrider.Id.IntegerValue)
                ' The anchor direction comes from the first two points, so with a leg it points
                ' along the leg, and otherwise down the slope.
                If JudgeAnchorLowerGirderXyz(lowerSpPtAry, gider) Then
                    Dim vec As XYZ = lowerSpPtAry(0) - lowerSpPtAry(1)
                    startJsj = Set_Node_AnchorLowerBeam_NoBend(lowerSpPtAry(0), reinAnalyInfo, vec, style, gider, isAddhook, False)
                End If
            End If

            If IsCanGetGirderInfo(stairRun.UpGrider) Then
                Dim gider As GirderInfoClass = IntersectEleDic(stairRun.UpGrider.Id.IntegerValue)
                ' The upper anchor is tested on the shifted bar's own line against the upper
                ' girder solid and points along +lineVert.
                If WhetherAnchorGirder(lowerMoveEndXyz, lowerMovestartXyz, gider.solid) Then
                    endJsj = Set_Node_AnchorUpperBeam_NoBend(lowerMoveEndXyz, reinAnalyInfo, para.lineVert, style, gider, isAddhook, False)
                End If
            End If

            Dim mindListXyz As New List(Of XYZ)

            If lowerSpPtAry IsNot Nothing Then
                mindListXyz = lowerSpPtAry.ToList
                ' The point list copies lowerSpPtAry and sets its last entry to lowerMoveEndXyz,
                ' so the bar ends at the shifted upper point.
                mindListXyz(mindListXyz.Count - 1) = lowerMoveEndXyz
            Else

                If Not ThreeDCalcClass.IsXYZDblNothing(firstMiddlePt) Then mindListXyz.Add(firstMiddlePt)
                mindListXyz.Add(lowerMovestartXyz)
                mindListXyz.Add(lowerMoveEndXyz)
            End If
            ' The last two points are moved back by layoutMoveLen onto the unshifted line before
            ' measuring.
            Dim lowerEndXyz1 As XYZ = ThreeDCalcClass.GetExpendPt(mindListXyz(mindListXyz.Count - 2), -para.moveVert, layoutMoveLen / 304.8)
            Dim lowerStartXyz1 As XYZ = ThreeDCalcClass.GetExpendPt(mindListXyz(mindListXyz.Count - 1), -para.moveVert, layoutMoveLen / 304.8)
            Dim lowerEndLen As Double = ThreeDCalcClass.CalcDistance(lowerEndXyz1, endXyz)
            Dim lowerStartLen As Double = ThreeDCalcClass.CalcDistance(lowerStartXyz1, startXyz)
            ' Over all bars, lowerStartXyz keeps the unshifted second-last point nearest endXyz,
            ' and lowerEndXyz keeps the unshifted last point nearest startXyz. When these land
            ' exactly on startXyz and endXyz, the distances equal longestLen, and the strict <
            ' keeps the initial values.
            If lowerEndLen < lowerLongestLen Then
                lowerLongestLen = lowerEndLen
                lowerStartXyz = lowerEndXyz1
            End If
            If lowerStartLen < upperLongestLen Then
                upperLongestLen = lowerStartLen
                lowerEndXyz = lowerStartXyz1
            End If

            Dim startGjsxName As String = ""
            Dim endGjsxName As String = ""

            SetRebarJsJ(mindListXyz, startGjsxName, endGjsxName, startJsj, endJsj)

            ' A node holding exactly two points switches that end's hook orientation to Right.
            If startJsj IsNot Nothing AndAlso startJsj.arrXyz.Length = 2 Then
                startHookOritation = [Structure].RebarHookOrientation.Right
            End If
            If endJsj IsNot Nothing AndAlso endJsj.arrXyz.Length = 2 Then
                endHookOritation = [Structure].RebarHookOrientation.Right
            End If
            Dim rebarName As String = name & gjName
            ' Unlike the lower and upper bar routines, this call passes startLayoutMoveLen,
            ' moveVert and True.
            CalcNewRebar(reinAnalyInfo.gjxx, rebarName, gjName, reinAnalyInfo.zj, reinAnalyInfo.lb,
                         ClassName, ClassName, reinAnalyInfo.djType, mindListXyz,
                         startGjsxName, endGjsxName, reinAnalyInfo.barType, 1,
                         shapeFormula, startLayoutMoveLen, para.moveVert, isAddhook,
                               "", "", [Structure].RebarStyle.Standard, startHookOritation, endHookOritation,
                         True, Nothing, True)
        Next

        ' The span found by the nearest-point search becomes the distribution endpoints, and the
        ' starting-distance shift is then undone as in the other routines.
        fbjArr = {lowerStartXyz, lowerEndXyz}
        SetFbjArrOffset(fbjArr, -para.moveVert, qbjl)
    End Sub

    ''' <summary>
    ''' The bottom bars and their TB distribution bars are placed as in Arrange_16G_AT. The top
    ''' layer comes from a single call that takes the 梯板上下纵筋 text.
    ''' </summary>
    Private Sub Arrange_SWSX_AT(stairRun As StairRunClass, calcPara As StairCalcParaClass,
                                paraCol As Collection, Optional style As String = "双网双向-AT")

        Dim diffLen1, len2 As Double
        len2 = CalcDiffLen(tbHou, calcPara)
        diffLen1 = (calcPara.offsetHeight - tdbhc / calcPara.SinValue) / 304.8
        Dim tdStartXyz, tdEndXyz As XYZ
        tdStartXyz = Nothing
        tdEndXyz = Nothing
        CalcStartAndEndXyz(diffLen1, calcPara, tdStartXyz, tdEndXyz, len2)

        '梯段底部钢筋
        Dim fbjArr() As XYZ = Nothing
        Dim gjxx As String = paraCol("梯段底筋").ToString
        Set_New_StairRun_AT_TBDJ(gjxx, "梯段-底部纵筋", style, tdStartXyz, tdEndXyz, stairRun, calcPara, fbjArr)
        If fbjArr IsNot Nothing Then
            Dim fbjgjxx As String = paraCol("梯段板-TB分布筋").ToString
            Set_Stair_Fbj(fbjgjxx, "TB分布筋", tdStartXyz, fbjArr(0), fbjArr(1), {tdbhc, tdbhc},
                          stairRun,
                          calcPara, Nothing, 1, True, Nothing)
        End If

        '梯板上部纵筋
        diffLen1 = tdbhc / calcPara.SinValue / 304.8
        CalcStartAndEndXyz(diffLen1, calcPara, tdStartXyz, tdEndXyz, 0)
        fbjArr = Nothing
        ' Top bars use the line offset only by tdbhc; one XF distribution set follows if the
        ' routine reports a span.
        Set_New_StairRun_SWSX_AT_TBSBZJ(paraCol("梯板上下纵筋").ToString, "梯段上部纵筋", tdStartXyz, tdEndXyz, stairRun, calcPara, style, fbjArr)
        If fbjArr IsNot Nothing Then
            Dim fbjgjxx As String = paraCol("梯段板-XF分布筋").ToString
            Set_Stair_Fbj(fbjgjxx, "XF分布筋", tdStartXyz, fbjArr(0), fbjArr(1), {tdbhc, tdbhc},
                          stairRun,
                          calcPara, Nothing, 1, False, Nothing)
        End If

    End Sub

End Class
