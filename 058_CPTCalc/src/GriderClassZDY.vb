' Computes the volume of the current girder element for a quantity calculation and writes both a
' readable formula string and a numeric result into calcResult. The rule list decides which
' neighbouring element collections are attached to a GirderVolInterELem holder, and whether any of
' them switches the calculation to the polygon-intersection route. That route subtracts
' per-category intersection volumes from the incoming calcgirderTJ. The other route chains several
' deduction helpers and rebuilds the volume from width, height and a reduced length. Either way
' the figure is capped at girderTJ, and GetDedectionsCheckContent runs last with the
' colinterRemove collection that every helper received.
Imports Autodesk.Revit.DB
Imports CADLib
Imports CptLib
Imports ElevationLib

Partial Public Class GriderClass
    Inherits BaseGraphy


#Region "字段"

#End Region

#Region "属性"

#End Region

#Region ""

    ''' <summary>
    ''' When isAnGirder is True, only the final check runs, and calcResult and calcgirderTJ are left
    ''' as passed in. calcgirderTJ is both input and output: the polygon route subtracts from its
    ''' incoming value, while the other route overwrites it. girderAreaGraphy, xs, colFloor1,
    ''' colFloor2 and colEndCrossWall reach only the second route, and formu is used only when the
    ''' cap at girderTJ applies.
    ''' </summary>
    Private Sub CalcKjlLtVol(ByVal girderAreaGraphy As GraphicsBlock, ByVal girderTJ As Double, ByVal formu As String, ByVal xs As Double, ByVal isAnGirder As Boolean, ByVal arrRule As ArrayList, ByVal colCrossGirder1 As Collection, ByVal colFloor1 As Collection, ByVal colFloor2 As Collection, ByVal colEndCrossWall As Collection, ByVal colParallelGirderParam As Collection, ByVal colTYTGParam As Collection, ByRef calcResult As CalcResult, ByRef calcgirderTJ As Double, ByVal countItem As String)

        ' This collection is created outside the isAnGirder test, so GetDedectionsCheckContent
        ' always receives a collection. It is passed to each deduction helper along the way.
        Dim colinterRemove As New Collection

        If isAnGirder = False Then


            Dim girderInterResult3 As GirderVolInfo

            Dim girderVolInterELem As New GirderVolInterELem

            Dim colFloor11 As New Collection
            Dim colFloor22 As New Collection


            ' isFUR picks the route at the If further down. It turns True only when one of the
            ' rules that set it finds at least one element.
            Dim isFUR As Boolean = False
            ' colyzcllt, colyzztlt and colyzyylt stay Nothing unless the 砼梁 or 砼梯梯段 rule fills
            ' them, and are handed to the second-route helpers as Nothing otherwise.
            Dim colyzcllt As Collection = Nothing
            Dim colyzztlt As Collection = Nothing
            Dim colyzyylt As Collection = Nothing

            ' This flag gates whether the incoming calcgirderTJ is subtracted again as a check
            ' item in the second route. It is False here, so that subtraction is zero.
            Dim isCalcTJ As Boolean = False

            ' These three flags go to both the intersection helpers and the wall-deduction helper.
            ' Every rule that sets one of them points colInterTWall at the same colTwall, so only
            ' the flags tell the helpers which wall rule was chosen.
            Dim bInterTWall As Boolean = False
            Dim bInterGirder As Boolean = False
            Dim bInterHJD As Boolean = False

            ' A missing or empty rule list leaves every collection unset and isFUR False, so the
            ' second route runs with nothing attached.
            If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then

                If arrRule.Contains("砼墙柱") Then
                    girderVolInterELem.colInterPole = colKQZ

                    ' Counts slanted columns in colKQZ. Only a Revit FamilyInstance reports
                    ' IsSlantedColumn, so other element types are skipped. One slanted column is
                    ' enough to force the polygon route, while upright columns still reach the
                    ' second route through colInterPole.
                    Dim cntAn As Double = 0
                    For Each eleQiao As Autodesk.Revit.DB.Element In colKQZ
                        If TypeOf eleQiao Is Autodesk.Revit.DB.FamilyInstance Then
                            Dim familyInsta As Autodesk.Revit.DB.FamilyInstance = CType(eleQiao, Autodesk.Revit.DB.FamilyInstance)
                            If familyInsta.IsSlantedColumn = True Then
                                cntAn = cntAn + 1
                            End If
                        End If
                    Next
                    If cntAn > 0 Then
                        isFUR = True
                    End If

                End If
                If arrRule.Contains("吊筋") Then
                    ' Keeps only the colXG elements that FilterIntersectElement returns for
                    ' curEle, and a non-empty result forces the polygon route. The filtered
                    ' categories further down follow the same pattern.
                    girderVolInterELem.colInterXG = FilterIntersectElement(curEle, colXG, True)
                    If girderVolInterELem.colInterXG IsNot Nothing AndAlso girderVolInterELem.colInterXG.Count > 0 Then
                        isFUR = True
                    End If
                End If
                If arrRule.Contains("桩帽") Then
                    girderVolInterELem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                    If girderVolInterELem.colInterZM IsNot Nothing AndAlso girderVolInterELem.colInterZM.Count > 0 Then
                        isFUR = True
                    End If
                End If
                If arrRule.Contains("砌筑墙体") Then
                    girderVolInterELem.colInterTWall = colTwall
                    bInterTWall = True
                End If
                ' Both 剪力墙 and 承重墙 raise bInterGirder; 承重墙 also raises bInterHJD further down.
                If arrRule.Contains("剪力墙") OrElse arrRule.Contains("承重墙") Then
                    girderVolInterELem.colInterTWall = colTwall
                    bInterGirder = True
                End If
                If arrRule.Contains("膨胀止水条") Then
                    girderVolInterELem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                    If girderVolInterELem.colInterMTJ IsNot Nothing AndAlso girderVolInterELem.colInterMTJ.Count > 0 Then
                        isFUR = True
                    End If
                End If
                If arrRule.Contains("导墙/导台") OrElse arrRule.Contains("导台") Then
                    girderVolInterELem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                    If girderVolInterELem.colInterDLJC IsNot Nothing AndAlso girderVolInterELem.colInterDLJC.Count > 0 Then
                        isFUR = True
                    End If
                End If
                If arrRule.Contains("集水井") Then
                    girderVolInterELem.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
                    If girderVolInterELem.colInterJSJ IsNot Nothing AndAlso girderVolInterELem.colInterJSJ.Count > 0 Then
                        isFUR = True
                    End If
                End If
                If arrRule.Contains("降板处") Then
                    girderVolInterELem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                    If girderVolInterELem.colInterJCL IsNot Nothing AndAlso girderVolInterELem.colInterJCL.Count > 0 Then
                        isFUR = True
                    End If
                End If
                ' 剪力墙 matches here as well, so that one rule both attaches colTwall above and
                ' filters colTXJC.
                If arrRule.Contains("剪力墙") OrElse arrRule.Contains("地下室挡墙底部加深") Then
                    girderVolInterELem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                    If girderVolInterELem.colInterTXJC IsNot Nothing AndAlso girderVolInterELem.colInterTXJC.Count > 0 Then
                        isFUR = True
                    End If
                End If
                If arrRule.Contains("集水坑") Then
                    girderVolInterELem.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                    If girderVolInterELem.colInterSBJC IsNot Nothing AndAlso girderVolInterELem.colInterSBJC.Count > 0 Then
                        isFUR = True
                    End If
                End If
                If arrRule.Contains("承重墙") Then
                    girderVolInterELem.colInterTWall = colTwall
                    bInterHJD = True
                End If
                ' The 砼梁 rule also supplies the parallel-girder parameters and colGirder, which
                ' the second route hands to GetGirderVolumeBoardAreaByEntity and
                ' GetCrossGirderLength. Without this rule those arguments are Nothing.
                If arrRule.Contains("砼梁") Then
                    girderVolInterELem.colInterGirder = colCrossGirder1
                    colyzztlt = colParallelGirderParam
                    colyzcllt = colGirder
                End If
                ' colFloor11 and colFloor22 start as empty Collections rather than Nothing, so
                ' without this rule the second route still receives empty floor lists.
                If arrRule.Contains("现浇板") Then
                    girderVolInterELem.colInterBoard = colFloor
                    colFloor11 = colFloor1
                    colFloor22 = colFloor2
                End If
                If arrRule.Contains("预制板") Then
                    girderVolInterELem.colInterHJD = colHJD
                End If

                If arrRule.Contains("砼梯梯段") Then
                    colyzyylt = colTYTGParam
                    girderVolInterELem.colInterTYTG = colTYTG
                End If
                If arrRule.Contains("梯柱") Then
                    girderVolInterELem.colInterYZZ = colYZZ
                End If
                If arrRule.Contains("砼梯梁") Then
                    girderVolInterELem.colInterYZL = colYZL
                End If
                ' 休息平台板 and 砼楼梯 both copy into colInterYZQ, so choosing both puts two source
                ' collections into the one target.
                If arrRule.Contains("休息平台板") Then
                    CopyCollection(colYZQ, girderVolInterELem.colInterYZQ)
                End If
                If arrRule.Contains("砼楼梯") Then
                    CopyCollection(colYZNEQ, girderVolInterELem.colInterYZQ)
                End If
                If arrRule.Contains("梯板") Then
                    girderVolInterELem.colInterYZB = colYZB
                End If
                ' Unlike the stair rules above, which only attach their collections, these last
                ' three force the polygon route whenever their collection holds any element.
                If arrRule.Contains("三角形梯板") Then
                    girderVolInterELem.colInterYZYTB = colYZYTB
                    If girderVolInterELem.colInterYZYTB IsNot Nothing AndAlso girderVolInterELem.colInterYZYTB.Count > 0 Then
                        isFUR = True
                    End If
                End If
                If arrRule.Contains("扣除砼楼梯") Then
                    girderVolInterELem.colInterYZKTB = colYZKTB
                    If girderVolInterELem.colInterYZKTB IsNot Nothing AndAlso girderVolInterELem.colInterYZKTB.Count > 0 Then
                        isFUR = True
                    End If
                End If
                If arrRule.Contains("转角梯段") Then
                    girderVolInterELem.colInterYZLT = colYZLT
                    If girderVolInterELem.colInterYZLT IsNot Nothing AndAlso girderVolInterELem.colInterYZLT.Count > 0 Then
                        isFUR = True
                    End If
                End If
            End If

            If isFUR = True Then

                '2018-02-06修改
                Dim isRecalc As Boolean = False
                ' When isRecalc is True after the first pass, GetPolygonGirderIntersectVol2 runs
                ' with the same inputs and its result replaces the first.
                girderInterResult3 = GetPolygonGirderIntersectVol1(curEle, bInterTWall, bInterGirder, bInterHJD, girderVolInterELem, colinterRemove, countItem, isRecalc)
                If isRecalc Then
                    girderInterResult3 = GetPolygonGirderIntersectVol2(curEle, bInterTWall, bInterGirder, bInterHJD, girderVolInterELem, colinterRemove, countItem)
                End If

                '获得总体积
                calcResult.formula = "梁截面=" & CTDbl(width / 1000) & "*" & CTDbl(height / 1000) & "*" & CTDbl(length / 1000)
                ' Gross section volume with each dimension divided by 1000: width 300, height 600
                ' and length 5000 give 0.3*0.6*5 = 0.9. This value is replaced by calcgirderTJ at
                ' the end of the method, so it never survives as the result.
                calcResult.result = width / 1000 * (height / 1000) * (length / 1000)

                ' Every intersection volume is divided by 1000 three times, putting it in the same
                ' units as the gross volume so that each term reads as a deduction from it.
                calcResult.formula = calcResult.formula & ";" & _
                             "梯柱面积= " & CTDbl(girderInterResult3.interYZZVol / 1000 / 1000 / 1000) & "*梯梁宽*板厚-" & _
                             "梯梁梯梁面积=" & CTDbl(girderInterResult3.interYZLVol / 1000 / 1000 / 1000) & "*梯梁宽*板厚-" & _
                             "休息平台面积=" & CTDbl(girderInterResult3.interYZQVol / 1000 / 1000 / 1000) & "*梯梁宽*板厚-" & _
                             "楼梯面积=" & CTDbl(girderInterResult3.InterYZNEQVol / 1000 / 1000 / 1000) & "*梯梁宽*板厚-" & _
                             "梯板面积=" & CTDbl(girderInterResult3.interYZBVol / 1000 / 1000 / 1000) & "*梯梁宽*板厚-" & _
                             "三角形梯板面积=" & CTDbl(girderInterResult3.interYZYTBVol / 1000 / 1000 / 1000) & "*梯梁宽*板厚-" & _
                             "扣除梯板面积=" & CTDbl(girderInterResult3.interYZKTBVol / 1000 / 1000 / 1000) & "*梯梁宽*板厚-" & _
                             "转角梯段面积=" & CTDbl(girderInterResult3.interYZLTVol / 1000 / 1000 / 1000) & "*梯梁宽*板厚-" & _
                             "吊筋=" & CTDbl(girderInterResult3.interXGVol / 1000 / 1000 / 1000) & "*梯梁宽*板厚-" & _
                             "桩帽=" & CTDbl(girderInterResult3.interZMVol / 1000 / 1000 / 1000) & "*梯梁宽*板厚-" & _
                             "地梁/基础=" & CTDbl(girderInterResult3.interDLJCVol / 1000 / 1000 / 1000) & "*梯梁宽*板厚-" & _
                             "集水井=" & CTDbl(girderInterResult3.interJSJVol / 1000 / 1000 / 1000) & "*梯梁宽*板厚-" & _
                             "膨胀止水条=" & CTDbl(girderInterResult3.interMTJVol / 1000 / 1000 / 1000) & "*梯梁宽*板厚-" & _
                             "降板处=" & CTDbl(girderInterResult3.interJCLVol / 1000 / 1000 / 1000) & "*梯梁宽*板厚-" & _
                             "挡墙/挡土墙基础加深=" & CTDbl(girderInterResult3.interTXJCVol / 1000 / 1000 / 1000) & "*梯梁宽*板厚-" & _
                             "集水坑=" & CTDbl(girderInterResult3.interSBJCVol / 1000 / 1000 / 1000) & "*梯梁宽*板厚-" & _
                             "砼墙柱=" & CTDbl(girderInterResult3.interPoleVol / 1000 / 1000 / 1000) & "*梯梁宽*板厚-" & _
                             "预制板=" & CTDbl(girderInterResult3.interHJDVol / 1000 / 1000 / 1000) & "*梯梁宽*板厚-" & _
                             "砼梁面积=" & CTDbl(girderInterResult3.interGirderVol / 1000 / 1000 / 1000) & "*梯梁宽*板厚-" & _
                             "砌筑墙体=" & CTDbl(girderInterResult3.interTWallVol / 1000 / 1000 / 1000) & "*梯梁宽*板厚-" & _
                             "现浇板面积=" & CTDbl(girderInterResult3.interBoardVol / 1000 / 1000 / 1000) & "*梯梁宽*板厚-" & _
                             "砼梯梯段=" & CTDbl(girderInterResult3.interTYTGVol / 1000 / 1000 / 1000)


                ' Subtracts the summed intersection volumes from the incoming calcgirderTJ, not
                ' from the gross volume above. For example, an incoming 0.9 and a sum of
                ' 50,000,000 give 0.9 - 0.05 = 0.85. A new intersection category needs adding both
                ' here and to the formula string.
                calcgirderTJ = calcgirderTJ - (girderInterResult3.interYZZVol + girderInterResult3.interYZLVol + _
                                                    girderInterResult3.interYZQVol + girderInterResult3.InterYZNEQVol + _
                                                   girderInterResult3.interYZBVol + girderInterResult3.interYZYTBVol + _
                                                   girderInterResult3.interYZKTBVol + girderInterResult3.interYZLTVol + _
                                                 girderInterResult3.interDLJCVol + _
                                               girderInterResult3.interXGVol + girderInterResult3.interZMVol + _
                                              girderInterResult3.interPoleVol + girderInterResult3.interHJDVol + _
                                             girderInterResult3.interJSJVol + girderInterResult3.interMTJVol + girderInterResult3.interJCLVol + _
                                            girderInterResult3.interTXJCVol + girderInterResult3.interTWallVol + _
                                           girderInterResult3.interGirderVol + girderInterResult3.interBoardVol + _
                                         girderInterResult3.interTYTGVol + _
                                        girderInterResult3.interSBJCVol) / 1000 / 1000 / 1000

            Else
                ' These accumulators start at zero and are handed to the deduction helpers below.
                ' Whatever they hold afterwards goes into both the formula and the net volume.
                Dim sum1Result As Double = 0
                Dim sum2Result As Double = 0
                Dim sum3Result As Double = 0
                Dim TjArea1 As Double = 0
                Dim subsYZBVal As Double = 0
                Dim subsPoleVal As Double = 0
                Dim subsHJDVal As Double = 0
                Dim referOpeningValue As GraphicsBlock() = Nothing
                Dim localBoardGir1 As Collection = Nothing
                Dim subsTWallWidthArea As Double


                ' This call comes first, and its referOpeningValue and localBoardGir1 are then
                ' passed to the calls that follow. Reordering would hand those calls the values
                ' they held before this call.
                SubstractTWallVol(bInterTWall, bInterGirder, bInterHJD,
                                  girderVolInterELem.colInterYZL, girderVolInterELem.colInterPole,
                                  girderVolInterELem.colInterHJD, girderVolInterELem.colInterTWall,
                                  sum2Result, subsPoleVal, subsHJDVal, subsTWallWidthArea, referOpeningValue, localBoardGir1, colEndCrossWall, colinterRemove,
                                  sum3Result, girderVolInterELem.colInterYZQ, subsYZBVal, girderVolInterELem.colInterYZB,
                                  TjArea1, sum1Result, girderVolInterELem.colInterYZZ)


                ''扣减地梁,集水井来计算
                Dim JSJArr As New Autodesk.Revit.DB.ElementArray
                ' JSJArr and DLArr pass from GetCrossGirderLength into SubEndPointGirder, so the
                ' end-point step sees the same arrays the cross-girder step worked with.
                Dim DLArr As New Autodesk.Revit.DB.ElementArray
                Dim colFloor11Parallel As Collection = Nothing
                Dim colIntersectInfo As Collection = Nothing

                Dim girderVolInterLen As Double
                Dim girderVolInterHArea As Double
                Dim upCollarVol As Double
                Dim girderAddupArea As Double
                Dim endPointVol As Double
                Dim huichong As Double
                Dim boardAddupArea As Double

                ' Receives colyzcllt, which is Nothing unless the 砼梁 rule matched. The
                ' girderVolInterLen and girderVolInterHArea read after these calls shorten the
                ' length used in the net volume.
                GetCrossGirderLength(colyzcllt, False, referOpeningValue, girderVolInterLen, girderVolInterHArea, JSJArr, DLArr, localBoardGir1, colFloor11Parallel, upCollarVol, girderAddupArea, colIntersectInfo, colinterRemove)
                SubEndPointGirder(curEle, referOpeningValue, JSJArr, DLArr, girderVolInterHArea, girderVolInterLen, endPointVol, colFloor11Parallel, colIntersectInfo, colinterRemove)
                ' Sits between the end-point step and the board-area step, taking
                ' colFloor11Parallel from the former and localBoardGir1, which the latter reads.
                AddParam(localBoardGir1, colFloor11Parallel)

                Dim girderCrossVol As Double
                ' Board-related deduction. The value from GetGirderIntersectVol for the attached
                ' elements is added to it, and the combined figure is subtracted once as the 现浇板面积
                ' term.
                girderCrossVol = GetGirderVolumeBoardAreaByEntity(curEle, girderAreaGraphy, xs, colFloor11, colyzztlt, colyzyylt, localBoardGir1, huichong,
                                                                  upCollarVol, boardAddupArea, colinterRemove)
                girderCrossVol = girderCrossVol + GetGirderIntersectVol(curEle, girderVolInterELem, colFloor11, colFloor22, colinterRemove, countItem)

                Dim inputGirdTJ As Double = 0

                ' When enabled, the incoming calcgirderTJ is subtracted from the result below as a
                ' check item; otherwise inputGirdTJ stays zero.
                If isCalcTJ = True Then
                    inputGirdTJ = calcgirderTJ
                End If

                calcResult.formula = "梁截面=" & CTDbl(width / 1000) & "*" & CTDbl(height / 1000) & "*伸入长度=" & CTDbl(length / 1000) & "-" & CTDbl(girderVolInterLen / 1000) & "-" & CTDbl(girderVolInterHArea / 1000) & _
                              "*-井=" & CTDbl(sum1Result / 1000 / 1000 / 1000) & "*梁宽*板厚-" & _
                              "地梁/基础=" & CTDbl(sum2Result / 1000 / 1000 / 1000) & "*梁宽*板厚-" & _
                              "砌筑墙体=" & CTDbl(sum3Result / 1000 / 1000 / 1000) & "*梁宽*板厚-" & _
                              "十字交叉混凝土梁跨部分面积=" & CTDbl(TjArea1 / 1000 / 1000 / 1000) & "*梁宽*板厚-" & _
                              "整圈扣减=" & CTDbl(subsYZBVal / 1000 / 1000 / 1000) & "*梯梁宽*板厚-" & _
                              "砼墙柱=" & CTDbl(subsPoleVal / 1000 / 1000 / 1000) & "*梯梁宽*板厚-" & _
                              "预制板=" & CTDbl(subsHJDVal / 1000 / 1000 / 1000) & "*梯梁宽*板厚-" & _
                              "砌筑墙体=" & CTDbl(subsTWallWidthArea / 1000 / 1000 / 1000) & "*梯梁宽*板厚-" & _
                              "砼梁面积=" & CTDbl(upCollarVol / 1000 / 1000 / 1000) & "*梯梁宽*板厚-" & _
                              "现浇板面积=" & CTDbl(girderCrossVol / 1000 / 1000 / 1000) & ";" & _
                              "检查项=" & CTDbl(inputGirdTJ) & ";" & _
                              "加计入算面积=" & CTDbl(boardAddupArea / 1000 / 1000 / 1000)

                ' Net volume from the shortened length. Width 300, height 600, length 5000,
                ' girderVolInterLen 400 and girderVolInterHArea 100 give 300*600*4500 =
                ' 810,000,000. After deductions totalling 90,000,000, this becomes 720,000,000 /
                ' 1000^3 = 0.72.
                calcgirderTJ = (width * height * (length - girderVolInterLen - girderVolInterHArea) - sum1Result - sum2Result - sum3Result - TjArea1 - subsYZBVal - _
                                 subsPoleVal - subsHJDVal - subsTWallWidthArea - upCollarVol - girderCrossVol - boardAddupArea) / 1000 / 1000 / 1000 - inputGirdTJ

            End If

            ' Caps the computed volume at girderTJ: a computed 0.85 against a girderTJ of 0.8
            ' yields 0.8, and the reported formula becomes formu instead of the itemised one.
            If calcgirderTJ > girderTJ Then
                calcResult.formula = formu
                calcgirderTJ = girderTJ
            End If
            ' Overwrites the gross volume stored by the polygon route, so whenever isAnGirder is
            ' False the result holds the net or capped value.
            calcResult.result = calcgirderTJ
        End If

        ' Runs on every call, including when isAnGirder is True, in which case the check content
        ' is built from an empty colinterRemove.
        GetDedectionsCheckContent(curEle, colinterRemove, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

#End Region

End Class
