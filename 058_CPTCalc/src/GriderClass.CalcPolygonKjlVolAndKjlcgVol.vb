' Two private routines of GriderClass compute a girder-type element's net volume into a
' CalcResult, building a readable formula alongside the number. Each one first turns the rule
' texts in arrRule into element collections on a GirderVolInterELem, plus three wall flags. It
' then asks GetPolygonGirderIntersectVol1 for the volumes to deduct, switching to
' GetPolygonGirderIntersectVol2 when asked to. Next it works out a gross volume from the
' end-section areas and length, or from the solid volume v, and subtracts the deductions. Both
' routines read class state: curEle, the col* collections, IsCantilevelred and IsMouldOfArea. The
' second routine also scales the result by a block height.
Imports Autodesk.Revit.DB
Imports BaseControlLib
Imports CPTCalc.LeveldownClass
Imports ElevationLib
Imports CptLib

Partial Public Class GriderClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Fills calcResult by reference. When IsAnGirder is True, formula and result keep whatever the
    ''' caller put there, and only the final check step touches calcResult.
    ''' </summary>
    Private Sub CalcPolygonKjlVol(ByVal v As Double, ByVal leftSideArea As Double, ByVal rightSideArea As Double,
                                  ByVal girderLength As Double,
                                  ByVal IsAnGirder As Boolean, ByVal zcHeight As Double,
                                  ByVal arrRule As ArrayList,
                                  ByVal colCrossGirder1 As Collection,
                                  ByRef calcResult As CalcResult, ByVal countItem As String)

        ' Each field is set only when its rule text is in arrRule. Fields for absent rules keep
        ' whatever the GirderVolInterELem constructor gives them.
        Dim girderInterELem As New GirderVolInterELem
        ' Starts empty and is passed to the intersect-volume calls and then to
        ' GetDedectionsCheckContent, so anything those calls add reaches the check step.
        Dim thinOpeningEles As New Collection
        ' Three different rules set these three flags, but all three load the same colTwall into
        ' colInterTWall. The flags, not the collection, carry the difference to the volume calls,
        ' and any combination of them can be True.
        Dim IsTwallCanMinus As Boolean = False
        Dim IsAllTwall As Boolean = False
        Dim IsFirstTWall As Boolean = False
        ' A Nothing or empty arrRule skips every rule check, so girderInterELem stays as
        ' constructed and all three flags stay False.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then

            If arrRule.Contains("构件本身扣除极其下翻板中的柱帽") Then girderInterELem.colInterPole = colKQZ
            ' Unlike its neighbours, this collection is narrowed to elements that intersect curEle
            ' through FilterIntersectElement before it is stored. Most other kinds here are
            ' assigned whole.
            If arrRule.Contains("构件本身扣除极其下翻板中的刚性基础") Then girderInterELem.colInterXG = FilterIntersectElement(curEle, colXG, True)
            If arrRule.Contains("构件本身扣除极其下翻板中的构造柱") Then girderInterELem.colInterZM = colZM

            If arrRule.Contains("构件本身扣除极其下翻板中的砖墙") Then
                girderInterELem.colInterTWall = colTwall
                IsTwallCanMinus = True
            End If
            If arrRule.Contains("构件本身扣除极其下翻板中的烟道") OrElse arrRule.Contains("构件本身扣除极其下翻板中的通风道") Then
                girderInterELem.colInterTWall = colTwall
                IsAllTwall = True
            End If

            If arrRule.Contains("构件本身扣除极其下翻板中的空心砌块墙") Then
                girderInterELem.colInterTWall = colTwall
                IsFirstTWall = True
            End If
            If arrRule.Contains("构件本身扣除极其下翻板中的砂加气平板") Then girderInterELem.colInterGirder = colCrossGirder1
            If arrRule.Contains("构件本身扣除极其下翻板中的板") Then girderInterELem.colInterBoard = colFloor
            If arrRule.Contains("构件本身扣除极其下翻板中的后浇带") Then girderInterELem.colInterHJD = colHJD

            If arrRule.Contains("构件本身扣除极其下翻板中的条砖墙体") Then girderInterELem.colInterTYTG = colTYTG

            If arrRule.Contains("构件本身扣除极其下翻板中的接驳件") Then
            End If

            If arrRule.Contains("构件本身扣除极其下翻板中的门套") Then girderInterELem.colInterMTJ = colMtj

            If arrRule.Contains("构件本身扣除极其下翻板中的装饰线条") OrElse
                arrRule.Contains("构件本身扣除极其下翻板中的成品窗套") Then girderInterELem.colInterDLJC = colDLJC

            If arrRule.Contains("构件本身扣除极其下翻板中的加固件") Then girderInterELem.colInterJSJ = colJSJ

            If arrRule.Contains("构件本身扣除极其下翻板中的结构柱") Then girderInterELem.colInterJCL = colJCL

            If arrRule.Contains("构件本身扣除极其下翻板中的填心砖") OrElse
               arrRule.Contains("构件本身扣除极其下翻板中的填心墙") Then girderInterELem.colInterTXJC = colTXJC

            If arrRule.Contains("构件本身扣除极其下翻板中的石膏板墙") Then girderInterELem.colInterSBJC = colSBJC

            If arrRule.Contains("构件本身扣除极其下翻板-扣除圆柱钢筋") Then girderInterELem.colInterYZZ = colYZZ
            If arrRule.Contains("构件本身扣除极其下翻板-扣除钢筋") Then girderInterELem.colInterYZL = colYZL
            ' These rebar rules fill colInterYZQ through CopyCollection instead of assigning a
            ' collection reference as the other rules do.
            If arrRule.Contains("构件本身扣除极其下翻板-扣除圆弧筋") Then CopyCollection(colYZQ, girderInterELem.colInterYZQ)

            If arrRule.Contains("构件本身扣除极其下翻板-扣除弯筋") Then CopyCollection(colYZNEQ, girderInterELem.colInterYZQ)
            If arrRule.Contains("构件本身扣除极其下翻板-扣除网片筋") Then girderInterELem.colInterYZB = colYZB
            If arrRule.Contains("构件本身扣除极其下翻板-扣除异形筋") Then girderInterELem.colInterYZYTB = colYZYTB
            If arrRule.Contains("构件本身扣除极其下翻板-扣除直形筋") Then girderInterELem.colInterYZKTB = colYZKTB
            If arrRule.Contains("构件本身扣除极其下翻板-扣除拉筋") Then girderInterELem.colInterYZLT = colYZLT

        End If

        Dim IsFindSelfXG As Boolean = False
        ' Vol1 always runs first, with IsFindSelfXG starting False. If the flag comes back True,
        ' Vol1's result is discarded and Vol2 recomputes it from the same inputs and the same
        ' thinOpeningEles collection.
        Dim girderVolInfo As GirderVolInfo = GetPolygonGirderIntersectVol1(curEle, IsTwallCanMinus, IsAllTwall, IsFirstTWall,
                                                                           girderInterELem, thinOpeningEles, countItem, IsFindSelfXG)
        If IsFindSelfXG Then
            ''根据规则自己查找门窗和墙的扣减关系。
            girderVolInfo = GetPolygonGirderIntersectVol2(curEle, IsTwallCanMinus, IsAllTwall, IsFirstTWall,
                                                                          girderInterELem, thinOpeningEles, countItem)
        End If

        ' Gross volume and deductions are computed only for this case. Every branch below first
        ' divides lengths by 1000, areas by 1000 twice and volumes by 1000 three times before
        ' writing the formula.
        If Not IsAnGirder Then
            If IsCantilevelred OrElse IsMouldOfArea Then
                ' IsFrustum picks the averaged-end-area formula or the solid volume v. For
                ' example, left 200000, right 300000 and length 4000 give (0.2+0.3)/2*4 in the
                ' formula and 250000*4000/1e9 = 1.0 as the result.
                If IsFrustum(v, leftSideArea, rightSideArea, girderLength) Then
                    calcResult.formula = "(" & CTDbl(leftSideArea / 1000 / 1000) & "+" &
                        CTDbl(rightSideArea / 1000 / 1000) & ")/2*" & CTDbl(girderLength / 1000)
                    calcResult.result = (leftSideArea + rightSideArea) / 2 * girderLength / 1000 / 1000 / 1000
                Else
                    calcResult.formula = "" & CTDbl(v / 1000 / 1000 / 1000)
                    calcResult.result = v / 1000 / 1000 / 1000
                End If
            Else
                ' Prism case: only the left section area is used. For example, area 200000 and
                ' length 5000 give 0.2*5 and a result of 1.0.
                calcResult.formula = "" & CTDbl(leftSideArea / 1000 / 1000) & "*" & CTDbl(girderLength / 1000)
                calcResult.result = leftSideArea * girderLength / 1000 / 1000 / 1000
            End If

            ' A zero left area overrides whichever branch ran above and falls back to v. For
            ' example, v = 1500000000 gives 1.5.
            If leftSideArea = 0 Then
                calcResult.formula = "" & CTDbl(v / 1000 / 1000 / 1000)
                calcResult.result = v / 1000 / 1000 / 1000
            End If
            ' Every deduction is appended to the formula even when it is zero, each converted by
            ' 1000 three times, so the text always carries all entries in this fixed order.
            calcResult.formula &= "-构件本身扣圆柱筋" & CTDbl(girderVolInfo.interYZZVol / 1000 / 1000 / 1000) &
                "-构件本身扣钢筋" & CTDbl(girderVolInfo.interYZLVol / 1000 / 1000 / 1000) &
                "-构件本身扣圆弧筋" & CTDbl(girderVolInfo.interYZQVol / 1000 / 1000 / 1000) &
                "-构件本身扣弯筋" & CTDbl(girderVolInfo.InterYZNEQVol / 1000 / 1000 / 1000) &
                "-构件本身扣网片筋" & CTDbl(girderVolInfo.interYZBVol / 1000 / 1000 / 1000) &
                "-构件本身扣异形筋" & CTDbl(girderVolInfo.interYZYTBVol / 1000 / 1000 / 1000) &
                "-构件本身扣直形筋" & CTDbl(girderVolInfo.interYZKTBVol / 1000 / 1000 / 1000) &
                "-构件本身扣拉筋" & CTDbl(girderVolInfo.interYZLTVol / 1000 / 1000 / 1000) &
                "" & CTDbl(girderVolInfo.interXGVol / 1000 / 1000 / 1000) &
                "" & CTDbl(girderVolInfo.interMTJVol / 1000 / 1000 / 1000) &
                "" & CTDbl(girderVolInfo.interDLJCVol / 1000 / 1000 / 1000) &
                "" & CTDbl(girderVolInfo.interJSJVol / 1000 / 1000 / 1000) &
                "" & CTDbl(girderVolInfo.interJCLVol / 1000 / 1000 / 1000) &
                "" & CTDbl(girderVolInfo.interTXJCVol / 1000 / 1000 / 1000) &
                "" & CTDbl(girderVolInfo.interSBJCVol / 1000 / 1000 / 1000) &
                "" & CTDbl(girderVolInfo.interZMVol / 1000 / 1000 / 1000) &
                "-构件本身扣柱帽" & CTDbl(girderVolInfo.interPoleVol / 1000 / 1000 / 1000) &
                "-构件本身扣柱帽下翻" & CTDbl(girderVolInfo.interHJDVol / 1000 / 1000 / 1000) &
                "-构件本身扣梁板" & CTDbl(girderVolInfo.interGirderVol / 1000 / 1000 / 1000) &
                "-构件本身扣砖墙" & CTDbl(girderVolInfo.interTWallVol / 1000 / 1000 / 1000) &
                "-构件本身扣板" & CTDbl(girderVolInfo.interBoardVol / 1000 / 1000 / 1000) &
                "-构件本身扣条砖墙体" & CTDbl(girderVolInfo.interTYTGVol / 1000 / 1000 / 1000)

            ' Subtracts the same 22 volumes that the formula lists, summed first and converted
            ' once. For example, a gross result of 1.0 with deductions totalling 50000000 gives
            ' 0.95. Nothing clamps the result, so deductions larger than the gross volume leave it
            ' negative.
            calcResult.result -= (girderVolInfo.interYZZVol + girderVolInfo.interYZLVol +
                                 girderVolInfo.interYZQVol +
                                 girderVolInfo.InterYZNEQVol +
                                 girderVolInfo.interYZBVol +
                                 girderVolInfo.interYZYTBVol +
                                 girderVolInfo.interYZKTBVol +
                                 girderVolInfo.interYZLTVol +
                                 girderVolInfo.interXGVol +
                                 girderVolInfo.interMTJVol +
                                 girderVolInfo.interDLJCVol +
                                 girderVolInfo.interJSJVol +
                                 girderVolInfo.interJCLVol +
                                 girderVolInfo.interTXJCVol +
                                 girderVolInfo.interSBJCVol +
                                 girderVolInfo.interZMVol +
                                 girderVolInfo.interPoleVol +
                                 girderVolInfo.interHJDVol +
                                 girderVolInfo.interTWallVol +
                                 girderVolInfo.interGirderVol +
                                 girderVolInfo.interBoardVol +
                                 girderVolInfo.interTYTGVol) _
                                  / 1000 / 1000 / 1000
        End If
        ' Runs whatever IsAnGirder is, after the result is final, so the check sees the net value.
        GetDedectionsCheckContent(curEle, thinOpeningEles, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    ''' Variant of CalcPolygonKjlVol. It always computes the gross volume, narrows more deduction
    ''' collections to elements intersecting curEle, and then scales the net result by the block
    ''' height from GetAddfloor when the split mode is empty.
    ''' </summary>
    Private Sub CalcPolygonKjlcgVol(ByVal v As Double, ByVal leftSideArea As Double, ByVal rightSideArea As Double,
                                    ByVal girderLength As Double,
                     ByVal IsAnGirder As Boolean, ByVal zcHeight As Double, ByVal arrRule As ArrayList,
                                    ByVal colCrossGirder1 As Collection,
                    ByVal cgAddFloorMethod As CalcMethod, ByVal cgSplitMethod As CalcMethod,
                     ByRef calcResult As CalcResult, ByVal countItem As String, ByVal characteristic As String)
        ' Same per-rule collection holder as in CalcPolygonKjlVol. Its fields are set only for
        ' rule texts present in arrRule.
        Dim girderInterELem As New GirderVolInterELem
        ' Shared with both intersect-volume calls and the final check step, in that order.
        Dim thinOpeningEles As New Collection
        ' As in CalcPolygonKjlVol, three rules load the same colTwall and differ only in which
        ' flag they raise for the volume calls.
        Dim IsTwallCanMinus As Boolean = False
        Dim IsAllTwall As Boolean = False
        Dim IsFirstTWall As Boolean = False
        ' With no rules, nothing is collected and the volume calls receive an unfilled holder and
        ' three False flags.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("构件本身扣除极其下翻板中的柱帽") Then girderInterELem.colInterPole = colKQZ
            ' Filtered against curEle, as in the other routine.
            If arrRule.Contains("构件本身扣除极其下翻板中的刚性基础") Then girderInterELem.colInterXG = FilterIntersectElement(curEle, colXG, True)
            If arrRule.Contains("构件本身扣除极其下翻板中的构造柱") Then girderInterELem.colInterZM = colZM

            If arrRule.Contains("构件本身扣除极其下翻板中的砖墙") Then
                girderInterELem.colInterTWall = colTwall
                IsTwallCanMinus = True
            End If
            If arrRule.Contains("构件本身扣除极其下翻板中的烟道") OrElse arrRule.Contains("构件本身扣除极其下翻板中的通风道") Then
                girderInterELem.colInterTWall = colTwall
                IsAllTwall = True
            End If

            If arrRule.Contains("构件本身扣除极其下翻板中的空心砌块墙") Then
                girderInterELem.colInterTWall = colTwall
                IsFirstTWall = True
            End If
            ' These six kinds are filtered against curEle here, whereas CalcPolygonKjlVol assigns
            ' the same collections whole.
            If arrRule.Contains("构件本身扣除极其下翻板中的门套") Then girderInterELem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
            If arrRule.Contains("构件本身扣除极其下翻板中的装饰线条") OrElse arrRule.Contains("构件本身扣除极其下翻板中的成品窗套") Then girderInterELem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
            If arrRule.Contains("构件本身扣除极其下翻板中的加固件") Then girderInterELem.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
            If arrRule.Contains("构件本身扣除极其下翻板中的结构柱") Then girderInterELem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
            If arrRule.Contains("构件本身扣除极其下翻板中的填心砖") OrElse arrRule.Contains("构件本身扣除极其下翻板中的填心墙") Then girderInterELem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
            If arrRule.Contains("构件本身扣除极其下翻板中的石膏板墙") Then girderInterELem.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
            If arrRule.Contains("构件本身扣除极其下翻板中的砂加气平板") Then girderInterELem.colInterGirder = colCrossGirder1
            If arrRule.Contains("构件本身扣除极其下翻板中的板") Then girderInterELem.colInterBoard = colFloor
            If arrRule.Contains("构件本身扣除极其下翻板中的后浇带") Then girderInterELem.colInterHJD = colHJD
            If arrRule.Contains("构件本身扣除极其下翻板中的条砖墙体") Then girderInterELem.colInterTYTG = colTYTG

            If arrRule.Contains("构件本身扣除极其下翻板中的接驳件") Then
            End If

            If arrRule.Contains("构件本身扣除极其下翻板-扣除圆柱钢筋") Then girderInterELem.colInterYZZ = colYZZ
            If arrRule.Contains("构件本身扣除极其下翻板-扣除钢筋") Then girderInterELem.colInterYZL = colYZL
            ' Both of these rules fill colInterYZQ through CopyCollection rather than by reference
            ' assignment.
            If arrRule.Contains("构件本身扣除极其下翻板-扣除圆弧筋") Then CopyCollection(colYZQ, girderInterELem.colInterYZQ)
            If arrRule.Contains("构件本身扣除极其下翻板-扣除弯筋") Then CopyCollection(colYZNEQ, girderInterELem.colInterYZQ)
            If arrRule.Contains("构件本身扣除极其下翻板-扣除网片筋") Then girderInterELem.colInterYZB = colYZB
            If arrRule.Contains("构件本身扣除极其下翻板-扣除异形筋") Then girderInterELem.colInterYZYTB = colYZYTB
            If arrRule.Contains("构件本身扣除极其下翻板-扣除直形筋") Then girderInterELem.colInterYZKTB = colYZKTB
            If arrRule.Contains("构件本身扣除极其下翻板-扣除拉筋") Then girderInterELem.colInterYZLT = colYZLT

        End If
        Dim IsFindSelfXG As Boolean = False
        ' Vol1 first. A True IsFindSelfXG makes Vol2 replace its result, using the same flags,
        ' holder and thinOpeningEles.
        Dim girderVolInfo As GirderVolInfo = GetPolygonGirderIntersectVol1(curEle, IsTwallCanMinus, IsAllTwall, IsFirstTWall,
                                                                           girderInterELem, thinOpeningEles, countItem, IsFindSelfXG)
        If IsFindSelfXG Then
            ''根据规则自己查找门窗和墙的扣减关系。
            girderVolInfo = GetPolygonGirderIntersectVol2(curEle, IsTwallCanMinus, IsAllTwall, IsFirstTWall,
                                                                          girderInterELem, thinOpeningEles, countItem)
        End If

        ' No IsAnGirder test here, so the gross volume is always computed. The branching matches
        ' CalcPolygonKjlVol: frustum average, solid volume, or left area times length.
        If IsCantilevelred OrElse IsMouldOfArea Then
            If IsFrustum(v, leftSideArea, rightSideArea, girderLength) Then
                calcResult.formula = "(" & CTDbl(leftSideArea / 1000 / 1000) & "+" &
                                     CTDbl(rightSideArea / 1000 / 1000) & ")/2*" & CTDbl(girderLength / 1000)
                calcResult.result = (leftSideArea + rightSideArea) / 2 * girderLength / 1000 / 1000 / 1000
            Else
                calcResult.formula = "" & CTDbl(v / 1000 / 1000 / 1000)
                calcResult.result = v / 1000 / 1000 / 1000
            End If
        Else
            calcResult.formula = "" & CTDbl(leftSideArea / 1000 / 1000) & "*" & CTDbl(girderLength / 1000)
            calcResult.result = leftSideArea * girderLength / 1000 / 1000 / 1000
        End If

        ' A zero left area again forces the solid volume v to be used.
        If leftSideArea = 0 Then
            calcResult.formula = "" & CTDbl(v / 1000 / 1000 / 1000)
            calcResult.result = v / 1000 / 1000 / 1000
        End If
        ' The formula text lists all 22 deduction volumes, in a slightly different order from
        ' CalcPolygonKjlVol. Only the text depends on that order.
        calcResult.formula &= "-构件本身扣圆柱筋" & CTDbl(girderVolInfo.interYZZVol / 1000 / 1000 / 1000) &
           "-构件本身扣钢筋" & CTDbl(girderVolInfo.interYZLVol / 1000 / 1000 / 1000) &
           "-构件本身扣圆弧筋" & CTDbl(girderVolInfo.interYZQVol / 1000 / 1000 / 1000) &
           "-构件本身扣弯筋" & CTDbl(girderVolInfo.InterYZNEQVol / 1000 / 1000 / 1000) &
           "-构件本身扣网片筋" & CTDbl(girderVolInfo.interYZBVol / 1000 / 1000 / 1000) &
           "-构件本身扣异形筋" & CTDbl(girderVolInfo.interYZYTBVol / 1000 / 1000 / 1000) &
           "-构件本身扣直形筋" & CTDbl(girderVolInfo.interYZKTBVol / 1000 / 1000 / 1000) &
           "-构件本身扣拉筋" & CTDbl(girderVolInfo.interYZLTVol / 1000 / 1000 / 1000) &
           "" & CTDbl(girderVolInfo.interXGVol / 1000 / 1000 / 1000) &
           "" & CTDbl(girderVolInfo.interZMVol / 1000 / 1000 / 1000) &
           "-构件本身扣柱帽" & CTDbl(girderVolInfo.interPoleVol / 1000 / 1000 / 1000) &
           "" & CTDbl(girderVolInfo.interDLJCVol / 1000 / 1000 / 1000) &
           "" & CTDbl(girderVolInfo.interJSJVol / 1000 / 1000 / 1000) &
           "" & CTDbl(girderVolInfo.interMTJVol / 1000 / 1000 / 1000) &
           "" & CTDbl(girderVolInfo.interJCLVol / 1000 / 1000 / 1000) &
           "" & CTDbl(girderVolInfo.interTXJCVol / 1000 / 1000 / 1000) &
           "" & CTDbl(girderVolInfo.interSBJCVol / 1000 / 1000 / 1000) &
           "-构件本身扣柱帽下翻" & CTDbl(girderVolInfo.interHJDVol / 1000 / 1000 / 1000) &
           "-构件本身扣梁板" & CTDbl(girderVolInfo.interGirderVol / 1000 / 1000 / 1000) &
           "-构件本身扣砖墙" & CTDbl(girderVolInfo.interTWallVol / 1000 / 1000 / 1000) &
           "-构件本身扣板" & CTDbl(girderVolInfo.interBoardVol / 1000 / 1000 / 1000) &
           "-构件本身扣条砖墙体" & CTDbl(girderVolInfo.interTYTGVol / 1000 / 1000 / 1000)

        ' The same 22 volumes are summed and subtracted once after conversion. Addition order does
        ' not change the total apart from rounding.
        calcResult.result -= (girderVolInfo.interYZZVol + girderVolInfo.interYZLVol +
                             girderVolInfo.interYZQVol +
                             girderVolInfo.InterYZNEQVol +
                             girderVolInfo.interYZBVol +
                             girderVolInfo.interYZYTBVol +
                             girderVolInfo.interYZKTBVol +
                             girderVolInfo.interYZLTVol +
                             girderVolInfo.interXGVol +
                             girderVolInfo.interZMVol +
                             girderVolInfo.interPoleVol +
                             girderVolInfo.interHJDVol +
                             girderVolInfo.interTWallVol +
                             girderVolInfo.interGirderVol +
                             girderVolInfo.interBoardVol +
                             girderVolInfo.interTYTGVol +
                             girderVolInfo.interDLJCVol +
                             girderVolInfo.interJSJVol +
                             girderVolInfo.interMTJVol +
                             girderVolInfo.interJCLVol +
                             girderVolInfo.interTXJCVol +
                             girderVolInfo.interSBJCVol) _
                             / 1000 / 1000 / 1000

        ' Starts at 0. The only code below that can change it is the GetAddfloor call, which runs
        ' only when ZJCCondition is positive.
        Dim zjbdxhcc As Integer = 0
        If ZJCCondition > 0 Then
            ' Appends GetAddfloor's text and "厚" to the existing remark. The returned value and
            ' zjbdxhcc depend on zcHeight, CGCondition, ZJCCondition and the add-floor mode.
            calcResult.remark &= GetAddfloor(zcHeight, CGCondition, ZJCCondition, cgAddFloorMethod.mode, zjbdxhcc) & "厚"
            ' Replaces calcResult.characteristic with the passed characteristic followed by the
            ' block height in millimetres.
            calcResult.characteristic = characteristic & "，砌块高度" & zjbdxhcc & "mm"
        End If

        ' With an empty split mode, the whole formula is wrapped in brackets and the result is
        ' scaled. For example, zjbdxhcc = 200 turns a net 0.95 into 190 and the formula into
        ' "(...)*200".
        If cgSplitMethod.mode = "" Then
            calcResult.formula = "(" & calcResult.formula & ")*" & CStr(zjbdxhcc)
            calcResult.result *= zjbdxhcc
        End If
        ' Runs last, so the check content sees the scaled result and any remark and characteristic
        ' set above.
        GetDedectionsCheckContent(curEle, thinOpeningEles, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

End Class
