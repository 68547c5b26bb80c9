' Works out a formwork area quantity for the current polygon girder (curEle) and writes the
' formula, result, remark and characteristic into the CalcResult passed by reference. First it
' turns the rule keys in arrRule into collections of neighbouring elements, held in a
' GirderModuleInterElem, plus a few side-face flags. If the height or side-area thresholds are
' passed, the intersect-area helpers turn those into per-category deductions. The mould length or
' area may be recomputed first, and then the deductions are taken again. The result is either the
' mould area or the mould length times the girder length, plus dtArea, minus every deduction. It
' reads and writes class fields such as curEle, the col* collections, IsMouldOfArea and
' IsCantilevelred.
Imports Autodesk.Revit.DB
Imports CptLib

Partial Public Class GriderClass
    Inherits BaseGraphy



    ''' <summary>
    ''' Every numeric argument is ByVal, so reassigning one here stays inside this method. The
    ''' output is calcResult, which is only filled when the height gate and the IsAnGirder test both
    ''' pass.
    ''' </summary>
    Private Sub CalcPolygonGDCGArea(ByVal mouldFace As Collection, ByVal dtface As Collection, ByVal listSideFace As List(Of Face),
                              ByVal lowestFace As Face, ByVal girderLength As Double, ByVal sideArea As Double, ByVal mouldArea As Double,
                              ByVal mouldLen As Double, ByVal lowestLen As Double, ByVal lowestArea As Double,
                              ByVal dtArea As Double, ByVal IsAnGirder As Boolean, ByVal zcHeight As Double, ByVal crossCondition As Double,
                              ByVal arrRule As ArrayList, ByVal colCrossGirder1 As Collection, ByVal colCrossGirder2 As Collection,
                              ByVal CGAreaMethod As CalcMethod, ByVal cgAddFloorMethod As CalcMethod, ByVal cgSplitMethod As CalcMethod,
                              ByRef calcResult As CalcResult,
                              ByVal countItem As String, ByVal zccgHeightCondition As Double, ByVal characteristic As String)
        ' When the area method is in this mode, calcResult is left untouched and the two
        ' check-content calls at the end are skipped too.
        If CGAreaMethod.mode = Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(11608) Then Exit Sub
        ' Only the members whose rule key is present in arrRule get assigned below; the rest keep
        ' the defaults of GirderModuleInterElem.
        Dim moduleInterELe As New GirderModuleInterElem '模板面积需要比对的构件和模块
        ' These copies are taken before the length helpers run, so they hold the incoming values,
        ' and these copies are what feed the final result.
        Dim tmpMouldArea As Double = mouldArea
        Dim tmpmouldLen As Double = mouldLen
        ' Handed to both intersect-area helpers and afterwards to GetDedectionsCheckContent, so
        ' anything those helpers put in it is what gets reported.
        Dim colInlineGirder As New Collection '所有搭接的梁
        ' These flags stay False unless a matching rule key is found. They steer the
        ' intersect-area helpers, and sideFaceSameBoard also decides whether the lowest face is
        ' deducted.
        Dim intersectGirderRes As Boolean = False
        Dim sideFaceSameBoard As Boolean = False
        Dim sideFaceSameWall As Boolean = False
        Dim sideLowerFaceSameWall As Boolean = False
        Dim sideFacesGirderCrossWall As Boolean = False
        Dim sideFaceLiftWell As Boolean = False

        ' An empty or missing rule list leaves every flag False and the holder empty, but the area
        ' calculation below still runs.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then '获取梁需要比对的构件或面
            If arrRule.Contains(Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(4652)) Then '遇柱
                ' The field's collection is assigned by reference, so the holder and the class
                ' share one Collection object.
                moduleInterELe.colInterPole = colKQZ
                Dim intexieAmount As Double = 0
                For Each pole As Element In colKQZ
                    If TypeOf (pole) Is FamilyInstance AndAlso DirectCast(pole, FamilyInstance).IsSlantedColumn = True Then
                        intexieAmount += 1
                    End If
                Next
            End If

            If arrRule.Contains(Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(10960)) Then '遇幕墙
                ' Unlike most categories, this one is first narrowed to the elements that
                ' FilterIntersectElement matches against curEle, rather than assigned whole.
                moduleInterELe.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If Not moduleInterELe.colInterZM Is Nothing Then
                    Dim tststr As Integer = moduleInterELe.colInterZM.Count
                End If
            End If

            If arrRule.Contains(Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(12908)) Then '遇楼梯
                moduleInterELe.colInterStairs = colStairs
                If Not moduleInterELe.colInterStairs Is Nothing Then
                    Dim tststr As Integer = moduleInterELe.colInterStairs.Count
                End If
            End If
            If arrRule.Contains(Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(12756)) Then '遇墙
                ' Four different rule keys all point colInterTWall at the same colTwall; only the
                ' flag each one sets differs, and that flag picks the side-face handling in the
                ' intersect-area helpers.
                moduleInterELe.colInterTWall = colTwall
                sideFaceSameWall = True
            End If
            If arrRule.Contains(Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(4660)) OrElse arrRule.Contains(Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(12776)) Then '遇内墙
                moduleInterELe.colInterTWall = colTwall '内墙其实还是用墙
                sideLowerFaceSameWall = True
            End If
            If arrRule.Contains(Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(12918)) Then '遇外墙
                moduleInterELe.colInterTWall = colTwall '外墙其实还是用墙
                sideFacesGirderCrossWall = True
            End If
            If arrRule.Contains(Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(12806)) Then '遇电梯井
                moduleInterELe.colInterTWall = colTwall '电梯井其实还是用墙
                sideFaceLiftWell = True
            End If
            If arrRule.Contains(Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(4702)) Then '1/2跨处的梁
                ' Three separate rule keys load the same pair of cross-girder collections that the
                ' caller supplies.
                moduleInterELe.colInterGirder1 = colCrossGirder1
                moduleInterELe.colInterGirder2 = colCrossGirder2
            End If
            If arrRule.Contains(Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(4678)) Then '遇板
                moduleInterELe.colInterBoard = colFloor
            End If
            If arrRule.Contains(Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(8316)) Then '遇后浇带
                moduleInterELe.colInterHJD = colHJD
            End If
            If arrRule.Contains(Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(12828)) Then '遇同跨
                moduleInterELe.colInterTYTG = colTYTG
            End If
            If arrRule.Contains(Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(12956)) Then '遇搭接梁
                moduleInterELe.colInterGirder1 = colCrossGirder1
                moduleInterELe.colInterGirder2 = colCrossGirder2
            End If
            If arrRule.Contains(Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(12968)) Then '遇完全搭接梁
                moduleInterELe.colInterGirder1 = colCrossGirder1
                moduleInterELe.colInterGirder2 = colCrossGirder2
            End If
            If arrRule.Contains(Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(12980)) Then '遇阳台
                intersectGirderRes = True
            End If
            If arrRule.Contains(Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(4740)) Then '遇承台梁跨中上返
                sideFaceSameBoard = True
            End If
            If arrRule.Contains(Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(12894)) Then '遇休息平台
                moduleInterELe.colInterStairsLanding = colStairsLanding
            End If
            If arrRule.Contains(Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(12992)) Then '遇斜坡
                moduleInterELe.colInterYX = colYX
            End If
            If arrRule.Contains(Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(13002)) Then '遇坡
                moduleInterELe.colInterYP = colYP
            End If
            If arrRule.Contains(Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(11426)) Then '连接壁
                moduleInterELe.colInterLJY = colLJY
            End If
            If arrRule.Contains(Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(11030)) Then '遇柱子
                moduleInterELe.colInterYZZ = colYZZ
            End If
            If arrRule.Contains(Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(11042)) Then '遇梁
                moduleInterELe.colInterYZL = colYZL
            End If
            If arrRule.Contains(Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(11054)) Then '遇墙
                ' These two keys do not assign a reference; they go through CopyCollection, and
                ' both target the single colInterYZQ collection.
                CopyCollection(colYZQ, moduleInterELe.colInterYZQ)
            End If
            If arrRule.Contains(Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(11066)) Then '遇内墙
                CopyCollection(colYZNEQ, moduleInterELe.colInterYZQ)
            End If
            If arrRule.Contains(Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(11082)) Then '遇板
                moduleInterELe.colInterYZB = colYZB
            End If
            If arrRule.Contains(Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(11094)) Then '遇叠合板
                moduleInterELe.colInterYZYTB = colYZYTB
                If Not moduleInterELe.colInterYZYTB Is Nothing Then
                    Dim tststr As Integer = moduleInterELe.colInterYZYTB.Count
                End If
            End If
            If arrRule.Contains(Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(11110)) Then '遇空调板
                moduleInterELe.colInterYZKTB = colYZKTB
                If Not moduleInterELe.colInterYZKTB Is Nothing Then
                    Dim tststr As Integer = moduleInterELe.colInterYZKTB.Count
                End If
            End If
            If arrRule.Contains(Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(11126)) Then '遇栏台
                moduleInterELe.colInterYZLT = colYZLT
                If Not moduleInterELe.colInterYZLT Is Nothing Then
                    Dim tststr As Integer = moduleInterELe.colInterYZLT.Count
                End If
            End If
        End If

        ' The deduction and result work only runs when either threshold is exceeded. For example,
        ' zcHeight 4500 with zccgHeightCondition 3600 enters regardless of sideArea; otherwise
        ' only the check-content calls at the end touch calcResult.
        If zcHeight > zccgHeightCondition OrElse sideArea > crossCondition Then
            Dim isContinueGetConfirmLen As Boolean = False
            ' The returned layerModule holds the per-category deduction fields that are summed
            ' below. The helper also receives isContinueGetConfirmLen, which is tested immediately
            ' after.
            Dim layerModule As GirderModuleInfo = GetPolygonGirderIntersectMouldArea1(curEle, sideFaceSameWall, sideLowerFaceSameWall, sideFacesGirderCrossWall, sideFaceLiftWell, intersectGirderRes, mouldFace, dtface, moduleInterELe, sideFaceSameBoard, lowestFace, dtArea, colInlineGirder, countItem, isContinueGetConfirmLen)
            ' When the flag is True, the mould length and area are recomputed and the deductions
            ' are fetched again from the second helper, replacing layerModule.
            If isContinueGetConfirmLen = True Then
                Dim geomertyList As New List(Of Curve)
                Dim midLineList As New List(Of Curve)
                ' This solid is only used by the mid-line branch below; the curve-located path
                ' jumps past its use.
                Dim existsolid As Solid = CreationClass.CreateGirderSolid(curEle)

                ' A family instance or wall with a LocationCurve uses the application-based length
                ' overload and jumps straight to getModuleInfo. That skips the mid-line path and
                ' leaves IsMouldOfArea unchanged.
                If TypeOf (curEle) Is FamilyInstance OrElse TypeOf (curEle) Is Wall Then
                    If curEle.Location IsNot Nothing AndAlso TypeOf (curEle.Location) Is LocationCurve Then
                        GetPolygonGirderMBLength2(PubModule.m_app, curEle, mouldLen, 0, mouldArea, mouldFace, lowestFace, lowestLen, lowestArea, dtface)
                        GoTo getModuleInfo
                    End If
                End If
                GetMidLine1(curEle, midLineList)

                ' IsMouldOfArea is a class field that later chooses the area-based formula. This
                ' method only ever sets it to True.
                IsMouldOfArea = True
                ' With mid-lines the overload that takes them and dtface is used; with none,
                ' MBLength3 measures from the solid alone.
                If midLineList.Count > 0 Then
                    GetPolygonGirderMBLength2(curEle, existsolid, midLineList, mouldArea, mouldFace, lowestFace, lowestArea, listSideFace, New List(Of Face), dtface)
                Else
                    GetPolygonGirderMBLength3(curEle, existsolid, mouldArea, mouldFace, lowestFace, lowestArea, listSideFace, New List(Of Face))
                End If
getModuleInfo:
                ' Same inputs as the first helper, minus the continue flag, so the deductions
                ' reflect the lengths just recomputed.
                layerModule = GetPolygonGirderIntersectMouldArea2(curEle, sideFaceSameWall, sideLowerFaceSameWall, sideFacesGirderCrossWall, sideFaceLiftWell, intersectGirderRes, mouldFace, dtface, moduleInterELe, sideFaceSameBoard, lowestFace, dtArea, colInlineGirder, countItem)
            End If
            ' When the side face is not flagged as sharing the board, the lowest face is removed
            ' from both copies. For example, 2,400,000 minus 400,000 leaves 2,000,000, which
            ' becomes 2 after the two divisions by 1000.
            If sideFaceSameBoard = False Then
                '梁高超过扣减
                tmpMouldArea -= lowestArea
                tmpmouldLen -= lowestLen
            End If

            ' Stays 0 unless GetAddfloor sets it. It is later written into the characteristic and
            ' used as the multiplier in split mode.
            Dim empty As Integer = 0
            ' Formula and result are only built for girders whose elevations differ; otherwise
            ' calcResult keeps its incoming formula and result.
            If IsAnGirder = False Then '梁标高不是一样的 分段
                Dim tmpTopHeight As Integer = UpHeight - zcDownHeight
                If isGirderAmountByHeight Then

                    ' Records zcHeight in the remark when quantities are counted by height.
                    calcResult.remark &= Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(11614) & CTDbl(zcHeight) & Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(11628)
                End If
                If PubModule.ZJCCondition > 0 Then
                    ' The heights are passed through CInt, which rounds to the nearest integer.
                    ' For example, zcHeight 4500.6 goes in as 4501.
                    calcResult.remark &= GetAddfloor(CInt(zcHeight), CInt(zccgHeightCondition), PubModule.ZJCCondition, cgAddFloorMethod.mode, empty) & Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                    calcResult.characteristic = characteristic & Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(11392) & empty & Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(4646)
                End If

                ' Cantilevered or area-measured girders use the area directly. For example, a
                ' tmpMouldArea of 2,000,000 gives 2.
                If IsCantilevelred OrElse IsMouldOfArea Then
                    calcResult.formula = Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(4952) & CTDbl(tmpMouldArea / 1000 / 1000)
                    calcResult.result = tmpMouldArea / 1000 / 1000
                Else
                    ' Otherwise the result is the mould length times the girder length, each
                    ' divided by 1000. For example, 1600 and 6000 give 1.6 × 6 = 9.6.
                    calcResult.formula = Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(14408) & CTDbl(tmpmouldLen / 1000) & Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(5786) & CTDbl(girderLength / 1000)
                    calcResult.result = tmpmouldLen / 1000 * girderLength / 1000
                End If
                ' Appends each deduction category and the dtArea term to the displayed formula so
                ' that it matches the arithmetic on the next line.
                calcResult.formula &= Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(11186) & CTDbl(layerModule.interYZLModule) & Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(11202) & CTDbl(layerModule.interYZQModule) & Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(11218) & CTDbl(layerModule.interYZNEQModule) & Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(11256) & CTDbl(layerModule.interYZBModule) & Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(11272) & CTDbl(layerModule.interYZYTBModule) & Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(11292) & CTDbl(layerModule.interYZKTBModule) & Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(11312) & CTDbl(layerModule.interYZLTModule) & Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(7692) & CTDbl(layerModule.interMTJModule) & Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(7710) & CTDbl(layerModule.interDLJCModule) & Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(7754) & CTDbl(layerModule.interJSJModule) & Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(7770) & CTDbl(layerModule.interJCLModule) & Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(7786) & CTDbl(layerModule.interTXJCModule) & Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(11238) & CTDbl(layerModule.interSBJCModule) & Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(11344) & CTDbl(layerModule.interZMModule) & Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(7742) & CTDbl(layerModule.interPoleModule) & Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(7918) & CTDbl(layerModule.interHJDModule) & Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(7834) & CTDbl(layerModule.interGirderModule) & Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(5534) & CTDbl(layerModule.interTWallModule) & Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(11358) & CTDbl(layerModule.interBoardModule) & Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(14438) & CTDbl(layerModule.interStairsModule) & Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(13718) & CTDbl(layerModule.interStairsLandingModule) & Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(14452) & CTDbl(layerModule.interYPModule) & Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(5108) & CTDbl(layerModule.interTYTGModule) & Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(14466) & CTDbl(layerModule.interYXModule) & Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(11486) & CTDbl(layerModule.interLJYModule) & Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(14422) & CTDbl(dtArea / 1000 / 1000)
                ' dtArea is scaled by two divisions of 1000, but the deduction fields are
                ' subtracted unscaled. For example, 9.6 + 500,000/1,000,000 − 1.2 gives 8.9.
                calcResult.result += dtArea / 1000 / 1000 - (layerModule.interYZZModule + layerModule.interYZLModule + layerModule.interYZQModule + layerModule.interYZNEQModule + layerModule.interYZBModule + layerModule.interYZYTBModule + layerModule.interYZKTBModule + layerModule.interYZLTModule + layerModule.interZMModule + layerModule.interPoleModule + layerModule.interHJDModule + layerModule.interGirderModule + layerModule.interTWallModule + layerModule.interBoardModule + layerModule.interStairsModule + layerModule.interStairsLandingModule + layerModule.interYPModule + layerModule.interTYTGModule + layerModule.interYXModule + layerModule.interLJYModule)
                ' In this split mode the whole formula is wrapped and the result is multiplied by
                ' the count in empty, which stays 0 unless GetAddfloor set it.
                If cgSplitMethod.mode = Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(7274) Then
                    calcResult.formula = Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(8052) & calcResult.formula & Operation.kgbOBx7BanbFa22Hp9.ol99ukmDA(11406) & empty
                    calcResult.result *= empty
                End If
            End If
        End If
        ' These two checks run on every path that gets past the early exit, including when the
        ' height gate was not met. They use the flags and collections gathered above.
        GetDedectionsCheckContent(listSideFace, colInlineGirder, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
        GetSideFaceCheckContent(sideFaceSameBoard, intersectGirderRes, lowestFace, dtface, calcResult)
    End Sub

End Class
