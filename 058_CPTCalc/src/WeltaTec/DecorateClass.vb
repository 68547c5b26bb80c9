' Works out girder-related area quantities for one girder element and writes both a readable
' formula and a numeric result into calcResult. Each of the four private methods follows the same
' order: choose collections from the rule flags in arrRule, read the girder's top and bottom
' elevations with GetQFUDHeight, then run CalcOverLenByPole, CalcLcWallLen and CalcLCGriderSublen.
' arrColumnOverLenSP is created fresh in each method, carried through every one of those steps and
' finally handed to GetDedectionsCheckContent. The methods differ in which terms enter the sum:
' one height term plus one width term; one height term plus a doubled width term; a doubled height
' term alone; or a doubled height term plus one width term, less niche areas.
Imports CPTCalc
Imports ValbetorLib
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CommonLib.Function
Imports GeometryLib
Imports CommonLib
Imports CadLib
Imports ElevationLib
Imports ElevationLib.MemoryProperDataClass
Namespace Global.WeltaTec
Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase
    ''' <summary>
    ''' Pole collection that the area methods use only when arrRule holds 合并十字相交; these methods read
    ''' it but never change it.
    ''' </summary>
    Private colKPole As Collection
    ''' <summary>
    ''' Pole collection used only when arrRule holds 合并L型相交.
    ''' </summary>
    Private colGPole As Collection
    ''' <summary>
    ''' Pole collection used only when arrRule holds 合并T型相交.
    ''' </summary>
    Private colQPole As Collection
    ''' <summary>
    ''' Girder collection used only when arrRule holds 合并十字相交TL; it is passed to CalcLCGriderSublen
    ''' and GetLCThreeFourCrossArea.
    ''' </summary>
    Private colGirder As Collection
    ''' <summary>
    ''' Wall collection used only when arrRule holds 相交T型墙.
    ''' </summary>
    Private colTwall As Collection
    ''' <summary>
    ''' Wall collection used only when arrRule holds 相交十字墙.
    ''' </summary>
    Private colQwall As Collection
    ''' <summary>
    ''' Result is (len − PoleOverLen − girderSubLen) × girderHeight × xs plus (len − PoleOverLen −
    ''' qfArea) × girderWidth × xs, less stairArea, with each product divided by 1000 twice. For
    ''' example, len 6000, PoleOverLen 400, girderSubLen 200, height 500, qfArea 0, width 250, xs 1
    ''' and no stair give 5400×500/10^6 + 5600×250/10^6 = 2.7 + 1.4 = 4.1.
    ''' </summary>
    Private Sub CalcLcTopArea1(ByVal girderElem As Element, ByVal len As Double, ByVal girderHeight As Double, ByVal girderWidth As Double, ByVal xs As Double, ByVal isRect As Boolean, ByVal arrRule As ArrayList, ByVal stairArea As Double, ByRef calcResult As CalcResult, countItem As String)
        ' Remains 0 unless the 超出部分面积 rule is present, so by default the stair area is never
        ' subtracted.
        Dim stairAreaCoe As Double = 0.0
        Dim PoleOverLen As Double = 0.0 '与构件重叠的扣减长度
        Dim girderSubLen As Double = 0.0
        Dim colKPoleLen As Collection = Nothing
        Dim colQPoleLen As Collection = Nothing
        Dim colKColQPoleLen As Collection = Nothing
        Dim colGPoleLen As Collection = Nothing
        Dim colColumnLen As Collection = Nothing
        Dim colTwallLen As Collection = Nothing
        Dim colQwallLen As Collection = Nothing
        Dim colWallLen As Collection = Nothing
        Dim colGirderLen As Collection = Nothing
        Dim arrColumnOverLenSP As New Collection   '依附于圈梁上的计算过的立柱集合
        ' With a null or empty arrRule, every selected collection stays Nothing and stairAreaCoe
        ' stays 0, so no pole, wall or girder collection is supplied to the overlap routines.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(AutoGetPole.AutoGetGPole.合并十字相交) Then
                colKPoleLen = colKPole
            End If
            If arrRule.Contains(AutoGetPole.AutoGetGPole.合并T型相交) Then
                colQPoleLen = colQPole
            End If
            If arrRule.Contains(AutoGetPole.AutoGetGPole.合并L型相交) Then
                colGPoleLen = colGPole
            End If

            ' The three pole choices are merged in two passes: K and Q first into colKColQPoleLen,
            ' then that result with G into colColumnLen, which is the only pole input
            ' CalcOverLenByPole receives.
            AddTwoCollection(colKPoleLen, colQPoleLen, colKColQPoleLen)
            AddTwoCollection(colKColQPoleLen, colGPoleLen, colColumnLen)

            If arrRule.Contains(AutoGetWall.AutoGetWall.相交T型墙) Then
                colTwallLen = colTwall
            End If
            If arrRule.Contains(AutoGetWall.AutoGetWall.相交十字墙) Then
                colQwallLen = colQwall
            End If
            ' Only colWallLen is passed on to CalcLcWallLen; the T and cross wall collections are
            ' not used individually afterwards.
            AddTwoCollection(colTwallLen, colQwallLen, colWallLen)
            If arrRule.Contains(AutoGetGirder.AutoGetGirder.合并十字相交TL) Then
                colGirderLen = colGirder
            End If
            If arrRule.Contains(AutoGetStair.AutoGetStair.超出部分面积) Then
                stairAreaCoe = stairArea
            End If
        End If
        Dim iGirderTopELe As Integer = 0
        Dim iGirderBottomELe As Integer = 0
        ' Without a girder the elevations stay 0 when they reach CalcOverLenByPole.
        If Not girderElem Is Nothing Then
            GetQFUDHeight(PubModule.m_doc, girderElem, iGirderTopELe, iGirderBottomELe)
        End If
        'GIRDER
        Dim arrGriderGraphy() As GraphicsBlock = Nothing
        ' Must run before CalcLcWallLen and CalcLCGriderSublen, because those calls receive the
        ' same arrColumnOverLenSP after this call has had a chance to add poles to it.
        PoleOverLen = CalcOverLenByPole(colColumnLen, girderElem, iGirderTopELe, iGirderBottomELe, arrGriderGraphy, arrColumnOverLenSP) '与调用入口（构件网格）线相交的计算过的立柱集合
        Dim wallOverLen As Double = 0
        CalcLcWallLen(colWallLen, girderElem, wallOverLen, arrGriderGraphy, arrColumnOverLenSP)
        Dim girderSubHeight As Double = 0
        Dim lGirderW As Double = 0
        Dim lGirderH As Double = 0
        Dim qfArea As Double = 0.0  '圈梁相加面积
        Dim gcArea As Double = 0.0
        Dim colOverArea As Collection = Nothing
        Dim colOverLen As Collection = Nothing

        'Girder
        If Not girderElem Is Nothing Then
            ' Runs before CalcLCGriderSublen, which is given CurGraphy in the very next calls.
            GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, girderElem)
            GetGriderHeight(PubModule.m_doc, girderElem, lGirderH, lGirderW, Nothing)
            ' Fills girderSubLen and qfArea; both stay 0 when girderElem is Nothing, so the length
            ' terms then lose only the pole overlap.
            CalcLCGriderSublen(colGirderLen, CurGraphy, girderElem, lGirderW, lGirderH, 0, len, 0, girderSubLen, girderSubHeight, arrGriderGraphy, colOverArea, colOverLen, arrColumnOverLenSP, gcArea, qfArea)
        End If

        Dim girderWidthSub As Double = 0
        Dim colWindowOverArea As Collection = Nothing
        ' This call sits outside the girder check, so it runs even when girderElem is Nothing.
        GetLCThreeFourCrossArea(colGirderLen, CurGraphy, girderElem, lGirderW, lGirderH, 0, 0, 0, 0, girderWidthSub, arrGriderGraphy, Nothing, colWindowOverArea, 0, 0)

        ' A non-rectangular section yields an empty formula and a zero result, but the deduction
        ' check below still runs on calcResult.
        If Not isRect Then
            calcResult.formula = ""
            calcResult.result = 0.0
        Else
            ' The formula text mirrors the result terms, with each length divided by 1000 and the
            ' stair area divided by 1000 twice, so the shown figures match the arithmetic below.
            calcResult.formula = Common.Name.Length.Chang + CTDbl(len / 1000) + Common.Name.Mul + Common.Name.Length.ChangAnKouJianQuChang + CTDbl(PoleOverLen / 1000) + Common.Name.Mul + _
                                 Common.Name.Length.KuanAnKouJianQuChangDuShaoChangJia + CTDbl(girderSubLen / 1000) + Common.Name.Mul + _
                                 Common.Name.Length.Gao + CStr(girderHeight / 1000) + Common.Name.Mul + Common.Name.Length.ChangAnKouJianQuJiaQiTaQuChang + CTDbl(len / 1000) + Common.Name.Mul + Common.Name.Length.ChangAnKouJianQuChang + CTDbl(PoleOverLen / 1000) + Common.Name.Mul + _
                                 Common.Name.Length.KuanAnKouJianQuChangDuShaoChangJia + CTDbl(qfArea / 1000) + Common.Name.Mul + Common.Name.Length.Kuan + CTDbl(girderWidth / 1000) + Common.Name.Mul + Common.Name.Coefficient + CTDbl(xs) + Common.Name.Minus + _
                                 Common.Name.Minus + Common.Name.Mianji + CTDbl(stairAreaCoe / 1000 / 1000)
            calcResult.result = (len - PoleOverLen - girderSubLen) * girderHeight / 1000 / 1000 * xs + (len - PoleOverLen - qfArea) * girderWidth / 1000 / 1000 * xs - stairAreaCoe / 1000 / 1000
        End If
        ' Runs on both branches and receives curEle rather than girderElem, together with every
        ' pole collected in arrColumnOverLenSP.
        GetDedectionsCheckContent(curEle, arrColumnOverLenSP, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Same pipeline as CalcLcTopArea1, but the width term also subtracts wallOverLen and uses
    ''' twice girderWidth: (len − PoleOverLen − girderSubLen) × girderHeight × xs + (len −
    ''' PoleOverLen − wallOverLen − qfArea) × 2 × girderWidth × xs − stairArea, each product divided
    ''' by 1000 twice. It does not call GetLCThreeFourCrossArea.
    ''' </summary>
    Private Sub CalcLcTopBottomArea1(ByVal girderElem As Element, ByVal len As Double, ByVal girderHeight As Double, ByVal girderWidth As Double, ByVal xs As Double, ByVal isRect As Boolean, ByVal arrRule As ArrayList, ByVal stairArea As Double, ByRef calcResult As CalcResult, countItem As String)
        Dim stairAreaCoe As Double = 0.0
        Dim PoleOverLen As Double = 0.0 '与构件重叠的扣减长度
        Dim girderSubLen As Double = 0.0
        Dim colKPoleLen As Collection = Nothing
        Dim colQPoleLen As Collection = Nothing
        Dim colKColQPoleLen As Collection = Nothing
        Dim colGPoleLen As Collection = Nothing
        Dim colColumnLen As Collection = Nothing
        Dim colTwallLen As Collection = Nothing
        Dim colQwallLen As Collection = Nothing
        Dim colWallLen As Collection = Nothing
        Dim colGirderLen As Collection = Nothing
        Dim arrColumnOverLenSP As New Collection   '依附于圈梁上的计算过的立柱集合
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(AutoGetPole.AutoGetGPole.合并十字相交) Then
                colKPoleLen = colKPole
            End If
            If arrRule.Contains(AutoGetPole.AutoGetGPole.合并T型相交) Then
                colQPoleLen = colQPole
            End If
            If arrRule.Contains(AutoGetPole.AutoGetGPole.合并L型相交) Then
                colGPoleLen = colGPole
            End If

            AddTwoCollection(colKPoleLen, colQPoleLen, colKColQPoleLen)
            AddTwoCollection(colKColQPoleLen, colGPoleLen, colColumnLen)

            If arrRule.Contains(AutoGetWall.AutoGetWall.相交T型墙) Then
                colTwallLen = colTwall
            End If
            If arrRule.Contains(AutoGetWall.AutoGetWall.相交十字墙) Then
                colQwallLen = colQwall
            End If
            AddTwoCollection(colTwallLen, colQwallLen, colWallLen)
            If arrRule.Contains(AutoGetGirder.AutoGetGirder.合并十字相交TL) Then
                colGirderLen = colGirder
            End If
            If arrRule.Contains(AutoGetStair.AutoGetStair.超出部分面积) Then
                stairAreaCoe = stairArea
            End If
        End If
        Dim iGirderTopELe As Integer = 0
        Dim iGirderBottomELe As Integer = 0
        If Not girderElem Is Nothing Then
            GetQFUDHeight(PubModule.m_doc, girderElem, iGirderTopELe, iGirderBottomELe)
        End If
        'GIRDER
        Dim arrGriderGraphy() As GraphicsBlock = Nothing
        ' As in the other methods, this call comes first so that the later wall and girder steps
        ' receive the same arrColumnOverLenSP.
        PoleOverLen = CalcOverLenByPole(colColumnLen, girderElem, iGirderTopELe, iGirderBottomELe, arrGriderGraphy, arrColumnOverLenSP) '与调用入口（构件网格）线相交的计算过的立柱集合
        Dim wallOverLen As Double = 0
        CalcLcWallLen(colWallLen, girderElem, wallOverLen, arrGriderGraphy, arrColumnOverLenSP)
        Dim girderSubHeight As Double = 0
        Dim lGirderW As Double = 0
        Dim lGirderH As Double = 0
        Dim qfArea As Double = 0.0  '圈梁相加面积
        Dim gcArea As Double = 0.0
        Dim colOverArea As Collection = Nothing
        Dim colOverLen As Collection = Nothing

        'Girder
        If Not girderElem Is Nothing Then

            GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, girderElem)
            GetGriderHeight(PubModule.m_doc, girderElem, lGirderH, lGirderW, Nothing)
            CalcLCGriderSublen(colGirderLen, CurGraphy, girderElem, lGirderW, lGirderH, 0, len, 0, girderSubLen, girderSubHeight, arrGriderGraphy, colOverArea, colOverLen, arrColumnOverLenSP, gcArea, qfArea)
        End If

        ' A non-rectangular section gives an empty formula and zero, and the deduction check still
        ' follows.
        If Not isRect Then
            calcResult.formula = ""
            calcResult.result = 0.0
        Else
            calcResult.formula = Common.Name.Length.Chang + CTDbl(len / 1000) + Common.Name.Mul + Common.Name.Length.ChangAnKouJianQuChang + CTDbl(PoleOverLen / 1000) + Common.Name.Mul + _
                                 Common.Name.Length.KuanAnKouJianQuChangDuShaoChangJia + CTDbl(girderSubLen / 1000) + Common.Name.Mul + _
                                 Common.Name.Length.Gao + CStr(girderHeight / 1000) + Common.Name.Mul + Common.Name.Length.ChangAnKouJianQuJiaQiTaQuChang + CTDbl(len / 1000) + Common.Name.Mul + Common.Name.Length.ChangAnKouJianQuChang + CTDbl(PoleOverLen / 1000) + Common.Name.Mul + _
                                Common.Name.Length.KuanAnKouJianQuChang + CTDbl(wallOverLen / 1000) + Common.Name.Mul + _
                                 Common.Name.Length.KuanAnKouJianQuChangDuShaoChangJia + CTDbl(qfArea / 1000) + Common.Name.Mul + Common.Name.Length.Kuan + CTDbl(girderWidth * 2 / 1000) + Common.Name.Mul + Common.Name.Coefficient + CTDbl(xs) + Common.Name.Minus + _
                                 Common.Name.Minus + Common.Name.Mianji + CTDbl(stairAreaCoe / 1000 / 1000)
            ' Example: len 6000, PoleOverLen 400, girderSubLen 200, wallOverLen 300, qfArea 0,
            ' height 500, width 250, xs 1: 5400×500/10^6 + 5300×500/10^6 = 2.7 + 2.65 = 5.35.
            calcResult.result = (len - PoleOverLen - girderSubLen) * girderHeight / 1000 / 1000 * xs + (len - PoleOverLen - wallOverLen - qfArea) * (girderWidth * 2) / 1000 / 1000 * xs - stairAreaCoe / 1000 / 1000
        End If
        GetDedectionsCheckContent(curEle, arrColumnOverLenSP, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    ''' Uses only the height term, doubled, with no width input: (len − PoleOverLen − wallOverLen −
    ''' girderSubLen) × GirderHeight × 2 × xs − stairArea, each product divided by 1000 twice. For
    ''' example, len 6000, pole 400, wall 300, sub 200, height 500 and xs 1 give 5100×500/10^6×2 =
    ''' 5.1.
    ''' </summary>
    Private Sub CalcLcArea2(ByVal girderElem As Element, ByVal len As Double, ByVal GirderHeight As Double, ByVal xs As Double, ByVal isRect As Boolean, ByVal arrRule As ArrayList, ByVal stairArea As Double, ByRef calcResult As CalcResult, countItem As String)
        Dim stairAreaCoe As Double = 0.0
        Dim PoleOverLen As Double = 0.0 '与构件重叠的扣减长度
        Dim girderSubLen As Double = 0.0
        Dim colKPoleLen As Collection = Nothing
        Dim colQPoleLen As Collection = Nothing
        Dim colKColQPoleLen As Collection = Nothing
        Dim colGPoleLen As Collection = Nothing
        Dim colColumnLen As Collection = Nothing
        Dim colTwallLen As Collection = Nothing
        Dim colQwallLen As Collection = Nothing
        Dim colWallLen As Collection = Nothing
        Dim colGirderLen As Collection = Nothing
        Dim arrColumnOverLenSP As New Collection   '依附于圈梁上的计算过的立柱集合
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(AutoGetPole.AutoGetGPole.合并十字相交) Then
                colKPoleLen = colKPole
            End If
            If arrRule.Contains(AutoGetPole.AutoGetGPole.合并T型相交) Then
                colQPoleLen = colQPole
            End If
            If arrRule.Contains(AutoGetPole.AutoGetGPole.合并L型相交) Then
                colGPoleLen = colGPole
            End If

            AddTwoCollection(colKPoleLen, colQPoleLen, colKColQPoleLen)
            AddTwoCollection(colKColQPoleLen, colGPoleLen, colColumnLen)

            If arrRule.Contains(AutoGetWall.AutoGetWall.相交T型墙) Then
                colTwallLen = colTwall
            End If
            If arrRule.Contains(AutoGetWall.AutoGetWall.相交十字墙) Then
                colQwallLen = colQwall
            End If
            AddTwoCollection(colTwallLen, colQwallLen, colWallLen)
            If arrRule.Contains(AutoGetGirder.AutoGetGirder.合并十字相交TL) Then
                colGirderLen = colGirder
            End If
            If arrRule.Contains(AutoGetStair.AutoGetStair.超出部分面积) Then
                stairAreaCoe = stairArea
            End If
        End If
        Dim iGirderTopELe As Integer = 0
        Dim iGirderBottomELe As Integer = 0
        If Not girderElem Is Nothing Then
            GetQFUDHeight(PubModule.m_doc, girderElem, iGirderTopELe, iGirderBottomELe)
        End If
        'GIRDER
        Dim arrGriderGraphy() As GraphicsBlock = Nothing
        ' The pole overlap feeds directly into the single length term below, and
        ' arrColumnOverLenSP carries on to the wall and girder steps.
        PoleOverLen = CalcOverLenByPole(colColumnLen, girderElem, iGirderTopELe, iGirderBottomELe, arrGriderGraphy, arrColumnOverLenSP) '与调用入口（构件网格）线相交的计算过的立柱集合
        Dim wallOverLen As Double = 0
        CalcLcWallLen(colWallLen, girderElem, wallOverLen, arrGriderGraphy, arrColumnOverLenSP)
        Dim girderSubHeight As Double = 0
        Dim lGirderW As Double = 0
        Dim lGirderH As Double = 0
        Dim qfArea As Double = 0.0  '圈梁相加面积
        Dim gcArea As Double = 0.0
        Dim colOverArea As Collection = Nothing
        Dim colOverLen As Collection = Nothing

        'Girder
        If Not girderElem Is Nothing Then
            GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, girderElem)
            GetGriderHeight(PubModule.m_doc, girderElem, lGirderH, lGirderW, Nothing)
            ' qfArea is filled here but not used in this method's result, which has no width term.
            CalcLCGriderSublen(colGirderLen, CurGraphy, girderElem, lGirderW, lGirderH, 0, len, 0, girderSubLen, girderSubHeight, arrGriderGraphy, colOverArea, colOverLen, arrColumnOverLenSP, gcArea, qfArea)
        End If

        ' Non-rectangular sections give an empty formula and zero here as in the other methods.
        If Not isRect Then
            calcResult.formula = ""
            calcResult.result = 0.0
        Else
            calcResult.formula = Common.Name.Length.Chang + CTDbl(len / 1000) + Common.Name.Mul + Common.Name.Length.ChangAnKouJianQuChang + CTDbl(PoleOverLen / 1000) + Common.Name.Mul + _
                                Common.Name.Length.KuanAnKouJianQuChang + CTDbl(wallOverLen / 1000) + Common.Name.Mul + _
                                Common.Name.Length.KuanAnKouJianQuChangDuShaoChangJia + CTDbl(girderSubLen / 1000) + Common.Name.Mul + _
                                 Common.Name.Length.Gao + CStr(GirderHeight / 1000) + CT_KZ + _
                                 Common.Name.Coefficient + CTDbl(xs) + Common.Name.Minus + _
                                 Common.Name.Minus + Common.Name.Mianji + CTDbl(stairAreaCoe / 1000 / 1000)
            ' wallOverLen and girderSubLen are both subtracted from the same length before the
            ' factor of 2 is applied, so each deduction counts twice.
            calcResult.result = (len - PoleOverLen - wallOverLen - girderSubLen) * GirderHeight / 1000 / 1000 * 2.0 * xs - stairAreaCoe / 1000 / 1000
        End If
        GetDedectionsCheckContent(curEle, arrColumnOverLenSP, MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub
    ''' <summary>
    ''' Doubles the height term and adds one width term: (len − PoleOverLen − wallOverLen −
    ''' girderSubLen) × 2 × GirderHeight × xs + (len − PoleOverLen − wallOverLen − qfArea) ×
    ''' GirderWidth × xs − stairArea. It then subtracts the niche areas that GetLCThreeFourCrossArea
    ''' reports in colWindowOverArea.
    ''' </summary>
    Private Sub CalcLcTopArea2(ByVal girderElem As Element, ByVal len As Double, ByVal GirderHeight As Double, ByVal GirderWidth As Double, ByVal xs As Double, ByVal isRect As Boolean, ByVal arrRule As ArrayList, ByVal stairArea As Double, ByRef calcResult As CalcResult, countItem As String)
        Dim stairAreaCoe As Double = 0.0
        Dim PoleOverLen As Double = 0.0 '与构件重叠的扣减长度
        Dim girderSubLen As Double = 0.0
        Dim colKPoleLen As Collection = Nothing
        Dim colQPoleLen As Collection = Nothing
        Dim colKColQPoleLen As Collection = Nothing
        Dim colGPoleLen As Collection = Nothing
        Dim colColumnLen As Collection = Nothing
        Dim colTwallLen As Collection = Nothing
        Dim colQwallLen As Collection = Nothing
        Dim colWallLen As Collection = Nothing
        Dim colGirderLen As Collection = Nothing
        Dim arrColumnOverLenSP As New Collection   '依附于圈梁上的计算过的立柱集合
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(AutoGetPole.AutoGetGPole.合并十字相交) Then
                colKPoleLen = colKPole
            End If
            If arrRule.Contains(AutoGetPole.AutoGetGPole.合并T型相交) Then
                colQPoleLen = colQPole
            End If
            If arrRule.Contains(AutoGetPole.AutoGetGPole.合并L型相交) Then
                colGPoleLen = colGPole
            End If

            AddTwoCollection(colKPoleLen, colQPoleLen, colKColQPoleLen)
            AddTwoCollection(colKColQPoleLen, colGPoleLen, colColumnLen)

            If arrRule.Contains(AutoGetWall.AutoGetWall.相交T型墙) Then
                colTwallLen = colTwall
            End If
            If arrRule.Contains(AutoGetWall.AutoGetWall.相交十字墙) Then
                colQwallLen = colQwall
            End If
            AddTwoCollection(colTwallLen, colQwallLen, colWallLen)
            If arrRule.Contains(AutoGetGirder.AutoGetGirder.合并十字相交TL) Then
                colGirderLen = colGirder
            End If
            If arrRule.Contains(AutoGetStair.AutoGetStair.超出部分面积) Then
                stairAreaCoe = stairArea
            End If
        End If
        Dim iGirderTopELe As Integer = 0
        Dim iGirderBottomELe As Integer = 0
        If Not girderElem Is Nothing Then
            GetQFUDHeight(PubModule.m_doc, girderElem, iGirderTopELe, iGirderBottomELe)
        End If
        'GIRDER
        Dim arrGriderGraphy() As GraphicsBlock = Nothing
        PoleOverLen = CalcOverLenByPole(colColumnLen, girderElem, iGirderTopELe, iGirderBottomELe, arrGriderGraphy, arrColumnOverLenSP) '与调用入口（构件网格）线相交的计算过的立柱集合
        Dim wallOverLen As Double = 0
        CalcLcWallLen(colWallLen, girderElem, wallOverLen, arrGriderGraphy, arrColumnOverLenSP)
        Dim girderSubHeight As Double = 0
        Dim lGirderW As Double = 0
        Dim lGirderH As Double = 0
        Dim qfArea As Double = 0.0  '圈梁相加面积
        Dim gcArea As Double = 0.0
        Dim colOverArea As Collection = Nothing
        Dim colOverLen As Collection = Nothing

        'Girder
        If Not girderElem Is Nothing Then
            GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, girderElem)
            GetGriderHeight(PubModule.m_doc, girderElem, lGirderH, lGirderW, Nothing)
            CalcLCGriderSublen(colGirderLen, CurGraphy, girderElem, lGirderW, lGirderH, 0, len, 0, girderSubLen, girderSubHeight, arrGriderGraphy, colOverArea, colOverLen, arrColumnOverLenSP, gcArea, qfArea)
        End If

        Dim girderWidthSub As Double = 0.0
        Dim colWindowOverArea As Collection = Nothing

        ' Of this call's outputs, only colWindowOverArea is read later in this method, for the
        ' niche deduction.
        GetLCThreeFourCrossArea(colGirderLen, CurGraphy, girderElem, lGirderW, lGirderH, 0, 0, 0, 0, girderWidthSub, arrGriderGraphy, Nothing, colWindowOverArea, 0, 0)

        If Not isRect Then
            calcResult.formula = ""
            calcResult.result = 0.0
        Else
            calcResult.formula = Common.Name.Length.Chang + CTDbl(len / 1000) + Common.Name.Mul + Common.Name.Length.ChangAnKouJianQuChang + CTDbl(PoleOverLen / 1000) + Common.Name.Mul + _
                                  Common.Name.Length.KuanAnKouJianQuChang + CTDbl(wallOverLen / 1000) + Common.Name.Mul + _
                                  Common.Name.Length.KuanAnKouJianQuChangDuShaoChangJia + CTDbl(girderSubLen / 1000) + Common.Name.Mul + Common.Name.Length.Gao + CStr(GirderHeight / 1000) + Common.Name.Mul + _
                                 Common.Name.Length.ChangAnKouJianQuJiaQiTaQuChang + CTDbl(len / 1000) + Common.Name.Mul + Common.Name.Length.ChangAnKouJianQuChang + CTDbl(PoleOverLen / 1000) + Common.Name.Mul + _
                                Common.Name.Length.KuanAnKouJianQuChang + CTDbl(wallOverLen / 1000) + Common.Name.Mul + _
                                 Common.Name.Length.KuanAnKouJianQuChangDuShaoChangJia + CTDbl(qfArea / 1000) + Common.Name.Mul + Common.Name.Length.Kuan + CTDbl(GirderWidth / 1000) + Common.Name.Mul + Common.Name.Coefficient + CTDbl(xs) + Common.Name.Minus + _
                                 Common.Name.Minus + Common.Name.Mianji + CTDbl(stairAreaCoe / 1000 / 1000)
            ' Example: len 6000, pole 400, wall 300, sub 200, qfArea 0, height 500, width 250, xs
            ' 1 gives 5100×1000/10^6 + 5300×250/10^6 = 5.1 + 1.325 = 6.425, before any niche
            ' deduction.
            calcResult.result = (len - PoleOverLen - wallOverLen - girderSubLen) * (GirderHeight * 2) / 1000 / 1000 * xs + (len - PoleOverLen - wallOverLen - qfArea) * GirderWidth / 1000 / 1000 * xs - stairAreaCoe / 1000 / 1000
            ' strNitch gathers the niche part of the formula text and nkmj the matching numeric
            ' total, so that text and result stay in step.
            Dim strNitch As String = "" : Dim nkmj As Double = 0
            If Not colWindowOverArea Is Nothing AndAlso colWindowOverArea.Count > 0 Then
                ' VB Collection indices start at 1, so each group begins at 1, 6, 11 and so on.
                ' Within a group, item i is a multiplier and item i+1 an area, and the other three
                ' items of the group are not read here.
                For i As Integer = 1 To colWindowOverArea.Count Step 5 '这里用5 是为了和窗面积的5 个参数Count对应上
                    strNitch += CTDbl(colWindowOverArea.Item(i + 1) / 1000 / 1000) & Common.Name.Mul & CStr(colWindowOverArea(i)) & Common.Name.Jian
                    ' Example: a group with item(1) = 2 and item(2) = 600000 adds 600000 × 2 /
                    ' 10^6 = 1.2 to nkmj.
                    nkmj += colWindowOverArea.Item(i + 1) * CDbl(colWindowOverArea.Item(i)) / 1000 / 1000
                Next
            End If
            If Not strNitch Is Nothing AndAlso strNitch.Length > 0 Then
                ' Drops the last character of the built string and wraps the rest in CT_JianZuo
                ' and CT_YouYou. This only happens when at least one group was read.
                strNitch = CT_JianZuo + strNitch.Substring(0, strNitch.Length - 1) + CT_YouYou
            End If
            ' Formula and result are adjusted together; with no niche groups, strNitch stays empty
            ' and nkmj stays 0, so both are unchanged.
            calcResult.formula += strNitch
            calcResult.result -= nkmj
        End If
        ' Runs whether or not the section is rectangular, after the niche deduction has already
        ' been applied to calcResult.
        GetDedectionsCheckContent(curEle, arrColumnOverLenSP, MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub
End Class
End Namespace
