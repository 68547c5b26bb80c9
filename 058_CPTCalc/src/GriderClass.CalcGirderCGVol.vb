' Computes the concrete volume of one girder and writes it, with a formula string, remark and
' characteristic, into a CalcResult. The rule list picks which element collections (columns,
' walls, floors, stairs, pits, rebar groups and others) are attached to a GirderVolInterELem, and
' some rules mark the girder as having true intersections. Girders with intersections take a
' polygon-intersection path that subtracts each per-category volume from width×height×length. The
' other path chains wall, cross-girder, end-point and board routines that share accumulators and
' parameter collections. Both paths feed the collected interResults to a deduction check at the
' end.
Imports System.Collections.ObjectModel
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports MathLib
Imports CadLib

Imports CPTCalc.IntersectClass
Imports CptLib
Imports Func.DrawClass
Imports Func.GeoClass
Imports CPTCalc.StringClass
Imports RevitLib.ConvertRevitGeoClass
Imports RevitLib.RevitFuncClass
Imports CPTCalc.ErrorClass
Imports System.Runtime.InteropServices


Partial Public Class GriderClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Takes its dimensions and element collections from class members (curEle, width, height,
    ''' length, colKQZ, colTwall and the like) and the filtered collections passed in, and writes
    ''' the result into calcResult. zcHeight, CGCondition and CGAddFloormode only matter for the
    ''' extra-floor count, and CGSplitmode decides whether the volume is multiplied by that count.
    ''' </summary>
    Private Sub CalcGirderCGVol(ByVal elem As Element, ByVal xs As Double, ByVal zcHeight As Double, ByVal girderAreaGraphy As GraphicsBlock, ByVal girderTJ As Double, ByVal CGCondition As Double, ByVal arrRule As ArrayList, ByVal CGAddFloormode As String, ByVal CGSplitmode As String, ByVal colCrossGrider1 As Collection, ByVal colFloor1 As Collection, ByVal colFloor2 As Collection, ByVal colEndCrossWall As Collection, ByVal colParallelGirderParam As Collection, ByVal colTYTGParam As Collection, ByVal calcItem As String, ByRef calcResult As CalcResult, ByVal characteristic As String)

        ' Holds every collection the selected rules attach. Each later routine reads it, so a rule
        ' that is off leaves its member at whatever GirderVolInterELem gives by default.
        Dim curGirderInterElem As New GirderVolInterELem
        Dim interResults As New Collection
        Dim hasIntersect As Boolean = False
        Dim interColGirder As Collection = Nothing
        Dim interParallelGirderParam As Collection = Nothing
        Dim interTYTGParam As Collection = Nothing
        Dim hasTYTG As Boolean = False
        ' These start empty and only the "相交板" rule swaps in colFloor1 and colFloor2. Without that
        ' rule the later volume routines get empty collections, not Nothing.
        Dim ignoreInterTWall As New Collection
        Dim ignoreInterTWallOpening As New Collection
        ' These three flags come from the wall-related rules and are passed unchanged to whichever
        ' volume path runs, so they shape how walls are cut in both branches.
        Dim useCrossWall As Boolean = False
        Dim segCross As Boolean = False
        Dim useArcWall As Boolean = False
        ' A Nothing or empty rule list skips all matching. The girder then goes down the
        ' non-intersect branch with every interaction collection left unset.
        If Not arrRule Is Nothing Then
            If arrRule.Count > 0 Then
                ' Every column in colKQZ is attached, but the intersect path is only forced when
                ' at least one of them is a slanted FamilyInstance. Vertical columns alone leave
                ' hasIntersect unchanged.
                If arrRule.Contains("相交砼柱") Then
                    curGirderInterElem.colInterPole = colKQZ
                    Dim slantColCount As Double = 0
                    For Each pCol As Element In colKQZ
                        If TypeOf (pCol) Is FamilyInstance Then
                            If CType(pCol, FamilyInstance).IsSlantedColumn Then
                                slantColCount += 1
                            End If
                        End If
                    Next
                    ' Example: with three columns of which one has IsSlantedColumn true,
                    ' slantColCount is 1 and the polygon-intersection path will be used.
                    If slantColCount > 0 Then
                        hasIntersect = True
                    End If
                End If
                If arrRule.Contains("相交小钢柱") Then
                    ' The filtered rules pass curEle, a class member, to FilterIntersectElement
                    ' with the flag True. hasIntersect is set only when the filtered result is
                    ' non-null and non-empty, so a rule that matches nothing does not change the
                    ' path.
                    curGirderInterElem.colInterXG = FilterIntersectElement(curEle, colXG, True)
                    If Not curGirderInterElem.colInterXG Is Nothing AndAlso curGirderInterElem.colInterXG.Count > 0 Then
                        hasIntersect = True
                    End If
                End If
                If arrRule.Contains("相交钢梯") Then
                    curGirderInterElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                    If Not curGirderInterElem.colInterZM Is Nothing AndAlso curGirderInterElem.colInterZM.Count > 0 Then
                        hasIntersect = True
                    End If
                End If
                If arrRule.Contains("相交砼梯") Then
                    ' Attaches the wall collection without filtering and does not set
                    ' hasIntersect. The walls are handled through useCrossWall in either branch.
                    curGirderInterElem.colInterTWall = colTwall
                    useCrossWall = True
                End If
                ' Either wall rule attaches the same colTwall and sets segCross. Several wall
                ' rules together just reassign the same collection and raise more flags.
                If arrRule.Contains("砼墙") OrElse arrRule.Contains("砼墙中异形柱扣减") Then
                    curGirderInterElem.colInterTWall = colTwall
                    segCross = True
                End If
                If arrRule.Contains("相交门、通风口") Then
                    curGirderInterElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                    If Not curGirderInterElem.colInterMTJ Is Nothing AndAlso curGirderInterElem.colInterMTJ.Count > 0 Then
                        hasIntersect = True
                    End If
                End If
                ' Both rule spellings lead to the same filtered attachment, so listing both gives
                ' the same result as listing one.
                If arrRule.Contains("扣减钢筋检查井") OrElse arrRule.Contains("云转圈扣减钢筋检查井") Then
                    curGirderInterElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                    If Not curGirderInterElem.colInterDLJC Is Nothing AndAlso curGirderInterElem.colInterDLJC.Count > 0 Then
                        hasIntersect = True
                    End If
                End If
                If arrRule.Contains("扣减井圈") Then
                    curGirderInterElem.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
                    If Not curGirderInterElem.colInterJSJ Is Nothing AndAlso curGirderInterElem.colInterJSJ.Count > 0 Then
                        hasIntersect = True
                    End If
                End If
                If arrRule.Contains("扣减井沟") Then
                    curGirderInterElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                    If Not curGirderInterElem.colInterJCL Is Nothing AndAlso curGirderInterElem.colInterJCL.Count > 0 Then
                        hasIntersect = True
                    End If
                End If
                If arrRule.Contains("围墙下部基础") OrElse arrRule.Contains("围墙下部带形基础") Then
                    curGirderInterElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                    If Not curGirderInterElem.colInterTXJC Is Nothing AndAlso curGirderInterElem.colInterTXJC.Count > 0 Then
                        hasIntersect = True
                    End If
                End If
                If arrRule.Contains("扣减设备基础") Then
                    curGirderInterElem.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                    If Not curGirderInterElem.colInterSBJC Is Nothing AndAlso curGirderInterElem.colInterSBJC.Count > 0 Then
                        hasIntersect = True
                    End If
                End If
                If arrRule.Contains("砼墙中弧形墙扣减") Then
                    curGirderInterElem.colInterTWall = colTwall
                    useArcWall = True
                End If
                ' Only this rule makes interColGirder and interParallelGirderParam non-null.
                ' Without it, GetCrossGirderLength and GetGirderVolumeBoardAreaByEntity receive
                ' Nothing for them in the non-intersect branch.
                If arrRule.Contains("相交梁") Then
                    curGirderInterElem.colInterGirder = colCrossGrider1
                    interColGirder = colGirder
                    interParallelGirderParam = colParallelGirderParam
                End If
                ' Besides attaching colFloor, this replaces the empty ignore collections with the
                ' caller's colFloor1 and colFloor2, which go into the board-area and
                ' intersect-volume routines.
                If arrRule.Contains("相交板") Then
                    curGirderInterElem.colInterBoard = colFloor
                    ignoreInterTWall = colFloor1
                    ignoreInterTWallOpening = colFloor2
                End If
                If arrRule.Contains("相交后浇带") Then
                    curGirderInterElem.colInterHJD = colHJD
                End If
                ' Sets both the parameter collection used by the board-area routine and the
                ' element collection used by the intersect routines, so the two stay in step.
                If arrRule.Contains("和框架梁、拓扑梁相交(体积)") Then
                    interTYTGParam = colTYTGParam
                    curGirderInterElem.colInterTYTG = colTYTG
                End If
                ' Only sets a flag. The girderTJ value passed in is subtracted later, and only in
                ' the non-intersect branch.
                If arrRule.Contains("相交梁加腋") Then
                    hasTYTG = True
                End If
                If arrRule.Contains("梁中钢筋.直钢筋") Then
                    curGirderInterElem.colInterYZZ = colYZZ
                End If
                If arrRule.Contains("梁中钢筋.弯起筋") Then
                    curGirderInterElem.colInterYZL = colYZL
                End If
                ' This rule and the next both route their collections into colInterYZQ through
                ' CopyCollection, so with both on, colInterYZQ gets both colYZQ and colYZNEQ.
                If arrRule.Contains("梁中钢筋.箍筋(不扣搭接可提高)") Then
                    CopyCollection(colYZQ, curGirderInterElem.colInterYZQ)
                End If
                If arrRule.Contains("梁中钢筋.内筋") Then
                    CopyCollection(colYZNEQ, curGirderInterElem.colInterYZQ)
                End If

                If arrRule.Contains("梁中钢筋.吊筋") Then
                    curGirderInterElem.colInterYZB = colYZB
                End If
                If arrRule.Contains("梁中钢筋.腰筋") Then
                    curGirderInterElem.colInterYZYTB = colYZYTB
                    ' Among the rebar rules, only the waist, top and tie groups switch to the
                    ' intersect path when non-empty. The straight, bent and hanger groups are
                    ' attached without changing hasIntersect.
                    If Not curGirderInterElem.colInterYZYTB Is Nothing AndAlso curGirderInterElem.colInterYZYTB.Count > 0 Then
                        hasIntersect = True
                    End If
                End If
                If arrRule.Contains("梁中钢筋.扣筋") Then
                    curGirderInterElem.colInterYZKTB = colYZKTB
                    If Not curGirderInterElem.colInterYZKTB Is Nothing AndAlso curGirderInterElem.colInterYZKTB.Count > 0 Then
                        hasIntersect = True
                    End If
                End If
                If arrRule.Contains("梁中钢筋.拉筋") Then
                    curGirderInterElem.colInterYZLT = colYZLT
                    If Not curGirderInterElem.colInterYZLT Is Nothing AndAlso curGirderInterElem.colInterYZLT.Count > 0 Then
                        hasIntersect = True
                    End If
                End If
            End If
        End If
        ' Stays 0 unless the extra-floor branch runs. Both the characteristic text and the
        ' split-mode multiplication below read it.
        Dim addFloorNumber As Int32 = 0
        ' Runs only for a positive zjCCondition. GetAddfloor supplies the remark text and the
        ' floor count, and the characteristic is rebuilt from the passed-in characteristic plus
        ' that count.
        If zjCCondition > 0 Then
            calcResult.remark += GetAddfloor(zcHeight, CGCondition, zjCCondition, CGAddFloormode, addFloorNumber) + "\n"
            calcResult.characteristic = characteristic + ",增加工程量按" + CStr(addFloorNumber) + "层计算"
        End If
        ' The polygon path subtracts per-category volumes computed from geometry. The else path
        ' builds the deductions step by step from shared accumulators.
        If hasIntersect Then
            Dim bHasIntF As Boolean = False
            Dim girderVolInfo As GirderVolInfo = GetPolygonGirderIntersectVol1(curEle, useCrossWall, segCross, useArcWall, curGirderInterElem, interResults, calcItem, bHasIntF)
            ' When the first routine reports bHasIntF, its result is thrown away and fully
            ' replaced by the second routine's output for the same inputs.
            If bHasIntF Then
                girderVolInfo = GetPolygonGirderIntersectVol2(curEle, useCrossWall, segCross, useArcWall, curGirderInterElem, interResults, calcItem)
            End If

            calcResult.formula = "L(m)=" + CTDbl((width) / 1000) + "×H(m)=" + CTDbl((height) / 1000) + "×Lm(m)=" + CTDbl(length / 1000)
            ' Each dimension is divided by 1000, turning the millimetre values labelled (m) in the
            ' formula into metres. Example: 300×600×6000 gives 0.3×0.6×6 = 1.08 m³.
            calcResult.result = (width) / 1000 * (height / 1000) * (length / 1000)
            calcResult.formula += "-砼柱(垂直)(m³," + CTDbl(girderVolInfo.interYZZVol / 1000 / 1000 / 1000) + ")" + _
                                  "-砼柱(水平)(m³," + CTDbl(girderVolInfo.interYZLVol / 1000 / 1000 / 1000) + ")" + _
                                  "-柱帽(m³," + CTDbl(girderVolInfo.interYZQVol / 1000 / 1000 / 1000) + ")" + _
                                  "-柱内筋(m³," + CTDbl(girderVolInfo.InterYZNEQVol / 1000 / 1000 / 1000) + ")" + _
                                  "-柱靴(m³," + CTDbl(girderVolInfo.interYZBVol / 1000 / 1000 / 1000) + ")" + _
                                  "-柱腰筋(m³," + CTDbl(girderVolInfo.interYZYTBVol / 1000 / 1000 / 1000) + ")" + _
                                  "-柱牛腿(m³," + CTDbl(girderVolInfo.interYZKTBVol / 1000 / 1000 / 1000) + ")" + _
                                  "-柱拉筋(m³," + CTDbl(girderVolInfo.interYZLTVol / 1000 / 1000 / 1000) + ")" + _
                                  "-相交小钢柱(m³," + CTDbl(girderVolInfo.interXGVol / 1000 / 1000 / 1000) + ")" + _
                                  "-相交钢梯(m³," + CTDbl(girderVolInfo.interZMVol / 1000 / 1000 / 1000) + ")" + _
                                  "-相交砼柱(m³," + CTDbl(girderVolInfo.interPoleVol / 1000 / 1000 / 1000) + ")" + _
                                  "-相后浇带(m³," + CTDbl(girderVolInfo.interHJDVol / 1000 / 1000 / 1000) + ")" + _
                                  "-相交梁(m³," + CTDbl(girderVolInfo.interGirderVol / 1000 / 1000 / 1000) + ")" + _
                                  "-相交墙(m³," + CTDbl(girderVolInfo.interTWallVol / 1000 / 1000 / 1000) + ")" + _
                                  "-相交板(m³," + CTDbl(girderVolInfo.interBoardVol / 1000 / 1000 / 1000) + ")" + _
                                  "-相交钢筋检查井(m³," + CTDbl(girderVolInfo.interJCLVol / 1000 / 1000 / 1000) + ")" + _
                                  "-扣减设备基础(m³," + CTDbl(girderVolInfo.interSBJCVol / 1000 / 1000 / 1000) + ")" + _
                                  "-扣减钢筋检查井(m³," + CTDbl(girderVolInfo.interDLJCVol / 1000 / 1000 / 1000) + ")" + _
                                  "-扣减围墙基础(m³," + CTDbl(girderVolInfo.interTXJCVol / 1000 / 1000 / 1000) + ")" + _
                                  "-扣减井圈(m³," + CTDbl(girderVolInfo.interJSJVol / 1000 / 1000 / 1000) + ")" + _
                                  "-门、通风口(m³," + CTDbl(girderVolInfo.interMTJVol / 1000 / 1000 / 1000) + ")" + _
                                  "-相交加腋(m³," + CTDbl(girderVolInfo.interTYTGVol / 1000 / 1000 / 1000)
            ' All category volumes are summed in cubic millimetres and divided by 1000 three
            ' times. Example: a total of 27,000,000 mm³ removes 0.027 m³, taking 1.08 down to
            ' 1.053.
            calcResult.result -= (girderVolInfo.interJCLVol + girderVolInfo.interMTJVol + girderVolInfo.interSBJCVol + girderVolInfo.interJSJVol + girderVolInfo.interTXJCVol + girderVolInfo.interDLJCVol + _
                                  girderVolInfo.interYZZVol + girderVolInfo.interYZLVol + girderVolInfo.interYZQVol + girderVolInfo.InterYZNEQVol + girderVolInfo.interYZBVol + girderVolInfo.interYZYTBVol + _
                                  girderVolInfo.interYZKTBVol + girderVolInfo.interYZLTVol + girderVolInfo.interXGVol + girderVolInfo.interZMVol + girderVolInfo.interPoleVol + girderVolInfo.interHJDVol + _
                                  girderVolInfo.interTWallVol + girderVolInfo.interGirderVol + girderVolInfo.interBoardVol + girderVolInfo.interTYTGVol) / 1000 / 1000 / 1000
        Else
            ' Zero-initialised accumulators that are handed to the wall, cross-girder and
            ' end-point routines and read back in the formula and result below.
            Dim interQHQVol As Double = 0
            Dim interFloorVol As Double = 0
            Dim interBoardVol As Double = 0
            Dim interHJDVol As Double = 0
            Dim interQHVol As Double = 0
            Dim interTWallVol As Double = 0
            Dim interPoleVol As Double = 0
            Dim interTWallParam As Collection = Nothing
            Dim interTWallGraphys() As GraphicsBlock = Nothing
            Dim interJCLVol As Double = 0
            ' Runs first because it produces interTWallGraphys and interTWallParam, which the
            ' cross-girder and end-point steps consume.
            SubstractTWallVol(useCrossWall, segCross, useArcWall, curGirderInterElem.colInterYZL, curGirderInterElem.colInterPole, curGirderInterElem.colInterHJD, curGirderInterElem.colInterTWall, interPoleVol, interHJDVol, interTWallVol, interJCLVol, interTWallGraphys, interTWallParam, colEndCrossWall, interResults, interQHQVol, curGirderInterElem.colInterYZQ, interQHVol, curGirderInterElem.colInterYZB, interFloorVol, interBoardVol, curGirderInterElem.colInterYZZ)

            Dim interPoleLength As Double = 0
            Dim secInterPoleVol As Double = 0
            Dim interPoleVol2 As Double = 0
            Dim interCrossGirderArr As New ElementArray
            Dim interCrossGirderArr2 As New ElementArray
            Dim interCrossGirderParam As Collection = Nothing
            Dim crossGirderLegnth As Double = 0
            Dim crossGirderPoleVol As Double = 0
            Dim crossGirderTWallParam As Collection = Nothing

            ' Uses the wall graphics from the previous step and fills the cross-girder arrays,
            ' interPoleLength, interPoleVol2 and crossGirderLegnth. Those are read by
            ' SubEndPointGirder and the final result.
            GetCrossGirderLength(interColGirder, False, interTWallGraphys, interPoleLength, interPoleVol2, interCrossGirderArr, interCrossGirderArr2, interTWallParam, interCrossGirderParam, crossGirderLegnth, crossGirderPoleVol, crossGirderTWallParam, interResults)
            ' Works on the two cross-girder arrays from the previous call together with
            ' interPoleLength and interPoleVol2, so it must run after GetCrossGirderLength.
            SubEndPointGirder(curEle, interTWallGraphys, interCrossGirderArr, interCrossGirderArr2, interPoleVol2, interPoleLength, secInterPoleVol, interCrossGirderParam, crossGirderTWallParam, interResults)
            ' Merges the cross-girder parameters into interTWallParam before the board-area
            ' routine reads that collection. Calling it later would leave the cross-girder data
            ' out of the girder volume.
            AddParam(interTWallParam, interCrossGirderParam)

            Dim crossGirderBoardVol As Double = 0
            Dim crossGirderQHQVol As Double = 0
            ' The board-area routine starts the deduction total from the girder's area graphics
            ' and coefficient xs, given the ignore and parameter collections gathered above.
            Dim girderVol As Double = GetGirderVolumeBoardAreaByEntity(curEle, girderAreaGraphy, xs, ignoreInterTWall, interParallelGirderParam, interTYTGParam, interTWallParam, crossGirderBoardVol, crossGirderLegnth, crossGirderQHQVol, interResults)
            ' Adds the volume of the rule-attached intersecting elements to the same total, which
            ' is subtracted as one amount in the result below.
            girderVol += GetGirderIntersectVol(curEle, curGirderInterElem, ignoreInterTWall, ignoreInterTWallOpening, interResults, calcItem)
            Dim girderTJVol As Double = 0
            ' The haunch value girderTJ is subtracted as given, with no /1000 conversion, unlike
            ' the other deductions.
            If hasTYTG Then
                girderTJVol = girderTJ
            End If
            calcResult.formula = "L(m)=" + CTDbl((width) / 1000) + "×H(m)=" + CTDbl((height) / 1000) + "×Lm(m)=" + CTDbl(length / 1000) + "-沿梁方向相交的两梁的宽度(m," + CTDbl(interPoleLength / 1000) + ")-砼柱(m," + CTDbl(interPoleVol2 / 1000) + _
                               ")-端部砼柱体积(m³," + CTDbl(interBoardVol / 1000 / 1000 / 1000) + ")-端部砼柱体积(m³," + CTDbl(interPoleVol / 1000 / 1000 / 1000) + _
                               ")-端部砼墙体积(m³," + CTDbl(interQHQVol / 1000 / 1000 / 1000) + ")-端部砼钢筋检查井体积(m³," + CTDbl(interFloorVol / 1000 / 1000 / 1000) + _
                               ")-端部砼轴线体积(m³," + CTDbl(interQHVol / 1000 / 1000 / 1000) + ")-相交砼柱(m³," + CTDbl(interHJDVol / 1000 / 1000 / 1000) + _
                               ")-相后浇带(m³," + CTDbl(interTWallVol / 1000 / 1000 / 1000) + ")-相交墙(m³," + CTDbl(interJCLVol / 1000 / 1000 / 1000) + _
                               ")-相交梁(m³," + CTDbl(crossGirderLegnth / 1000 / 1000 / 1000) + ")-相交板(m³," + CTDbl(girderVol / 1000 / 1000 / 1000) + _
                               ")-扣减加腋(m³," + CTDbl(girderTJVol) + ")-相交砼柱(m³," + CTDbl(crossGirderQHQVol / 1000 / 1000 / 1000)
            ' Length deductions act on the prism before the volume deductions. Example: width 300,
            ' height 600, length 6000, interPoleLength 400 and interPoleVol2 0 give 1,008,000,000
            ' mm³, which is 1.008 m³ before the other terms and girderTJVol.
            calcResult.result = (width * height * (length - interPoleLength - interPoleVol2) - interBoardVol - interPoleVol - interQHQVol - interFloorVol - _
                                interQHVol - interHJDVol - interTWallVol - interJCLVol - crossGirderLegnth - girderVol - crossGirderQHQVol) / 1000 / 1000 / 1000 - girderTJVol
        End If
        ' In this split mode the result is multiplied by addFloorNumber. When zjCCondition is not
        ' positive that count stays 0, so the result becomes 0.
        If CGSplitmode = "柱不扣梁" Then
            calcResult.formula = "×L(m)=" + calcResult.formula + "×" + CStr(addFloorNumber)
            calcResult.result *= addFloorNumber
        End If
        ' Runs on both paths and passes along everything collected in interResults, plus the
        ' current type from MemoryProperDataClass.
        GetDedectionsCheckContent(curEle, interResults, ElevationLib.MemoryProperDataClass.CurType, calcItem, calcResult)

    End Sub
End Class
