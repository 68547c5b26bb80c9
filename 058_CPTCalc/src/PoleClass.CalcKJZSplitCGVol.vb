' Computes the concrete volume of a column's over-height part, layer by layer, and writes the
' formula text and the cubic-metre total into a CalcResult. The threshold height and the layer
' step come from shared PubModule conditions. Each added layer is measured in one of two ways: by
' cutting the Revit solid and subtracting its intersection volumes, or by section area times layer
' height with wall and board deductions from helper routines. Each layer's volume is weighted by
' its layer number and summed. The overlapping objects gathered along the way are then handed to
' the deduction check.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Architecture

Imports System.Math

Imports CptLib
Imports CadLib
Imports FuncLib
Imports ComponentLib
Imports ElevationLib
Imports RevitLib
Imports RevitTranCxSolid
Imports RevitGeometryLib
Imports RevitCXConversionLib
Imports GraphicsMathLib
Imports CommonLib
Imports RevitEWDrawConversionLib

Partial Public Class PoleClass
    Inherits BaseGraphy

#Region "柱构件做找平"
    ''' <summary>
    ''' Relies on class state set before the call: CurGraphy for the section, curEle, strAreaType,
    ''' zcDownHeight, upheight and downHeight, all in millimetres. calcResult's formula and result
    ''' are only overwritten when at least one layer is produced.
    ''' </summary>
    Private Sub CalcKJZSplitCGVol(ByVal elem As Element, ByVal cursolid As Solid, ByVal zcHeight As Double, ByVal isSubSpecialCpt As Boolean,
                          ByVal isDedXG As Boolean,
                         ByVal poleInterElem As PoleVolInterElem, ByVal CGVolMethod As CalcMethod, ByVal CGAddFloorMethod As CalcMethod, ByVal CGSplitMethod As CalcMethod,
                          ByVal uscurXGAreaObj As GraphicsBlock,
                          ByRef calcResult As CalcResult,
                          ByVal countItem As String, ByVal characteristic As String)
        Dim areaBaseProperName As String

        '查询计算体积
        If CGVolMethod.mode = "" Then
            ' An empty volume mode means no over-height volume is wanted; returning here also
            ' skips the deduction check at the end.
            Exit Sub
        End If
        '计算实际超高和标准超高、标准超高时增补的层数
        GetJLCGZJCCondition(PubModule.JLCGConditions, PubModule.JLZJCConditions, zcHeight, PubModule.CGCondition, PubModule.ZJCCondition)
        Dim a As Double = 0
        Dim area As Double = 0
        ' colOverObj collects overlapping objects across every layer and is read again by the
        ' deduction check after the loop. addfloor stays 0 unless GetAddfloor sets it, and in that
        ' case the loop does not run.
        Dim colOverObj As New Collection, addfloor As Integer = 0
        If zcHeight > PubModule.CGCondition Then
            If PubModule.ZJCCondition > 0 Then
                ' GetAddfloor returns remark text and sets addfloor through its last argument,
                ' working from the rounded heights, the step and the add-floor mode.
                ' characteristic is replaced, not appended, with the passed text plus the layer
                ' count.
                calcResult.remark &= GetAddfloor(CInt(zcHeight), CInt(PubModule.CGCondition), PubModule.ZJCCondition, CGAddFloorMethod.mode, addfloor) & ""
                calcResult.characteristic = characteristic & "" & CStr(addfloor) & ""
            End If
            '循环遍历每一层找平柱子,并计算体积
            For i As Integer = 1 To addfloor
                ' Layer i starts i-1 steps above the threshold, measured from the column bottom.
                ' Example: zcDownHeight 0, CGCondition 3600, ZJCCondition 1000 and addfloor 2 give
                ' layer 1 from 3600 to 4600 and layer 2 starting at 4600.
                Dim floorHeightLow As Double = zcDownHeight + PubModule.CGCondition + (i - 1) * PubModule.ZJCCondition
                ' The last layer ends at upheight rather than after a full step, so a partial
                ' remainder is still counted; with upheight 5500, layer 2 runs from 4600 to 5500,
                ' which is 900 mm.
                Dim floorHeightTop As Double = If(i = addfloor, upheight, zcDownHeight + PubModule.CGCondition + i * PubModule.ZJCCondition)
                ' CInt rounds the layer height to whole millimetres before it enters both the
                ' formula text and the volume.
                Dim curLayerHeight As Integer = CInt(floorHeightTop - floorHeightLow)
                Dim formula As String, result As Double
                '依次按楼面标高切截柱子,并计算体积
                If isSubSpecialCpt OrElse isGenericModel Then
                    ' Dividing by 304.8 turns millimetres into Revit's internal feet.
                    ' CutWithHalfSpace keeps the part of the solid on the side the normal points
                    ' to, so the downward normal keeps what lies below the layer top and the
                    ' upward one keeps what lies above the layer bottom.
                    Dim planeTop As Plane = RevitVersionClass.NewPlane(New XYZ(0, 0, -1), New XYZ(0, 0, floorHeightTop / 304.8))
                    Dim tmpSolid As Solid = BooleanOperationsUtils.CutWithHalfSpace(cursolid, planeTop)
                    Dim planeLow As Plane = RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, floorHeightLow / 304.8))
                    tmpSolid = BooleanOperationsUtils.CutWithHalfSpace(tmpSolid, planeLow)
                    ' Only the slice between the two planes is passed on; its Inter...Vol values,
                    ' in cubic millimetres, are the deductions subtracted below.
                    Dim planeInfo As PoleVolInfo = GetPoleSubVol(tmpSolid, isDedXG, poleInterElem, colOverObj, countItem)

                    areaBaseProperName = strAreaType
                    Select Case areaBaseProperName
                        Case AreaTypeRectangle   '矩形
                            Dim width As Double = 0, height As Double = 0
                            CalcArea(CurGraphy, width, height, 0)
                            formula = 找平标识 & CTDbl(width / 1000) & 乘号 & CTDbl(height / 1000) & 乘号 & CTDbl(curLayerHeight / 1000) & 长度单位
                            ' The gross layer volume is section area times layer height, divided
                            ' by 1000 three times to go from cubic millimetres to cubic metres; a
                            ' 400 by 500 section over a 1000 mm layer gives 0.2.
                            result = width * height * curLayerHeight / 1000 / 1000 / 1000
                        Case AreaTypeCircle
                            ' The radius is recovered from the section area as sqrt(A/π), so an
                            ' area of 125,664 mm² gives about 200 mm; the volume line then uses
                            ' 3.14 for π.
                            Dim r As Double = Abs(Sqrt(CurGraphy.CalcArea / PI))
                            formula = 找平标识 & CTDbl(r / 1000) & 乘号 & CTDbl(r / 1000) & 乘号 & 环绕 & CTDbl(curLayerHeight / 1000) & 长度单位
                            result = r * r * 3.14 * curLayerHeight / 1000 / 1000 / 1000
                        Case AreaTypeSector  '扇形
                            ' A sector section uses its area directly, so its volume is area times
                            ' layer height.
                            a = CurGraphy.CalcArea
                            formula = 找平标识 & CTDbl(a / 1000 / 1000) & 乘号 & CTDbl(curLayerHeight / 1000) & 长度单位
                            result = a * curLayerHeight / 1000 / 1000 / 1000
                        Case Else
                            ' Unknown section types contribute zero gross volume, but the
                            ' intersection volumes below are still subtracted.
                            formula = 找平标识 & 不带
                            result = 0.0
                    End Select

                    ' The formula text lists each intersection volume in cubic metres, so the
                    ' printed expression matches the subtraction on the next line.
                    formula += 下模沟槽扣减用于墙面保温找平的柱子体积计算 & CTDbl(planeInfo.InterYZZVol / 1000 / 1000 / 1000) & 下模沟槽扣减用于地面保温找平的柱子体积计算 & CTDbl(planeInfo.InterYZLVol / 1000 / 1000 / 1000) & 上模沟槽扣减用于墙面保温找平的柱子体积计算 & CTDbl(planeInfo.InterYZQVol / 1000 / 1000 / 1000) & 顶模沟槽扣减用于墙面保温找平的柱子体积计算 & CTDbl(planeInfo.InterYZNEQVol / 1000 / 1000 / 1000) & 外包扣减墙面保温找平的柱子体积计算 & CTDbl(planeInfo.InterYZBVol / 1000 / 1000 / 1000) & 压条条扣减墙面保温找平的柱子体积计算 & CTDbl(planeInfo.InterYZYTBVol / 1000 / 1000 / 1000) & 扣条扣减墙面保温找平的柱子体积计算 & CTDbl(planeInfo.InterYZKTBVol / 1000 / 1000 / 1000) & 粮面沟槽板扣减墙面保温找平的柱子体积计算 & CTDbl(planeInfo.InterYZLTVol / 1000 / 1000 / 1000) & 底模计算工作内容墙面找平体积计算 & CTDbl(planeInfo.InterXGVol / 1000 / 1000 / 1000) & 相交锚板面积计算 & CTDbl(planeInfo.InterMTJVol / 1000 / 1000 / 1000) & 单立金属构件加工面积计算 & CTDbl(planeInfo.InterDLJCVol / 1000 / 1000 / 1000) & 单立金属构件支墩面积计算 & CTDbl(planeInfo.InterZDVol / 1000 / 1000 / 1000) & 加劲角钢截面积计算 & CTDbl(planeInfo.InterJSJVol / 1000 / 1000 / 1000) & 封口二字断面及加劲筋脚处面积计算 & CTDbl(planeInfo.InterJCLVol / 1000 / 1000 / 1000) & 腿纹剪力筋体积计算 & CTDbl(planeInfo.InterTXJCVol / 1000 / 1000 / 1000) & 八字斜大样图体积计算 & CTDbl(planeInfo.InterSBJCVol / 1000 / 1000 / 1000) & 模板面积计算 & CTDbl(planeInfo.InterZMVol / 1000 / 1000 / 1000) & 模板面积计算 & CTDbl(planeInfo.InterPoleVol / 1000 / 1000 / 1000) & 长度单位 & CTDbl(planeInfo.InterTWallVol / 1000 / 1000 / 1000) & 拉墙面积 & CTDbl(planeInfo.InterGirderVol / 1000 / 1000 / 1000) & 附加梁加工体积计算 & CTDbl(planeInfo.InterRFQGirderVol / 1000 / 1000 / 1000) & 附加梁体积扣减 & CTDbl(planeInfo.InterBoardVol / 1000 / 1000 / 1000) & 木板面积扣减 & CTDbl(planeInfo.InterMCDVol / 1000 / 1000 / 1000) & 木材体积扣减 & CTDbl(planeInfo.InterQLVol / 1000 / 1000 / 1000)
                    ' All Inter...Vol values are summed and converted once; the net layer volume
                    ' goes negative if the deductions exceed the gross volume.
                    result -= (planeInfo.InterYZZVol + planeInfo.InterYZLVol + planeInfo.InterYZQVol + planeInfo.InterYZNEQVol + planeInfo.InterYZBVol + planeInfo.InterYZYTBVol + planeInfo.InterYZKTBVol + planeInfo.InterYZLTVol +
        planeInfo.InterXGVol + planeInfo.InterMTJVol + planeInfo.InterDLJCVol + planeInfo.InterZDVol + planeInfo.InterJSJVol + planeInfo.InterJCLVol + planeInfo.InterTXJCVol + planeInfo.InterSBJCVol + planeInfo.InterZMVol + planeInfo.InterPoleVol +
        planeInfo.InterTWallVol + planeInfo.InterGirderVol + planeInfo.InterBoardVol + planeInfo.InterMCDVol + planeInfo.InterRFQGirderVol + planeInfo.InterQLVol) / 1000 / 1000 / 1000

                Else
                    ' Here the volume comes from the section outline rather than the solid. The
                    ' optional area object is wrapped with the column's height range and id so
                    ' that the helpers receive it as an overlap.
                    Dim listOverObj As New List(Of OverObjClass)
                    If uscurXGAreaObj IsNot Nothing Then
                        Dim overobj As New OverObjClass With {.obj = uscurXGAreaObj, .upHeight = upheight, .downHeight = downHeight, .id = curEle.Id.IntegerValue}
                        listOverObj.Add(overobj)
                        ' This area is taken out of the section area in each case below.
                        area = uscurXGAreaObj.CalcArea
                    End If

                    Dim interYZZVol As Double = 0, interYZLVol As Double = 0, interYZQVol As Double = 0, interYZNEQVol As Double = 0, interYZBVol As Double = 0, interYZLTVol As Double = 0
                    ' Fills the six wall-related deduction volumes for this layer's height range
                    ' from the intersecting element collections in poleInterElem; colOverObj is
                    ' passed in as well.
                    GetPoleWallVolume(curEle, CurGraphy, floorHeightTop, floorHeightLow,
                                   poleInterElem.colInterYZZ, poleInterElem.colInterYZL,
                                   poleInterElem.colInterYZQ, poleInterElem.colInterPole, poleInterElem.colInterTWall,
                                   listOverObj, interYZZVol, interYZLVol, interYZQVol, interYZNEQVol, 0, colOverObj, interYZBVol, poleInterElem.colInterYZB, interYZLTVol)

                    Dim interBoardVol As Double = 0
                    ' The returned average thickness, in millimetres, is taken off the layer
                    ' height in each volume below.
                    Dim averPly As Double = GetPoleBoardAverPly(curEle, CurGraphy, floorHeightTop, floorHeightLow,
                                                        poleInterElem.colInterBoard, Nothing, Nothing, listOverObj,
                                                        interBoardVol, 0, 0, 0, colOverObj)
                    areaBaseProperName = strAreaType
                    Select Case areaBaseProperName
                        Case AreaTypeRectangle  '矩形
                            Dim width As Double = 0, height As Double = 0
                            CalcArea(CurGraphy, width, height, 0)
                            formula = 找平标识 & CTDbl(width / 1000) & 乘号 & CTDbl(height / 1000) & 底模计算工作内容墙面找平体积计算 & CTDbl(area / 1000 / 1000) & 周长计算 & CTDbl(curLayerHeight / 1000) & 长度单位 & CTDbl(averPly / 1000) & 下模沟槽扣减用于地面保温找平的柱子体积计算 & CTDbl(interYZZVol / 1000 / 1000 / 1000) & 上模沟槽扣减用于墙面保温找平的柱子体积计算 & CTDbl(interYZLVol / 1000 / 1000 / 1000) & 顶模沟槽扣减用于墙面保温找平的柱子体积计算 & CTDbl(interYZQVol / 1000 / 1000 / 1000) & 外包扣减墙面保温找平的柱子体积计算 & CTDbl(interYZLTVol / 1000 / 1000 / 1000) & 压条条扣减墙面保温找平的柱子体积计算 & CTDbl(interYZBVol / 1000 / 1000 / 1000) & 粮面沟槽板扣减墙面保温找平的柱子体积计算 & CTDbl(interYZNEQVol / 1000 / 1000 / 1000)
                            ' Net volume = (section area − overlap area) × (layer height − average
                            ' thickness) − the wall deductions, then converted to cubic metres.
                            ' Example: 400×500 with no overlap, a 900 mm layer and 120 mm
                            ' thickness give 200,000 × 780 / 10⁹ = 0.156.
                            result = ((width * height - area) * (curLayerHeight - averPly) - interYZZVol - interYZLVol - interYZBVol - interYZQVol - interYZNEQVol - interYZLTVol) / 1000 / 1000 / 1000
                        Case AreaTypeCircle
                            ' The same structure as the rectangle, with the radius recovered from
                            ' the section area.
                            Dim girderR As Double = Abs(Sqrt(CurGraphy.CalcArea / PI))
                            formula = 找平标识 & CTDbl(girderR / 1000) & 乘号 & CTDbl(girderR / 1000) & 乘号 & 环绕 & CTDbl(area / 1000 / 1000) & 计算扣减梁占用面积 & CTDbl(curLayerHeight / 1000) & 长度单位 & CTDbl(averPly / 1000) & 下模沟槽扣减用于地面保温找平的柱子体积计算 & CTDbl(interYZZVol / 1000 / 1000 / 1000) & 上模沟槽扣减用于墙面保温找平的柱子体积计算 & CTDbl(interYZLVol / 1000 / 1000 / 1000) & 顶模沟槽扣减用于墙面保温找平的柱子体积计算 & CTDbl(interYZQVol / 1000 / 1000 / 1000) & 外包扣减墙面保温找平的柱子体积计算 & CTDbl(interYZLTVol / 1000 / 1000 / 1000) & 压条条扣减墙面保温找平的柱子体积计算 & CTDbl(interYZBVol / 1000 / 1000 / 1000) & 粮面沟槽板扣减墙面保温找平的柱子体积计算 & CTDbl(interYZNEQVol / 1000 / 1000 / 1000)
                            result = ((girderR * girderR * 3.14 - area) * (curLayerHeight - averPly) - interYZZVol - interYZLVol - interYZBVol - interYZQVol - interYZNEQVol - interYZLTVol) / 1000 / 1000 / 1000
                        Case AreaTypeSector   '扇形
                            Dim girderArea As Double = CurGraphy.CalcArea
                            formula = 找平标识 & CTDbl(girderArea / 1000 / 1000) & 底模计算工作内容墙面找平体积计算 & CTDbl(area / 1000 / 1000) & 柱子长度 & CTDbl(curLayerHeight / 1000) & 长度单位 & CTDbl(averPly / 1000) & 下模沟槽扣减用于地面保温找平的柱子体积计算 & CTDbl(interYZZVol / 1000 / 1000 / 1000) & 上模沟槽扣减用于墙面保温找平的柱子体积计算 & CTDbl(interYZLVol / 1000 / 1000 / 1000) & 顶模沟槽扣减用于墙面保温找平的柱子体积计算 & CTDbl(interYZQVol / 1000 / 1000 / 1000) & 外包扣减墙面保温找平的柱子体积计算 & CTDbl(interYZLTVol / 1000 / 1000 / 1000) & 压条条扣减墙面保温找平的柱子体积计算 & CTDbl(interYZBVol / 1000 / 1000 / 1000) & 粮面沟槽板扣减墙面保温找平的柱子体积计算 & CTDbl(interYZNEQVol / 1000 / 1000 / 1000)
                            result = ((girderArea - area) * (curLayerHeight - averPly) - interYZZVol - interYZLVol - interYZBVol - interYZQVol - interYZNEQVol - interYZLTVol) / 1000 / 1000 / 1000
                        Case Else
                            formula = 找平标识 & 不带
                            result = 0.0
                    End Select
                End If
                ' Each layer's expression is bracketed and multiplied by its index, and the volume
                ' gets the same weight, so layer 2 counts twice and layer 3 three times.
                formula = 括号左 & formula & 括号右 & 乘号 & CStr(i)
                result *= i
                ' The first layer replaces whatever formula and result calcResult held; later
                ' layers are appended with a plus sign and added.
                If i = 1 Then
                    calcResult.formula = formula
                    calcResult.result = result
                Else
                    calcResult.formula += 加号 & formula
                    calcResult.result += result
                End If
            Next
        End If
        ' Runs whether or not any over-height layer was produced, passing the overlaps gathered
        ' across all layers together with the current type and count item.
        GetDedectionsCheckContent(curEle, colOverObj, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

#End Region

End Class
