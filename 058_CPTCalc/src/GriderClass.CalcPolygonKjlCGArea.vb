' Computes one girder's face-area quantity into calcResult and explains it in the formula and
' remark text. Rule names in arrRule pick which element collections are placed in a
' GirderModuleInterElem and which wall and rebar flags are raised. When the height and side-area
' conditions pass, GetPolygonGirderIntersectMouldArea1 returns the deduction amounts. If it
' reports an intersecting girder, the faces are rebuilt and GetPolygonGirderIntersectMouldArea2
' supplies fresh deductions. The base area is then converted from millimetres, dtArea is added,
' the deductions are subtracted, and in 多跨计算 mode the total is multiplied by jlCount.
Imports System.Math
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports ElevationLib.MemoryProperDataClass
Partial Public Class GriderClass : Inherits BaseGraphy
#Region "梁损益类使用到的变量"
    '建筑构件
    'moudle构件
    '钢筋
    '连接体
    '分段工程量

    '连接体
    ''' <summary>
    ''' 计算正截面积连入到工程量
    ''' </summary>
    Private Sub CalcPolygonKjlCGArea(ByVal mouldFace As Collection,
                                     ByVal dtface As Collection,
                                     ByVal listSideFace As List(Of Face),
                                     ByVal lowestFace As Face,
                                     ByVal girderLength As Double,
                                     ByVal sideArea As Double,
                                     ByVal mouldArea As Double,
                                     ByVal mouldLen As Double,
                                     ByVal lowestLen As Double,
                                     ByVal lowestArea As Double,
                                     ByVal dtArea As Double,
                                     ByVal zcHeight As Double,
                                     ByVal arrRule As ArrayList,
                                     ByVal colCrossGirder1 As Collection,
                                     ByVal colCrossGirder2 As Collection,
                                     ByVal CGAreaMethod As CptLib.CalcMethod,
                                     ByVal cgAddFloorMethod As CptLib.CalcMethod,
                                     ByVal cgSplitMethod As CptLib.CalcMethod,
                                     ByRef calcResult As CptLib.CalcResult, ByVal countItem As String, ByVal zcHeightCondition As Double, ByVal plyCondition As Double, ByVal crossCondition As Double, ByVal sizeCondition As Boolean, ByVal characteristic As String, Optional ByVal isLL As Boolean = False)
        '单梁没添加规则
        If CGAreaMethod.mode <> "没添加规则" Then
            ' Collects one candidate collection per element category. It is handed to both
            ' intersect routines, which work out what to deduct.
            Dim girderModuleElem As New GirderModuleInterElem
            ' The two Fact values start from the area and length the caller passed in. They may
            ' have the lowest face subtracted at 279, and they feed the formula and result.
            Dim mouldAreaFact As Double = mouldArea
            Dim mouldLenFact As Double = mouldLen
            ' Passed to the intersect routines and then to GetDedectionsCheckContent, so the
            ' deduction text can name the elements involved.
            Dim colInterElem As New Collection
            Dim ghjddtyj As Boolean = False
            ' Starts from isLL so a caller can force it on. The 百搭梁梁筋 rule can also set it. While
            ' it is True, the lowest face is not subtracted at 278.
            Dim ghtwdtyj As Boolean = isLL
            ' These four wall flags are each raised by a different wall rule. Several of those
            ' rules assign the same colTwall, so only the flags tell the intersect routines which
            ' wall rules matched.
            Dim walliswd As Boolean = False
            Dim wallisntd As Boolean = False
            Dim wallishcq As Boolean = False
            Dim wallisSb As Boolean = False

            '相交模数
            If Not arrRule Is Nothing Then
                ' When arrRule is Nothing or empty, every category below stays unset and no wall
                ' or rebar flag is raised. Each later test uses ArrayList.Contains, which matches
                ' whole strings exactly.
                If arrRule.Count > 0 Then
                    '柱--倾八字柱
                    If arrRule.Contains("柱") = True Then
                        ' The whole colKQZ collection is assigned unfiltered. The loop then counts
                        ' the members that are FamilyInstances flagged as slanted columns.
                        girderModuleElem.colInterPole = colKQZ
                        Dim pileSlantingNum As Double = 0
                        For Each ele As Element In colKQZ
                            If TypeOf ele Is FamilyInstance Then
                                If CType(ele, FamilyInstance).IsSlantedColumn = True Then
                                    pileSlantingNum = pileSlantingNum + 1
                                End If
                            End If
                        Next
                    End If

                    '柱帽
                    If arrRule.Contains("柱帽") Then
                        ' This category, like the connector categories further down, is first
                        ' narrowed by FilterIntersectElement against curEle. Other categories
                        ' assign their field collection as is.
                        girderModuleElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                        If girderModuleElem.colInterZM IsNot Nothing Then
                            Dim interCount = girderModuleElem.colInterZM.Count
                        End If
                    End If
                    '楼梯
                    If arrRule.Contains("楼梯") Then
                        girderModuleElem.colInterStairs = colStairs
                        If girderModuleElem.colInterStairs IsNot Nothing Then
                            Dim interCount = girderModuleElem.colInterStairs.Count
                        End If
                    End If

                    '外墙--透水体+独立+一般墙--透水体
                    If arrRule.Contains("外墙-透水体") Then
                        ' Because Contains matches exactly, 外墙-透水体 and 外墙 are separate rules. Both
                        ' can match, and each raises its own flag.
                        girderModuleElem.colInterTWall = colTwall
                        '计算是否外墙的洞口面积
                        walliswd = True
                    End If
                    '外墙
                    If arrRule.Contains("外墙") OrElse arrRule.Contains("一般墙") Then
                        girderModuleElem.colInterTWall = colTwall
                        '计算是否外墙的洞口面积
                        wallisntd = True
                    End If
                    '墙体-导墙
                    If arrRule.Contains("墙体-导墙") Then
                        girderModuleElem.colInterTWall = colTwall
                        '计算是否导墙的洞口面积
                        wallishcq = True
                    End If
                    '挡土墙-侧面放坡
                    If arrRule.Contains("挡土墙-侧面放坡") Then
                        girderModuleElem.colInterTWall = colTwall
                        '计算是否导墙的洞口面积
                        wallisSb = True
                    End If

                    '梁
                    If arrRule.Contains("十字型梁扣减") Then
                        ' The 十字型梁扣减 rule and the two rebar rules at 127 and 131 all assign the
                        ' same pair of cross-girder collections. Any one of them is enough.
                        girderModuleElem.colInterGirder1 = colCrossGirder1
                        girderModuleElem.colInterGirder2 = colCrossGirder2
                    End If

                    '建筑面层
                    If arrRule.Contains("建筑面层扣减") Then
                        girderModuleElem.colInterBoard = colFloor
                    End If

                    '洞口--匣龛洞
                    If arrRule.Contains("匣龛洞") Then
                        girderModuleElem.colInterHJD = colHJD
                    End If
                    '洞口--透雨体孔
                    If arrRule.Contains("透雨体孔") Then
                        girderModuleElem.colInterTYTG = colTYTG
                    End If
                    '筋--十字型梁钢筋
                    If arrRule.Contains("十形型梁钢筋") Then
                        girderModuleElem.colInterGirder1 = colCrossGirder1
                        girderModuleElem.colInterGirder2 = colCrossGirder2
                    End If

                    If arrRule.Contains("十形型梁筋") Then
                        girderModuleElem.colInterGirder1 = colCrossGirder1
                        girderModuleElem.colInterGirder2 = colCrossGirder2
                    End If

                    '筋--百搭筋内筋+内筋
                    If arrRule.Contains("百搭筋内筋") Then
                        ' ghjddtyj goes to both intersect routines and to GetSideFaceCheckContent
                        ' at the end.
                        ghjddtyj = True
                    End If
                    '筋--百搭梁梁筋+梁筋
                    If arrRule.Contains("百搭梁梁筋") Then
                        ghtwdtyj = True
                    End If

                    '筋--台阶梯梯筋
                    If arrRule.Contains("台阶梯梯筋") Then
                        girderModuleElem.colInterStairsLanding = colStairsLanding
                    End If
                    '筋--圆形筋
                    If arrRule.Contains("圆形筋") Then
                        girderModuleElem.colInterYX = colYX
                    End If

                    '筋--圆盘筋
                    If arrRule.Contains("圆盘筋") Then
                        girderModuleElem.colInterYP = colYP
                    End If

                    '筋--老虎窗筋
                    If arrRule.Contains("老虎窗筋") Then
                        girderModuleElem.colInterLJY = colLJY
                    End If

                    '连接体--连接体
                    If arrRule.Contains("连接体") Then
                        ' Narrowed to elements that intersect curEle, so the deduction routines
                        ' only see connectors touching this girder.
                        girderModuleElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                        If girderModuleElem.colInterMTJ IsNot Nothing Then
                            Dim interCount = girderModuleElem.colInterMTJ.Count
                        End If
                    End If
                    '连接体--地梁加成--连接体-构件
                    If arrRule.Contains("地梁加成") OrElse arrRule.Contains("连接体-构件") Then
                        ' Either of the two rule names fills the same colInterDLJC collection.
                        girderModuleElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                        If girderModuleElem.colInterDLJC IsNot Nothing Then
                            Dim interCount = girderModuleElem.colInterDLJC.Count
                        End If
                    End If
                    '连接体--加宿加成
                    If arrRule.Contains("加宿加成") Then
                        girderModuleElem.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
                        If girderModuleElem.colInterJSJ IsNot Nothing Then
                            Dim interCount = girderModuleElem.colInterJSJ.Count
                        End If
                    End If
                    '连接体--加楼层加成
                    If arrRule.Contains("加楼层加成") Then
                        girderModuleElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                        If girderModuleElem.colInterJCL IsNot Nothing Then
                            Dim interCount = girderModuleElem.colInterJCL.Count
                        End If
                    End If
                    '连接体--梯形加成
                    If arrRule.Contains("梯形加成") OrElse arrRule.Contains("阶梯梯型加成") Then
                        ' Either 梯形加成 or 阶梯梯型加成 fills colInterTXJC.
                        girderModuleElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                        If girderModuleElem.colInterTXJC IsNot Nothing Then
                            Dim interCount = girderModuleElem.colInterTXJC.Count
                        End If
                    End If
                    '连接体--十字型加成
                    If arrRule.Contains("十字型加成") Then
                        girderModuleElem.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                        If girderModuleElem.colInterSBJC IsNot Nothing Then
                            Dim interCount = girderModuleElem.colInterSBJC.Count
                        End If
                    End If

                    '烟囱--烟囱
                    If arrRule.Contains("烟囱") Then
                        girderModuleElem.colInterYZZ = colYZZ
                    End If
                    '烟道--垃圾道
                    If arrRule.Contains("垃圾道") Then
                        girderModuleElem.colInterYZL = colYZL
                    End If
                    '烟道--烟道
                    If arrRule.Contains("烟道") Then
                        ' Unlike other categories, which assign a field, the two flue rules here
                        ' call CopyCollection with colInterYZQ as the target. Exact matching means
                        ' 内嵌烟道 does not also trigger 烟道.
                        CopyCollection(colYZQ, girderModuleElem.colInterYZQ)
                    End If
                    '烟道--内嵌烟道
                    If arrRule.Contains("内嵌烟道") Then
                        CopyCollection(colYZNEQ, girderModuleElem.colInterYZQ)
                    End If
                    '烟道--烟道帽
                    If arrRule.Contains("烟道帽盖") Then
                        girderModuleElem.colInterYZB = colYZB
                    End If
                    '烟道--烤漆板
                    If arrRule.Contains("烤漆板") Then
                        girderModuleElem.colInterYZYTB = colYZYTB
                        If girderModuleElem.colInterYZYTB IsNot Nothing Then
                            Dim interCount = girderModuleElem.colInterYZYTB.Count
                        End If
                    End If
                    '烟道--烤漆板
                    If arrRule.Contains("勒脚") Then
                        girderModuleElem.colInterYZKTB = colYZKTB
                        If girderModuleElem.colInterYZKTB IsNot Nothing Then
                            Dim interCount = girderModuleElem.colInterYZKTB.Count
                        End If
                    End If
                    '烟道--栏杆
                    If arrRule.Contains("栏杆") Then
                        girderModuleElem.colInterYZLT = colYZLT
                        If girderModuleElem.colInterYZLT IsNot Nothing Then
                            Dim interCount = girderModuleElem.colInterYZLT.Count
                        End If
                    End If
                End If
            End If
            ' Gates the whole calculation. zcHeight must be strictly above PubModule.CGCondition
            ' and no more than zcHeightCondition. sideArea must not exceed crossCondition, and
            ' sizeCondition must be False. With CGCondition 3600, a height of 3600 fails and 4500
            ' passes, given zcHeightCondition is at least 4500. If the gate fails, calcResult is
            ' left unchanged and only the check text is appended.
            If zcHeight > PubModule.CGCondition AndAlso zcHeight <= zcHeightCondition AndAlso sideArea <= crossCondition AndAlso Not sizeCondition Then
                Dim isInterGirder As Boolean = False
                ' First deduction pass. isInterGirder is read right after. When it is True, the
                ' faces are rebuilt and moduleinfo is replaced by the second pass.
                Dim moduleinfo As GirderModuleInfo = GetPolygonGirderIntersectMouldArea1(curEle, walliswd, wallisntd, wallishcq, wallisSb, ghjddtyj, mouldFace, dtface, girderModuleElem, ghtwdtyj, lowestFace, dtArea, colInterElem, countItem, isInterGirder)
                If isInterGirder Then
                    Dim curls As New List(Of Curve)
                    Dim ls As New List(Of Curve)
                    ' The girder solid is only used by the branch that works from a midline or
                    ' from the solid alone.
                    Dim ghSolid As Solid = CreationClass.CreateGirderSolid(curEle)
                    ' Elements placed along a LocationCurve get the lowest face, the lowest length
                    ' and area, and the side faces recomputed from the application and element.
                    ' Other elements fall through to the midline or solid routines.
                    If (TypeOf curEle Is FamilyInstance OrElse TypeOf curEle Is Wall) AndAlso curEle.Location IsNot Nothing AndAlso TypeOf (curEle.Location) Is LocationCurve Then
                        '通过实体获取长、宽、高、最低面积、最低周长、模趾面积、模趾周长、以及最低面坐标
                        '计算模趾面积并获取模趾面
                        GetPolygonGirderMBLength2(PubModule.m_app, curEle, mouldLen, 0, mouldArea, mouldFace, lowestFace, lowestLen, lowestArea, dtface)
                    Else
                        '计算是否存在模趾与扣减关系
                        Call GetMidLine1(curEle, ls)

                        ' Setting IsMouldOfArea here makes 293 use the plain area form instead of
                        ' length times girder length.
                        IsMouldOfArea = True
                        ' With a midline available, the face routine takes the curves. Without
                        ' one, it works from the solid alone.
                        If ls.Count > 0 Then
                            '计算模趾面积并获取模趾面
                            GetPolygonGirderMBLength2(curEle, ghSolid, ls, mouldArea, mouldFace, lowestFace, lowestArea, listSideFace, New List(Of Face), dtface)
                        Else
                            '计算模趾面积并获取模趾面
                            GetPolygonGirderMBLength3(curEle, ghSolid, mouldArea, mouldFace, lowestFace, lowestArea, listSideFace, New List(Of Face))
                        End If
                    End If

                    '获取回头的梁扣减特性关系
                    moduleinfo = GetPolygonGirderIntersectMouldArea2(curEle, walliswd, wallisntd, wallishcq, wallisSb, ghjddtyj, mouldFace, dtface, girderModuleElem, ghtwdtyj, lowestFace, dtArea, colInterElem, countItem)
                End If
                ' Unless ghtwdtyj is set, the lowest face's area and length come off the base
                ' values before the result is formed.
                If Not ghtwdtyj Then
                    mouldAreaFact = mouldAreaFact - lowestArea
                    mouldLenFact = mouldLenFact - lowestLen
                End If
                Dim upHeigh As Double = UpHeight - zcDownHeight
                ' Receives the height-condition tables, zcHeight and the current
                ' PubModule.CGCondition and ZJCCondition. ZJCCondition is read right after.
                Call GetJLCGZJCCondition(PubModule.JLCGConditions, PubModule.JLZJCConditions, zcHeight, PubModule.CGCondition, PubModule.ZJCCondition)
                ' Filled by GetAddfloor at 290 when ZJCCondition is positive. It is then used in
                ' the characteristic text and as the 多跨计算 multiplier.
                Dim jlCount As Integer = 0
                If isGirderAmountByHeight Then
                    ' Records the structural height in millimetres in the remark when quantities
                    ' are counted by height.
                    calcResult.remark += "结构高度：" & CTDbl(zcHeight) & "mm"
                End If
                '   续表()	定额章节：
                If PubModule.ZJCCondition > 0 Then
                    ' GetAddfloor builds the remark text and returns the added-floor count through
                    ' jlCount. The characteristic then gets that count appended.
                    calcResult.remark += GetAddfloor(zcHeight, PubModule.CGCondition, PubModule.ZJCCondition, cgAddFloorMethod.mode, jlCount) & "表)"
                    calcResult.characteristic = characteristic & "续表" & jlCount & "表"
                End If
                ' Cantilevered girders and those whose faces were rebuilt from a midline or solid
                ' use the area directly. For example, 2,500,000 mm² becomes 2.5.
                If IsCantilevelred OrElse IsMouldOfArea Then
                    calcResult.formula = "计算式：" & CTDbl(mouldAreaFact / 1000 / 1000)
                    calcResult.result = mouldAreaFact / 1000 / 1000
                Else

                    ' Otherwise the result is face length times girder length. For example, 1200
                    ' mm by 6000 mm gives 1.2*6 in the text and 7.2 as the result.
                    calcResult.formula = "计算式：" & CTDbl(mouldLenFact / 1000) & "*" & CTDbl(girderLength / 1000)
                    calcResult.result = mouldLenFact * girderLength / 1000 / 1000

                End If

                ' Appends each deduction value from moduleinfo, and dtArea, to the formula text in
                ' a fixed order separated by minus signs. This line only builds text; the
                ' arithmetic is on the next line.
                calcResult.formula += "-" & CTDbl(moduleinfo.interYZLModule) & "-" & CTDbl(moduleinfo.interYZQModule) & "-" & CTDbl(moduleinfo.interYZNEQModule) & "-" & CTDbl(moduleinfo.interYZBModule) & "-" & CTDbl(moduleinfo.interYZYTBModule) & "-" & CTDbl(moduleinfo.interYZKTBModule) & "-" & CTDbl(moduleinfo.interYZLTModule) & "-" & CTDbl(moduleinfo.interMTJModule) & "-" & CTDbl(moduleinfo.interDLJCModule) & "-" & CTDbl(moduleinfo.interJSJModule) & "-" & CTDbl(moduleinfo.interJCLModule) & "-" & CTDbl(moduleinfo.interTXJCModule) & "-" & CTDbl(moduleinfo.interSBJCModule) & "-" & CTDbl(moduleinfo.interZMModule) & "-" & CTDbl(moduleinfo.interPoleModule) & "-" & CTDbl(moduleinfo.interHJDModule) & "-" & CTDbl(moduleinfo.interGirderModule) & "-" & CTDbl(moduleinfo.interTWallModule) & "-" & CTDbl(moduleinfo.interBoardModule) & "-" & CTDbl(moduleinfo.interStairsModule) & "-" & CTDbl(moduleinfo.interStairsLandingModule) & "-" & CTDbl(moduleinfo.interYPModule) & "-" & CTDbl(moduleinfo.interTYTGModule) & "-" & CTDbl(moduleinfo.interYXModule) & "-" & CTDbl(moduleinfo.interLJYModule) & "-" & CTDbl(dtArea / 1000 / 1000)
                ' Adds dtArea converted from mm² and subtracts the sum of the moduleinfo deduction
                ' fields. Those fields are subtracted without unit conversion.
                calcResult.result += dtArea / 1000 / 1000 -
                    (moduleinfo.interYZZModule + moduleinfo.interYZLModule + moduleinfo.interYZQModule + moduleinfo.interYZNEQModule + moduleinfo.interYZBModule + moduleinfo.interYZYTBModule + moduleinfo.interYZKTBModule + moduleinfo.interYZLTModule + moduleinfo.interMTJModule + moduleinfo.interDLJCModule + moduleinfo.interJSJModule + moduleinfo.interJCLModule + moduleinfo.interTXJCModule + moduleinfo.interSBJCModule + moduleinfo.interZMModule + moduleinfo.interPoleModule + moduleinfo.interHJDModule + moduleinfo.interGirderModule + moduleinfo.interTWallModule + moduleinfo.interBoardModule + moduleinfo.interStairsModule + moduleinfo.interStairsLandingModule + moduleinfo.interYPModule + moduleinfo.interTYTGModule + moduleinfo.interYXModule + moduleinfo.interLJYModule)

                ' Exact mode match. The bracketed formula and the result are scaled by the jlCount
                ' that GetAddfloor produced, or by its initial 0 when ZJCCondition was not
                ' positive.
                If cgSplitMethod.mode = "多跨计算" Then
                    calcResult.formula = "多跨*[" & calcResult.formula & "]*" & jlCount
                    calcResult.result = calcResult.result * jlCount
                End If
            End If
            '如果需要返回构件扣减的信息，则需要在表达式后面附加扣减构件名
            Call GetDedectionsCheckContent(listSideFace, colInterElem, CurType, countItem, calcResult)
            '如果需要扣减侧面的工程量，则需要在表达式后面附加侧面名字
            Call GetSideFaceCheckContent(ghtwdtyj, ghjddtyj, lowestFace, dtface, calcResult)
        End If
    End Sub

#End Region


End Class
