' Computes a pole's side area for quantity takeoff, net of deductions, and writes both a readable
' formula string and the numeric result into a CalcResult. CalcGZZPolyArea turns rule keywords
' into per-category element collections on a PoleAreaInterElem. It then takes one of two paths:
' the PoleModuleInfo deductions from GetPoleSubArea, or the sum of areas returned by the wall,
' girder/board and ring-beam helpers. CalcGZZPolyJSJ is a reduced variant that honours only the
' girder and board keywords. Both routines share one girderCutCol object with the helpers they
' call, and both finish by passing it to GetDedectionsCheckContent.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports CptLib
Imports CptLib.CptPubFunction
Imports CadLib
Imports GraphicsIntersect
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports CommonLib
Imports RevitLib.RevitGeoFunc
Imports RevitLib.RevitTranFunc

Partial Public Class PoleClass
    Inherits BaseGraphy

#Region "  计算的通用参数"

    'XBT-191 【预算】【PC构件】【VIP】立柱支撑体系构件相关功能

#End Region

#Region "高凸优化版计算  2019/7/18  18:54:08"

    ''' <summary>
    ''' Reads the pole from the class field curEle and its height from the field height. Each
    ''' keyword in arrRule enables one category of related elements. That category is either
    ''' filtered against curEle or taken whole from a class-level collection, and the result is the
    ''' gross face area minus the category deductions.
    ''' </summary>
    Private Sub CalcGZZPolyArea(ByVal elem As Element, ByVal cursolid As Solid, ByVal curFaceArr As FaceArray, ByVal len As Double, ByVal zcHeight As Double,
              ByVal arrRule As ArrayList, ByVal mbGirderCondition As Double, ByVal colLJYParam As Collection, ByRef calcResult As CalcResult, ByVal countItem As String)

        ' Becomes True only when a filtered category, or one of the three prefabricated module
        ' collections, is non-empty. Wall, girder, board and slab assignments never set it, so
        ' choosing only those rules still leads to the summed-helper branch.
        Dim conInterBool As Boolean = False

        ' Categories whose keyword is absent stay unset on this object, and the helpers below
        ' receive them in that state.
        Dim poleAreaInterElem As New PoleAreaInterElem
        '--与构件相交信息

        Dim girderCalcCol As Collection = Nothing  ' 梁算量集合
        Dim boardCalcCol As Collection = Nothing  ' 板算量集合

        Dim overGirderConLen As Double = 0     '柱子顶点到过梁的距离
        Dim overGirderCount As Integer = 0     '过梁个数
        ' poleCover is subtracted only in the branch without intersecting categories.
        Dim poleCover As Double = CalcCoverLB(curEle, False)
        ' The same Collection object is handed to every helper, so cut records they add are
        ' visible to GetDedectionsCheckContent at the end.
        Dim girderCutCol As New Collection '折角梁扣减
        ' Set only by the post-pour strip keyword; it gates whether GetMCDSideArea is computed and
        ' added back.
        Dim IsReplaceGirder As Boolean = False

        ' A Nothing or empty rule list skips all category setup, leaving conInterBool False and
        ' girderCalcCol and boardCalcCol as Nothing.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            ' ArrayList.Contains compares whole entries, so "梁" matches only an entry that is
            ' exactly "梁", not "结构梁" or "圈梁"; each keyword must be listed on its own.
            If arrRule.Contains("找平层") Then
                ' FilterIntersectElement narrows the class-level collection to elements
                ' intersecting curEle; a Nothing or empty result leaves the flag unchanged.
                poleAreaInterElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If Not poleAreaInterElem.colInterZM Is Nothing AndAlso poleAreaInterElem.colInterZM.Count > 0 Then
                    conInterBool = True
                End If
            End If
            If arrRule.Contains("覆盖层") Then  '如果选择了覆盖层则扣除
                poleAreaInterElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If Not poleAreaInterElem.colInterZD Is Nothing AndAlso poleAreaInterElem.colInterZD.Count > 0 Then
                    conInterBool = True
                End If
            End If

            If arrRule.Contains("母体椎") Then
                poleAreaInterElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If Not poleAreaInterElem.colInterMTJ Is Nothing AndAlso poleAreaInterElem.colInterMTJ.Count > 0 Then
                    conInterBool = True
                End If
            End If

            ' Either of the two keywords triggers one filtering pass into the same colInterDLJC,
            ' so selecting both does not deduct that category twice.
            If arrRule.Contains("柱墩") OrElse arrRule.Contains("柱帽") Then  '如果选择了支墩则扣除  
                poleAreaInterElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)  '单立管井集合
                If Not poleAreaInterElem.colInterDLJC Is Nothing AndAlso poleAreaInterElem.colInterDLJC.Count > 0 Then
                    conInterBool = True
                End If
            End If

            If arrRule.Contains("设备井") Then
                poleAreaInterElem.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                If Not poleAreaInterElem.colInterSBJC Is Nothing AndAlso poleAreaInterElem.colInterSBJC.Count > 0 Then
                    conInterBool = True
                End If
            End If

            If arrRule.Contains("结构梁") Then
                poleAreaInterElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If Not poleAreaInterElem.colInterJCL Is Nothing AndAlso poleAreaInterElem.colInterJCL.Count > 0 Then
                    conInterBool = True
                End If
            End If
            If arrRule.Contains("集水井") Then
                poleAreaInterElem.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                If Not poleAreaInterElem.colInterJSJ Is Nothing AndAlso poleAreaInterElem.colInterJSJ.Count > 0 Then
                    conInterBool = True
                End If
            End If
            ' Both sleeve keywords likewise share one filtered collection, colInterTXJC.
            If arrRule.Contains("穿套管") OrElse arrRule.Contains("套管井") Then
                poleAreaInterElem.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)  '穿套管 套管井集合
                If Not poleAreaInterElem.colInterTXJC Is Nothing AndAlso poleAreaInterElem.colInterTXJC.Count > 0 Then
                    conInterBool = True
                End If
            End If
            ' Walls and ring beams are assigned unfiltered and do not set the flag; they are
            ' combined further down.
            If arrRule.Contains("墙") Then
                poleAreaInterElem.colInterTWall = colTwall
            End If
            If arrRule.Contains("圈梁") Then
                poleAreaInterElem.colinterQwall = colQwall
            End If

            ' By this point the girder and structural-beam collections have both been set, and
            ' AddTwoCollection below combines them with girderCalcCol, which the girder/board
            ' helper later receives.
            If arrRule.Contains("梁") Then
                poleAreaInterElem.colInterGirder = colGirder
                poleAreaInterElem.listInterRFQGirder = colRFQGirder
            End If

            '20191011 修复圈梁情况
            AddTwoCollection(poleAreaInterElem.colInterGirder, poleAreaInterElem.colInterJCL, girderCalcCol)
            If arrRule.Contains("板") Then  '设置立柱相交的板（这个扣除）
                poleAreaInterElem.colInterBoard = colFloor
            End If
            ' Runs after both the wall and the ring-beam blocks, so each of them is already
            ' assigned when they are combined.
            AddTwoCollection(poleAreaInterElem.colInterTWall, poleAreaInterElem.colinterQwall, boardCalcCol)
            If arrRule.Contains("平台板") Then  '设置立柱相交的板（这个扣除）
                poleAreaInterElem.colInterStairsLanding = colStairsLanding
            End If

            ' colMCD reaches GetPoleSubArea through poleAreaInterElem and also the ring-beam call
            ' in the other branch.
            If arrRule.Contains("后浇带") Then
                IsReplaceGirder = True
                poleAreaInterElem.colInterMCD = colMCD
            End If
            If arrRule.Contains("氧化钙增强混凝土楼板") Then
                poleAreaInterElem.colInterYZZ = colYZZ
            End If

            If arrRule.Contains("普通楼板") Then
                poleAreaInterElem.colInterYZL = colYZL
            End If

            ' Both hollow-slab keywords copy into the single colInterYZQ collection, so selecting
            ' both combines their elements.
            If arrRule.Contains("空心楼板") Then
                CopyCollection(colYZQ, poleAreaInterElem.colInterYZQ)
            End If
            If arrRule.Contains("拟合空心楼板") Then
                CopyCollection(colYZNEQ, poleAreaInterElem.colInterYZQ)
            End If

            If arrRule.Contains("保温层") Then
                poleAreaInterElem.colInterYZB = colYZB
            End If
            '2019-11-11该族需要增加扣除预制模块相交模块
            If arrRule.Contains("预制保温模块") Then
                ' These three module categories are taken whole, not filtered against curEle. A
                ' non-empty collection still sets conInterBool, so any such module in the class
                ' collection sends the pole down the PoleModuleInfo branch.
                poleAreaInterElem.colInterYZYTB = colYZYTB
                If Not poleAreaInterElem.colInterYZYTB Is Nothing AndAlso poleAreaInterElem.colInterYZYTB.Count > 0 Then
                    conInterBool = True
                End If
            End If
            If arrRule.Contains("空心保温模块") Then
                poleAreaInterElem.colInterYZKTB = colYZKTB
                If Not poleAreaInterElem.colInterYZKTB Is Nothing AndAlso poleAreaInterElem.colInterYZKTB.Count > 0 Then
                    conInterBool = True
                End If
            End If
            If arrRule.Contains("拉筋保温模块") Then
                poleAreaInterElem.colInterYZLT = colYZLT
                If Not poleAreaInterElem.colInterYZLT Is Nothing AndAlso poleAreaInterElem.colInterYZLT.Count > 0 Then
                    conInterBool = True
                End If
            End If
        End If

        ' isGenericModel forces this branch even when no rule matched or no filtered category
        ' found anything.
        If conInterBool OrElse isGenericModel Then  '包含立柱相交构件
            ' GetPoleSubArea returns one deduction figure per category. These are subtracted
            ' without scaling, unlike the gross area, so they are already in the scaled result
            ' unit.
            Dim polemodule As PoleModuleInfo = GetPoleSubArea(cursolid, curFaceArr, False, poleAreaInterElem, girderCutCol, countItem)

            Dim dblInterMCDArea As Double = 0 '后浇带
            ' Stays zero unless the post-pour strip keyword was chosen, in which case adding it to
            ' the result has an effect.
            If IsReplaceGirder Then dblInterMCDArea = GetMCDSideArea(cursolid, colMCD)

            ' The bracket lists the same 25 categories that are subtracted below, and the value
            ' after "]=" is the post-pour strip side area that is added back.
            calcResult.formula = "    长边=" & CTDbl(len / 1000) &
                " × 短边=" & CTDbl(overGirderConLen / 1000) &
                " × 个数=" & overGirderCount &
                " × 立柱高=" & CTDbl(height / 1000) &
                                 "-[预制氧化钙基涂层=" & CTDbl(polemodule.InterYZZModule) &
                                 "+预制蒸压加气混凝土板层=" & CTDbl(polemodule.InterYZLModule) &
                                 "+空心模块=" & CTDbl(polemodule.InterYZQModule) &
                                 "+拟合空心模块=" & CTDbl(polemodule.InterYZNEQModule) &
                                 "+保温模块=" & CTDbl(polemodule.InterYZBModule) &
                                 "+夹芯保温模块=" & CTDbl(polemodule.InterYZYTBModule) &
                                 "+夹芯空调模块=" & CTDbl(polemodule.InterYZKTBModule) &
                                 "+夹心拉筋模块=" & CTDbl(polemodule.InterYZLTModule) &
                                 "+覆盖=" & CTDbl(polemodule.InterZDModule) &
                                 "+此立柱范围内粉刷层减扣=" & CTDbl(polemodule.InterZMModule) &
                                 "+此立柱范围内模拟立柱的面积=" & CTDbl(polemodule.InterPoleModule) &
                                 "+立柱支撑单立管井=" & CTDbl(polemodule.InterDLJCModule) &
                                 "+集水井=" & CTDbl(polemodule.InterJSJModule) &
                                 "+立柱下部滑梁=" & CTDbl(polemodule.InterMTJModule) &
                                 "+穿套管=" & CTDbl(polemodule.InterTXJCModule) &
                                 "+设备井=" & CTDbl(polemodule.InterSBJCModule) &
                                 "+压顶梁=" & CTDbl(polemodule.InterTWallModule) &
                                 "+梁=" & CTDbl(polemodule.InterGirderModule) &
                                 "+融发墙梁=" & CTDbl(polemodule.InterRFQGirderModule) &
                                 "+结构梁=" & CTDbl(polemodule.InterJCLModule) &
                                 "+板=" & CTDbl(polemodule.InterBoardModule) &
                                 "+平台板=" & CTDbl(polemodule.InterStairsLandingModule) &
                                 "+后浇带=" & CTDbl(polemodule.InterMCDModule) &
                                 "+门窗=" & CTDbl(polemodule.InterLJYModule) &
                                 "+圈梁=" & CTDbl(polemodule.InterQWallModule) &
                                 "]=" & CTDbl(dblInterMCDArea)

            ' Worked example: len 2000 and height 3000 give 2000 × 3000 / 1000 / 1000 = 6. If the
            ' deductions total 1.5, the result is 4.5 before the post-pour strip area is added.
            calcResult.result = ((len + overGirderConLen * overGirderCount) * height) / 1000 / 1000 - (polemodule.InterYZZModule +
                                                 polemodule.InterYZLModule + polemodule.InterYZQModule + polemodule.InterYZNEQModule + polemodule.InterYZBModule + polemodule.InterYZYTBModule +
                                                 polemodule.InterYZKTBModule + polemodule.InterYZLTModule + polemodule.InterZDModule + polemodule.InterZMModule + polemodule.InterPoleModule +
                                                 polemodule.InterTWallModule +
                                                 polemodule.InterGirderModule +
                                                 polemodule.InterRFQGirderModule +
                                                 polemodule.InterJCLModule +
                                                 polemodule.InterBoardModule +
                                                 polemodule.InterStairsLandingModule +
                                                 polemodule.InterMCDModule +
                                                 polemodule.InterLJYModule +
                                                 polemodule.InterJSJModule + polemodule.InterQWallModule + polemodule.InterDLJCModule + polemodule.InterMTJModule + polemodule.InterTXJCModule + polemodule.InterSBJCModule)
            ' The post-pour strip side area is added, not subtracted.
            calcResult.result += dblInterMCDArea
        Else  '不包含立柱相交构件
            ' This branch collects raw areas from the helpers and scales the whole expression by
            ' 1/1,000,000 once at the end.
            Dim dblBoardArea As Double = 0
            Dim dblWallArea As Double = 0
            Dim dblZDArea As Double = 0
            Dim pubZDArea As Double = 0
            Dim girderOverColInfoList As List(Of OverObjClass) = Nothing
            Dim yzLayerArea As Double = 0
            Dim yzBArea As Double = 0
            Dim yzBQArea As Double = 0

            '1、在计算柱子上有没有立柱支撑体系模块
            Dim abPoleArea As Double = GetPoleModuleOverWallArea(curEle, poleAreaInterElem.colInterYZZ, poleAreaInterElem.colInterYZL, poleAreaInterElem.colInterTWall, Nothing, Nothing, False, True, Nothing, False, CGCondition, girderOverColInfoList, yzLayerArea, yzBArea, dblZDArea, girderCutCol, pubZDArea, poleAreaInterElem.colInterYZQ, dblBoardArea, poleAreaInterElem.colInterYZB, yzBQArea, dblWallArea)
            '2、梁与板的情况，
            Dim girderOverColInfoList2 As New List(Of OverObjClass) '悬臂梁
            ' girderOverColInfoList is Nothing unless the first wall-helper call assigned it. Its
            ' entries are copied into girderOverColInfoList2 so that the girder/board call and the
            ' ring-beam call both see them.
            If girderOverColInfoList IsNot Nothing AndAlso girderOverColInfoList.Count > 0 Then
                girderOverColInfoList2.AddRange(girderOverColInfoList)
            End If
            ' These receive per-category areas from GetPoleModuleOverGirderAndBoardArea; pubZMArea
            ' here is distinct from pubZDArea above.
            Dim dblGirderArea2 As Double = 0
            Dim dblBoardArea2 As Double = 0
            Dim pubZMArea As Double = 0
            Dim dblStairLandingArea As Double = 0
            Dim dblRFQGirderArea As Double = 0
            ' girderCalcCol is the combination built from the girder and structural-beam
            ' collections. It is passed together with the board, listInterRFQGirder and
            ' stair-landing collections and the shared girderCutCol.
            GetPoleModuleOverGirderAndBoardArea(curEle, 0, poleAreaInterElem.colInterBoard, girderCalcCol, poleAreaInterElem.listInterRFQGirder, poleAreaInterElem.colInterStairsLanding, True, True, False, CGCondition,
                                                girderOverColInfoList, Nothing, girderOverColInfoList2, dblBoardArea2, dblGirderArea2, dblRFQGirderArea, pubZMArea, dblStairLandingArea, 0, girderCutCol)

            '3、 圈梁
            abPoleArea += GetPoleModuleOverWallArea(curEle,
                                                   Nothing, Nothing, poleAreaInterElem.colinterQwall, Nothing,
                                                   poleAreaInterElem.colInterMCD, True, True,
                                                   girderOverColInfoList2, False, CGCondition, Nothing, 0,
                                                   0, dblZDArea, girderCutCol, 0, Nothing, 0, Nothing, 0, dblWallArea)

            ' abPoleArea covers both GetPoleModuleOverWallArea calls. The second of those calls
            ' receives the ring-beam and post-pour strip collections plus girderOverColInfoList2.
            calcResult.formula = "    长边=" & CTDbl(len / 1000) &
                " × 短边=" & CTDbl(overGirderConLen / 1000) &
                " × 个数=" & overGirderCount &
                " × 立柱高=" & CTDbl(height / 1000) &
                                 "-[预制层=" & CTDbl(yzLayerArea / 1000 / 1000) &
                                 "+保温层=" & CTDbl(yzBArea / 1000 / 1000) &
                                 "+覆盖层=" & CTDbl(pubZDArea / 1000 / 1000) &
                                 "+门窗=" & CTDbl(yzBQArea / 1000 / 1000) &
                                 "+板=" & CTDbl(dblBoardArea / 1000 / 1000) &
                                 "+柱=" & CTDbl(poleCover / 1000 / 1000) &
                                 "+立柱支撑体系=" & CTDbl(abPoleArea / 1000 / 1000) &
                                 "-[板=" & CTDbl(dblGirderArea2 / 1000 / 1000) &
                                 "+融发墙梁=" & CTDbl(dblRFQGirderArea / 1000 / 1000) &
                                 "+平台板=" & CTDbl(dblStairLandingArea / 1000 / 1000) &
                                 "+结构梁=" & CTDbl(dblBoardArea2 / 1000 / 1000) &
                                 "+悬臂梁=" & CTDbl(pubZMArea / 1000 / 1000) &
                                 "+墙=" & CTDbl(dblWallArea / 1000 / 1000) &
                                 "]=" & CTDbl(dblZDArea / 1000 / 1000)

            ' Every term is a raw area, so the single division scales them all, and dblZDArea is
            ' the only term added back. Example: len 2000, height 3000, deductions of 1,500,000
            ' and dblZDArea 200,000 give (6,000,000 − 1,500,000 + 200,000) / 1,000,000 = 4.7.
            calcResult.result = ((len + overGirderConLen * overGirderCount) * height -
                                 yzLayerArea -
                                 yzBArea -
                                 pubZDArea -
                                 yzBQArea -
                                 dblBoardArea -
                                 poleCover -
                                 abPoleArea -
                                 dblGirderArea2 -
                                 dblStairLandingArea -
                                 dblBoardArea2 -
                                 pubZMArea +
                                 dblZDArea -
                                 dblRFQGirderArea -
                                 dblWallArea) / 1000 / 1000
        End If
        ' Runs on both branches after calcResult.result is final, using the shared girderCutCol
        ' and the current type from MemoryProperDataClass.
        GetDedectionsCheckContent(curFaceArr, girderCutCol, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
#End Region

#Region "  高凸封边优化计算 2019/7/18  18:56:30"

#Region "根据面域设置构件与柱子的相关性，标志出中间高出模块"

    ''' <summary>
    ''' Honours only the "梁" and "板" keywords and hands the class-level girder and board collections
    ''' directly to a shorter GetPoleModuleOverGirderAndBoardArea overload; nothing is filtered
    ''' against curEle here.
    ''' </summary>
    Private Sub CalcGZZPolyJSJ(ByVal elem As Element, ByVal cursolid As Solid, ByVal curFaceArr As FaceArray, ByVal len As Double, ByVal zcHeight As Double,
              ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)

        ' The helper fills these areas as raw values, and the result scales each one by
        ' 1/1,000,000.
        Dim BoardOverGirderArea As Double = 0    '初始化中间存在模块的面积
        Dim Con35Area As Double = 0

        Dim poleAreaInterElem As New PoleAreaInterElem '设置立柱相交的绑定构件再对此类构件专门过滤、计算
        Dim girderCalcCol As Collection = Nothing  ' 梁算量集合
        Dim boardCalcCol As Collection = Nothing  ' 板算量集合
        Dim girderCutCol As New Collection
        ' Without rules both collections stay Nothing when passed to the helper.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("梁") Then
                girderCalcCol = colGirder
                poleAreaInterElem.listInterRFQGirder = colRFQGirder
            End If

            If arrRule.Contains("板") Then
                boardCalcCol = colFloor
            End If

        End If

        Dim PubZMArea As Double = 0
        ' girderCutCol is the same object later passed to GetDedectionsCheckContent.
        GetPoleModuleOverGirderAndBoardArea(curEle, 0, boardCalcCol, girderCalcCol, poleAreaInterElem.listInterRFQGirder, True, False, CGCondition, Nothing, Nothing, Con35Area, BoardOverGirderArea, PubZMArea, girderCutCol)

        calcResult.formula = "    长边=" & CTDbl(len / 1000) & " × 立柱高=" & CTDbl(height / 1000) &
                             "-[板=" & CTDbl(BoardOverGirderArea / 1000 / 1000) &
            "+融发墙梁=" & CTDbl(PubZMArea / 1000 / 1000) &
                             "+结构梁=" & CTDbl(Con35Area / 1000 / 1000)

        ' The length is extended by a fixed 3.6 × 1000 before it is multiplied by height. Example:
        ' len 2000 and height 3000 give (2000 + 3600) × 3000 / 1000 / 1000 = 16.8, from which the
        ' three scaled deductions are subtracted.
        calcResult.result = ((len + 3.6 * 1000) * height / 1000 / 1000) - (BoardOverGirderArea / 1000 / 1000) - (Con35Area / 1000 / 1000) - (PubZMArea / 1000 / 1000)
        ' Called after the result is set, so the check content sees the final area and the cut
        ' records gathered by the helper.
        GetDedectionsCheckContent(curFaceArr, girderCutCol, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

#End Region

#End Region

End Class
