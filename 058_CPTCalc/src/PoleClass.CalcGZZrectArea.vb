' Computes the side area of a rectangular pole element as its perimeter times its height, minus
' areas covered by intersecting elements, and writes both a number and a readable formula into a
' CalcResult. CalcGZZrectArea uses a rule list to pick which class-level element collections take
' part. It then either asks GetPoleSubArea for per-category deductions, or runs a chain of wall,
' girder/board and opening/MCD overlap calls that share one overlap list. CalcGZZRectJSJ is a
' narrower variant that deducts only girders and boards. Both read curEle, height and the element
' collections from shared class state, not from their elem and zcHeight parameters, and both end
' with GetDedectionsCheckContent.
Imports Autodesk.Revit.DB
Imports CptLib
Imports ElevationLib

Partial Public Class PoleClass
    Inherits BaseGraphy

#Region "变量"

#End Region

    ''' <summary>
    ''' 计算构造柱的面积（矩形）
    ''' </summary>
    ''' <param name="elem">构造柱实体</param>
    Private Sub CalcGZZrectArea(ByVal elem As Element, cursolid As Solid, curFaceArr As FaceArray, ByVal xVal As Double, ByVal yVal As Double,
                                ByVal zcHeight As Double, ByVal arrRule As ArrayList, ByVal mbGirderCondition As Double,
                                ByVal colLJYParam As Collection,
                               ByRef calcResult As CptLib.CalcResult, countItem As String)
        ' Per-category element collections, filled according to the rules below and then read by
        ' whichever branch runs.
        Dim colInter As New PoleAreaInterElem '交集元素
        ' Becomes True only when one of the eight filtered categories, or one of the three
        ' prestressed categories, ends up non-empty. Wall, girder, board and precast categories
        ' never set it, so on their own they leave the calculation to the else branch.
        Dim IsInterExist As Boolean = False
        Dim TwallQwall As Collection = Nothing
        Dim girderJCL As Collection = Nothing
        Dim isInterMCD As Boolean = False

        ' Section-area records gathered by every area call below and finally handed to
        ' GetDedectionsCheckContent.
        Dim listBeveledArea As New Collection

        Dim beveledLong As Double = 0
        Dim beveledItem As Integer = 0

        ' With a Nothing or empty rule list no category is selected and IsInterExist stays False,
        ' so the branch then depends only on isGenericModel. Contains is a membership test, so a
        ' repeated rule name changes nothing.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("梁垫铁") Then
                ' FilterIntersectElement narrows the class-level collection to elements tested
                ' against curEle. Only a non-empty result counts as an intersection.
                colInter.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If Not colInter.colInterZM Is Nothing AndAlso colInter.colInterZM.Count > 0 Then
                    IsInterExist = True
                End If
            End If
            If arrRule.Contains("钻洞") Then
                colInter.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If Not colInter.colInterZD Is Nothing AndAlso colInter.colInterZD.Count > 0 Then
                    IsInterExist = True
                End If
            End If
            If arrRule.Contains("梯加筋") Then
                colInter.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If Not colInter.colInterMTJ Is Nothing AndAlso colInter.colInterMTJ.Count > 0 Then
                    IsInterExist = True
                End If
            End If
            ' Either rule name selects the same collection.
            If arrRule.Contains("植筋") OrElse arrRule.Contains("点粉碎植筋") Then
                colInter.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If Not colInter.colInterDLJC Is Nothing AndAlso colInter.colInterDLJC.Count > 0 Then
                    IsInterExist = True
                End If
            End If
            If arrRule.Contains("设备基础") Then
                colInter.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                If Not colInter.colInterSBJC Is Nothing AndAlso colInter.colInterSBJC.Count > 0 Then
                    IsInterExist = True
                End If
            End If
            If arrRule.Contains("节长筋") Then
                colInter.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If Not colInter.colInterJCL Is Nothing AndAlso colInter.colInterJCL.Count > 0 Then
                    IsInterExist = True
                End If
            End If
            If arrRule.Contains("竖加筋") Then
                colInter.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                If Not colInter.colInterJSJ Is Nothing AndAlso colInter.colInterJSJ.Count > 0 Then
                    IsInterExist = True
                End If
            End If
            If arrRule.Contains("通长筋") OrElse arrRule.Contains("点粉碎通长筋") Then
                colInter.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                If Not colInter.colInterTXJC Is Nothing AndAlso colInter.colInterTXJC.Count > 0 Then
                    IsInterExist = True
                End If
            End If

            ' Unlike the categories above, wall, girder and board collections are taken whole
            ' without filtering. Any intersection test for them is left to the area calls further
            ' down.
            If arrRule.Contains("墙") Then
                colInter.colInterTWall = colTwall
            End If
            If arrRule.Contains("幕墙") Then
                colInter.colinterQwall = colQwall
            End If
            ' The girder rule brings in both the plain girders and the RFQ girders.
            If arrRule.Contains("梁") Then
                colInter.colInterGirder = colGirder
                colInter.listInterRFQGirder = colRFQGirder
            End If
            ' girderJCL is what the else branch passes as its girder argument, so JCL elements
            ' selected above are deducted together with girders there.
            AddTwoCollection(colInter.colInterGirder, colInter.colInterJCL, girderJCL)
            If arrRule.Contains("板") Then colInter.colInterBoard = colFloor
            AddTwoCollection(colInter.colInterTWall, colInter.colinterQwall, TwallQwall)
            If arrRule.Contains("楼梯、平台板") Then
                colInter.colInterStairsLanding = colStairsLanding
            End If

            ' Remembered so the generic branch can add the MCD side area.
            If arrRule.Contains("马蹄脚") Then
                isInterMCD = True
                colInter.colInterMCD = colMCD
            End If
            If arrRule.Contains("预制墙") Then
                colInter.colInterYZZ = colYZZ
            End If
            If arrRule.Contains("预制梁") Then
                colInter.colInterYZL = colYZL
            End If
            ' The precast stair rule and the fitted wall rule both feed the same colInterYZQ
            ' collection.
            If arrRule.Contains("预制楼梯") Then
                CopyCollection(colYZQ, colInter.colInterYZQ)
            End If
            If arrRule.Contains("拟合墙") Then
                CopyCollection(colYZNEQ, colInter.colInterYZQ)
            End If
            If arrRule.Contains("预制板") Then
                colInter.colInterYZB = colYZB
            End If
            ' These three prestressed categories are assigned unfiltered, yet a non-empty
            ' collection still sets IsInterExist.
            If arrRule.Contains("预应力空心板") Then
                colInter.colInterYZYTB = colYZYTB
                If Not colInter.colInterYZYTB Is Nothing AndAlso colInter.colInterYZYTB.Count > 0 Then
                    IsInterExist = True
                End If
            End If
            If arrRule.Contains("预应力叠合板") Then
                colInter.colInterYZKTB = colYZKTB
                If Not colInter.colInterYZKTB Is Nothing AndAlso colInter.colInterYZKTB.Count > 0 Then
                    IsInterExist = True
                End If
            End If
            If arrRule.Contains("预应力楼梯板") Then
                colInter.colInterYZLT = colYZLT
                If Not colInter.colInterYZLT Is Nothing AndAlso colInter.colInterYZLT.Count > 0 Then
                    IsInterExist = True
                End If
            End If
        End If

        ' Chooses between per-category deductions from GetPoleSubArea and the chained overlap
        ' calculation. A generic model always takes the first path, even when nothing intersects.
        If IsInterExist OrElse isGenericModel Then
            '处理交集是否有相交的元素存在或者为通用构件模型
            Dim m_PoleModule = GetPoleSubArea(cursolid, curFaceArr, False, colInter, listBeveledArea, countItem)

            '处理斜边面积（如果需求处理一定要先处理，面积加入到里面）
            Dim beveledArea As Double = 0
            ' Side area is taken against the whole colMCD collection and stays 0 unless the MCD
            ' rule was given.
            If isInterMCD Then
                beveledArea = GetMCDSideArea(cursolid, colMCD)
            End If
            ' Display text: lengths are divided by 1000, then each module term and the beveled
            ' area follow in a fixed order.
            calcResult.formula = "(" & CTDbl(xVal / 1000) & "+" & CTDbl(yVal / 1000) & ")*2+" & CTDbl(beveledLong / 1000) & "*" & beveledItem & ")*" & CTDbl(height / 1000) & "+" & CTDbl(m_PoleModule.InterYZZModule) & "+" & CTDbl(m_PoleModule.InterYZLModule) & "+" & CTDbl(m_PoleModule.InterYZQModule) & "+" & CTDbl(m_PoleModule.InterYZNEQModule) & "+" & CTDbl(m_PoleModule.InterYZBModule) & "+" & CTDbl(m_PoleModule.InterYZYTBModule) & "+" & CTDbl(m_PoleModule.InterYZKTBModule) & "+" & CTDbl(m_PoleModule.InterYZLTModule) & "+" & CTDbl(m_PoleModule.InterZDModule) & "+" & CTDbl(m_PoleModule.InterZMModule) & "+" & CTDbl(m_PoleModule.InterDLJCModule) & "+" & CTDbl(m_PoleModule.InterMTJModule) & "+" & CTDbl(m_PoleModule.InterJSJModule) & "+" & CTDbl(m_PoleModule.InterTXJCModule) & "+" & CTDbl(m_PoleModule.InterSBJCModule) & "+" & CTDbl(m_PoleModule.InterPoleModule) & "+" & CTDbl(m_PoleModule.InterTWallModule) & "+" & CTDbl(m_PoleModule.InterGirderModule) & "+" & CTDbl(m_PoleModule.InterRFQGirderModule) & "+" & CTDbl(m_PoleModule.InterJCLModule) & "+" & CTDbl(m_PoleModule.InterBoardModule) & "+" & CTDbl(m_PoleModule.InterStairsLandingModule) & "+" & CTDbl(m_PoleModule.InterMCDModule) & "+" & CTDbl(m_PoleModule.InterLJYModule) & "+" & CTDbl(m_PoleModule.InterQWallModule) & "+" & CTDbl(beveledArea)
            ' Example: xVal=240, yVal=240, height=3000 gives (240+240)*2*3000/1000/1000 = 2.88.
            ' The module terms are subtracted after that division, so they are taken to be in the
            ' result's unit already. The MCD side area is then added.
            calcResult.result = ((xVal + yVal) * 2 + beveledLong * beveledItem) * height / 1000 / 1000 - (m_PoleModule.InterYZZModule + m_PoleModule.InterYZLModule + m_PoleModule.InterYZQModule + m_PoleModule.InterYZNEQModule + m_PoleModule.InterYZBModule + m_PoleModule.InterYZYTBModule + m_PoleModule.InterYZKTBModule + m_PoleModule.InterYZLTModule + m_PoleModule.InterZDModule + m_PoleModule.InterZMModule + m_PoleModule.InterPoleModule + m_PoleModule.InterTWallModule + m_PoleModule.InterGirderModule + m_PoleModule.InterRFQGirderModule + m_PoleModule.InterJCLModule + m_PoleModule.InterBoardModule + m_PoleModule.InterStairsLandingModule + m_PoleModule.InterMCDModule + m_PoleModule.InterLJYModule + m_PoleModule.InterJSJModule + m_PoleModule.InterQWallModule + m_PoleModule.InterDLJCModule + m_PoleModule.InterMTJModule + m_PoleModule.InterTXJCModule + m_PoleModule.InterSBJCModule) + beveledArea

        Else
            '处理交集是否有相交的元素不存在并且不是通用模型
            '计算柱顶的遮挡面积
            Dim coverArea As Double = CalcCoverLB(curEle, False)

            '先处理与墙，梁的交集
            Dim listInterWallOverObjs As List(Of OverObjClass) = Nothing '墙上遮挡面积的list
            ' These accumulators start at zero and are passed to the overlap calls below. The
            ' result expression reads every one of them, so a term the calls leave at zero deducts
            ' nothing.
            Dim interWallTotalArea As Double = 0 '与墙相交的面积
            Dim interYZZTotalArea As Double = 0 '预制墙面积
            Dim interYZLTotalArea As Double = 0 '预制梁面积
            Dim interTwallQwallArea As Double = 0 '墙身实体面积
            Dim interBoardArea As Double = 0    '板的面积
            Dim interGJGArea As Double = 0 '箍筋孔遮挡面积
            Dim interGirderJCLArea As Double = 0 '梁节点筋面积
            '获取梁、墙、预制梁、预制墙的遮挡面积
            Dim interTotalQWallArea As Double = GetPoleModuleOverWallArea(curEle, colInter.colInterYZZ, colInter.colInterYZL, colInter.colInterTWall, Nothing, Nothing, False, True, Nothing, False, CGCondition, listInterWallOverObjs, interWallTotalArea, interYZZTotalArea, interTwallQwallArea, listBeveledArea, interYZLTotalArea, colInter.colInterYZQ, interGirderJCLArea, colInter.colInterYZB, interBoardArea, interGJGArea)


            '再处理与板，梁节点筋的交集
            Dim listTotalOverObjs As New List(Of OverObjClass)
            ' The wall call's overlap list seeds listTotalOverObjs. That list then flows into the
            ' girder/board call and the MCD call, so later calls receive the overlaps found
            ' earlier. A Nothing or empty list seeds nothing.
            If listInterWallOverObjs IsNot Nothing AndAlso listInterWallOverObjs.Count > 0 Then
                listTotalOverObjs.AddRange(listInterWallOverObjs)
            End If
            Dim interJSJArea As Double = 0
            Dim interJCLTotalArea As Double = 0
            Dim interGirderTotalArea As Double = 0 '梁身实体面积
            Dim interTXJCTotalArea As Double = 0
            Dim interSBJCTotalArea As Double = 0
            ' Girders are passed here combined with JCL elements, together with boards, RFQ
            ' girders and stair landings. The remaining girder, JCL, JSJ, TXJC and SBJC totals
            ' come out of this call.
            GetPoleModuleOverGirderAndBoardArea(curEle, 0, colInter.colInterBoard, girderJCL, colInter.listInterRFQGirder, colInter.colInterStairsLanding, True, True, False, CGCondition, listInterWallOverObjs, Nothing, listTotalOverObjs, interGirderTotalArea, interJCLTotalArea, interJSJArea, interTXJCTotalArea, interSBJCTotalArea, Nothing, listBeveledArea)


            '再处理洞口、马蹄脚模型相交
            Dim interMCDArea As Double = GetPoleModuleOverWallArea(curEle, Nothing, Nothing, colInter.colinterQwall, Nothing, colInter.colInterMCD, True, True, listTotalOverObjs, False, CGCondition, Nothing, Nothing, Nothing, interTwallQwallArea, listBeveledArea, Nothing, Nothing, Nothing, Nothing, Nothing, interGJGArea)
            ' Display text lists each deduction divided by 1000 twice, and shows the wall body
            ' area with a plus sign.
            calcResult.formula = "(" & CTDbl(xVal / 1000) & "+" & CTDbl(yVal / 1000) & ")*2+" & CTDbl(beveledLong / 1000) & "*" & beveledItem & ")*" & CTDbl((height) / 1000) & "-" & CTDbl(interWallTotalArea / 1000 / 1000) & "-" & CTDbl(interYZZTotalArea / 1000 / 1000) & "-" & CTDbl(interYZLTotalArea / 1000 / 1000) & "-" & CTDbl(interBoardArea / 1000 / 1000) & "-" & CTDbl(interGirderJCLArea / 1000 / 1000) & "-" & CTDbl(coverArea / 1000 / 1000) & "-" & CTDbl(interTotalQWallArea / 1000 / 1000) & "-" & CTDbl(interMCDArea / 1000 / 1000) & "-" & CTDbl(interJCLTotalArea / 1000 / 1000) & "-" & CTDbl(interJSJArea / 1000 / 1000) & "-" & CTDbl(interSBJCTotalArea / 1000 / 1000) & "-" & CTDbl(interGirderTotalArea / 1000 / 1000) & "-" & CTDbl(interTXJCTotalArea / 1000 / 1000) & "-" & CTDbl(interGJGArea / 1000 / 1000) & "+" & CTDbl(interTwallQwallArea / 1000 / 1000)
            ' Here every deduction is still in squared input units and is subtracted before one
            ' final division, while interTwallQwallArea is added back. Example: 240, 240 and 3000
            ' with a wall area of 300000, a cover area of 100000 and all other terms 0 gives
            ' (2880000 - 400000)/1000/1000 = 2.48.
            calcResult.result = (((xVal + yVal) * 2 + beveledLong * beveledItem) * height - interWallTotalArea - interYZZTotalArea - interYZLTotalArea - interBoardArea - interGirderJCLArea - coverArea - interTotalQWallArea - interMCDArea - interJCLTotalArea - interSBJCTotalArea - interGirderTotalArea - interTXJCTotalArea + interTwallQwallArea - interJSJArea - interGJGArea) / 1000 / 1000
        End If
        ' Runs after either branch has filled calcResult, using the section records both branches
        ' collected.
        GetDedectionsCheckContent(curFaceArr, listBeveledArea, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    ''' 计算构件中引入集水井的面积
    ''' </summary>
    Private Sub CalcGZZRectJSJ(ByVal elem As Element, cursolid As Solid, curFaceArr As FaceArray, ByVal xVal As Double, ByVal yVal As Double,
                                    ByVal zcHeight As Double, ByVal arrRule As ArrayList,
                                    ByRef calcResult As CptLib.CalcResult, countItem As String)
        ' Only the RFQ girder slot is used in this method.
        Dim colInter As New PoleAreaInterElem '交集元素
        Dim interGirderTotalArea As Double = 0        '梁身实体面积
        Dim interBoardArea As Double = 0    '板的面积
        Dim arrBeveled As New Collection '截面面积的信息
        '-------------------数据准备---------------------
        Dim girder As Collection = Nothing
        Dim board As Collection = Nothing

        ' Only the girder and board rules matter here. Without them, girder and board stay Nothing
        ' and only the RFQ girder list can be set.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("梁") Then
                girder = colGirder
                colInter.listInterRFQGirder = colRFQGirder
            End If
            If arrRule.Contains("板") Then board = colFloor
        End If

        '-------------------处理梁板区域开始-------------------
        Dim interOtherArea As Double = 0
        ' This call uses a shorter argument list than the one in CalcGZZrectArea. It returns
        ' board, girder and other areas, all of which are deducted below.
        GetPoleModuleOverGirderAndBoardArea(curEle, 0, board, girder, colInter.listInterRFQGirder, True, False, CGCondition, Nothing, Nothing, interBoardArea, interGirderTotalArea, interOtherArea, arrBeveled)
        '-------------------处理梁板区域结束-------------------

        calcResult.formula = "(" & CTDbl(xVal / 1000) & "+" & CTDbl(yVal / 1000) & ")*2*" & CTDbl((height) / 1000) & "-" & CTDbl(interGirderTotalArea / 1000 / 1000) & "-" & CTDbl(interBoardArea / 1000 / 1000) & "-" & CTDbl(interOtherArea / 1000 / 1000)
        ' A constant 3600 is added to the perimeter before multiplying by height. Example: 240,
        ' 240 and 3000 gives (960+3600)*3000/1000/1000 = 13.68, from which each deduction divided
        ' by 1000 twice is subtracted.
        calcResult.result = ((xVal + yVal) * 2 + 3600) * height / 1000 / 1000 - interGirderTotalArea / 1000 / 1000 - interBoardArea / 1000 / 1000 - interOtherArea / 1000 / 1000
        ' Passes the section records gathered by the girder/board call to the check, together with
        ' the finished result.
        GetDedectionsCheckContent(curFaceArr, arrBeveled, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
End Class
