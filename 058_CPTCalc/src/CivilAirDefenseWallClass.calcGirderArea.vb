' Computes the formwork area of one wall-column element and builds, in parallel, a readable
' formula string that records how the number was reached. The result comes from one of two routes.
' Special or non-rectangular elements get a gross area from stored dimensions, minus eighteen
' intersection deductions taken from GetPolygonGirderIntersectMouldArea. Rectangular extended
' walls get a gross area from the section perimeter times a net length, reduced by deductions from
' pole, wall, cross-girder and side calculations. The string argument formula and the collection
' col3DCheckId are passed by reference to the caller, and col3DCheckId is handed to every helper
' that receives it.
Option Strict Off
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB.Mechanical
Imports CadLib


Partial Public Class CivilAirDefenseWallClass

    Inherits BaseGraphy

#Region "墙柱"
    ''' <summary>
    ''' 墙柱面积计算
    ''' </summary>
    ''' <param name="girderInfo">墙体信息</param>
    ''' <param name="girderInterElem">墙体相交构件</param>
    ''' <param name="wallSideFace">墙体要计算的面</param>
    ''' <returns>计算结果面积</returns>
    Private Function calcGirderArea(ByVal girderInfo As GirderCalcInfo,
                              ByVal isDedParallel1 As Boolean,
                              ByVal isDedParallel2 As Boolean,
                              ByVal isDedParallel3 As Boolean,
                              ByVal isDedUnparallel As Boolean,
                              ByVal girderInterElem As GirderModuleInterElem,
                              ByVal holeSolid As Solid,
                              ByVal wallSideFace As Face,
                              ByVal isSubSpecialCpt As Boolean,
                              ByVal isDedA As Boolean,
                              ByVal isAddBottom As Boolean,
                              ByVal isAddGirderEnd As Boolean,
                              ByVal colTYTGParam As Collection,
                              ByVal colYXParam As Collection,
                              ByVal colLJYParam As Collection,
                              ByRef formula As String,
                              ByRef col3DCheckId As Collection) As Double

        '墙柱面积计算
        Dim returnArea As Double = 0

        ' This route is taken when the caller flags a special element or the element is not
        ' rectangular. Because a rectangular element only gets here with isSubSpecialCpt set, the
        ' IsRect test just below can be true only in that special case.
        If (isSubSpecialCpt OrElse girderInfo.IsRect = False) Then

            '柱墙帽矩形单独走原来的
            If girderInfo.IsRect Then
                ' isAddBottom selects whether the underside width counts along with the two
                ' vertical faces. With width 300, height 500 and length 4000 the area is
                ' (2×0.5+0.3)×4.0 = 5.2; without the bottom it is 2×0.5×4.0 = 4.0.
                If isAddBottom Then
                    ' Each term goes through CTDbl to become text, with Chr(247) placed between
                    ' factors. Assigning with = replaces any text the caller passed in through
                    ' formula.
                    formula = "墙帽:" + CTDbl(girderInfo.width / 1000) + Chr(247) + " +" + CTDbl(girderInfo.height / 1000) +
                            Chr(247) + " +" + CTDbl(girderInfo.length / 1000)
                    returnArea = (2 * (girderInfo.height / 1000) + girderInfo.width / 1000) * (girderInfo.length / 1000)
                Else
                    ' Only the two vertical faces count here, so width is left out of both the
                    ' text and the product.
                    formula = "墙帽:" + CTDbl(girderInfo.height / 1000) + Chr(247) + " +" + CTDbl(girderInfo.length / 1000)
                    returnArea = (2 * (girderInfo.height / 1000)) * (girderInfo.length / 1000)
                End If
            ElseIf girderInfo.IsCantilevelred = True Then
                ' Cantilevered elements use stored areas instead of perimeter times length. Areas
                ' are divided by 1000 twice, lengths once, so both reach the same scale. For
                ' example, mouldArea 2,000,000 plus bottomArea 500,000 gives 2.5.
                If isAddBottom Then
                    formula = "墙帽:" + CTDbl((girderInfo.mouldArea + girderInfo.bottomArea) / 1000 / 1000)
                    returnArea = (girderInfo.mouldArea + girderInfo.bottomArea) / 1000 / 1000
                Else
                    formula = "墙帽:" + CTDbl(girderInfo.mouldArea / 1000 / 1000)
                    returnArea = girderInfo.mouldArea / 1000 / 1000
                End If
            Else
                ' For other shapes the stored developed lengths mouldlen and bottomLen are
                ' multiplied by the element length. With mouldlen 1200, bottomLen 300 and length
                ' 4000 this gives 1.5×4.0 = 6.0.
                If isAddBottom Then
                    formula = "墙帽:" + CTDbl((girderInfo.mouldlen + girderInfo.bottomLen) / 1000) + Chr(247) + " +" + CTDbl(girderInfo.length / 1000)
                    returnArea = (girderInfo.mouldlen + girderInfo.bottomLen) / 1000 * girderInfo.length / 1000
                Else
                    formula = "墙帽:" + CTDbl(girderInfo.mouldlen / 1000) + Chr(247) + " +" + CTDbl(girderInfo.length / 1000)
                    returnArea = girderInfo.mouldlen / 1000 * girderInfo.length / 1000
                End If
            End If

            ' The end-face area is added after the gross area is chosen, so it applies to all
            ' three shape cases above.
            If isAddGirderEnd Then
                formula += "+墙柱端头面积:" + CTDbl(girderInfo.DtArea / 1000 / 1000)
                returnArea += girderInfo.DtArea / 1000 / 1000
            End If

            ' The parallel and unparallel flags, holeSolid and wallSideFace are used only on this
            ' route. The returned object carries one deduction per kind of intersecting element,
            ' and those values are used as returned, with no 1000 scaling.
            Dim colResult = GetPolygonGirderIntersectMouldArea(girderInfo,
                                                               isDedParallel1,
                                                               isDedParallel2,
                                                               isDedParallel3,
                                                               isDedUnparallel,
                                                               girderInterElem,
                                                               holeSolid,
                                                               wallSideFace,
                                                               isAddBottom,
                                                               isAddGirderEnd,
                                                               col3DCheckId)
            ' The bracketed text lists the same eighteen deduction fields, in the same order, that
            ' are subtracted on the next statement, so each labelled figure in the formula matches
            ' a term of the subtraction.
            formula += "-" + "[" + "密格井降板加下翻面积:" + CTDbl(colResult.interMTJModule) +
                   "+ 吊洞及井道加腋面积:" + CTDbl(colResult.interDLJCModule) + "+ 集水井面积:" +
                   CTDbl(colResult.interJSJModule) + "+ 集水井加腋面积:" + CTDbl(colResult.interJCLModule) +
                   "+ 天汀套管加腋面积:" + CTDbl(colResult.interTXJCModule) + "+ 双边加腋面积:" + CTDbl(colResult.interSBJCModule) +
                   "+ 电缆沟面积:" + CTDbl(colResult.interZMModule) +
                   "+ 合用墩面积:" + CTDbl(colResult.interPoleModule) + "+昏井、集水井坡道面积:" +
                   CTDbl(colResult.interHJDModule) + "+ 人防门口梁两侧加腋面积:" + CTDbl(colResult.interGirderModule) + "+ 地沟面积:" +
                   CTDbl(colResult.interTWallModule) + "+ 翻边面积:" + CTDbl(colResult.interBoardModule) + "梁底加腋面积:" +
                   CTDbl(colResult.interStairsModule) + "+ 楼梯基坑面积:" + CTDbl(colResult.interStairsLandingModule) +
                   "+ 暖井面积:" + CTDbl(colResult.interYPModule) + "+ 套管加腋面积:" +
                   CTDbl(colResult.interTYTGModule) + "+ 悬吊加腋面积:" + CTDbl(colResult.interYXModule) + "+ 梁角压面积:" + CTDbl(colResult.interLJYModule)
            ' All eighteen deductions are summed first and then subtracted once. Nothing clamps
            ' the result, so deductions larger than the gross area give a negative value.
            returnArea -= colResult.interMTJModule _
                + colResult.interDLJCModule _
                + colResult.interJSJModule _
                + colResult.interJCLModule _
                + colResult.interTXJCModule _
                + colResult.interSBJCModule _
                + colResult.interZMModule _
                + colResult.interPoleModule _
                + colResult.interHJDModule _
                + colResult.interGirderModule _
                + colResult.interTWallModule _
                + colResult.interBoardModule _
                + colResult.interStairsModule _
                + colResult.interStairsLandingModule _
                + colResult.interYPModule _
                + colResult.interTYTGModule _
                + colResult.interYXModule _
                + colResult.interLJYModule

        Else

            '墙扩展墙
            '先计算墙柱帽坡道面积
            Dim mouldArea As Double = 0
            ' mouldUpArea is read after the call as the alternative to the total mould area when
            ' the bottom face is included.
            Dim mouldUpArea As Double = 0
            Dim mouldBottomArea As Double = 0
            Dim mouldColGirder As New Collection

            ' The area taken up where column caps and slopes meet the intersecting poles and
            ' protected-area poles is computed first, because it becomes particalCrossArea, which
            ' is subtracted in all four final branches.
            mouldArea = CalcModulePoleArea(girderInfo,
                                           girderInterElem.colInterPole,
                                           girderInterElem.colInterRFQPole,
                                           False,
                                           PubModule.CGCondition,
                                           girderInfo.upHeight,
                                           mouldUpArea,
                                           mouldBottomArea,
                                           mouldColGirder)
            ' The deduction depends on isAddBottom: with the bottom counted, the upper part
            ' mouldUpArea is used, otherwise the whole mouldArea. For example, if mouldArea is
            ' 900,000 and mouldUpArea is 600,000, 0.6 is deducted when isAddBottom is set and 0.9
            ' otherwise.
            Dim particalCrossArea As Double = 0
            If isAddBottom Then
                particalCrossArea = mouldUpArea
            Else
                particalCrossArea = mouldArea
            End If

            ' colSpecialDTLens is filled together with specialDTBlocks here, and both are passed
            ' on only to the end-face calculation further down.
            Dim colSpecialDTLens As Collection = Nothing
            ' ColGirder is a member of the class, not one of the locals declared below.
            Dim specialDTBlocks As GraphicsBlock() = GetNeedCalcDTLines(girderInfo, ColGirder, colSpecialDTLens)

            ' These start empty and are handed, in this order, to the pole, wall, cross-girder and
            ' side-deduction calls, so the order of those calls decides what each later call
            ' receives.
            Dim colGirder2 As Collection = Nothing
            Dim colGirder3 As Collection = Nothing
            Dim colGirder5 As GraphicsBlock() = Nothing
            Dim colGirder4 As Collection = Nothing
            Dim poleLen As Double = 0

            '需要扣除竖向构件长度
            CalcPoleLen(girderInfo,
                        girderInterElem.colInterPole,
                        girderInterElem.colInterRFQPole,
                        poleLen,
                        colGirder5,
                        colGirder2,
                        colGirder3,
                        col3DCheckId)

            ' upTWallY is subtracted from the length in all four final formulas but is not
            ' assigned anywhere in this method, so that term stays 0 here.
            Dim upTWallY As Double = 0
            Dim upTWallLen As Double = 0
            ' upTWallLen is the wall length subtracted from the element length in every final
            ' branch.
            Dim parallelTwallParams As Collection = Nothing

            '需要扣除墙体的长度
            SubstractTWallLen(girderInfo,
                              girderInterElem.colInterTWall,
                              upTWallLen,
                              colGirder5,
                              colGirder2,
                              parallelTwallParams,
                              colGirder4,
                              col3DCheckId)
            ' cross1Girder1 is produced by whichever cross-girder route runs and is then passed,
            ' together with colGirder2, to AddParam.
            Dim cross1Girder1 As Collection = Nothing
            Dim cross2Girder1 As Double = 0
            Dim cross2Girder2 As Double = 0

            Dim crossLenDelta As Double = 0

            Dim cross1Array1 As ElementArray = New ElementArray
            Dim cross1Array2 As ElementArray = New ElementArray
            Dim cross2GirderDTLen As Collection = Nothing
            Dim area25 As Double = 0
            Dim area28 As Double = 0
            Dim cross2Girder1End As Double = 0
            Dim area277 As Double = 0
            Dim area1336 As Double = 0
            Dim area1335 As Double = 0
            ' isDedA selects between two cross-girder routes. This one yields an end length
            ' cross2Girder1End and the areas area277 and area1335. The other route yields the
            ' lengths cross2Girder1 and cross2Girder2 and the area area28. Only the outputs of the
            ' route taken are used in the final formula.
            If isDedA Then
                GetCrossGirderLengthArea2017_New(girderInfo,
                                                 isAddBottom,
                                                 colGirder5,
                                                 girderInterElem.colInterGirder1,
                                                 cross2Girder1End,
                                                 area277,
                                                 area1336,
                                                 cross1Girder1,
                                                 area1335,
                                                 col3DCheckId)

                ' This happens before the side deductions, which receive colGirder2.
                AddParam(colGirder2, cross1Girder1)
            Else
                '需要扣除穿梁开洞墙占用长度
                GetCrossGirderLength(girderInfo,
                                     girderInterElem.colInterGirder1,
                                     isAddBottom,
                                     colGirder5,
                                     cross2Girder1,
                                     cross2Girder2,
                                     cross1Array1,
                                     cross1Array2,
                                     cross1Girder1,
                                     area25,
                                     area28,
                                     cross2GirderDTLen,
                                     col3DCheckId)

                '需要扣除穿梁墙占用端头墙
                SubEndPointGirder(girderInfo,
                                  colGirder5,
                                  cross1Array1,
                                  cross1Array2,
                                  cross2Girder2,
                                  cross2Girder1,
                                  crossLenDelta,
                                  cross1Girder1,
                                  cross2GirderDTLen,
                                  col3DCheckId)
                ' Same merge as on the isDedA route, so colGirder2 carries the cross-girder
                ' results into the side deductions on either route.
                AddParam(colGirder2, cross1Girder1)
            End If

            '单侧扣除模型
            Dim girderSideSubElem1 As Integer = 0
            ' These Integer accumulators are filled by the side and bottom calls and subtracted,
            ' each divided by 1000 twice, in every final branch.
            Dim girderSideSubElem2 As Integer = 0
            Dim girderSideSubElem3 As Integer = 0
            Dim girderSideSubElem4 As Integer = 0
            Dim girderSideSubElem4Up As Integer = 0
            Dim girderSideSubElem4Bottom As Integer = 0

            ' sideA gathers area from both side calls and the bottom call. It is later added to
            ' area277 and area28, so it is deducted whichever cross-girder route ran.
            Dim sideA As Double = 0
            Dim girderSidePallel As Collection = Nothing

            '单侧扣除模型
            If girderInfo.isSubGirder Then
                ' The parallel-girder parameters are passed to the side deductions only for sub
                ' girders; otherwise Nothing is passed.
                girderSidePallel = girderInfo.colParallelGirderParam
            End If
            ' Both side lines are read by index 0 and 1, so a non-Nothing sideLine needs at least
            ' two entries. When sideLine is Nothing, every side deduction stays at 0.
            If girderInfo.sideLine IsNot Nothing Then
                ' Called once per side line with the same accumulators, so each side adds its
                ' share to girderSideSubElem1 and to the other totals.
                girderSideSubElem1 += GetGirderSideSubModule(girderInfo,
                                                            girderInfo.sideLine(0),
                                                            1,
                                                            girderInterElem.colInterBoard,
                                                            girderInterElem.colInterStairsLanding,
                                                            girderSidePallel,
                                                            colGirder2,
                                                            colTYTGParam,
                                                            colYXParam,
                                                            colLJYParam,
                                                            girderInterElem.colInterYP,
                                                            False,
                                                            sideA,
                                                            girderSideSubElem2,
                                                            girderSideSubElem3,
                                                            girderSideSubElem4,
                                                            girderSideSubElem4Up,
                                                            girderSideSubElem4Bottom,
                                                            col3DCheckId)
                girderSideSubElem1 += GetGirderSideSubModule(girderInfo,
                                                            girderInfo.sideLine(1),
                                                            1,
                                                            girderInterElem.colInterBoard,
                                                            girderInterElem.colInterStairsLanding,
                                                            girderSidePallel,
                                                            colGirder2,
                                                            colTYTGParam,
                                                            colYXParam,
                                                            colLJYParam,
                                                            girderInterElem.colInterYP,
                                                            False,
                                                            sideA,
                                                            girderSideSubElem2,
                                                            girderSideSubElem3,
                                                            girderSideSubElem4,
                                                            girderSideSubElem4Up,
                                                            girderSideSubElem4Bottom,
                                                            col3DCheckId)
            End If

            ' The bottom-face deduction is computed only when the bottom face is part of the area,
            ' and it adds into sideA and girderSideSubElem1 like the side calls.
            If isAddBottom Then
                Call GetGirderBottomSubArea(girderInfo,
                                            girderInterElem.colInterLJY,
                                            colGirder2,
                                            girderInterElem.colInterBoard,
                                            girderSidePallel,
                                            girderSidePallel,
                                            sideA,
                                            girderSideSubElem1,
                                            col3DCheckId _
                                                )
            End If
            ' sideA is added to both totals because only one of them is used afterwards, depending
            ' on isDedA.
            area277 += sideA
            area28 += sideA

            '墙柱帽端头面积
            Dim interGirderArea As Double = 0

            ' When isAddGirderEnd is false, interGirderArea stays 0, so the end term drops out of
            ' all four final formulas.
            If isAddGirderEnd Then
                interGirderArea = GetGirderDTAreaByEntity(girderInfo,
                                                         True,
                                                         girderInterElem.colInterBoard,
                                                         1,
                                                         girderInterElem.colInterPole,
                                                         girderInterElem.colInterRFQPole,
                                                         girderInterElem.colInterTWall,
                                                         specialDTBlocks,
                                                          colSpecialDTLens,
                                                         col3DCheckId _
                                                         )
            End If
            ' Four final branches follow. isAddBottom sets the multiplier to 2×height+width or
            ' 2×height, and isDedA sets which cross-girder terms reduce the length and area.
            If isAddBottom Then
                If isDedA Then

                    ' As in the first route, assigning with = replaces earlier text instead of
                    ' appending to it.
                    formula = _
                        "墙帽:" + CTDbl(girderInfo.width / 1000) + Chr(247) +
                        " +" + CTDbl(girderInfo.height / 1000) +
                        Chr(247) +
                       " -扩大墙厚" + CTDbl(girderInfo.length / 1000) +
                        "-" + CTDbl(upTWallY / 1000) +
                        "-" + CTDbl(cross2Girder1End / 1000) + CStr("-") + CTDbl(upTWallLen / 1000) +
                        CStr("-") + CTDbl(area277 / 1000 / 1000) +
                        CStr("-") + CTDbl(particalCrossArea / 1000 / 1000) +
                        CStr("-") + CTDbl(girderSideSubElem1 / 1000 / 1000) +
                        CStr("-") + CTDbl(girderSideSubElem2 / 1000 / 1000) +
                        "+ 套管加腋面积:" + CTDbl(girderSideSubElem3 / 1000 / 1000) +
                        CStr("-") + CTDbl(girderSideSubElem4Up / 1000 / 1000) +
                        "+ 悬吊加腋面积:" + CTDbl(girderSideSubElem4 / 1000 / 1000) +
                        "+ 暖井面积:" + CTDbl(girderSideSubElem4Bottom / 1000 / 1000) +
                        "-A型过梁面积" + CTDbl(area1335 / 1000 / 1000) +
                        "+墙柱端头面积:" + CTDbl(interGirderArea / 1000 / 1000)
                    ' The perimeter is multiplied by the net length, the area deductions are
                    ' subtracted, and area1335 and the end area are added. With height 500, width
                    ' 300, length 4000, cross2Girder1End 600 and upTWallLen 400, the product is
                    ' 1.3×3.0 = 3.9 before the area terms.
                    returnArea = (2 * (girderInfo.height / 1000) + girderInfo.width / 1000) *
                        (girderInfo.length / 1000 - upTWallLen / 1000 - cross2Girder1End / 1000 - upTWallY / 1000) -
                        area277 / 1000 / 1000 - particalCrossArea / 1000 / 1000 _
                        - girderSideSubElem1 / 1000 / 1000 - girderSideSubElem2 / 1000 / 1000 - girderSideSubElem3 / 1000 / 1000 _
                        - girderSideSubElem4Up / 1000 / 1000 - girderSideSubElem4 / 1000 / 1000 - girderSideSubElem4Bottom / 1000 / 1000 + area1335 / 1000 / 1000 + interGirderArea / 1000 / 1000

                Else

                    ' This text shows the two cross-girder lengths under their own label, matching
                    ' the lengths cut from the net length below.
                    formula = _
                        "墙帽:" + CTDbl(girderInfo.width / 1000) + Chr(247) +
                        " +" + CTDbl(girderInfo.height / 1000) +
                        Chr(247) +
                       " -扩大墙厚" + CTDbl(girderInfo.length / 1000) +
                        "-穿梁:" + CTDbl(cross2Girder1 / 1000) +
                        "-" + CTDbl(cross2Girder2 / 1000) + "-" + CTDbl(upTWallY / 1000) + CStr("-") + CTDbl(upTWallLen / 1000) +
                        CStr("-") + CTDbl(particalCrossArea / 1000 / 1000) +
                        CStr("-") + CTDbl(area28 / 1000 / 1000) +
                       CStr("-") + CTDbl(girderSideSubElem1 / 1000 / 1000) + CStr("-") +
                   CTDbl(girderSideSubElem2 / 1000 / 1000) + "+ 套管加腋面积:" +
                   CTDbl(girderSideSubElem3 / 1000 / 1000) + CStr("-") +
                      CTDbl(girderSideSubElem4Up / 1000 / 1000) + "+ 悬吊加腋面积:" +
                      CTDbl(girderSideSubElem4 / 1000 / 1000) + "+ 暖井面积:" +
                      CTDbl(girderSideSubElem4Bottom / 1000 / 1000) +
                       "+墙柱端头面积:" + CTDbl(interGirderArea / 1000 / 1000)
                    ' Both cross-girder lengths reduce the length before the multiplication, and
                    ' area28, which includes sideA, is subtracted afterwards. With length 4000,
                    ' cross2Girder1 600, cross2Girder2 200 and upTWallLen 400, the net length is
                    ' 2.8 and the product is 1.3×2.8 = 3.64.
                    returnArea = (2 * (girderInfo.height / 1000) + girderInfo.width / 1000) *
                    (girderInfo.length / 1000 - cross2Girder1 / 1000 - cross2Girder2 / 1000 - upTWallLen / 1000 - upTWallY / 1000) -
                    particalCrossArea / 1000 / 1000 - area28 / 1000 / 1000 - girderSideSubElem1 / 1000 / 1000 - girderSideSubElem2 / 1000 / 1000 - girderSideSubElem3 / 1000 / 1000 - girderSideSubElem4Up / 1000 / 1000 - girderSideSubElem4 / 1000 / 1000 - girderSideSubElem4Bottom / 1000 / 1000 + interGirderArea / 1000 / 1000
                End If
            Else
                ' Without the bottom face the width drops out, and only the two vertical faces are
                ' multiplied by the net length.
                If isDedA Then


                    formula = "墙帽:" + CTDbl(girderInfo.height / 1000) + " + " + CTDbl(girderInfo.length / 1000) +
                        "-" + CTDbl(upTWallY / 1000) +
                        "-" + CTDbl(cross2Girder1End / 1000) + CStr("-") + CTDbl(upTWallLen / 1000) +
                        "+墙柱帽扩展墙加腋面积" + CTDbl(interGirderArea / 1000 / 1000) +
                        CStr("-") + CTDbl(area277 / 1000 / 1000) +
                        CStr("-") + CTDbl(girderSideSubElem1 / 1000 / 1000) +
                        CStr("-") + CTDbl(girderSideSubElem2 / 1000 / 1000) +
                        "+ 套管加腋面积:" + CTDbl(girderSideSubElem3 / 1000 / 1000) +
                        CStr("-") + CTDbl(girderSideSubElem4Up / 1000 / 1000) +
                        "+ 悬吊加腋面积:" + CTDbl(girderSideSubElem4 / 1000 / 1000) +
                        "+ 暖井面积:" + CTDbl(girderSideSubElem4Bottom / 1000 / 1000) +
                        CStr("-") + CTDbl(particalCrossArea / 1000 / 1000)
                    ' The same net length as the bottom-inclusive isDedA branch is used with a
                    ' 2×height multiplier, and area1335 is not added back here. With height 500
                    ' and a net length of 3.0, the product is 3.0.
                    returnArea = (2 * (girderInfo.height / 1000)) *
                        (girderInfo.length / 1000 - cross2Girder1End / 1000 - upTWallLen / 1000 - upTWallY / 1000) +
                        interGirderArea / 1000 / 1000 - area277 / 1000 / 1000 - particalCrossArea / 1000 / 1000 _
                        - girderSideSubElem1 / 1000 / 1000 - girderSideSubElem2 / 1000 / 1000 - girderSideSubElem3 / 1000 / 1000 _
                        - girderSideSubElem4Up / 1000 / 1000 - girderSideSubElem4 / 1000 / 1000 - girderSideSubElem4Bottom / 1000 / 1000

                Else
                    ' This text follows the same pattern as the bottom-inclusive non-isDedA
                    ' branch, but without the width term.
                    formula = "墙帽:" + CTDbl(girderInfo.height / 1000) + " + " + CTDbl(girderInfo.length / 1000) +
                        "-" + CTDbl(upTWallY / 1000) +
                        "-穿梁:" + CTDbl(cross2Girder1 / 1000) +
                        "-" + CTDbl(cross2Girder2 / 1000) + CStr("-") + CTDbl(upTWallLen / 1000) +
                        CStr("-") + CTDbl(particalCrossArea / 1000 / 1000) +
                        CStr("-") + CTDbl(area28 / 1000 / 1000) +
                        CStr("-") + CTDbl(girderSideSubElem1 / 1000 / 1000) + CStr("-") +
                        CTDbl(girderSideSubElem2 / 1000 / 1000) + "+ 套管加腋面积:" +
                        CTDbl(girderSideSubElem3 / 1000 / 1000) + CStr("-") +
                        CTDbl(girderSideSubElem4Up / 1000 / 1000) + "+ 悬吊加腋面积:" +
                        CTDbl(girderSideSubElem4 / 1000 / 1000) + "+ 暖井面积:" +
                        CTDbl(girderSideSubElem4Bottom / 1000 / 1000) +
                        "+墙柱端头面积:" + CTDbl(interGirderArea / 1000 / 1000)
                    ' The net length subtracts both cross-girder lengths. With height 500, length
                    ' 4000, cross2Girder1 600, cross2Girder2 200 and upTWallLen 400, the product
                    ' is 2×0.5×2.8 = 2.8 before the area deductions and the end area.
                    returnArea = (2 * (girderInfo.height / 1000)) *
                                        (girderInfo.length / 1000 - cross2Girder1 / 1000 - cross2Girder2 / 1000 - upTWallLen / 1000 - upTWallY / 1000) -
                                        particalCrossArea / 1000 / 1000 - area28 / 1000 / 1000 - girderSideSubElem1 / 1000 / 1000 - girderSideSubElem2 / 1000 / 1000 - girderSideSubElem3 / 1000 / 1000 - girderSideSubElem4Up / 1000 / 1000 - girderSideSubElem4 / 1000 / 1000 - girderSideSubElem4Bottom / 1000 / 1000 + interGirderArea / 1000 / 1000
                End If
            End If


        End If

        ' Every route assigns returnArea, so the initial 0 is never returned unchanged; the caller
        ' also receives the matching text through formula.
        Return returnArea
    End Function

#End Region
End Class
