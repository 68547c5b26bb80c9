' Computes a wall's volume for the part of a story above the height CGCondition, split into
' stacked bands of height ZJCCondition, and writes each band's formula and the weighted total into
' calcResult. Each band is either sliced from curSolid between two horizontal planes or, for
' rectangular walls, built as length × height × ply, and the volumes of intersecting elements are
' then subtracted. Heights and lengths are in millimetres, while Revit works in feet, so the plane
' heights are divided by 304.8 and solid volumes are scaled to cubic metres. Every band adds to
' the shared colDedBlock, which the deduction check after the loop receives.
Imports Autodesk.Revit.DB
Imports CadLib
Imports CptLib
Imports ElevationLib.MemoryProperDataClass
Imports RevitLib

Partial Public Class WallClass
    Inherits BaoWenDecorateBase


    ''' <summary>
    ''' 计算室内墙装修面积体积
    ''' </summary>
    Private Sub CalcSTWallSplitCGVol(ByVal wallLen As Double, ByVal curSolid As Solid, ByVal zcHeight As Double,
                                     ByVal isSubSpecialCpt As Boolean, ByVal isDedParallel1 As Boolean,
                                     ByVal isDedParallel2 As Boolean, ByVal isDedUnparallel As Boolean,
                                     ByVal wallInterElem As WallInterElem, ByVal usColTWall As Collection,
                                     ByVal usColGirder As Collection, ByVal usColSlopeGirder As Collection,
                                     ByVal usColFloor As Collection, ByVal usColSlopeFloor As Collection,
                                     ByVal mbHoleCondition As Double, ByVal CGVolMethod As CalcMethod,
                                     ByVal CGAddFloorMethod As CalcMethod, ByVal cgSplitMethod As CalcMethod,
                                     ByRef calcResult As CalcResult, ByVal countItem As String, ByVal characteristic As String)
        ' Stays 0 when ZJCCondition is not positive, so the band loop then does not run and only
        ' the final deduction check executes.
        Dim iAddfloorCount As Integer = 0
        ' Shared by every band and handed to GetDedectionsCheckContent at the end; it is never
        ' cleared between bands.
        Dim colDedBlock As New Collection

        ' When the story height does not exceed CGCondition, no band volume is computed and
        ' calcResult is changed only by the deduction check.
        If zcHeight > CGCondition Then
            If ZJCCondition > 0 Then
                ' GetAddfloor sets iAddfloorCount through its last argument, using
                ' CGAddFloorMethod.mode. Its text is appended to the remark, but the
                ' characteristic is replaced by the passed-in characteristic plus the band count.
                calcResult.remark += GetAddfloor(zcHeight, CGCondition, ZJCCondition, CGAddFloorMethod.mode, iAddfloorCount) + "；"
                calcResult.characteristic = characteristic + "分割层数：" + CStr(iAddfloorCount) + "层；"
            End If
            For j = 1 To iAddfloorCount
                ' Bands start CGCondition above zcDownHeight and step by ZJCCondition, and the
                ' last band stretches to zcUpHeight. Example: zcDownHeight 0, CGCondition 3600,
                ' ZJCCondition 1200, two bands and zcUpHeight 6000 give 3600–4800 and 4800–6000.
                Dim CGDownHeight As Double = zcDownHeight + CGCondition + (j - 1) * ZJCCondition
                Dim CGUpHeight As Double = If(j = iAddfloorCount, zcUpHeight, zcDownHeight + CGCondition + j * ZJCCondition)
                ' Declared as Integer, so the band height is rounded to a whole number before it
                ' is used in the formulas.
                Dim CGHeight As Integer = CGUpHeight - CGDownHeight

                Dim countFormula As String
                Dim resVal As Double

                Dim sumInterYZZVol As Double = 0, sumInterYZLVol As Double = 0, sumInterYZQVol As Double = 0, sumInterYZNEQVol As Double = 0, sumInterYZBVol As Double = 0
                Dim sumInterPoleVol As Double = 0, sumInterMTJVol As Double = 0, sumInterHJDVol As Double = 0, sumInterGirderVol As Double = 0, sumInterBoardVol As Double = 0
                Dim tmpVol As Double = 0
                Dim bulkTmpInfo As WallVolInfo = Nothing
                Dim sumInterRFQPoleVol As Double = 0
                Dim subOverDis As Double = 0
                Dim sumInterRFQGirderVol As Double = 0
                Dim addCondition As Double = 0
                Dim addConditionStr As String = ""
                Dim overheightArea As Double = 0

                ' Rectangular walls that are not special keep each deduction as a separate running
                ' sum. On this path tmpVol stays 0 and bulkTmpInfo stays Nothing, and only the
                ' last result branch below reads it.
                If isRectWall AndAlso Not isSubSpecialCpt Then
                    Dim usColSlopeFloor1 As Collection = Nothing
                    Dim dedBlocks() As GraphicsBlock = Nothing

                    ' The class-level colSubVolPole is reset for each band before
                    ' GetTWallSubPoleAndYZVol runs.
                    colSubVolPole = New Collection
                    GetTWallSubPoleAndYZVol(CGUpHeight, CGDownHeight, wallInterElem.colInterYZL, wallInterElem.colInterPole, wallInterElem.colInterMCD,
                                            wallInterElem.listInterRFQPole, wallInterElem.colInterHJD, dedBlocks, sumInterYZLVol, sumInterPoleVol, sumInterRFQPoleVol,
                                            sumInterHJDVol, usColSlopeFloor1, colDedBlock, sumInterYZQVol, wallInterElem.colInterYZQ, sumInterYZBVol, wallInterElem.colInterYZB,
                                            sumInterYZNEQVol, sumInterYZZVol, wallInterElem.colInterYZZ)
                    ' The result is subtracted from wallLen in the band's net area. The dedBlocks
                    ' and usColSlopeFloor1 values left by the previous call are passed on here.
                    subOverDis = CalcSubLen(CGUpHeight, CGDownHeight, usColTWall, CurGraphy, dedBlocks, usColSlopeFloor1, Nothing, sumInterMTJVol, colDedBlock)


                    ' addCondition is subtracted from the band height in the net area, and
                    ' addConditionStr is inserted into the formula text.
                    addCondition = GetWallAverGirderBoardPlyByEntity(curEle, CGUpHeight, CGDownHeight, isDedParallel1, isDedParallel2, isDedUnparallel, 1, usColGirder,
                                                                     wallInterElem.listInterRFQGirder, sumInterRFQGirderVol, usColFloor, usColSlopeFloor1, colDedBlock, addConditionStr)
                    ' The upper plane's normal points down and the lower plane's normal points up,
                    ' so the two half-space cuts keep only the slab between CGDownHeight and
                    ' CGUpHeight.
                    Dim planeUp As Plane = RevitVersionClass.NewPlane(New XYZ(0, 0, -1), New XYZ(0, 0, CGUpHeight / 304.8))
                    Dim tmpUpVolume As Solid = BooleanOperationsUtils.CutWithHalfSpace(curSolid, planeUp)
                    Dim planeDown As Plane = RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, CGDownHeight / 304.8))
                    tmpUpVolume = BooleanOperationsUtils.CutWithHalfSpace(tmpUpVolume, planeDown)
                    GetTQIntersectVolume(tmpUpVolume, isDedParallel1, isDedParallel2, isDedUnparallel, wallInterElem.colInterPole, wallInterElem.listInterRFQPole, usColTWall, usColGirder,
                                         wallInterElem.listInterRFQGirder, sumInterRFQGirderVol, usColFloor, usColSlopeGirder, usColSlopeFloor, Nothing, sumInterGirderVol, sumInterBoardVol,
                                         0, colDedBlock, countItem)
                    ' mbHoleCondition is scaled by 1000 × 1000, from square metres to square
                    ' millimetres, the unit of overheightArea.
                    CalcSubOverheightDoorWindowArea(CGUpHeight, CGDownHeight, wallInterElem.colInterMCD, m_doc, m_app, curEle, mbHoleCondition * 1000 * 1000, overheightArea,
                                                    0, colDedBlock)
                Else
                    Dim wallUpPlane As Plane = RevitVersionClass.NewPlane(New XYZ(0, 0, -1), New XYZ(0, 0, CGUpHeight / 304.8))
                    Dim tmpUpVolume As Solid = BooleanOperationsUtils.CutWithHalfSpace(curSolid, wallUpPlane)
                    Dim wallDownPlane As Plane = RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, CGDownHeight / 304.8))
                    tmpUpVolume = BooleanOperationsUtils.CutWithHalfSpace(tmpUpVolume, wallDownPlane)
                    ' The cut can be Nothing when the band misses the solid, and the band volume
                    ' is then 0.
                    If tmpUpVolume Is Nothing Then
                        tmpVol = 0
                    Else
                        ' Revit reports volume in cubic feet, and multiplying by 0.3048 three
                        ' times gives cubic metres. The WallVolInfo deductions, by contrast, are
                        ' divided by 1000³ below.
                        tmpVol = tmpUpVolume.Volume * 0.3048 * 0.3048 * 0.3048
                    End If
                    ' This overload returns all the deductions in one WallVolInfo, which both the
                    ' Not isRectWall branch and the isSubSpecialCpt branch read.
                    bulkTmpInfo = GetTQIntersectVolume(tmpUpVolume, isDedParallel1, isDedParallel2, isDedUnparallel, wallInterElem, colDedBlock, countItem)
                End If
                ' Irregular walls start from the sliced solid's volume. Rectangular special walls
                ' reach the next branch with the same WallVolInfo but start from wallLen ×
                ' CGHeight × ply.
                If Not isRectWall Then
                    countFormula = "ST跨层间墙面：" + CTDbl(tmpVol) + "-扣「异型柜面」" + CTDbl(bulkTmpInfo.interYZZVol / 1000 / 1000 / 1000) + "-扣「Ⅰ面层」" + CTDbl(bulkTmpInfo.interYZLVol / 1000 / 1000 / 1000) + "-扣「Ⅰ龙骨」" + CTDbl(bulkTmpInfo.interYZQVol / 1000 / 1000 / 1000) +
                           "-扣「Ⅰ架空骨架」" + CTDbl(bulkTmpInfo.interYZNEQVol / 1000 / 1000 / 1000) + "-扣「Ⅰ磨边圆弧面层」" + CTDbl(bulkTmpInfo.interYZBVol / 1000 / 1000 / 1000) + "-扣「Ⅱ木龙骨」" + CTDbl(bulkTmpInfo.interYZYTBVol / 1000 / 1000 / 1000) +
                           "-扣「Ⅱ面层」" + CTDbl(bulkTmpInfo.interYZKTBVol / 1000 / 1000 / 1000) + "-扣「Ⅱ龙骨」" + CTDbl(bulkTmpInfo.interYZLTVol / 1000 / 1000 / 1000) + "-扣「网架柱」" + CTDbl(bulkTmpInfo.interXGVol / 1000 / 1000 / 1000) + "-扣「顶板」" + CTDbl(bulkTmpInfo.interZDVol / 1000 / 1000 / 1000) +
                           "-扣「门套」" + CTDbl(bulkTmpInfo.interMTJVol / 1000 / 1000 / 1000) + "-扣「机房罩」" + CTDbl(bulkTmpInfo.interJSJVol / 1000 / 1000 / 1000) + "-扣「卫生池」" + CTDbl(bulkTmpInfo.interJCLVol / 1000 / 1000 / 1000) + "-扣「射流井」" + CTDbl(bulkTmpInfo.interSBJCVol / 1000 / 1000 / 1000) + "-扣「图形加长」" +
                           CTDbl(bulkTmpInfo.interTXJCVol / 1000 / 1000 / 1000) + "-扣「导流机槽」" + CTDbl(bulkTmpInfo.interDLJCVol / 1000 / 1000 / 1000) + "-扣「栅门」" + CTDbl(bulkTmpInfo.interZMVol / 1000 / 1000 / 1000) + "-扣「线条」" + CTDbl(bulkTmpInfo.interPoleVol / 1000 / 1000 / 1000) + "-扣「网架线条」" +
                           CTDbl(bulkTmpInfo.InterRFQPoleVol / 1000 / 1000 / 1000) + "-扣「幻灯片」" + CTDbl(bulkTmpInfo.interHJDVol / 1000 / 1000 / 1000) + "-扣「地砖」" + CTDbl(bulkTmpInfo.interTWallVol / 1000 / 1000 / 1000) + "-扣「木装饰条」" + CTDbl(bulkTmpInfo.interGirderVol / 1000 / 1000 / 1000) +
                           "-扣「网架木装饰条」" + CTDbl(bulkTmpInfo.InterRFQGirderVol / 1000 / 1000 / 1000) + "-扣「木跳板」" + CTDbl(bulkTmpInfo.interBoardVol / 1000 / 1000 / 1000) + "-扣「迷糊成洞」" + CTDbl(bulkTmpInfo.interMCDVol / 1000 / 1000 / 1000)


                    ' The WallVolInfo fields are divided by 1000³ before they are subtracted from
                    ' tmpVol. Example: tmpVol 2.4 and deductions totalling 300,000,000 give 2.1.
                    resVal = tmpVol - (bulkTmpInfo.interYZZVol + bulkTmpInfo.interYZLVol + bulkTmpInfo.interYZQVol + bulkTmpInfo.interYZNEQVol + bulkTmpInfo.interYZBVol + bulkTmpInfo.interYZYTBVol + bulkTmpInfo.interYZKTBVol + bulkTmpInfo.interYZLTVol +
                                       bulkTmpInfo.interXGVol + bulkTmpInfo.interZDVol + bulkTmpInfo.interZMVol + bulkTmpInfo.interPoleVol + bulkTmpInfo.InterRFQPoleVol + bulkTmpInfo.interMTJVol + bulkTmpInfo.interJSJVol + bulkTmpInfo.interJCLVol + bulkTmpInfo.interSBJCVol + bulkTmpInfo.interTXJCVol + bulkTmpInfo.interDLJCVol + bulkTmpInfo.interHJDVol + bulkTmpInfo.interTWallVol + bulkTmpInfo.interGirderVol + bulkTmpInfo.InterRFQGirderVol + bulkTmpInfo.interBoardVol + bulkTmpInfo.interMCDVol) / 1000 / 1000 / 1000
                ElseIf isSubSpecialCpt Then
                    ' The gross factors are shown in metres, each divided by 1000, followed by the
                    ' same deduction list as the irregular-wall text.
                    countFormula = "ST跨层间墙面：" + CTDbl(wallLen / 1000) + "*" + CTDbl(CGHeight / 1000) + "*" + CTDbl(ply / 1000) + "-扣「异型柜面」" + CTDbl(bulkTmpInfo.interYZZVol / 1000 / 1000 / 1000) + "-扣「Ⅰ面层」" + CTDbl(bulkTmpInfo.interYZLVol / 1000 / 1000 / 1000) + "-扣「Ⅰ龙骨」" + CTDbl(bulkTmpInfo.interYZQVol / 1000 / 1000 / 1000) +
                           "-扣「Ⅰ架空骨架」" + CTDbl(bulkTmpInfo.interYZNEQVol / 1000 / 1000 / 1000) + "-扣「Ⅰ磨边圆弧面层」" + CTDbl(bulkTmpInfo.interYZBVol / 1000 / 1000 / 1000) + "-扣「Ⅱ木龙骨」" + CTDbl(bulkTmpInfo.interYZYTBVol / 1000 / 1000 / 1000) +
                           "-扣「Ⅱ面层」" + CTDbl(bulkTmpInfo.interYZKTBVol / 1000 / 1000 / 1000) + "-扣「Ⅱ龙骨」" + CTDbl(bulkTmpInfo.interYZLTVol / 1000 / 1000 / 1000) + "-扣「网架柱」" + CTDbl(bulkTmpInfo.interXGVol / 1000 / 1000 / 1000) + "-扣「顶板」" + CTDbl(bulkTmpInfo.interZDVol / 1000 / 1000 / 1000) +
                           "-扣「门套」" + CTDbl(bulkTmpInfo.interMTJVol / 1000 / 1000 / 1000) + "-扣「机房罩」" + CTDbl(bulkTmpInfo.interJSJVol / 1000 / 1000 / 1000) + "-扣「卫生池」" + CTDbl(bulkTmpInfo.interJCLVol / 1000 / 1000 / 1000) + "-扣「射流井」" + CTDbl(bulkTmpInfo.interSBJCVol / 1000 / 1000 / 1000) + "-扣「图形加长」" +
                           CTDbl(bulkTmpInfo.interTXJCVol / 1000 / 1000 / 1000) + "-扣「导流机槽」" + CTDbl(bulkTmpInfo.interDLJCVol / 1000 / 1000 / 1000) + "-扣「栅门」" + CTDbl(bulkTmpInfo.interZMVol / 1000 / 1000 / 1000) + "-扣「线条」" + CTDbl(bulkTmpInfo.interPoleVol / 1000 / 1000 / 1000) + "-扣「网架线条」" +
                           CTDbl(bulkTmpInfo.InterRFQPoleVol / 1000 / 1000 / 1000) + "-扣「幻灯片」" + CTDbl(bulkTmpInfo.interHJDVol / 1000 / 1000 / 1000) + "-扣「地砖」" + CTDbl(bulkTmpInfo.interTWallVol / 1000 / 1000 / 1000) + "-扣「木装饰条」" + CTDbl(bulkTmpInfo.interGirderVol / 1000 / 1000 / 1000) +
                           "-扣「网架木装饰条」" + CTDbl(bulkTmpInfo.InterRFQGirderVol / 1000 / 1000 / 1000) + "-扣「木跳板」" + CTDbl(bulkTmpInfo.interBoardVol / 1000 / 1000 / 1000) + "-扣「迷糊成洞」" + CTDbl(bulkTmpInfo.interMCDVol / 1000 / 1000 / 1000)
                    ' All three factors are in millimetres, so the product and the deductions are
                    ' divided by 1000³ together. Example: wallLen 5000, CGHeight 1200 and ply 20
                    ' give 0.12 before deductions.
                    resVal = (wallLen * CGHeight * ply - (bulkTmpInfo.interYZZVol + bulkTmpInfo.interYZLVol + bulkTmpInfo.interYZQVol + bulkTmpInfo.interYZNEQVol + bulkTmpInfo.interYZBVol + bulkTmpInfo.interYZYTBVol + bulkTmpInfo.interYZKTBVol + bulkTmpInfo.interYZLTVol +
                                                          bulkTmpInfo.interXGVol + bulkTmpInfo.interZDVol + bulkTmpInfo.interZMVol + bulkTmpInfo.interPoleVol + bulkTmpInfo.interMTJVol + bulkTmpInfo.interJSJVol + bulkTmpInfo.interJCLVol + bulkTmpInfo.InterRFQPoleVol + bulkTmpInfo.interHJDVol + bulkTmpInfo.interTWallVol + bulkTmpInfo.interGirderVol + bulkTmpInfo.interSBJCVol + bulkTmpInfo.interTXJCVol + bulkTmpInfo.interDLJCVol + bulkTmpInfo.InterRFQGirderVol + bulkTmpInfo.interBoardVol + bulkTmpInfo.interMCDVol)) / 1000 / 1000 / 1000
                Else
                    countFormula = "ST跨层间墙面：" + CTDbl(wallLen / 1000) + "*" + CTDbl(subOverDis / 1000) + "*" + CTDbl(CGHeight / 1000) + addConditionStr + "*" + CTDbl(overheightArea / 1000 / 1000) + "*" + CTDbl(ply / 1000) +
                       "-扣「异型柜面」" + CTDbl(sumInterYZZVol / 1000 / 1000 / 1000) + "-扣「Ⅰ面层」" + CTDbl(sumInterYZLVol / 1000 / 1000 / 1000) + "-扣「Ⅰ龙骨」" + CTDbl(sumInterYZQVol / 1000 / 1000 / 1000) +
                       "-扣「Ⅰ架空骨架」" + CTDbl(sumInterYZNEQVol / 1000 / 1000 / 1000) + "-扣「Ⅰ磨边圆弧面层」" + CTDbl(sumInterYZBVol / 1000 / 1000 / 1000) + "-扣「线条」" + CTDbl(sumInterPoleVol / 1000 / 1000 / 1000) + "-扣「网架线条」" +
                       CTDbl(sumInterRFQPoleVol / 1000 / 1000 / 1000) + "-扣「幻灯片」" + CTDbl(sumInterHJDVol / 1000 / 1000 / 1000) + "-扣「网架木装饰条」" + CTDbl(sumInterRFQGirderVol / 1000 / 1000 / 1000) + "-扣「门套」" + CTDbl(sumInterMTJVol / 1000 / 1000 / 1000) +
                       "-扣「木装饰条」" + CTDbl(sumInterGirderVol / 1000 / 1000 / 1000) + "-扣「木跳板」" + CTDbl(sumInterBoardVol / 1000 / 1000 / 1000)
                    ' The net area is (wallLen − subOverDis) × (CGHeight − addCondition) −
                    ' overheightArea, multiplied by ply, minus the sums. Example: wallLen 4000,
                    ' subOverDis 0, CGHeight 1200, addCondition 200, overheightArea 1,000,000 and
                    ' ply 20 give 60,000,000, which is 0.06 after dividing by 1000³.
                    resVal = (((wallLen - subOverDis) * (CGHeight - addCondition) - overheightArea) * ply - sumInterYZZVol - sumInterYZLVol - sumInterYZQVol - sumInterYZNEQVol -
                              sumInterYZBVol - sumInterPoleVol - sumInterRFQPoleVol - sumInterHJDVol - sumInterRFQGirderVol - sumInterMTJVol - sumInterGirderVol - sumInterBoardVol) / 1000 / 1000 / 1000
                End If

                ' Each band's formula is bracketed and tagged with its index j.
                countFormula = "【跨层" + countFormula + "】" + CStr(j)
                ' The band's net volume is weighted by its index, so a second band of 0.5 adds 1.0
                ' to the total.
                resVal = resVal * j
                ' The first band overwrites any earlier formula and result in calcResult. Later
                ' bands are joined with "；" and added to the total.
                If j = 1 Then
                    calcResult.formula = countFormula
                    calcResult.result = resVal
                Else
                    calcResult.formula += "；" + countFormula
                    calcResult.result += resVal
                End If
            Next
        End If
        ' Runs whether or not any band was computed, over every block gathered in colDedBlock
        ' across all bands.
        GetDedectionsCheckContent(curEle, colDedBlock, CurType, countItem, calcResult)
    End Sub
End Class
