' Computes a board element's concrete volume and a readable formula into calcResult, subtracting
' whichever neighbouring parts the deduction rules in arrRule select. The rule list decides which
' class-level collections of other elements are copied or filtered into a BoardInterElem, and a
' non-empty result in some categories marks the board as intersected. A standard board with no
' such intersection and a coefficient of 1 takes an area-times-thickness path, where the
' deductions come from area and volume helpers. Every other board has its deductions measured
' against curSolid by GetBoardSubVol, and both paths finish with GetDedectionsCheckContent.
Imports Autodesk.Revit.DB
Imports System.Math
Imports CADLib
Imports GraphicsMathLib.MathHelper
Imports GraphicsMathLib
Imports ComponentLib
Imports CPTLib
Imports CommonLib
Imports CommonLib.Command
Imports DBUtility
Imports ElevationLib
Imports RevitGeometryLib.RevitGeometry
Imports GraphicsMathLib.SutUtility
Imports ReportCommonLib.WordHelper
Partial Public Class BoardClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Lengths are in millimetres: area is in mm², Ply is a thickness in mm, and the helper volumes
    ''' are in mm³. Results are divided by 1000³ so that calcResult.result is in m³.
    ''' volPoleCondition and holeCondition are multiplied by 1000² before use, which puts them on
    ''' the same mm² scale as the areas they are compared with.
    ''' </summary>
    Public Sub CalcBjyVol(ByVal curSolid As Solid, ByVal holeSolid As Solid, ByVal area As Double, ByVal tempAreaStr As String,
                          ByVal volume As Double, ByVal isStander As Boolean, ByVal xs As Double, ByVal IsMultiDraw As Boolean,
                          ByVal arrRule As ArrayList, ByVal colEndCrossGirder As Collection, ByVal colJSJParam As Collection,
                          ByVal colJSJHoleParam As Collection, ByVal colDGParam As Collection, ByVal volPoleCondition As Double,
                          ByVal holeCondition As Double, ByRef calcResult As CptLib.CalcResult, countItem As String)
        ' Holds, for each deduction category, the elements that take part in this board's
        ' deductions; it is filled only for the categories the rules ask for.
        Dim curSet As New BoardInterElem
        ' Only some categories set this flag when they have elements: ZD, MTJ, JCL, TXJC, SBJC,
        ' DLJC, ZM, XG, board, YZYTB, YZKTB, YZLT and BJY. A single one of these is enough to
        ' force the solid-based path at 181.
        Dim HasIntersect As Boolean = False
        '先获取立柱
        Dim colTempKPole As Collection = Nothing
        Dim colTempQPole As Collection = Nothing
        Dim colLeftLgirder As Collection = Nothing
        Dim colCenterLgirder As Collection = Nothing
        Dim colKseamGirder As Collection = Nothing
        Dim colDseamGirder As Collection = Nothing
        Dim needColJSJ As Boolean = False
        Dim colTempParam As New Collection
        ' Defaults to the hole parameters, and is replaced by colJSJParam when the 扣减接茬缝 rule is
        ' present.
        Dim colTempJSJHoleParam As Collection = colJSJHoleParam
        Dim colTempDGParam As Collection = Nothing
        ' Set only by the 扣减变更部位 rule. It controls whether a hole area is computed at 198 and
        ' whether that area survives the threshold test at 230.
        Dim isSearchAreaAddToXG As Boolean = False
        Dim needAddGirder As Boolean = False

        ' If arrRule is Nothing or empty, every category stays unset and HasIntersect stays False.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            '先获取立柱信息
            If arrRule.Contains(分层搜索扣减部位.扣减K柱) Then
                colTempKPole = colKPole
            End If
            If arrRule.Contains(分层搜索扣减部位.扣减Q柱) Then
                colTempQPole = colQPole
            End If
            If arrRule.Contains(分层搜索扣减部位.扣减缀铁) Then
                ' FilterIntersectElement narrows the class collection against curEle. Only a
                ' non-empty result marks the board as intersected.
                curSet.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If Not curSet.colInterZD Is Nothing AndAlso curSet.colInterZD.Count > 0 Then
                    HasIntersect = True
                End If
            End If
            If arrRule.Contains(分层搜索扣减部位.扣减墙体加固筋) Then
                curSet.colInterMTJ = FilterIntersectElement(curEle, colMTJ, True)
                If Not curSet.colInterMTJ Is Nothing AndAlso curSet.colInterMTJ.Count > 0 Then
                    HasIntersect = True
                End If
            End If
            If arrRule.Contains(分层搜索扣减部位.扣减角铁连) Then
                curSet.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If Not curSet.colInterJCL Is Nothing AndAlso curSet.colInterJCL.Count > 0 Then
                    HasIntersect = True
                End If
            End If
            ' Two different rules share one category, so having either of them fills colInterTXJC
            ' once.
            If arrRule.Contains(分层搜索扣减部位.扣减套箱加固) OrElse arrRule.Contains(分层搜索扣减部位.扣减图形套箱加固) Then
                curSet.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                If Not curSet.colInterTXJC Is Nothing AndAlso curSet.colInterTXJC.Count > 0 Then
                    HasIntersect = True
                End If
            End If
            If arrRule.Contains(分层搜索扣减部位.扣减双向槽加固) Then
                curSet.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                If Not curSet.colInterSBJC Is Nothing AndAlso curSet.colInterSBJC.Count > 0 Then
                    HasIntersect = True
                End If
            End If
            If arrRule.Contains(分层搜索扣减部位.扣减吊笼加固) OrElse arrRule.Contains(分层搜索扣减部位.扣减条形吊笼加固) Then
                curSet.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If Not curSet.colInterDLJC Is Nothing AndAlso curSet.colInterDLJC.Count > 0 Then
                    HasIntersect = True
                End If
            End If
            If arrRule.Contains(分层搜索扣减部位.扣减锥帽) Then
                curSet.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If Not curSet.colInterZM Is Nothing AndAlso curSet.colInterZM.Count > 0 Then
                    HasIntersect = True
                End If
            End If
            If arrRule.Contains(分层搜索扣减部位.扣减悬柱) Then
                curSet.colInterXG = FilterIntersectElement(curEle, colXG, True)
                If Not curSet.colInterXG Is Nothing AndAlso curSet.colInterXG.Count > 0 Then
                    HasIntersect = True
                End If
            End If
            ' The HJD, wall, pole, girder, JSJ, DG, YZZ, YZL, YZQ and YZB categories are assigned
            ' without touching HasIntersect. They therefore never force the solid path, and the
            ' fast path passes them to CalcGirderAndTWallVol instead.
            If arrRule.Contains(分层搜索扣减部位.扣减毁混凝土) Then
                curSet.colInterHJD = colHJD
            End If
            If arrRule.Contains(分层搜索扣减部位.扣减板体) Then
                curSet.colInterBoard = colFloor
                curSet.colInterBoard1 = colCrossBoard1
                curSet.colInterBoard2 = colCrossBoard2
                If Not curSet.colInterBoard Is Nothing AndAlso curSet.colInterBoard.Count > 0 Then
                    HasIntersect = True
                End If
            End If
            If arrRule.Contains(分层搜索扣减部位.扣减变更部位) Then
                isSearchAreaAddToXG = True
                curSet.holeSolid = holeSolid
            End If
            If arrRule.Contains(分层搜索扣减部位.扣减各种墙体) Then
                curSet.colInterTWall = colTwall
            End If
            If arrRule.Contains(分层搜索扣减部位.扣减L梁) Then
                colLeftLgirder = colLGirder
                needAddGirder = True
            End If
            If arrRule.Contains(分层搜索扣减部位.扣减C梁) Then
                colCenterLgirder = colCGirder
                needAddGirder = True
            End If
            If arrRule.Contains(分层搜索扣减部位.扣减K槽) Then
                colKseamGirder = colKGirder
                needAddGirder = True
            End If
            If arrRule.Contains(分层搜索扣减部位.扣减D槽) Then
                colDseamGirder = colDGirder
                needAddGirder = True
            End If
            If arrRule.Contains(分层搜索扣减部位.扣减接茬缝) Then
                needColJSJ = True
                colTempJSJHoleParam = colJSJParam
                curSet.colInterJsj = colJSJ
            End If
            If arrRule.Contains(分层搜索扣减部位.扣减灌浆孔) Then
                colTempDGParam = colDGParam
                curSet.colInterDG = colDG
            End If
            ' The pole selections gathered above (K and/or Q) are combined into colInterPole here.
            AddTwoCollection(colTempKPole, colTempQPole, curSet.colInterPole)
            ' Both girder calls pass the same target, curSet.colInterGirder. The first supplies
            ' the L and C selections, and the second supplies the K and D selections.
            AddTwoCollection(colLeftLgirder, colCenterLgirder, curSet.colInterGirder)
            AddTwoCollection(colKseamGirder, colDseamGirder, curSet.colInterGirder)
            If arrRule.Contains(分层搜索扣减部位.扣减圆柱帽体) Then
                curSet.colInterYZZ = colYZZ
            End If
            If arrRule.Contains(分层搜索扣减部位.扣减圆柱梁体) Then
                curSet.colInterYZL = colYZL
            End If
            If arrRule.Contains(分层搜索扣减部位.扣减圆柱墙体) Then
                ' The rules at 147 and 150 both copy into colInterYZQ, so one collection can hold
                ' elements from both colYZQ and colYZNEQ.
                CopyCollection(colYZQ, curSet.colInterYZQ)
            End If
            If arrRule.Contains(分层搜索扣减部位.扣减圆柱耐弱墙体) Then
                CopyCollection(colYZNEQ, curSet.colInterYZQ)
            End If
            If arrRule.Contains(分层搜索扣减部位.扣减圆柱垫块体) Then
                curSet.colInterYZB = colYZB
            End If
            If arrRule.Contains(分层搜索扣减部位.扣减圆柱圆台体) Then
                curSet.colInterYZYTB = colYZYTB
                If Not curSet.colInterYZYTB Is Nothing AndAlso curSet.colInterYZYTB.Count > 0 Then
                    HasIntersect = True
                End If
            End If
            If arrRule.Contains(分层搜索扣减部位.扣减圆柱梯台体) Then
                curSet.colInterYZKTB = colYZKTB
                If Not curSet.colInterYZKTB Is Nothing AndAlso curSet.colInterYZKTB.Count > 0 Then
                    HasIntersect = True
                End If
            End If
            If arrRule.Contains(分层搜索扣减部位.扣减圆柱梁台体) Then
                curSet.colInterYZLT = colYZLT
                If Not curSet.colInterYZLT Is Nothing AndAlso curSet.colInterYZLT.Count > 0 Then
                    HasIntersect = True
                End If
            End If
            If arrRule.Contains(分层搜索扣减部位.扣减搬迁孔) Then
                curSet.colInterBJY = colBJY
                If Not curSet.colInterBJY Is Nothing AndAlso curSet.colInterBJY.Count > 0 Then
                    HasIntersect = True
                End If
            End If
        End If
        ' This is the fast path. It needs a standard board, no intersecting category from the list
        ' at 24, and xs equal to 1 within a tolerance of 1e-5, since a floating coefficient is not
        ' compared exactly.
        If isStander AndAlso Not HasIntersect AndAlso Abs(xs - 1.0) < 0.00001 Then
            Dim SearchHoleArea As Collection = Nothing
            Dim colCptSearch As Collection = Nothing
            Dim volYZZ As Double = 0
            Dim twallVol As Double = 0
            Dim SearchHoleVol As Double = 0
            Dim volYZB As Double = 0
            Dim volYZQ As Double = 0
            Dim polevol As Double = 0
            Dim hjdVol As Double = 0
            Dim GirderArea As Double
            Dim planGirderArea As Double
            Dim GirderVol As Double
            Dim planGirderVol As Double
            Dim jsjVol As Double
            Dim dgVol As Double
            Dim holeVol As Double
            ' The hole area is produced only when the 扣减变更部位 rule asked for it. Otherwise holeVol
            ' starts at 0 and SearchHoleArea stays Nothing.
            If isSearchAreaAddToXG Then
                '有扣减变更部位，求出被扣减立柱的面积
                holeVol = GetBoardHoleArea(PubModule.m_doc, PubModule.m_app, curEle, holeCondition, CurGraphy, SearchHoleArea, Nothing, 0)
            End If
            '板体要减梁的体积，还需要梁和立柱深入板内图形面积值，再求出与板的搜索面积，累加到板的扣减面积中。
            CalcGirderAndTWallVol(curSet.colInterYZL, curSet.colInterPole, curSet.colInterHJD, curSet.colInterGirder,
                                  curSet.colInterTWall, Nothing, colTempJSJHoleParam, colTempDGParam,
                                  needAddGirder, SearchHoleArea, xs, colEndCrossGirder, volPoleCondition * 1000 * 1000,
                                  twallVol, polevol, hjdVol, GirderVol, planGirderVol, 0, jsjVol, dgVol, colCptSearch, colTempParam, SearchHoleVol,
                                  curSet.colInterYZQ, volYZQ, curSet.colInterYZB, volYZB, volYZZ, curSet.colInterYZZ)
            If needAddGirder Then
                Dim girderCount = curSet.colInterGirder.Count
            End If
            Dim colCrossSearch As Collection = Nothing
            ' The hole search shapes and the shapes returned by CalcGirderAndTWallVol are merged
            ' into colCrossSearch for the board-overlap measurement at 220.
            AddTwoCollection(SearchHoleArea, colCptSearch, colCrossSearch)

            ' When joint seams are not a separate deduction, their volume is turned into an
            ' equivalent area by dividing by Ply. It is then folded into holeVol and jsjVol is
            ' cleared so it is not subtracted a second time. The IIf keeps a zero thickness from
            ' dividing.
            If Not needColJSJ Then
                holeVol += IIf(Ply = 0, 0, jsjVol / Ply)
                jsjVol = 0
            End If
            '扣减板体
            Dim volChaiBan As Double = 0
            ' volChaiBan receives the overlap with the selected boards, taking the merged search
            ' shapes into account.
            GetBoardOverVolByEntity(curEle, CurGraphy, curSet.colInterBoard, colCrossSearch, False, 0, volChaiBan, colTempParam)
            '不是楼板 或 楼板指定方式绘图，计算实体体积
            If Not TypeOf (curEle) Is Floor OrElse IsMultiDraw Then
                ' Revit reports volume in cubic feet, and multiplying by 0.3048³ converts it to
                ' m³. For example, 10 ft³ becomes about 0.283 m³.
                Dim tempVol As Double = curEle.Parameter(BuiltInParameter.HOST_VOLUME_COMPUTED).AsDouble * 0.3048 * 0.3048 * 0.3048
                calcResult.formula = 体积文字 & CTDbl(tempVol)
                calcResult.result = tempVol
                ' The check content is produced here because Exit Sub skips the call at 316.
                GetDedectionsCheckContent(curEle, colTempParam, MemoryProperDataClass.CurType, countItem, calcResult)
                Exit Sub
            End If
            '对小于镂空口直径的孔洞面积不计入
            If Not isSearchAreaAddToXG OrElse holeVol < (holeCondition * 1000 * 1000) Then
                holeVol = 0
            End If
            If Abs(xs - 1) < 0.00001 Then
                ' The formula text lists every term in the same order as the subtraction at 275,
                ' with areas shown in m² and volumes in m³.
                calcResult.formula = 体积文字 & "("
                calcResult.formula += tempAreaStr & " - "
                calcResult.formula += CTDbl(holeVol / 1000 / 1000) & " - "
                calcResult.formula += CTDbl(GirderArea / 1000 / 1000) & " - "
                calcResult.formula += CTDbl(planGirderArea / 1000 / 1000) & ") × "
                calcResult.formula += CTDbl(Ply / 1000)
                '减搜索图形
                calcResult.formula += " - " & CTDbl(volYZZ / 1000 / 1000 / 1000) & " - "
                calcResult.formula += CTDbl(twallVol / 1000 / 1000 / 1000) & " - "
                calcResult.formula += CTDbl(SearchHoleVol / 1000 / 1000 / 1000) & " - "
                calcResult.formula += CTDbl(volYZB / 1000 / 1000 / 1000) & " - "
                calcResult.formula += CTDbl(volYZQ / 1000 / 1000 / 1000) & " - "
                calcResult.formula += CTDbl(polevol / 1000 / 1000 / 1000) & " - "
                calcResult.formula += CTDbl(hjdVol / 1000 / 1000 / 1000) & " - "
                calcResult.formula += CTDbl(planGirderVol / 1000 / 1000 / 1000) & " - "
                calcResult.formula += CTDbl(GirderVol / 1000 / 1000 / 1000) & " - "
                calcResult.formula += CTDbl(jsjVol / 1000 / 1000 / 1000) & " - "
                calcResult.formula += CTDbl(dgVol / 1000 / 1000 / 1000) & " - "
                calcResult.formula += CTDbl(volChaiBan / 1000 / 1000 / 1000)
            Else
                ' This branch builds the same text as the one above and then appends the
                ' coefficient.
                calcResult.formula = 体积文字 & "("
                calcResult.formula += tempAreaStr & " - "
                calcResult.formula += CTDbl(holeVol / 1000 / 1000) & " - "
                calcResult.formula += CTDbl(GirderArea / 1000 / 1000) & " - "
                calcResult.formula += CTDbl(planGirderArea / 1000 / 1000) & ") × "
                calcResult.formula += CTDbl(Ply / 1000)
                '减搜索图形
                calcResult.formula += " - " & CTDbl(volYZZ / 1000 / 1000 / 1000) & " - "
                calcResult.formula += CTDbl(twallVol / 1000 / 1000 / 1000) & " - "
                calcResult.formula += CTDbl(SearchHoleVol / 1000 / 1000 / 1000) & " - "
                calcResult.formula += CTDbl(volYZB / 1000 / 1000 / 1000) & " - "
                calcResult.formula += CTDbl(volYZQ / 1000 / 1000 / 1000) & " - "
                calcResult.formula += CTDbl(polevol / 1000 / 1000 / 1000) & " - "
                calcResult.formula += CTDbl(hjdVol / 1000 / 1000 / 1000) & " - "
                calcResult.formula += CTDbl(planGirderVol / 1000 / 1000 / 1000) & " - "
                calcResult.formula += CTDbl(GirderVol / 1000 / 1000 / 1000) & " - "
                calcResult.formula += CTDbl(jsjVol / 1000 / 1000 / 1000) & " - "
                calcResult.formula += CTDbl(dgVol / 1000 / 1000 / 1000) & " - "
                calcResult.formula += CTDbl(volChaiBan / 1000 / 1000 / 1000)
                calcResult.formula += XS_FORMULA & CTDbl(xs)
            End If
            ' The areas are subtracted before multiplying by Ply, and the solid volumes are
            ' subtracted after it. The whole result is scaled by xs and converted from mm³ to m³.
            ' For example, area 2,000,000, Ply 200, no deductions and xs 1 give 2e6 × 200 / 1e9 =
            ' 0.4 m³.
            calcResult.result = ((area - holeVol - GirderArea - planGirderArea) * Ply - volYZZ - twallVol - SearchHoleVol - volYZB - volYZQ -
                polevol - hjdVol - planGirderVol - GirderVol - jsjVol - dgVol - volChaiBan) * xs / 1000 / 1000 / 1000
        Else
            ' GetBoardSubVol measures each category's overlap against curSolid and returns one
            ' volume per category, in mm³.
            Dim subVol As BoardVolInfo = GetBoardSubVol(curSolid, curSet, colTempParam, countItem)
            If isStander Then
                ' The formula shows the individual deductions as "..." placeholders; the itemised
                ' values are appended at 294.
                If Abs(xs - 1) < 0.00001 Then
                    calcResult.formula = 体积文字 & "("
                    calcResult.formula += tempAreaStr & " - ... - ...)"
                    calcResult.formula += MULTI_SYMBOL & CTDbl(Ply / 1000)
                Else
                    calcResult.formula = 体积文字 & "("
                    calcResult.formula += tempAreaStr + " - ... - ...)"
                    calcResult.formula += MULTI_SYMBOL & CTDbl(Ply / 1000) & XS_FORMULA & CTDbl(xs)
                End If
                ' For a standard board, the gross volume is area × Ply × xs in m³. For a
                ' non-standard board, the volume passed in is used directly.
                calcResult.result = (area * Ply) * xs / 1000 / 1000 / 1000
            Else
                calcResult.formula = 体积文字 & CTDbl(volume)
                calcResult.result = volume
            End If
            calcResult.formula &= SUB_FORMULA & CTDbl(subVol.interXGVol / 1000 / 1000 / 1000) & " - "
            calcResult.formula &= CTDbl(subVol.interZMVol / 1000 / 1000 / 1000) & " - "
            calcResult.formula &= CTDbl(subVol.interPoleVol / 1000 / 1000 / 1000) & " - "
            calcResult.formula &= CTDbl(subVol.interMTJVol / 1000 / 1000 / 1000) & " - "
            calcResult.formula &= CTDbl(subVol.interDLJCVol / 1000 / 1000 / 1000) & " - "
            calcResult.formula &= CTDbl(subVol.interZDVol / 1000 / 1000 / 1000) & " - "
            calcResult.formula &= CTDbl(subVol.interJCLVol / 1000 / 1000 / 1000) & " - "
            calcResult.formula &= CTDbl(subVol.interTXJCVol / 1000 / 1000 / 1000) & " - "
            calcResult.formula &= CTDbl(subVol.interSBJCVol / 1000 / 1000 / 1000) & " - "
            calcResult.formula &= CTDbl(subVol.interHJDVol / 1000 / 1000 / 1000) & " - "
            calcResult.formula &= CTDbl(subVol.interBJYVol / 1000 / 1000 / 1000) & " - "
            calcResult.formula &= CTDbl(subVol.interTWallVol / 1000 / 1000 / 1000) & " - "
            calcResult.formula &= CTDbl(subVol.interGirderVol / 1000 / 1000 / 1000) & " - "
            calcResult.formula &= CTDbl(subVol.interBoardVol / 1000 / 1000 / 1000) & " - "
            calcResult.formula &= CTDbl(subVol.interJSJVol / 1000 / 1000 / 1000) & " - "
            calcResult.formula &= CTDbl(subVol.interDGVol / 1000 / 1000 / 1000) & " - "
            calcResult.formula &= CTDbl(subVol.interHoleVol / 1000 / 1000 / 1000)
            ' All seventeen category volumes are summed and subtracted after xs has already been
            ' applied. The coefficient therefore scales only the gross volume, not these
            ' deductions.
            calcResult.result -= (subVol.interXGVol + subVol.interSBJCVol + subVol.interTXJCVol + subVol.interJCLVol + subVol.interZDVol +
                subVol.interDLJCVol + subVol.interMTJVol + subVol.interZMVol + subVol.interPoleVol + subVol.interTWallVol + subVol.interHJDVol + subVol.interBJYVol +
                subVol.interGirderVol + subVol.interBoardVol + subVol.interJSJVol + subVol.interDGVol + subVol.interHoleVol) / 1000 / 1000 / 1000

        End If
        ' Runs for both the fast path and the solid path; the early return at 227 makes its own
        ' call.
        GetDedectionsCheckContent(curEle, colTempParam, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
End Class
