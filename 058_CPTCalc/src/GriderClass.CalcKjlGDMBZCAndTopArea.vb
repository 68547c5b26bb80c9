' Computes two quantities for one girder element in a Revit model: a formwork area scaled by the
' support height, and a top-face area. Both methods compare each entry of arrRule with texts read
' through Tools.ReadStrFromXmlNode. Each match selects which class-level element collections
' (columns, walls, floors, girders and others) are intersected with curEle, and which flags are
' passed on. Helper routines return lengths and areas through ByRef arguments. These are
' subtracted in a formula string and a numeric result on calcResult. Lengths are divided by 1000
' and areas by 1000 twice before they reach the result or the formula text.
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Creation
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Imports ElevationLib
Imports CadLib
Imports CommonLib
Imports CptLib
Imports Graphics2DLib

Partial Public Class GriderClass : Inherits BaseGraphy
#Region "杆件信息"

#End Region
#Region "梁面模板自重"
    ''' <summary>
    ''' 梁面模板自重计算
    ''' </summary>
    ''' <param name="bottom"></param>
    ''' <param name="xs"></param>
    ''' <param name="isAnGirder">是否暗梁计算（当是暗梁计算时，不考虑相交构件扣除）</param>
    ''' <param name="zcHeight"></param>
    ''' <param name="zcHeightCondition"></param>
    ''' <param name="plyCondition"></param>
    ''' <param name="crossCondition"></param>
    ''' <param name="arrRule"></param>
    ''' <param name="thickestBoardPly"></param>
    ''' <param name="colParallelGirder"></param>
    ''' <param name="colParallelGirderParam"></param>
    ''' <param name="colCrossGirder1"></param>
    ''' <param name="colCrossGirder2"></param>
    ''' <param name="endCrossGirder"></param>
    ''' <param name="colEndCrossWall"></param>
    ''' <param name="colTYTGParam"></param>
    ''' <param name="colYXParam"></param>
    ''' <param name="colLJYParam"></param>
    ''' <param name="calcResult"></param>
    ''' <param name="countItem"></param>
    Private Sub CalcKjlGDMBZC(ByVal bottom As Autodesk.Revit.DB.Face,
                              ByVal xs As Integer,
                              ByVal isAnGirder As Boolean,
                              ByVal zcHeight As Double,
                              ByVal zcHeightCondition As Double,
                              ByVal plyCondition As Double,
                              ByVal crossCondition As Double,
                              ByVal arrRule As ArrayList,
                              ByVal thickestBoardPly As Double,
                              ByVal colParallelGirder As Collection,
                              ByVal colParallelGirderParam As Collection,
                              ByVal colCrossGirder1 As Collection,
                              ByVal colCrossGirder2 As Collection,
                              ByVal endCrossGirder As Collection,
                              ByVal colEndCrossWall As Collection,
                              ByVal colTYTGParam As Collection,
                              ByVal colYXParam As Collection,
                              ByVal colLJYParam As Collection,
                              ByRef calcResult As CalcResult,
                              ByVal countItem As String,
                              ByVal zccgHeightCondition As Double,
                              ByVal sizeCondition As Boolean)

        ' girderModule gathers the intersecting-element collections chosen by the rule matches
        ' below. It is passed whole to CalcGirderMould on the early-exit path and to
        ' GetPolygonGirderIntersectMouldArea2 on the arc path, so each rule that should influence
        ' those routines must set the matching colInter* member here.
        Dim girderModule As New GirderModuleInterElem '梁模块实例
        Dim colInter As New Collection '梁面求交的集合
        ' isinter is set by a matched rule only when the collection it produced is non-empty, or
        ' when a slanted column exists. Together with isAnGirder it decides whether the simplified
        ' width × length × height path at the top of the area calculation is taken.
        Dim isinter As Boolean = False '是否与其他构件相交
        '求交过滤集合
        Dim intersect_yz As Collection = Nothing
        Dim intersect_LL As Collection = Nothing
        Dim intersect_lj As Collection = Nothing
        Dim intersect_hl As Collection = Nothing
        Dim intersect_xzd As Collection = Nothing
        Dim intersect_sb As Collection = Nothing
        Dim intersect_xs As Collection = Nothing
        Dim intersect_ltpt As Collection
        Dim intersect_yp As Collection
        ' These flags record which intersection routines must run. They are read only after the
        ' rule loop, so a rule's position in arrRule has no effect.
        Dim isIntersectGirder As Boolean = False '是否求交梁
        Dim isCrossParallelGirder As Boolean = False
        Dim isIntersectParallelGirder As Boolean = False
        Dim intersectArc As Boolean = False '是否与弧形梁求交
        Dim isIntersectTWall As Boolean = False '是否求交墙
        Dim isIntersectTWall2 As Boolean = False
        Dim isIntersectTWall3 As Boolean = False
        Dim isIntersectTWall4 As Boolean = False
        ' bandd stays 0 unless the board rule matches, in which case it takes thickestBoardPly. It
        ' is then compared against plyCondition in both threshold tests of the area calculation.
        Dim bandd As Double = 0
        Dim banCount As Double '斜柱的个数

        ' A Nothing or empty arrRule skips every match. All flags then stay False, isinter stays
        ' False, and the later helpers receive Nothing filters.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            '现浇柱
            If arrRule.Contains(Tools.ReadStrFromXmlNode(4652)) Then '"柱"
                ' Every element of colKQZ is used unfiltered for columns. isinter is raised only
                ' if at least one is a slanted FamilyInstance. For example, four columns with one
                ' slanted give banCount 1, so isinter becomes True; four vertical columns leave it
                ' False.
                intersect_yz = colKQZ
                girderModule.colInterPole = colKQZ
                '增加斜柱判断
                banCount = 0
                For Each el As Autodesk.Revit.DB.Element In colKQZ
                    If TypeOf el Is FamilyInstance Then
                        If CType(el, FamilyInstance).IsSlantedColumn Then
                            banCount += 1
                        End If
                    End If
                Next
                If banCount > 0 Then
                    isinter = True
                End If
            End If

            '构造柱
            If arrRule.Contains(Tools.ReadStrFromXmlNode(10960)) Then '"构造柱"
                ' FilterIntersectElement narrows colZM to elements meeting curEle. A Nothing or
                ' empty result leaves isinter unchanged; the same pattern repeats for the other
                ' filtered categories below.
                girderModule.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If Not (girderModule.colInterZM Is Nothing) AndAlso girderModule.colInterZM.Count > 0 Then
                    isinter = True
                End If
            End If

            '楼梯
            If arrRule.Contains(Tools.ReadStrFromXmlNode(12908)) Then '"楼梯"
                girderModule.colInterStairs = colStairs
                If Not (girderModule.colInterStairs Is Nothing) AndAlso girderModule.colInterStairs.Count > 0 Then
                    isinter = True
                End If
            End If

            '暗梁(墙)
            If arrRule.Contains(Tools.ReadStrFromXmlNode(12756)) Then '"暗梁(墙)"
                ' The four wall-related rules all point intersect_xzd and colInterTWall at the
                ' same colTwall. They differ only in which of the four isIntersectTWall flags they
                ' raise, and those flags are passed separately to CalcGirderMould,
                ' CalcModulePoleWallArea and GetPolygonGirderIntersectMouldArea2. Several can be
                ' True at once.
                intersect_xzd = colTwall
                girderModule.colInterTWall = colTwall
                isIntersectTWall = True
            End If

            '暗梁(柱)
            If arrRule.Contains(Tools.ReadStrFromXmlNode(4660)) OrElse
                    arrRule.Contains(Tools.ReadStrFromXmlNode(12776)) Then '"暗梁(柱)"
                intersect_xzd = colTwall
                girderModule.colInterTWall = colTwall
                isIntersectTWall2 = True
            End If

            '圈梁
            If arrRule.Contains(Tools.ReadStrFromXmlNode(12918)) Then '"圈梁"
                intersect_xzd = colTwall
                girderModule.colInterTWall = colTwall
                isIntersectTWall3 = True
            End If

            '地圈梁
            If arrRule.Contains(Tools.ReadStrFromXmlNode(12806)) Then '"地圈梁"
                intersect_xzd = colTwall
                girderModule.colInterTWall = colTwall
                isIntersectTWall4 = True
            End If

            '主梁
            If arrRule.Contains(Tools.ReadStrFromXmlNode(4702)) Then '"主梁"
                ' This rule sets only the girder filter. It raises no crossing flag, so neither
                ' crossing routine runs because of it alone.
                intersect_LL = colGirder
            End If

            '砼梯梯
            If arrRule.Contains(Tools.ReadStrFromXmlNode(7518)) Then '"砼梯梯"
                girderModule.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If Not (girderModule.colInterMTJ Is Nothing) AndAlso girderModule.colInterMTJ.Count > 0 Then
                    isinter = True
                End If
            End If

            '砼梯斜梁
            If arrRule.Contains(Tools.ReadStrFromXmlNode(7532)) OrElse arrRule.Contains(Tools.ReadStrFromXmlNode(7556)) Then '"砼梯斜梁"
                girderModule.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If Not (girderModule.colInterDLJC Is Nothing) AndAlso girderModule.colInterDLJC.Count > 0 Then
                    isinter = True
                End If
            End If

            '加劲肋
            If arrRule.Contains(Tools.ReadStrFromXmlNode(7602)) Then '"加劲肋"
                girderModule.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
                If Not (girderModule.colInterJSJ Is Nothing) AndAlso girderModule.colInterJSJ.Count > 0 Then
                    isinter = True
                End If
            End If

            '槽口梁
            If arrRule.Contains(Tools.ReadStrFromXmlNode(7614)) Then ' "槽口梁"
                girderModule.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If Not (girderModule.colInterJCL Is Nothing) AndAlso girderModule.colInterJCL.Count > 0 Then
                    isinter = True
                End If
            End If

            '土钉梯梯
            If arrRule.Contains(Tools.ReadStrFromXmlNode(7480)) OrElse arrRule.Contains(Tools.ReadStrFromXmlNode(7504)) Then '"土钉梯梯"
                girderModule.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                If Not (girderModule.colInterTXJC Is Nothing) AndAlso girderModule.colInterTXJC.Count > 0 Then
                    isinter = True
                End If
            End If

            '钢板楼梯
            If arrRule.Contains(Tools.ReadStrFromXmlNode(10946)) Then ' "钢板楼梯"
                girderModule.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                If Not (girderModule.colInterSBJC Is Nothing) AndAlso girderModule.colInterSBJC.Count > 0 Then
                    isinter = True
                End If
            End If

            '板
            If arrRule.Contains(Tools.ReadStrFromXmlNode(4678)) Then '"板"
                intersect_hl = colFloor
                girderModule.colInterBoard = colFloor
                bandd = thickestBoardPly
            End If

            '后浇带
            If arrRule.Contains(Tools.ReadStrFromXmlNode(8316)) Then  '"后浇带"
                intersect_sb = colHJD
                girderModule.colInterHJD = colHJD
            End If

            '条状梯柜
            If arrRule.Contains(Tools.ReadStrFromXmlNode(12828)) Then '"条状梯柜"
                girderModule.colInterTYTG = colTYTG
            End If

            '平行梁
            If arrRule.Contains(Tools.ReadStrFromXmlNode(4740)) Then    ' "平行梁"
                ' isIntersectParallelGirder is read only by GetPolygonGirderIntersectMouldArea2 on
                ' the arc path.
                isIntersectParallelGirder = True
            End If

            '交叉梁(主梁)
            If arrRule.Contains(Tools.ReadStrFromXmlNode(12956)) Then '"交叉梁(主梁)"
                ' Both crossing rules write the same intersect_LL and intersect_lj. If both match,
                ' isIntersectGirder wins, because the parallel-crossing block runs only when
                ' isIntersectGirder is False.
                intersect_LL = colGirder
                intersect_lj = colParallelGirderParam
                girderModule.colInterGirder1 = colCrossGirder1
                girderModule.colInterGirder2 = colCrossGirder2
                isIntersectGirder = True
            End If

            '交叉梁(平行梁)
            If arrRule.Contains(Tools.ReadStrFromXmlNode(12968)) Then '"交叉梁(平行梁)"
                intersect_LL = colGirder
                intersect_lj = colParallelGirderParam
                girderModule.colInterGirder1 = colCrossGirder1
                isCrossParallelGirder = True
            End If

            '弧形梁
            If arrRule.Contains(Tools.ReadStrFromXmlNode(12980)) Then '"弧形梁"
                intersectArc = True
            End If

            '楼梯平台梁
            If arrRule.Contains(Tools.ReadStrFromXmlNode(12894)) Then '"楼梯平台梁"
                intersect_ltpt = colStairsLanding
                girderModule.colInterStairsLanding = colStairsLanding
            End If

            '楼梯休息板
            If arrRule.Contains(Tools.ReadStrFromXmlNode(12992)) Then '"楼梯休息板"
                girderModule.colInterYX = colYX   '楼梯休息板模块
            End If

            '龙骨板
            If arrRule.Contains(Tools.ReadStrFromXmlNode(11426)) Then '"龙骨板"
                intersect_xs = colLJY
                girderModule.colInterLJY = colLJY
            End If

            '预埋
            If arrRule.Contains(Tools.ReadStrFromXmlNode(13002)) Then '"预埋"
                intersect_yp = colYP
                girderModule.colInterYP = colYP   '预埋模块
            End If

            '与砌体相连
            If arrRule.Contains(Tools.ReadStrFromXmlNode(11030)) Then '"与砌体相连"
                girderModule.colInterYZZ = colYZZ   '与砌体相连的模块
            End If

            '与梁相连
            If arrRule.Contains(Tools.ReadStrFromXmlNode(11042)) Then '"与梁相连"
                girderModule.colInterYZL = colYZL   '与梁相连的模块
            End If

            '与墙相连
            If arrRule.Contains(Tools.ReadStrFromXmlNode(11054)) Then '"与墙相连"
                ' This rule and the next both feed girderModule.colInterYZQ through
                ' CopyCollection, so either or both may contribute to the same target.
                CopyCollection(colYZQ, girderModule.colInterYZQ)
            End If

            '与内擎天柱相连
            If arrRule.Contains(Tools.ReadStrFromXmlNode(11066)) Then '"与内擎天柱相连"
                CopyCollection(colYZNEQ, girderModule.colInterYZQ)
            End If

            '与板相连
            If arrRule.Contains(Tools.ReadStrFromXmlNode(11082)) Then ' "与板相连"
                girderModule.colInterYZB = colYZB   '与板相连的模块
            End If

            '与艺术板相连
            If arrRule.Contains(Tools.ReadStrFromXmlNode(11094)) Then '"与艺术板相连"
                girderModule.colInterYZYTB = colYZYTB   '与艺术板相连的模块
                If Not (girderModule.colInterYZYTB Is Nothing) AndAlso girderModule.colInterYZYTB.Count > 0 Then
                    isinter = True
                End If
            End If

            '与楼梯相连
            If arrRule.Contains(Tools.ReadStrFromXmlNode(11126)) Then '"与楼梯相连"
                girderModule.colInterYZLT = colYZLT   '与楼梯相连的模块
                If Not (girderModule.colInterYZLT Is Nothing) AndAlso girderModule.colInterYZLT.Count > 0 Then
                    isinter = True
                End If
            End If

            '与空调板相连
            If arrRule.Contains(Tools.ReadStrFromXmlNode(11110)) Then '"与空调板相连"
                girderModule.colInterYZKTB = colYZKTB  '与空调板相连的模块
                If Not (girderModule.colInterYZKTB Is Nothing) AndAlso girderModule.colInterYZKTB.Count > 0 Then
                    isinter = True
                End If
            End If
        End If

        '计算梁模板自重
        If zcHeight > 0 Then
            Dim subArea1, subArea2, subArea3, subArea4, subArea5 As Double
            Dim subArea6 As Double
            Dim subArea7 As Double '重叠杂项墙面积
            Dim subArea As Double, crossGirderArea1 As Double, crossGirderArea2 As Double
            Dim otherLength As Double, crossGirderLength As Double, subOtherLength As Double
            Dim subArea8 As Double
            Dim subArea10 As Double
            Dim subArea11 As Double
            Dim subArea12 As Double
            Dim bottomSubArea As Double
            Dim zcArea As Double
            Dim arcGirderArea As Double
            Dim subArea9 As Double

            subArea1 = 0
            subArea2 = 0
            subArea3 = 0
            subArea4 = 0
            subArea5 = 0
            subArea6 = 0
            subArea7 = 0

            ' Gate for the detailed geometry work. It needs zcHeight above zccgHeightCondition, or
            ' zcHeight below zcHeightCondition combined with either bandd above plyCondition or a
            ' width × height cross-section above crossCondition, or sizeCondition. Example:
            ' zcHeight 5000, both height conditions 8000, bandd 200 and plyCondition 180 pass
            ' through the second clause. The comparisons are strict, so zcHeight equal to
            ' zcHeightCondition, or bandd equal to plyCondition, fails those clauses.
            If (zcHeight > zccgHeightCondition) OrElse
                (zcHeight < zcHeightCondition And bandd > plyCondition) OrElse
                (zcHeight < zcHeightCondition And bandd < plyCondition And width * height > crossCondition) OrElse
               ((sizeCondition = True)) Then
                ' Shortcut path, taken when intersections exist and this is not a dark-girder
                ' calculation. The result starts as width × length in square metres,
                ' CalcGirderMould adjusts formula and result, and the total is multiplied by
                ' zcHeight in metres. Example: width 300, length 6000, zcHeight 4000 give 0.3 × 6
                ' = 1.8, then × 4 = 7.2 if CalcGirderMould leaves it unchanged. The Exit Sub also
                ' skips the side-face check.
                If isinter AndAlso Not isAnGirder Then
                    calcResult.formula = ("梁宽" & CTDbl(width / 1000) & "*" & "梁长" & CTDbl(length / 1000))
                    calcResult.result = width / 1000.0 * (length / 1000.0)

                    CalcGirderMould(girderModule, isIntersectTWall, isIntersectTWall2, isIntersectTWall3, isIntersectTWall4, countItem, calcResult)
                    calcResult.formula = "(" & calcResult.formula & "梁高" & CTDbl(zcHeight / 1000)

                    calcResult.result *= (zcHeight / 1000)

                    Exit Sub
                End If
                '得到杂项下表面的交线
                Dim cgTWallArcs() As CadLib.GraphicsBlock = Nothing
                Dim colCgTWall As Collection = Nothing
                Dim colCgTWall3D As Collection = Nothing

                ' subArea9 is a length; the formulas subtract it from length before multiplying by
                ' width. colInter is passed to every helper that follows, so they all share one
                ' collection.
                subArea9 = CalcHJDLen1(intersect_sb, cgTWallArcs, colCgTWall, colCgTWall3D, colInter)

                '杂项墙的中立面积
                '获取杂项墙的竖向构件
                CalcModulePoleWallArea(curEle, isIntersectTWall, isIntersectTWall2,
                                       isIntersectTWall3, isIntersectTWall4,
                                       girderModule.colInterYZL, intersect_yz, intersect_xzd, False,
                                       PubModule.CGCondition, zcDownHeight,
                                       cgTWallArcs, subArea2, subArea6, subArea7,
                                       colCgTWall, colInter, subArea3, girderModule.colInterYZQ,
                                       subArea5, girderModule.colInterYZB, subArea4,
                                       subArea1, girderModule.colInterYZZ)

                ' sloatGirderCGParam1 is filled by whichever crossing routine runs. AddParam then
                ' merges it into colCgTWall, so GetGirderBottomSubArea later sees the
                ' crossing-girder parameters as well.
                Dim sloatGirderCGParam1 As Collection = Nothing
                If isIntersectGirder Then
                    Dim crossLength As Double
                    ' Returns subArea as a length along the girder, plus crossGirderArea1 and
                    ' crossGirderArea2 as areas. The crossing-girder formula subtracts the first
                    ' area and adds the second.
                    GetCrossGirderLengthArea2017_New(curEle, cgTWallArcs, intersect_LL,
                                                     subArea, crossGirderArea1,
                                                     crossLength, sloatGirderCGParam1,
                                                     crossGirderArea2, colInter)
                    '加入高度参数
                    AddParam(colCgTWall, sloatGirderCGParam1)
                End If

                ' Parallel-crossing path, used only when the main-crossing rule did not match.
                ' GetCrossGirderLength fills arrayOutLength, arrayGirder and lengthGirder, and
                ' SubEndPointGirder consumes them to adjust crossGirderLength and otherLength, so
                ' the two calls must stay in this order.
                If Not isIntersectGirder Then
                    '交叉
                    If isCrossParallelGirder Then
                        Dim arrayOutLength As New ElementArray
                        Dim arrayGirder As New ElementArray
                        Dim lengthGirder As Collection = Nothing
                        Dim subEndArea As Double
                        GetCrossGirderLength(intersect_LL, cgTWallArcs,
                                             otherLength, crossGirderLength,
                                             arrayOutLength, arrayGirder,
                                             sloatGirderCGParam1,
                                             subOtherLength, lengthGirder,
                                             colInter)
                        SubEndPointGirder(curEle, cgTWallArcs, arrayOutLength, arrayGirder,
                                          crossGirderLength, otherLength,
                                          subEndArea,
                                          sloatGirderCGParam1, lengthGirder,
                                          colInter)
                        AddParam(colCgTWall, sloatGirderCGParam1)
                    End If

                End If

                '弧形梁处理
                If intersectArc Then
                    ' Arc-girder deduction. GetPolygonGirderMBLength supplies curveGirderList and
                    ' param1_curveGirderFace1, which GetPolygonGirderIntersectMouldArea2 then uses
                    ' to compute arcGirderArea. That area is added, not subtracted, in both
                    ' formulas.
                    arcGirderArea = 0
                    Dim girderMBLength As Double = 0, curveGirder1_GeoCurveIn As Double = 0
                    Dim curveGirderList As Collection = Nothing
                    Dim param2_curveGirderListFaces As New List(Of DB.Face)
                    Dim param1_curveGirderFace1 As DB.Face = Nothing, face1_max_offset0FaceArea As Double = 0, face2_sloatGirderFaceArea As Double = 0
                    Dim sloatGirderFaceList As New List(Of DB.Face)
                    Dim params_ColCgTWall As New Collection
                    GetPolygonGirderMBLength(PubModule.m_app, curEle, girderMBLength, 0.0, curveGirder1_GeoCurveIn, curveGirderList,
                                              param1_curveGirderFace1, face1_max_offset0FaceArea, face2_sloatGirderFaceArea,
                                              param2_curveGirderListFaces, sloatGirderFaceList)
                    Dim girderArc As Boolean = False
                    GetPolygonGirderIntersectMouldArea2(curEle, isIntersectTWall, isIntersectTWall2,
                                                     isIntersectTWall3, isIntersectTWall4,
                                                     intersectArc, curveGirderList, girderModule,
                                                     isIntersectParallelGirder, param1_curveGirderFace1,
                                                     arcGirderArea, colInter, countItem,
                                                     girderArc)
                End If

                '梁底面
                Dim ScrollArea As Double = 0
                ' GetGirderBottomSubArea returns the bottom-face deduction and a separate
                ' ScrollArea. ScrollArea is added to both crossGirderArea1 and subOtherLength, so
                ' it is deducted whichever formula branch is chosen below: the first uses
                ' crossGirderArea1, the second subOtherLength.
                bottomSubArea += GetGirderBottomSubArea(intersect_xs, colCgTWall,
                                                   intersect_hl, intersect_lj,
                                                   intersect_lj, ScrollArea,
                                                   subArea8, colInter)
                crossGirderArea1 += ScrollArea
                subOtherLength += ScrollArea
            End If
            ' This gate is looser than the one above: it has no zccgHeightCondition and no strict
            ' "below" tests. When it passes but the first gate did not, every deduction is still
            ' 0, and the result reduces to width × length / 1,000,000 × zcHeight / 1000. When the
            ' first passes and this one does not, the areas are computed but no result is written.
            If zcHeight > zcHeightCondition OrElse bandd > plyCondition OrElse
               width * height > crossCondition OrElse sizeCondition Then
                If isIntersectGirder Then
                    ' Crossing-girder branch. The formula text lists every deduction, with lengths
                    ' divided by 1000 and areas by 1000 twice, so the printed terms match the
                    ' units used in the result.
                    calcResult.formula = "梁宽" & CTDbl(width / 1000) & "*" & "梁长" & CTDbl(length / 1000) & "-根部斜段长" & CTDbl(subArea / 1000) _
                                            & "-三角形板长" & CTDbl(subArea9 / 1000) _
                                            & "-上柱头" & CTDbl(crossGirderArea1 / 1000 / 1000) & "-下柱头" & CTDbl(subArea1 / 1000 / 1000) _
                                            & "-左" & CTDbl(subArea2 / 1000 / 1000) & "-右" & CTDbl(subArea3 / 1000 / 1000) _
                                            & "-上" & CTDbl(subArea4 / 1000 / 1000) & "-下" & CTDbl(subArea5 / 1000 / 1000) _
                                            & "-电梯" & CTDbl(subArea6 / 1000 / 1000) & "-楼梯" & CTDbl(subArea7 / 1000 / 1000) _
                                            & "-土钉梯梯" & CTDbl(subArea8 / 1000 / 1000) & "-其它构件" & CTDbl(subArea10 / 1000 / 1000) _
                                            & "-梁底" & CTDbl(subArea11 / 1000 / 1000) & "-断面上板" & CTDbl(bottomSubArea / 1000 / 1000) _
                                            & Tools.ReadStrFromXmlNode(14466) & CTDbl(subArea12 / 1000 / 1000) & Tools.ReadStrFromXmlNode(14452) & CTDbl(zcArea / 1000 / 1000) _
                                            & "+梁交叉附加" & CTDbl(crossGirderArea2 / 1000 / 1000) _
                                            & "+弧形梁" & CTDbl(arcGirderArea / 1000 / 1000)

                    ' Example: width 300, length 6000, subArea 200, all other terms 0 give 300 ×
                    ' 5800 = 1,740,000 mm², which is 1.74 m² before the height factor.
                    calcResult.result = (width * (length - subArea - subArea9) + crossGirderArea2 + arcGirderArea - subArea1 - subArea2 - subArea3 - subArea4 - subArea5 - crossGirderArea1 - subArea6 - subArea7 - subArea8 - subArea10 - subArea11 - bottomSubArea - subArea12 - zcArea) / 1000.0 / 1000.0
                Else
                    ' Non-crossing branch. Both otherLength and crossGirderLength are subtracted
                    ' from length, and subOtherLength, which already includes ScrollArea, is
                    ' subtracted as an area.
                    calcResult.formula = "梁宽" & CTDbl(width / 1000) & "*" & "梁长" & CTDbl(length / 1000) & "-根部斜段长" & CTDbl(otherLength / 1000) & "-其它长" & CTDbl(crossGirderLength / 1000) _
                                           & "-三角形板长" & CTDbl(subArea9 / 1000) _
                                           & "-上柱头" & CTDbl(subArea1 / 1000 / 1000) _
                                           & "-左" & CTDbl(subArea2 / 1000 / 1000) & "-右" & CTDbl(subArea3 / 1000 / 1000) _
                                           & "-上" & CTDbl(subArea4 / 1000 / 1000) & "-下" & CTDbl(subArea5 / 1000 / 1000) _
                                           & "-电梯" & CTDbl(subArea6 / 1000 / 1000) & "-楼梯" & CTDbl(subArea7 / 1000 / 1000) _
                                           & Tools.ReadStrFromXmlNode(5000) & CTDbl(subOtherLength / 1000 / 1000) _
                                           & "-土钉梯梯" & CTDbl(subArea8 / 1000 / 1000) & "-其它构件" & CTDbl(subArea10 / 1000 / 1000) _
                                           & "-梁底" & CTDbl(subArea11 / 1000 / 1000) & "-断面上板" & CTDbl(bottomSubArea / 1000 / 1000) _
                                           & Tools.ReadStrFromXmlNode(14466) & CTDbl(subArea12 / 1000 / 1000) & Tools.ReadStrFromXmlNode(14452) & CTDbl(zcArea / 1000 / 1000) _
                                           & "+弧形梁" & CTDbl(arcGirderArea / 1000 / 1000)

                    ' Example: width 250, length 5000, otherLength 300, crossGirderLength 200,
                    ' subArea2 50,000, rest 0 give (250 × 4500 − 50,000) / 1,000,000 = 1.075 m².
                    calcResult.result = (width * (length - otherLength - crossGirderLength - subArea9) + arcGirderArea - subArea1 - subArea2 - subArea3 - subArea4 - subArea5 - subArea6 - subArea7 - subOtherLength - subArea8 - subArea10 - subArea11 - bottomSubArea - subArea12 - zcArea) / 1000.0 / 1000.0
                End If

                ' Both branches end here, turning the face area into area × zcHeight in metres;
                ' e.g. 1.075 × 3.5 for zcHeight 3500 gives 3.7625.
                calcResult.formula = "(" & calcResult.formula & "梁高" & CTDbl(zcHeight / 1000)
                calcResult.result *= (zcHeight / 1000)
            End If
            '梁侧面
            GetSideFaceCheckContent(True, False, bottom, calcResult)
        End If
    End Sub
#End Region
#Region "梁顶面计算"
    ''' <summary>
    ''' 梁顶面计算
    ''' </summary>
    ''' <param name="listTopFace"></param>
    ''' <param name="girderSides"></param>
    ''' <param name="dtLines"></param>
    ''' <param name="girderLen"></param>
    ''' <param name="xs"></param>
    ''' <param name="arrRule"></param>
    ''' <param name="endCrossGirder"></param>
    ''' <param name="colParallelGirderParam"></param>
    ''' <param name="wallArea4"></param>
    ''' <param name="wallArea3"></param>
    ''' <param name="colWall3DCheckId"></param>
    ''' <param name="colEndCrossWall"></param>
    ''' <param name="calcResult"></param>
    ''' <param name="countItem"></param>
    Private Sub CalcKjlTopArea(ByVal listTopFace As List(Of DB.Face),
                               ByVal girderSides() As CadLib.GraphicsBlock,
                               ByVal dtLines() As CadLib.GraphicsBlock,
                               ByVal girderLen As Double,
                               ByVal xs As Double,
                               ByVal arrRule As ArrayList,
                               ByVal endCrossGirder As Collection,
                               ByVal colParallelGirderParam As Collection,
                               ByVal wallArea4 As Double,
                               ByVal wallArea3 As Double,
                               ByVal colWall3DCheckId As Collection,
                               ByVal colEndCrossWall As Collection,
                               ByRef calcResult As CalcResult,
                               ByVal countItem As String)

        ' The top-face calculation uses its own subset of rules and fewer categories than the
        ' formwork calculation, and keeps its own flags.
        Dim intersect_yz As Collection = Nothing
        Dim intersect_LL As Collection = Nothing
        Dim intersect_hl As Collection = Nothing
        Dim intersect_xzd As Collection = Nothing
        Dim intersect_sb As Collection = Nothing
        Dim isCrossMainGirder As Boolean = False
        Dim isIntersectGirder As Boolean = False '是否求交梁
        Dim isIntersectTWall As Boolean = False '是否求交墙
        Dim isIntersectSlabParams As Boolean = False '是否求交梁板参数
        Dim intersectArc As Boolean = False '是否与弧形梁求交
        ' colComInter is shared by every helper below and by the wall loop, and is finally passed
        ' to GetDedectionsCheckContent.
        Dim colComInter As New Collection
        Dim intersect_xs As Collection = Nothing
        Dim intersect_lj As Collection = Nothing

        ' A Nothing or empty arrRule leaves every filter Nothing, so only the width × girderLen
        ' term and the helpers' Nothing-filter results remain.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then

            If arrRule.Contains(Tools.ReadStrFromXmlNode(4652)) Then '"柱"
                intersect_yz = colKQZ
            End If

            If arrRule.Contains(Tools.ReadStrFromXmlNode(10960)) Then '"构造柱"
            End If

            ' Only one wall rule is checked here, while the formwork calculation accepts two texts
            ' for the same branch.
            If arrRule.Contains(Tools.ReadStrFromXmlNode(4660)) Then ' "暗梁(柱)"
                intersect_xzd = colTwall
                isIntersectTWall = True
            End If

            '主梁
            If arrRule.Contains(Tools.ReadStrFromXmlNode(4702)) Then '"主梁"
                ' Both this rule and the parallel-crossing rule set isIntersectGirder. The
                ' main-crossing rule sets isCrossMainGirder instead, which takes priority because
                ' the GetCrossGirderLength path runs only when it is False.
                intersect_lj = colParallelGirderParam
                intersect_LL = colGirder
                isIntersectGirder = True '是否求交梁
            End If

            '板
            If arrRule.Contains(Tools.ReadStrFromXmlNode(4678)) Then '"板"
                intersect_hl = colFloor
            End If

            '后浇带
            If arrRule.Contains(Tools.ReadStrFromXmlNode(8316)) Then  '"后浇带"
                intersect_sb = colHJD
            End If

            '条状梯柜
            If arrRule.Contains(Tools.ReadStrFromXmlNode(12828)) Then '"条状梯柜"
            End If

            '平行梁
            If arrRule.Contains(Tools.ReadStrFromXmlNode(4740)) Then '"平行梁"
                ' isIntersectSlabParams only selects the Boolean passed to
                ' GetCrossGirderLengthArea2017_New and GetCrossGirderLength.
                isIntersectSlabParams = True
            End If

            '交叉梁(主梁)
            If arrRule.Contains(Tools.ReadStrFromXmlNode(12956)) Then '"交叉梁(主梁)"
                intersect_LL = colGirder
                isCrossMainGirder = True
            End If

            '交叉梁(平行梁)
            If arrRule.Contains(Tools.ReadStrFromXmlNode(12968)) Then '"交叉梁(平行梁)"
                intersect_LL = colGirder
                isIntersectGirder = True '是否求交梁
            End If

            '弧形梁
            If arrRule.Contains(Tools.ReadStrFromXmlNode(12980)) Then '"弧形梁"
                intersectArc = True
            End If

            '龙骨板
            If arrRule.Contains(Tools.ReadStrFromXmlNode(11426)) Then '"龙骨板"
                intersect_xs = colLJY
            End If
        End If
        '得到算量面积时的成型梁两边面
        Dim topSlabGirderSides() As CadLib.GraphicsBlock = Nothing
        Dim slabGirderParams1 As Collection = Nothing
        Dim colIntersect As Collection = Nothing
        Dim bandd As Double
        ' CalcPoleLen returns bandd as a column projection length, which is subtracted from
        ' girderLen, not a board thickness as in the formwork calculation. It also fills
        ' topSlabGirderSides and slabGirderParams1, which every later helper reads, so it must run
        ' first.
        bandd = CalcPoleLen(curEle, intersect_yz, 0, topSlabGirderSides, slabGirderParams1, colIntersect, colComInter)
        Dim zcArea As Double
        Dim colHJDParam As Collection = Nothing
        ' In this calculation zcArea is a length: the formula divides it by 1000 once and the
        ' result subtracts it from girderLen.
        zcArea = CalcHJDLen1(intersect_sb, topSlabGirderSides, slabGirderParams1, colHJDParam, colComInter)
        Dim subArea9 As Double
        Dim colTWallParam As Collection = Nothing
        ' Runs after CalcPoleLen and CalcHJDLen1 because it reads the girder sides and parameters
        ' they produced.
        SubstractTWallVol(intersect_xzd, subArea9, topSlabGirderSides, slabGirderParams1, colEndCrossWall, colTWallParam, colComInter)
        '梁交叉
        Dim colGirderCG As Collection = Nothing
        Dim otherLength As Double, crossGirderLength As Double
        Dim crossGirderArea2 As Double
        ' The only difference between the two calls is the Boolean taken from
        ' isIntersectSlabParams. The crossing parameters are merged into slabGirderParams1 so that
        ' GetGirderTopSubArea sees them.
        If isCrossMainGirder Then
            Dim crossLength As Double, crossArea1 As Double
            Dim crossOtherLength As Double, crossArea2 As Double
            If isIntersectSlabParams Then
                GetCrossGirderLengthArea2017_New(curEle, True, topSlabGirderSides,
                                                intersect_LL,
                                                crossLength, crossArea1,
                                                crossOtherLength, colGirderCG, crossArea2, colComInter)
            Else
                GetCrossGirderLengthArea2017_New(curEle, False, topSlabGirderSides,
                                               intersect_LL,
                                               crossLength, crossArea1,
                                               crossOtherLength, colGirderCG, crossArea2, colComInter)
            End If
            AddParam(slabGirderParams1, colGirderCG)
        End If
        If Not isCrossMainGirder Then
            If isIntersectGirder Then
                Dim arrayOutLength As New ElementArray
                Dim arrayGirder As New ElementArray
                Dim lengthGirder As Collection = Nothing
                Dim crossGirderArea1 As Double
                Dim subEndArea As Double
                GetCrossGirderLength(intersect_LL, isIntersectSlabParams, True, topSlabGirderSides, otherLength, crossGirderLength, arrayOutLength, arrayGirder, colGirderCG, crossGirderArea1, crossGirderArea2, lengthGirder, colComInter)
                ' SubEndPointGirder reads arrayOutLength, arrayGirder and lengthGirder filled by
                ' GetCrossGirderLength, so it must follow it.
                SubEndPointGirder(curEle, topSlabGirderSides, arrayOutLength, arrayGirder, crossGirderLength, otherLength, subEndArea, colGirderCG, lengthGirder, colComInter)
                AddParam(slabGirderParams1, colGirderCG)
            End If
        End If

        '墙垛
        Dim subArea4 As Double
        subArea4 = 0.0
        ' colWall3DCheckId must not be Nothing when the wall rule matches, because it is
        ' enumerated directly. Each id is added once under its string key; the Contains check
        ' prevents the duplicate-key error Collection.Add raises. subArea4 is the difference of
        ' the two wall areas, e.g. 500,000 − 200,000 = 300,000 mm², which prints as 0.3.
        If isIntersectTWall Then
            For Each wallId As Integer In colWall3DCheckId
                If Not colComInter.Contains(wallId.ToString) Then
                    colComInter.Add(wallId, wallId.ToString())
                End If
            Next
            subArea4 = wallArea4 - wallArea3
        End If

        Dim slabTopIntersectArea1 As Double = 0, slabTopIntersectArea2 As Double = 0
        ' GetGirderTopSubArea returns slabArea2 and two ByRef areas. slabTopIntersectArea2 is
        ' folded into crossGirderArea2 on the next line, so it is deducted as part of that term.
        Dim slabArea2 As Double = GetGirderTopSubArea(intersect_xs, slabGirderParams1, intersect_hl, intersect_lj, intersect_lj, slabTopIntersectArea2, slabTopIntersectArea1, colComInter)

        crossGirderArea2 += slabTopIntersectArea2
        ' Runs only when the arc rule matched. It receives the same colComInter as the other
        ' helpers.
        If intersectArc Then '处理弧形梁的扣除
            GetGirderDTAreaByEntity(curEle, True, intersect_hl,
                                    xs, intersect_yz, intersect_xzd,
                                    dtLines, endCrossGirder, colComInter,
                                    Nothing, Nothing, Nothing, Nothing)

        End If
        ' The formula text shows girderLen and the length deductions in metres and the area
        ' deductions in square metres, but it omits the final xs factor applied to the result.
        calcResult.formula = "梁宽" & CTDbl(width / 1000) & "*" & "梁长" & CTDbl(girderLen / 1000) &
            "-两侧面" & CTDbl((otherLength + crossGirderLength) / 1000) &
            "-柱水平投影" & CTDbl(bandd / 1000) & "-" & Tools.ReadStrFromXmlNode(8316) & CTDbl(zcArea / 1000) &
            "-其它构件" & CTDbl(subArea4 / 1000 / 1000) & "-断面上柱帽" & CTDbl(crossGirderArea2 / 1000 / 1000) &
            "-断面上墙垛" & CTDbl(slabTopIntersectArea1 / 1000 / 1000) & "-断面上板" & CTDbl(slabArea2 / 1000 / 1000)

        ' Example: width 300, girderLen 6000, bandd 400, all other terms 0, xs 2 give 0.3 × 5600 /
        ' 1000 = 1.68, then × 2 = 3.36.
        calcResult.result = (width / 1000.0 * (girderLen - bandd - zcArea - otherLength - crossGirderLength) / 1000.0 - (subArea4 + crossGirderArea2 + slabTopIntersectArea1 + slabArea2) / 1000.0 / 1000.0) * xs

        ' Receives listTopFace and the accumulated colComInter along with calcResult, after the
        ' result has been written.
        GetDedectionsCheckContent(listTopFace, colComInter, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
#End Region
End Class
