' Computes the side-face area of a rectangular element for quantity results. The area is the
' rectangle perimeter 2*(x+y) times a height in millimetres, converted to square metres, minus
' deductions for other elements whose categories are switched on by rule strings. Both methods
' read shared class state rather than only their parameters: curEle, height, CGCondition,
' isGenericModel and the category collections such as colPole, colGirder and colFloor. Each method
' writes a human-readable formula string and a numeric result into calcResult. Each then passes
' colUnionLjy, which the deduction helpers receive along the way, to GetDedectionsCheckContent.
Imports CadLib
Imports Autodesk.Revit.DB
Imports CptLib.ResultFactory
Imports CptLib
Imports ElevationLib

Partial Public Class PoleClass
    Inherits BaseGraphy

#Region "字段和属性定义"
    '砖墙定高
    '找平
    '砼柱
    '构造柱
    '钳柱
    '圆柱面
    '普通砖
    '粘土砖
    '耐火砖
    '空心砖
    '玻璃
    '预制填充墙板
    '空心砖墙板
    '轻质砖
    '板
    '砖墙
    '梁

#End Region


    ''' <summary>
    ''' Fills a PoleAreaInterElem with the element collections named by arrRule, then picks one of
    ''' two deduction paths. Perimeter and height come from xVal, yVal and the class field height
    ''' (zcHeight is not read). Intersection filtering runs against curEle, not elem.
    ''' </summary>
    Private Sub CalcKJZrectArea(elem As Element, cursolid As Solid, curFaceArr As FaceArray, xVal As Double,
                             yVal As Double, zcHeight As Double, arrRule As ArrayList,
                             mbGirderCondition As Double, colLJYParam As Microsoft.VisualBasic.Collection, ByRef calcResult As CalcResult, countItem As String)
        ' Carries every deduction collection chosen below into the helper calls; any member left
        ' unset stays at whatever PoleAreaInterElem initialises it to.
        Dim PoleInterElem As New PoleAreaInterElem
        Dim colInterKPole As Collection = Nothing
        Dim colInterQPole As Collection = Nothing
        Dim colInterGPole As Collection = Nothing
        ' Becomes True only when a filtered or wall-panel collection below turns out non-empty,
        ' which forces the GetPoleSubArea path.
        Dim bIsOtherElemInters = False
        Dim colInterGirder As Collection = Nothing
        Dim colInterLJY As Collection = Nothing
        ' Starts empty here and is handed to every deduction helper and finally to
        ' GetDedectionsCheckContent, so it must be the same instance throughout.
        Dim colUnionLjy As New Collection
        ' ArrayList.Contains compares whole entries, so each rule string must match exactly. For
        ' example, "找平层" and "找平" are separate rules that feed colZM and colZD respectively.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("构造柱") Then
                PoleInterElem.listInterRFQPole = colRFQPole
                colInterKPole = colKPole
            End If
            If arrRule.Contains("钳柱面") Then
                colInterGPole = colGPole
            End If
            If arrRule.Contains("钳柱") Then
                colInterQPole = colQPole
            End If
            ' Merges the K and G pole collections into colInterPole, then appends the Q poles; a
            ' rule that is absent leaves its input Nothing.
            AddTwoCollection(colInterKPole, colInterGPole, PoleInterElem.colInterPole)
            AddTwoCollection(colInterQPole, Nothing, PoleInterElem.colInterPole)
            '如果扣除砼柱，那么二次装修、构造柱、钳柱ALL扣除 20120717
            If arrRule.Contains("砼柱") Then
                ' Plain assignment replaces whatever the two AddTwoCollection calls built, so with
                ' this rule only colPole and colRFQPole are deducted as poles.
                PoleInterElem.colInterPole = colPole
                PoleInterElem.listInterRFQPole = colRFQPole
            End If
            If arrRule.Contains("找平层") Then '20110511
                ' Only these categories are narrowed to items intersecting curEle; a non-empty
                ' result sets the flag and switches to the module-based path.
                PoleInterElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If Not PoleInterElem.colInterZM Is Nothing AndAlso PoleInterElem.colInterZM.Count > 0 Then
                    bIsOtherElemInters = True
                End If
            End If
            If arrRule.Contains("木砖") Then '20110511
                PoleInterElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If Not PoleInterElem.colInterMTJ Is Nothing AndAlso PoleInterElem.colInterMTJ.Count > 0 Then
                    bIsOtherElemInters = True
                End If
            End If

            If arrRule.Contains("吊车梁") OrElse arrRule.Contains("吊车轨") Then '20110511
                PoleInterElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If Not PoleInterElem.colInterDLJC Is Nothing AndAlso PoleInterElem.colInterDLJC.Count > 0 Then
                    bIsOtherElemInters = True
                End If
            End If

            If arrRule.Contains("设备基础") Then '20110511
                PoleInterElem.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                If Not PoleInterElem.colInterSBJC Is Nothing AndAlso PoleInterElem.colInterSBJC.Count > 0 Then
                    bIsOtherElemInters = True
                End If
            End If
            If arrRule.Contains("集水井") Then '20110511
                PoleInterElem.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                If Not PoleInterElem.colInterJSJ Is Nothing AndAlso PoleInterElem.colInterJSJ.Count > 0 Then
                    bIsOtherElemInters = True
                End If
            End If
            If arrRule.Contains("集水坑") Then '20110511
                PoleInterElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If Not PoleInterElem.colInterJCL Is Nothing AndAlso PoleInterElem.colInterJCL.Count > 0 Then
                    bIsOtherElemInters = True
                End If
            End If
            If arrRule.Contains("砖地沟") OrElse arrRule.Contains("砖地沟抹灰") Then '20110511
                PoleInterElem.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                If Not PoleInterElem.colInterTXJC Is Nothing AndAlso PoleInterElem.colInterTXJC.Count > 0 Then
                    bIsOtherElemInters = True
                End If
            End If
            If arrRule.Contains("找平") Then '20110511
                PoleInterElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If Not PoleInterElem.colInterZD Is Nothing AndAlso PoleInterElem.colInterZD.Count > 0 Then
                    bIsOtherElemInters = True
                End If
            End If

            ' Wall, girder, board and stair collections are assigned unfiltered and do not set the
            ' flag on their own.
            If arrRule.Contains("砖墙") Then
                PoleInterElem.colInterTWall = colTwall
            End If
            '扣除梁
            If arrRule.Contains("梁") Then '20110105
                PoleInterElem.colInterGirder = colGirder
                PoleInterElem.listInterRFQGirder = colRFQGirder
            End If
            '扣除板
            If arrRule.Contains("板") Then '20110105
                PoleInterElem.colInterBoard = colFloor
            End If

            '扣除楼梯梯段 20120113
            If arrRule.Contains("楼梯") Then
                PoleInterElem.colInterStairsLanding = colStairsLanding
            End If
            '梁扣集水坑 20130417
            AddTwoCollection(PoleInterElem.colInterGirder, PoleInterElem.colInterJCL, colInterGirder)
            '柱子等线性构件扣面抹灰
            '山东的规则："柱定额都设有二次抹灰部分，土建抹灰砼柱乘二次。
            '土建抹灰面积砼柱按圆面、周长乘以高度，构造柱和钳柱按角柱周长乘以高度，
            '梁、板、墙等面子构件按正?融后实际抹灰面积计算。
            If arrRule.Contains("粱柱面抹灰增加") Then
                ' The local colInterLJY comes from the parameter and is used by the girder/board
                ' helper. PoleInterElem.colInterLJY comes from the class field colLJY and is used
                ' by GetPoleSubArea.
                colInterLJY = colLJYParam
                PoleInterElem.colInterLJY = colLJY
            End If
            '砖柱面抹灰增加
            If arrRule.Contains("砖柱面抹灰增加") Then
                PoleInterElem.colInterYZZ = colYZZ
            End If
            '砂岩砖柱面抹灰增加
            If arrRule.Contains("砂岩砖柱面抹灰增加") Then
                PoleInterElem.colInterYZL = colYZL
            End If
            '耐火砖柱面抹灰增加
            If arrRule.Contains("耐火砖柱面抹灰增加") Then
                ' Both this rule and the next copy into the same colInterYZQ, so enabling both
                ' deducts the union.
                CopyCollection(colYZQ, PoleInterElem.colInterYZQ)
            End If
            '乳轮砖柱面抹灰增加
            If arrRule.Contains("乳轮砖柱面抹灰增加") Then
                CopyCollection(colYZNEQ, PoleInterElem.colInterYZQ)
            End If
            '玻璃砖柱面抹灰增加
            If arrRule.Contains("玻璃砖柱面抹灰增加") Then
                PoleInterElem.colInterYZB = colYZB
            End If
            '预制填充墙板柱面抹灰增加
            If arrRule.Contains("预制填充墙板柱面抹灰增加") Then
                PoleInterElem.colInterYZYTB = colYZYTB
                ' Unlike the other 抹灰增加 collections, these three wall-panel collections set the
                ' flag when non-empty.
                If Not PoleInterElem.colInterYZYTB Is Nothing AndAlso PoleInterElem.colInterYZYTB.Count > 0 Then
                    bIsOtherElemInters = True
                End If
            End If
            '空心砖柱抹灰增加
            If arrRule.Contains("空心砖柱抹灰增加") Then
                PoleInterElem.colInterYZKTB = colYZKTB
                If Not PoleInterElem.colInterYZKTB Is Nothing AndAlso PoleInterElem.colInterYZKTB.Count > 0 Then
                    bIsOtherElemInters = True
                End If
            End If
            '轻质砖柱抹灰增加
            If arrRule.Contains("轻质砖柱抹灰增加") Then
                PoleInterElem.colInterYZLT = colYZLT
                If Not PoleInterElem.colInterYZLT Is Nothing AndAlso PoleInterElem.colInterYZLT.Count > 0 Then
                    bIsOtherElemInters = True
                End If
            End If
        End If

        ' Generic models always take the module path, even when no rule matched.
        If bIsOtherElemInters OrElse Me.isGenericModel Then
            ' The returned module values are subtracted directly from the m² gross area below,
            ' without the /1000/1000 scaling used on the other path.
            Dim moduleReturn = GetPoleSubArea(cursolid, curFaceArr, True, PoleInterElem, colUnionLjy, countItem)
            calcResult.formula = "长/m(" & CTDbl(xVal / 1000) & "-" & CTDbl(yVal / 1000) & ")-" & CTDbl(height / 1000) &
                "*yz竖截面扣除/m2(" & CTDbl(moduleReturn.InterYZZModule) & "-" &
                CTDbl(moduleReturn.InterYZLModule) & "-" & CTDbl(moduleReturn.InterYZQModule) & "-" & CTDbl(moduleReturn.InterYZNEQModule) & "-" &
                CTDbl(moduleReturn.InterYZBModule) & "-" & CTDbl(moduleReturn.InterYZYTBModule) & "-" &
                CTDbl(moduleReturn.InterYZKTBModule) & "-" & CTDbl(moduleReturn.InterYZLTModule) & "-" &
                CTDbl(moduleReturn.InterMTJModule) & "-" & CTDbl(moduleReturn.InterDLJCModule) & "-" &
                CTDbl(moduleReturn.InterZDModule) & "-" & CTDbl(moduleReturn.InterJSJModule) & "-" &
                CTDbl(moduleReturn.InterJCLModule) & "-" & CTDbl(moduleReturn.InterTXJCModule) & "-" &
                CTDbl(moduleReturn.InterSBJCModule) & "-" & CTDbl(moduleReturn.InterZMModule) & "-" &
                CTDbl(moduleReturn.InterPoleModule) & "-" & CTDbl(moduleReturn.InterTWallModule) & "-" &
                CTDbl(moduleReturn.InterGirderModule) & "-" & CTDbl(moduleReturn.InterRFQGirderModule) & "-" &
                CTDbl(moduleReturn.InterBoardModule) & "-" & CTDbl(moduleReturn.InterStairsLandingModule) & "-" &
                CTDbl(moduleReturn.InterMCDModule) & "-" & CTDbl(moduleReturn.InterLJYModule)
            ' Gross area in mm² scaled to m². For example, x=600, y=400 and height=3000 give
            ' (1000*2*3000)/1e6 = 6 m². Every module returned by GetPoleSubArea is subtracted from
            ' that.
            calcResult.result = (xVal + yVal) * 2 * height / 1000 / 1000 -
            (moduleReturn.InterYZZModule + moduleReturn.InterYZLModule + moduleReturn.InterYZQModule + moduleReturn.InterYZNEQModule +
             moduleReturn.InterYZBModule + moduleReturn.InterYZLTModule + moduleReturn.InterYZYTBModule + moduleReturn.InterYZKTBModule +
             moduleReturn.InterMTJModule + moduleReturn.InterDLJCModule + moduleReturn.InterZDModule +
             moduleReturn.InterJSJModule + moduleReturn.InterJCLModule + moduleReturn.InterTXJCModule + moduleReturn.InterSBJCModule +
             moduleReturn.InterZMModule + moduleReturn.InterPoleModule + moduleReturn.InterTWallModule +
             moduleReturn.InterGirderModule + moduleReturn.InterRFQGirderModule + moduleReturn.InterBoardModule +
             moduleReturn.InterStairsLandingModule + moduleReturn.InterMCDModule + moduleReturn.InterLJYModule)

        Else
            ' These totals are filled ByRef by GetPoleModuleOverWallPoleArea in mm². They start at
            ' zero so that any total the helper leaves alone deducts nothing.
            Dim dYZJTArea As Double = 0
            Dim dYZLJTArea As Double = 0
            Dim dYZNHJTArea As Double = 0
            Dim dYZKXJTArea As Double = 0
            Dim dYZBLJTArea As Double = 0
            Dim dYZTCSBArea As Double = 0
            ' Starts as Nothing and is passed to both helper calls, so whatever the first call
            ' puts in it is visible to the second.
            Dim ListOverObj As List(Of OverObjClass) = Nothing
            Dim dInterSBJC As Double = 0 '20130417 add 20130410 最新模型设备基础扣柱无法计算
            ' The returned value and the ByRef totals are all subtracted; the return value appears
            ' as tempbackArea in the formula text.
            Dim tempbackArea As Double = GetPoleModuleOverWallPoleArea(curEle, PoleInterElem.colInterYZZ, PoleInterElem.colInterYZL,
                                              PoleInterElem.colInterYZQ, PoleInterElem.colInterTWall, PoleInterElem.colInterPole,
                                                     PoleInterElem.listInterRFQPole, Nothing, False, False, Nothing, False,
                                                     CGCondition, ListOverObj, dYZJTArea, dYZLJTArea,
                                                                   dYZNHJTArea, dInterSBJC, dYZTCSBArea,
                                                                   colUnionLjy, dYZBLJTArea, PoleInterElem.colInterYZB, dYZKXJTArea)

            Dim dInterBoard As Double = 0
            '梁和楼梯扣除值
            Dim dInterGirder As Double = 0
            Dim dInterRFQGirder As Double = 0
            Dim dInterStairsLanding As Double = 0.0
            Dim dInterMcd As Double = 0
            Dim dInterLJY As Double = 0
            ' Girder, board, stair, 木楞 and LJY deductions come back ByRef in mm².
            ' mbGirderCondition and CGCondition steer how girder overlaps are measured inside the
            ' helper.
            GetPoleModuleOverGirderAndBoardArea(curEle, mbGirderCondition, PoleInterElem.colInterBoard, colInterGirder,
                                                 PoleInterElem.listInterRFQGirder, PoleInterElem.colInterStairsLanding,
                                                 False, False, False, CGCondition, ListOverObj, colInterLJY, Nothing,
                                                 dInterBoard, dInterGirder, dInterRFQGirder, dInterStairsLanding,
                                                 dInterMcd, dInterLJY, colUnionLjy)

            ' The display string shows each deduction converted to m² through CTDbl; only
            ' calcResult.result carries the computed value.
            calcResult.formula = "长/m(" & CTDbl(xVal / 1000) & "-" & CTDbl(yVal / 1000) & ")-" & CTDbl(height / 1000) &
                                 "*yz竖截面扣除/m2(" & CTDbl(dYZJTArea / 1000 / 1000) & "-" & CTDbl(dYZLJTArea / 1000 / 1000) &
                                 "-" & CTDbl(dYZNHJTArea / 1000 / 1000) & "-" & CTDbl(dYZKXJTArea / 1000 / 1000) & "-" & CTDbl(dYZBLJTArea / 1000 / 1000) &
                                 "-" & CTDbl(dInterSBJC / 1000 / 1000) &
                                 "-" & CTDbl(dYZTCSBArea / 1000 / 1000) & "-" & CTDbl(tempbackArea / 1000 / 1000) &
                                 "-" & CTDbl(dInterGirder / 1000 / 1000) & "-" & CTDbl(dInterMcd / 1000 / 1000) &
                                 "-" & CTDbl(dInterRFQGirder / 1000 / 1000) & "-" & CTDbl(dInterBoard / 1000 / 1000) & "-" & CTDbl(dInterStairsLanding / 1000 / 1000) & "-" & CTDbl(dInterLJY / 1000 / 1000)


            ' Everything is subtracted in mm² before a single conversion to m², so, unlike the
            ' module path, no per-term rounding from CTDbl enters the result.
            calcResult.result = ((xVal + yVal) * 2 * height - dYZJTArea - dYZLJTArea - dYZNHJTArea -
                                            dYZKXJTArea - dYZBLJTArea - dInterSBJC - dYZTCSBArea - tempbackArea - dInterGirder -
                                            dInterRFQGirder - dInterMcd - dInterBoard - dInterStairsLanding - dInterLJY) / 1000 / 1000

        End If
        ' Runs on both paths with the same colUnionLjy that the helpers received.
        GetDedectionsCheckContent(curFaceArr, colUnionLjy, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Computes a wall area for a pit-like rectangle: the perimeter plus a fixed 3600 mm, times the
    ''' depth less the board thickness. Only the "板" rule is honoured; all other rule entries are
    ''' ignored.
    ''' </summary>
    Private Sub CalcKJZRectJSJ(elem As Element, cursolid As Solid, curFaceArr As FaceArray, xVal As Double,
                             yVal As Double, zcHeight As Double, arrRule As ArrayList,
                               ByRef calcResult As CalcResult, countItem As String)
        ' Stays Nothing unless the "板" rule is present, in which case the helper below has no
        ' floors to average over.
        Dim colInterFloor As Collection = Nothing
        Dim colUnionLjy As New Collection
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("板") Then
                colInterFloor = colFloor
            End If
        End If

        ' Gets an average board thickness in mm for floors meeting curEle; it is used as a depth
        ' reduction, not as an area.
        Dim dInterMcd = GetPoleBoardAverPly(curEle, CurGraphy, colInterFloor, Nothing, Nothing, Nothing, False, CGCondition,
                                            Nothing, Nothing, Nothing, Nothing, colUnionLjy)

        ' The text spells the fixed addition as 2*1800, matching the 3600 used in the result.
        calcResult.formula = "周长/m((" & CTDbl(xVal / 1000) & "+" & CTDbl(yVal / 1000) & ")*2+2*1800/1000)*(" &
                             "J深/m" & CTDbl(height / 1000) & "-板底厚" & CTDbl(dInterMcd / 1000) & ")"

        ' Example: x=1000, y=800, height=1500 and dInterMcd=120 give (1800*2+3600)*(1500-120) =
        ' 7200*1380 = 9,936,000 mm², which is 9.936 m².
        calcResult.result = ((xVal + yVal) * 2 + 3600) * (height - dInterMcd) / 1000 / 1000

        ' Receives the colUnionLjy that GetPoleBoardAverPly was given, just as in CalcKJZrectArea.
        GetDedectionsCheckContent(curFaceArr, colUnionLjy, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

End Class
