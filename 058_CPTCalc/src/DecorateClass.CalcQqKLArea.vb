' Computes the quantity of a wall-skirt element with the deductions that arrRule switches on, and
' writes both the numeric result and its readable formula into calcResult. The rule flags choose
' which collections go into inter and which later blocks run. GetQQParam fills qqParamTuple, and a
' length-times-height base is built from qqBlock. Opening, ceiling and skirt-strip adjustments are
' then applied group by group from that tuple. A non-rectangular skirt replaces the formula and
' result with a polygon-area calculation. Element ids gathered in dedColl finally go to
' GetDedectionsCheckContent for the layer deduction.
Imports System.Collections.ObjectModel
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Imports CadLib
Imports CadLib.BlockClass
Imports CadLib.CADCommandClass
Imports CadLib.CADCoreOperateClass
Imports CadLib.ConstClass
Imports CadLib.DatabaseServices
Imports CadLib.EntityCollection
Imports CadLib.EntityOperateClass
Imports CadLib.EnumClass
Imports CadLib.FilletClass
Imports CadLib.Geometry
Imports CadLib.geometry.curd
Imports CadLib.geometry.point
Imports CadLib.geometry.vector
Imports CadLib.LayerClass
Imports CadLib.TableClass

Imports RevitGeometryLib
Imports RevitLib
Imports ElevationLib

Imports CPTCalc.BoundSeg
Imports CPTCalc.CollInterElemDecClass
Imports CPTCalc.CPTGlobalVarExtendClass
Imports CPTCalc.CreateFormulaLine
Imports CPTCalc.DrawDecorateSrcFunc
Imports CptLib

Imports Func
Imports System.IO.File

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase


    '计算墙裙扣立面相交
    Private Sub CalcQqKLArea(decSolid As Solid, face As Face, wlist As List(Of Wall), len As Double, polygonQQArea As Double _
                              , isRect As Boolean, arrRule As ArrayList, colCrossTJX As Collection _
                              , mlcArea As Double, mlcFormula As String, DedMcmPRECISION As Double, areaHoleCondition As Double, ByRef calcResult As CptLib.CalcResult, countItem As String,
                              isQDorDE As Boolean)

        ' qqstep and qqrampway stay Nothing unless arrRule holds the step or rampway rule, and
        ' GetQQArea receives them as they are.
        Dim qqstep As Collection = Nothing
        Dim qqrampway As Collection = Nothing
        ' Like every area in this method, mcmArea and tjxArea are divided by 1000 twice wherever
        ' they enter the result.
        Dim mcmArea As Double = 0, tjxArea As Double = 0
        Dim areaCut As Double = 0

        '立面扣洞要求
        Dim inter As New decInterElem


        ' areaCutPolor is a length: it is added to len before the sum is multiplied by the skirt
        ' height.
        Dim areaCutPolor As Double = 0
        ' Nothing in this method sets bIsCutMcdArea or bIsCutPole, so GetWQMSubArea receives False
        ' for both.
        Dim bIsCutMcdArea As Boolean = False
        Dim bIsCutPole As Boolean = False
        Dim bCutPole As Boolean = False
        Dim bCutPolder As Boolean = False
        Dim mlcA As Double = 0
        Dim mlcFml As String = String.Empty
        Dim bCutCeiling As Boolean = False
        Dim bCutQQ As Boolean = False
        Dim qqKLCollr As Collection = Nothing

        ' A Nothing or empty arrRule leaves every flag False and every inter collection unset.
        If Not IsNothing(arrRule) AndAlso arrRule.Count > 0 Then

            ' The opening rule hands colMCD to inter and also takes over the caller's mlcArea and
            ' mlcFormula. Without this rule, mlcA stays 0 and mlcFml stays empty, so the base
            ' formula has no opening term.
            If arrRule.Contains(NewMCD) Then
                inter.ColInterMcd = colMCD

                bCutPolder = True
                mlcA = mlcArea
                mlcFml = mlcFormula
            End If

            If arrRule.Contains(NewPole) Then
                bCutPole = True
            End If
            If arrRule.Contains(NewQQKLInter) Then
                bCutQQ = True
            End If
            If arrRule.Contains(NewTJXInter) Then
                bCutCeiling = True

                inter.ColInterTJX = colCrossTJX
            End If

            If arrRule.Contains(NewQQStep) Then
                qqstep = colStep
                inter.ColInterStep = colStep
            End If

            If arrRule.Contains(NewQQRampway) Then
                qqrampway = colRampway
                inter.ColInterRampway = colRampway
            End If

        End If
        '墙裙高度
        Dim decHeight As Double = RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId), HeightName, m_doc)
        ' 构造裙边矩形,用于扣减内部非protoType的图元面积
        Dim qqBlock As GraphicsBlock = GetDecExtendObj(curEle, decHeight, DedMcmPRECISION, wlist, colWallLB, colLineDecorate)
        ' After GetWallAbsoluteUDHeight, bottomHeight and endHeight hold the skirt's vertical
        ' range, and every IsCross check below tests against that range.
        Dim endHeight As Integer = 0
        Dim bottomHeight As Integer = 0

        MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, curEle, bottomHeight, endHeight)
        '墙裙是否透一墙一 透 就是墙裙分为分为上下部分 分别计算 下面的高度根据最低点
        Dim valeryHeight As Double = Math.Abs(endHeight - bottomHeight)


        ' qqParamTuple is a flat 1-based Collection read in groups of ten slots. Slot ii is an
        ' area, ii+2 a height, ii+3 a nested collection, ii+4 a ceiling area and ii+5 dPopH. Slots
        ' ii+6/ii+7 hold text and area for the opening block, and ii+8/ii+9 hold them for the
        ' skirt block. Every loop below calls Count on it.
        Dim qqParamTuple As Collection = Nothing
        ' qm3DCheckIdClass gathers the ids of elements met by GetQQParam, GetQQArea and
        ' CalcColumeSideLen1. Its colMCD, colTJX and colPoleSide lists feed dedColl.
        Dim qm3DCheckIdClass As New QM3DCheckIdClass

        ' dedColl stores element ids keyed by their own text, for the layer deduction at the end.
        Dim dedColl As New Collection

        '计算墙裙扣 天花相交要求
        GetQQParam(qqBlock, wlist, bCutPole, bCutPolder, bCutQQ, qqParamTuple, qm3DCheckIdClass, isQDorDE,
                   areaHoleCondition)


        ' 实体柱扣减面积
        GetQQArea(curEle, qqstep, qqrampway, Nothing, mcmArea, tjxArea, areaCut, qm3DCheckIdClass)

        ' Collection.Contains with an Integer looks up the key text. The check stops Add from
        ' throwing on a duplicate key when the same id appears twice.
        If bCutPolder Then
            For Each itm As Integer In qm3DCheckIdClass.colMCD
                If dedColl.Contains(itm) = False Then
                    dedColl.Add(itm, itm.ToString)
                End If
            Next
        End If

        If bCutCeiling Then
            For Each itm As Integer In qm3DCheckIdClass.colTJX
                If dedColl.Contains(itm) = False Then
                    dedColl.Add(itm, itm.ToString)
                End If
            Next
        End If

        Dim diffArea As Double = 0
        Dim polarHeight As Double = 0
        Dim ii As Integer = 0
        ' With several groups, valeryHeight ends as the ii+2 value of the last group; for example,
        ' groups holding 1200 then 900 leave 900. With no groups it keeps the endHeight minus
        ' bottomHeight span.
        For ii = 1 To qqParamTuple.Count Step 10

            diffArea += qqParamTuple(ii + 1)

            valeryHeight = qqParamTuple(ii + 2)

        Next

        '墙裙扣墙裙边
        If bCutPole Then
            ' The column-side length returned here is added to the skirt length, so those sides
            ' are counted at the same height. Their ids from colPoleSide also join dedColl.
            areaCutPolor = CalcColumeSideLen1(curEle, qqBlock, decHeight, DedMcmPRECISION, colPole, colRoom, colWall, colLineDecorate, qm3DCheckIdClass)

            For Each itmElem As Integer In qm3DCheckIdClass.colPoleSide
                If dedColl.Contains(itmElem) = False Then
                    dedColl.Add(itmElem, itmElem.ToString)
                End If
            Next
        End If
        ' The len argument is overwritten with the block's own computed length.
        len = qqBlock.CalcLen
        ' Lengths appear in the formula divided by 1000 and areas divided by 1000000. In the
        ' result line below, len 4000, areaCutPolor 600, valeryHeight 1200 and mlcA 500000 give
        ' 4600*1200/1e6 - 0.5 = 5.02, before tjxArea and mcmArea are taken off.
        calcResult.formula = QQLenFrml & CTDbl(len / 1000) & PoleSideFrml & CTDbl(areaCutPolor / 1000) & _
         ThisValeryCutFrml & CTDbl(valeryHeight / 1000) & mlcFml _
         & QQMcmInterFrml & CTDbl(mcmArea / 1000 / 1000) _
         & QQTjxInterFrml & CTDbl(tjxArea / 1000 / 1000)
        ' 扣减实体柱侧面积
        calcResult.result = ((len + areaCutPolor) * valeryHeight) / 1000 / 1000 - mlcA / 1000 / 1000 - tjxArea / 1000 / 1000 - mcmArea / 1000 / 1000

        ' For each group, the opening block subtracts slot ii+7. It then subtracts every nested
        ' entry that crosses the skirt range, and sorts the formula text into three strings by the
        ' entry's tag.
        If bCutPolder Then
            Dim qqCkFml1 As String = String.Empty
            Dim qqCkFml2 As String = String.Empty
            Dim qqCkFml3 As String = String.Empty
            Dim commitStr As String = String.Empty
            For ii = 1 To qqParamTuple.Count Step 10

                mcmArea = qqParamTuple(ii)
                diffArea = qqParamTuple(ii + 1)

                polarHeight = CInt(qqParamTuple(ii + 2))
                qqKLCollr = qqParamTuple(ii + 3)

                commitStr += qqParamTuple(ii + 6)

                calcResult.result -= (qqParamTuple(ii + 7) / 1000 / 1000)
                ' A group with an empty nested collection adds only its height term to the
                ' formula.
                If qqKLCollr.Count < 1 Then
                    calcResult.formula = calcResult.formula & QQKLInterFrml & CTDbl(polarHeight / 1000) & QQKLEquatFrml

                Else


                    ' These arrays are declared with = Nothing inside the loop, so each group
                    ' starts with empty arrays. A loop local without an initializer would keep its
                    ' values across iterations.
                    Dim ckheightArr() As Double = Nothing

                    Dim ckwidthArr() As Double = Nothing


                    Dim ckheightArrK1() As Double = Nothing

                    Dim ckwidthArrK1() As Double = Nothing


                    Dim ckheightArrK2() As Double = Nothing

                    Dim ckwidthArrK2() As Double = Nothing

                    ' The nested collection holds five slots per entry: i is the low value, i+1
                    ' the width, i+2 the span added to i to get the top, i+3 the tag and i+4 a
                    ' value used by the skirt block. Looping to Count-1 in steps of 5 visits i = 1
                    ' and 6 when there are 10 items.
                    For i As Integer = 1 To qqKLCollr.Count - 1 Step 5

                        Dim innerCrossLen As Integer = 0
                        If IsCross(bottomHeight, endHeight, (qqKLCollr.Item(i) + qqKLCollr.Item(i + 2)), (qqKLCollr.Item(i)), innerCrossLen) Then
                            '扣的太极图QQ_K2
                            '截取相交的 违墙裙位置
                            If qqKLCollr.Item(i + 3) = WallKL Then

                                ' ReDim Preserve arr(arr.Length) grows the array by one slot and
                                ' keeps earlier values, and the new last slot takes this entry.
                                If ckheightArrK2 Is Nothing Then
                                    ReDim ckheightArrK2(0)
                                    ReDim ckwidthArrK2(0)
                                Else
                                    ReDim Preserve ckheightArrK2(ckheightArrK2.Length)
                                    ReDim Preserve ckwidthArrK2(ckwidthArrK2.Length)
                                End If

                                ckheightArrK2(ckheightArrK2.Length - 1) = CInt(qqKLCollr.Item(i + 1))
                                ckwidthArrK2(ckwidthArrK2.Length - 1) = innerCrossLen
                                ' For example, a crossing length of 300 and a width of 800 remove
                                ' 240000/1e6 = 0.24.
                                calcResult.result -= (innerCrossLen * CInt(qqKLCollr.Item(i + 1))) / 1000 / 1000
                            ElseIf qqKLCollr.Item(i + 3) = powerSquare_Str Then


                                If ckheightArr Is Nothing Then
                                    ReDim ckheightArr(0)
                                    ReDim ckwidthArr(0)
                                Else
                                    ReDim Preserve ckheightArr(ckheightArr.Length)
                                    ReDim Preserve ckwidthArr(ckwidthArr.Length)
                                End If

                                ckheightArr(ckheightArr.Length - 1) = CInt(qqKLCollr.Item(i + 1))
                                ckwidthArr(ckwidthArr.Length - 1) = innerCrossLen
                                calcResult.result -= (innerCrossLen * CInt(qqKLCollr.Item(i + 1))) / 1000 / 1000
                            Else

                                ' Any tag other than WallKL or powerSquare_Str lands in the K1
                                ' arrays.
                                If ckheightArrK1 Is Nothing Then
                                    ReDim ckheightArrK1(0)
                                    ReDim ckwidthArrK1(0)
                                Else
                                    ReDim Preserve ckheightArrK1(ckheightArrK1.Length)
                                    ReDim Preserve ckwidthArrK1(ckwidthArrK1.Length)
                                End If

                                ckheightArrK1(ckheightArrK1.Length - 1) = CInt(qqKLCollr.Item(i + 1))
                                ckwidthArrK1(ckwidthArrK1.Length - 1) = innerCrossLen
                                calcResult.result -= (innerCrossLen * CInt(qqKLCollr.Item(i + 1))) / 1000 / 1000
                            End If

                        End If
                    Next


                    ' ReturnFormula text accumulates across groups. Only its final character is
                    ' cut off once, after the loop.
                    qqCkFml2 &= ReturnFormula(ckheightArrK2, ckwidthArrK2)
                    qqCkFml1 &= ReturnFormula(ckheightArr, ckwidthArr)
                    qqCkFml3 &= ReturnFormula(ckheightArrK1, ckwidthArrK1)
                End If
            Next
            ' Substring drops the last character of the gathered text before the block is closed
            ' with DedEquatTBFrml. The Length check keeps Substring from running on an empty
            ' string.
            If qqCkFml2.Length > 0 Then
                calcResult.formula = calcResult.formula & DeductQQK2Frml & qqCkFml2.Substring(0, qqCkFml2.Length - 1) & DedEquatTBFrml
            End If
            If qqCkFml1.Length > 0 Then
                calcResult.formula = calcResult.formula & DeductQQSBase & qqCkFml1.Substring(0, qqCkFml1.Length - 1) & DedEquatTBFrml
            End If

            If qqCkFml3.Length > 0 Then
                calcResult.formula = calcResult.formula & DeductBopbFrontFrml & qqCkFml3.Substring(0, qqCkFml3.Length - 1) & DedEquatTBFrml
            End If

            calcResult.formula = calcResult.formula & commitStr
            ' A leading RnFrml character is removed. The Length test comes first, so an empty
            ' formula never reaches Substring.
            If calcResult.formula.Length > 0 AndAlso calcResult.formula.Substring(0, 1) = RnFrml Then
                calcResult.formula = calcResult.formula.Substring(1, calcResult.formula.Length - 1)
            End If
        End If


        ' The ceiling block sums slot ii+4 over all groups and subtracts that sum once, along with
        ' one TopHoleFrml term.
        If bCutCeiling Then
            Dim tjxArea1 As Double

            For ii = 1 To qqParamTuple.Count Step 10

                tjxArea1 += qqParamTuple(ii + 4)

            Next
            calcResult.formula &= TopHoleFrml & CTDbl(tjxArea1 / 1000 / 1000)

            calcResult.result = calcResult.result - tjxArea1 / 1000 / 1000
        End If

        ' The skirt block adds back slot ii+9 for each group. It then adds strips of height
        ' adjuestHeight along each crossing entry, except those tagged BOPBFront, BOPBBack or
        ' BOPBSide.
        If bCutQQ Then
            Dim tmpStrSquare As String = String.Empty
            Dim tmpStrWall As String = String.Empty
            Dim tmpStrStep As String = String.Empty
            Dim tmpStrLowerLast As String = DedTyQqTg
            Dim commitStr As String = String.Empty
            For ii = 1 To qqParamTuple.Count Step 10


                Dim dPopH As Double = qqParamTuple(ii + 5)


                qqKLCollr = qqParamTuple(ii + 3)

                commitStr += qqParamTuple(ii + 8)

                calcResult.result += (qqParamTuple(ii + 9) / 1000 / 1000)

                For i As Integer = 1 To qqKLCollr.Count - 1 Step 5


                    intOutDownHeight = 0

                    Dim dTyQqTJXHeight As Integer = 0
                    Dim qqAreatemp As Double = qqKLCollr.Item(i + 4)
                    ' For example, dPopH 200 and slot 120 give (200-120)/2 = 40. A negative value
                    ' is clamped to 0, so that entry adds nothing.
                    Dim adjuestHeight As Double = (dPopH - qqAreatemp) / 2
                    If adjuestHeight < 0 Then
                        adjuestHeight = 0
                    End If
                    If IsCross(bottomHeight, endHeight, CInt(qqKLCollr.Item(i)) + CInt(qqKLCollr.Item(i + 2)), CInt(qqKLCollr.Item(i)), dTyQqTJXHeight) _
                        AndAlso Not qqKLCollr.Item(i + 3) = BOPBFront _
                        AndAlso Not qqKLCollr.Item(i + 3) = BOPBBack _
                        AndAlso Not qqKLCollr.Item(i + 3) = BOPBSide Then

                        '截取相交的 违墙裙位置
                        If qqKLCollr.Item(i + 3) = powerSquare_Str Then

                            ' When the skirt bottom is above the entry's top, the strip covers the
                            ' width plus twice the crossing length; otherwise it covers only twice
                            ' the crossing length. With width 800, crossing 300 and adjuestHeight
                            ' 40, that is (800+600)*40 = 56000, or 0.056, versus 600*40, or 0.024.
                            If bottomHeight > CInt(qqKLCollr.Item(i)) + CInt(qqKLCollr.Item(i + 2)) Then
                                tmpStrSquare += DeductQQK2 + GetXYWriteData(qqKLCollr.Item(i + 1) / 1000) + DeductQQK22 + CTDbl(dTyQqTJXHeight / 1000) + TTGAddSG & CTDbl(adjuestHeight / 1000) & RnFrml
                                calcResult.result += (qqKLCollr.Item(i + 1) + dTyQqTJXHeight * 2) * adjuestHeight / 1000 / 1000
                            Else
                                tmpStrSquare &= DeductQQK0 & CTDbl(dTyQqTJXHeight / 1000) & TTGAddSG & CTDbl(adjuestHeight / 1000) & RnFrml
                                calcResult.result += (dTyQqTJXHeight * 2 * adjuestHeight) / 1000 / 1000
                            End If

                        ElseIf qqKLCollr.Item(i + 3) = WallKL Then

                            '上部分
                            If bottomHeight > CInt(qqKLCollr.Item(i)) + CInt(qqKLCollr.Item(i + 2)) Then
                                ' Here the sum is doubled instead: (800+300)*2*40 = 88000 adds
                                ' 0.088.
                                tmpStrWall += DeductQQK2 + GetXYWriteData(qqKLCollr.Item(i + 1) / 1000) + RnFrml + CTDbl(dTyQqTJXHeight / 1000) + DPopupDedection & CTDbl(adjuestHeight / 1000) & RnFrml
                                calcResult.result += (qqKLCollr.Item(i + 1) + dTyQqTJXHeight) * 2 * adjuestHeight / 1000 / 1000
                            Else
                                tmpStrWall += DeductQQK2 + GetXYWriteData(qqKLCollr.Item(i + 1) / 1000) + DeductQQK22 + CTDbl(dTyQqTJXHeight / 1000) + TTGAddSG & CTDbl(adjuestHeight / 1000) & RnFrml
                                calcResult.result += (qqKLCollr.Item(i + 1) + dTyQqTJXHeight * 2) * adjuestHeight / 1000 / 1000
                            End If

                        ElseIf qqKLCollr.Item(i + 3) = wallStepStr Then

                            ' Each wall in wlist adds one term, so two walls add the strip twice.
                            For Each itm As Wall In wlist
                                Dim ipwerSquareHeight1 As Double = 0
                                Dim iEndSquareHeight1 As Double = 0
                                MemoryProperDataClass.GetWallAbsoluteUDHeight(itm.Document, itm, ipwerSquareHeight1, iEndSquareHeight1)

                                ' An entry whose low value is above this wall's top is treated
                                ' like WallKL; otherwise it is treated like powerSquare_Str.
                                If qqKLCollr.Item(i) > iEndSquareHeight1 Then
                                    '上部分
                                    If bottomHeight > CInt(qqKLCollr.Item(i)) + CInt(qqKLCollr.Item(i + 2)) Then
                                        tmpStrStep += DeductQQK2 + GetXYWriteData(qqKLCollr.Item(i + 1) / 1000) + RnFrml + CTDbl(dTyQqTJXHeight / 1000) + DPopupDedection & CTDbl(adjuestHeight / 1000) & RnFrml
                                        calcResult.result += (qqKLCollr.Item(i + 1) + dTyQqTJXHeight) * 2 * adjuestHeight / 1000 / 1000
                                    Else
                                        tmpStrStep += DeductQQK2 + GetXYWriteData(qqKLCollr.Item(i + 1) / 1000) + DeductQQK22 + CTDbl(dTyQqTJXHeight / 1000) + TTGAddSG & CTDbl(adjuestHeight / 1000) & RnFrml
                                        calcResult.result += (qqKLCollr.Item(i + 1) + dTyQqTJXHeight * 2) * adjuestHeight / 1000 / 1000
                                    End If
                                Else
                                    If bottomHeight > CInt(qqKLCollr.Item(i)) + CInt(qqKLCollr.Item(i + 2)) Then
                                        tmpStrStep += DeductQQK2 + GetXYWriteData(qqKLCollr.Item(i + 1) / 1000) + DeductQQK22 + CTDbl(dTyQqTJXHeight / 1000) + TTGAddSG & CTDbl(adjuestHeight / 1000) & RnFrml
                                        calcResult.result += (qqKLCollr.Item(i + 1) + dTyQqTJXHeight * 2) * adjuestHeight / 1000 / 1000
                                    Else
                                        tmpStrStep &= DeductQQK0 & CTDbl(dTyQqTJXHeight / 1000) & TTGAddSG & CTDbl(adjuestHeight / 1000) & RnFrml
                                        calcResult.result += (dTyQqTJXHeight * 2 * adjuestHeight) / 1000 / 1000
                                    End If
                                End If
                            Next
                        End If


                    End If
                Next
            Next

            ' tmpStrLowerLast starts with DedTyQqTg, so that header is present even when all three
            ' strings are empty.
            If tmpStrWall.Length > 0 Then
                tmpStrLowerLast &= KDddm & tmpStrWall.Substring(0, tmpStrWall.Length - 1) & DedEquatTBFrml
            End If

            If tmpStrSquare.Length > 0 Then
                tmpStrLowerLast &= DeductQQPowerFrml & tmpStrSquare.Substring(0, tmpStrSquare.Length - 1) & DedEquatTBFrml
            End If

            If tmpStrStep.Length > 0 Then
                tmpStrLowerLast &= DeductQQStepFrml & tmpStrStep.Substring(0, tmpStrStep.Length - 1) & DedEquatTBFrml
            End If

            ' The block is appended whenever there is at least one group, even if no entry added
            ' text.
            If qqParamTuple.Count > 0 Then
                calcResult.formula = calcResult.formula & DedTyQqTJXFrml & tmpStrLowerLast & commitStr & DedEquatTBFrml
            End If
        End If


        ' For a non-rectangular skirt, dedColl is replaced, which drops the ids gathered above.
        ' The formula and result are rebuilt from polygonQQArea minus fifteen sub-areas, with no
        ' division by 1000 in this path.
        If isRect = False Then
            dedColl = New Collection
            ' inter holds only the collections that the rules assigned at the top.
            Dim decInterSubTotalInfo As decSubAreaInfo = GetWQMSubArea(curEle, decSolid, face, CurGraphy, bIsCutPole, bIsCutMcdArea, inter, dedColl, countItem, 0, 0)
            calcResult.formula = AllAreaFrml & CTDbl(polygonQQArea) & PoleInterFrml & CTDbl(decInterSubTotalInfo.InterPoleArea) &
            BoardInterFrml & CTDbl(decInterSubTotalInfo.InterBoardArea) _
            & MCDInterFrml & CTDbl(decInterSubTotalInfo.InterMcdArea) _
            & GirderInterFrml & CTDbl(decInterSubTotalInfo.InterGirderArea) _
            & QQInterFrml & CTDbl(decInterSubTotalInfo.InterQQArea) _
            & CeilingInterFrml & CTDbl(decInterSubTotalInfo.InterTJXArea) _
            & StairInterFrml & CTDbl(decInterSubTotalInfo.InterStairArea) _
            & StepInterFrml & CTDbl(decInterSubTotalInfo.InterStepArea) _
             & RampwayInterFrml & CTDbl(decInterSubTotalInfo.InterRampwayArea) _
             & TTGInterFrml & CTDbl(decInterSubTotalInfo.InterTYTGArea) _
             & YXInterFrml & CTDbl(decInterSubTotalInfo.InterYXArea) _
             & YPInterFrml & CTDbl(decInterSubTotalInfo.InterYPArea) _
             & CTInterFrml & CTDbl(decInterSubTotalInfo.InterCTArea) _
             & GL_KZCInterFrml & CTDbl(decInterSubTotalInfo.InterGLArea) _
             & KTBInterFrml & CTDbl(decInterSubTotalInfo.InterKTBArea)
            calcResult.result = polygonQQArea - decInterSubTotalInfo.InterPoleArea - decInterSubTotalInfo.InterBoardArea -
                decInterSubTotalInfo.InterMcdArea - decInterSubTotalInfo.InterGirderArea - decInterSubTotalInfo.InterQQArea - decInterSubTotalInfo.InterTJXArea - decInterSubTotalInfo.InterStairArea - decInterSubTotalInfo.InterStepArea - decInterSubTotalInfo.InterRampwayArea - decInterSubTotalInfo.InterTYTGArea - decInterSubTotalInfo.InterYXArea - decInterSubTotalInfo.InterYPArea - decInterSubTotalInfo.InterCTArea - decInterSubTotalInfo.InterGLArea - decInterSubTotalInfo.InterKTBArea

        End If

        '扣减构造层
        Call GetDedectionsCheckContent(curEle, dedColl, MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub
End Class
