' Computes the extra quantity for an independent column taller than a height threshold. It slices
' the part above that threshold into bands and sums a weighted net volume for each band.
' GetJLCGZJCCondition supplies the threshold and band thickness from the column height, and
' GetAddfloor gives the band count. Sub-components and generic models take their deductions from a
' Revit solid cut to the band; other columns take them from GetGZZWallVolume and
' GetPoleBoardAverPly. Class state such as zcDownHeight, upheight, strAreaType, CurGraphy and
' curEle must be set beforehand, and the results go into calcResult.
Imports CadLib
Imports CPTCalc.ComponentProper
Imports cptlib
Imports Autodesk.Revit.DB
Imports CPTCalc.CommonLib
Imports ElevationLib

Partial Public Class PoleClass
    Inherits BaseGraphy


#Region "独立柱"
    ''' <summary>
    ''' Heights are in millimetres. They are divided by 304.8 to give Revit feet and by 1000 to give
    ''' metres, so cubic-millimetre volumes are divided by 1000 three times to give cubic metres.
    ''' </summary>
    Private Sub CalcGZZSplitCGVol(elem As Element, cursolid As Solid, zcHeight As Double, isSubSpecialCpt As Boolean, isDedXG As Boolean, poleInterElem As PoleVolInterElem, CGVolMethod As CptLib.CalcMethod, CGAddFloorMethod As CalcMethod, CGSplitMethod As CalcMethod, ByRef calcResult As CalcResult, countItem As String, characteristic As String)
        ' With the "不计算" mode nothing is computed, calcResult is left as passed in, and even the
        ' deduction check at the end is skipped.
        If CGVolMethod.mode = "不计算" Then
            Return
        End If
        '****************CG增加层厚************************
        GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, zcHeight, CGCondition, ZJCCondition)

        ' Collects the intersected special sub-components across all bands, so the final deduction
        ' check sees every one of them.
        Dim colTotalInerSubSpecialComponent As New Collection
        ' CGCondition and ZJCCondition were just filled from zcHeight. A column no taller than the
        ' threshold adds no band and keeps its incoming formula and result.
        If zcHeight > CGCondition Then
            '**********开始进行体积累加**************
            Dim ZJTimes As Integer = 0
            '显示增加的层数
            If ZJCCondition > 0 Then
                ' ZJTimes, passed in at 0, becomes the loop bound below. If ZJCCondition is zero
                ' or less, GetAddfloor is not called, ZJTimes stays 0 and no band is added.
                calcResult.remark &= GetAddfloor(zcHeight, CGCondition, ZJCCondition, CGAddFloorMethod.mode, ZJTimes) & "；"
                calcResult.characteristic = characteristic & "增加" & ZJTimes & "层"
            End If

            ' Band KK starts one band thickness above the previous one, beginning at the threshold
            ' measured from the column bottom.
            For KK = 1 To ZJTimes
                Dim startHeight As Double = zcDownHeight + CGCondition + (KK - 1) * ZJCCondition
                ' Example: zcDownHeight 0, CGCondition 3600, ZJCCondition 1000, ZJTimes 2 and
                ' upheight 5300 give band 1 from 3600 to 4600 and band 2 from 4600 to 5300. The
                ' last band ends at the column top rather than after a full thickness.
                Dim endHeight As Double = If(KK = ZJTimes, upheight, zcDownHeight + CGCondition + KK * ZJCCondition)
                ' Assigning to an Integer rounds the band height to a whole millimetre.
                Dim duanHeight As Integer = endHeight - startHeight
                Dim strArea As String
                Dim duanResult As Double
                '累加体积
                '子构件或通用模型
                If isSubSpecialCpt OrElse isGenericModel Then
                    ' The plane at endHeight faces down and the one at startHeight faces up.
                    ' CutWithHalfSpace keeps the side the normal points to, so the two cuts leave
                    ' only the slice between the band limits.
                    Dim planeUp As Plane = RevitLib.RevitVersionClass.NewPlane(New XYZ(0, 0, -1), New XYZ(0, 0, (endHeight) / 304.8))
                    Dim splitSolidUp As Solid = BooleanOperationsUtils.CutWithHalfSpace(cursolid, planeUp)
                    Dim planeDown As Plane = RevitLib.RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (startHeight) / 304.8))
                    Dim splitSolidDown As Solid = BooleanOperationsUtils.CutWithHalfSpace(splitSolidUp, planeDown)
                    ' Deduction volumes come only from members intersecting this slice and are in
                    ' cubic millimetres.
                    Dim poleSolidVolInfo As PoleVolInfo = GetPoleSubVol(splitSolidDown, isDedXG, poleInterElem, colTotalInerSubSpecialComponent, countItem)
                    ' strAreaType selects how the gross band volume is measured. An unknown type
                    ' gives zero and the text "数据出错".
                    Select Case strAreaType
                        Case "外矩"
                            Dim startWidth As Double = 0, startLength As Double = 0
                            ' startWidth and startLength are 0 before this call and afterwards are
                            ' used as the outer rectangle's sides.
                            CalcArea(CurGraphy, startWidth, startLength, 0)
                            strArea = "【外围截面积】" & CTDbl(startWidth / 1000) & "*" & CTDbl(startLength / 1000) & "+" & CTDbl(duanHeight / 1000) & ""
                            duanResult = startWidth * startLength * duanHeight / 1000 / 1000 / 1000
                        Case "圆形外接"
                            ' The radius is that of a circle whose area equals the section area.
                            ' The volume then uses 3.14 for π.
                            Dim r As Double = Math.Abs(Math.Sqrt(CurGraphy.CalcArea / Math.PI))
                            strArea = "【圆柱半径】" & CTDbl(r / 1000) & "*" & CTDbl(r / 1000) & "*π+" & CTDbl(duanHeight / 1000) & ""
                            duanResult = r * r * 3.14 * duanHeight / 1000 / 1000 / 1000
                        Case "按面积"
                            Dim scArea = CurGraphy.CalcArea
                            strArea = "【截面积】" & CTDbl(scArea / 1000 / 1000) & "+" & CTDbl(duanHeight / 1000) & ""
                            duanResult = scArea * duanHeight / 1000 / 1000 / 1000
                        Case Else
                            strArea = "数据出错"
                            duanResult = 0
                    End Select
                    ' Appends each deduction in cubic metres in a fixed order, so the formula
                    ' lists all of them even when some are zero.
                    strArea = strArea & "-" & CTDbl(poleSolidVolInfo.InterYZZVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(poleSolidVolInfo.InterYZLVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(poleSolidVolInfo.InterYZQVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(poleSolidVolInfo.InterYZNEQVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(poleSolidVolInfo.InterYZBVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(poleSolidVolInfo.InterYZYTBVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(poleSolidVolInfo.InterYZKTBVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(poleSolidVolInfo.InterYZLTVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(poleSolidVolInfo.InterXGVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(poleSolidVolInfo.InterZDVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(poleSolidVolInfo.InterZMVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(poleSolidVolInfo.InterMTJVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(poleSolidVolInfo.InterJSJVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(poleSolidVolInfo.InterDLJCVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(poleSolidVolInfo.InterJCLVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(poleSolidVolInfo.InterTXJCVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(poleSolidVolInfo.InterSBJCVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(poleSolidVolInfo.InterTWallVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(poleSolidVolInfo.InterGirderVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(poleSolidVolInfo.InterRFQGirderVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(poleSolidVolInfo.InterBoardVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(poleSolidVolInfo.InterMCDVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(poleSolidVolInfo.InterQLVol / 1000 / 1000 / 1000)
                    ' Subtracts the same 23 intersection volumes listed in the formula, summed in
                    ' a different order and converted to cubic metres.
                    duanResult -= (poleSolidVolInfo.InterYZZVol + poleSolidVolInfo.InterYZLVol + poleSolidVolInfo.InterYZQVol + poleSolidVolInfo.InterYZNEQVol + poleSolidVolInfo.InterYZBVol + poleSolidVolInfo.InterYZYTBVol + poleSolidVolInfo.InterYZKTBVol + poleSolidVolInfo.InterYZLTVol + poleSolidVolInfo.InterXGVol + poleSolidVolInfo.InterZDVol + poleSolidVolInfo.InterZMVol + poleSolidVolInfo.InterTWallVol + poleSolidVolInfo.InterGirderVol + poleSolidVolInfo.InterRFQGirderVol + poleSolidVolInfo.InterBoardVol + poleSolidVolInfo.InterMCDVol + poleSolidVolInfo.InterJSJVol + poleSolidVolInfo.InterQLVol + poleSolidVolInfo.InterMTJVol + poleSolidVolInfo.InterDLJCVol + poleSolidVolInfo.InterJCLVol + poleSolidVolInfo.InterTXJCVol + poleSolidVolInfo.InterSBJCVol) / 1000 / 1000 / 1000
                Else
                    Dim interYZZVol As Double = 0
                    Dim interYZNEQVol As Double = 0
                    Dim interYZBVol As Double = 0
                    Dim interYZQVol As Double = 0
                    Dim interTWallVol As Double = 0
                    Dim interZmVol As Double = 0
                    ' Starts as Nothing and is passed first to GetGZZWallVolume and then to
                    ' GetPoleBoardAverPly, so both calls get the same list for this band.
                    Dim colOverObj As List(Of OverObjClass) = Nothing
                    ' The zeroed volume variables are passed in here and read below as the band's
                    ' wall, column and related deductions.
                    GetGZZWallVolume(curEle, CurGraphy, endHeight, startHeight, poleInterElem.colInterYZZ, poleInterElem.colInterYZL, poleInterElem.colInterYZQ, poleInterElem.colInterTWall, colOverObj, interYZZVol, interYZNEQVol, interYZBVol, interYZQVol, colTotalInerSubSpecialComponent, interTWallVol, poleInterElem.colInterYZB, interZmVol)
                    Dim interRFQGirderVol As Double = 0, isInterBoardCulDed As Boolean = False
                    Dim interQLVol As Double = 0
                    Dim interMCDVol As Double = 0
                    ' The returned value is a slab thickness taken off the band height. The
                    ' girder, QL and MCD volume variables and isInterBoardCulDed are passed in and
                    ' read below.
                    Dim interBoardAverPly As Double = GetPoleBoardAverPly(curEle, CurGraphy, endHeight, startHeight, poleInterElem.colInterBoard, poleInterElem.colInterGirder, poleInterElem.listInterRFQGirder, colOverObj, 0, 0, interRFQGirderVol, 0, isInterBoardCulDed, colTotalInerSubSpecialComponent,
                                                                           poleInterElem.colInterQL, interQLVol, poleInterElem.colInterMCD, interMCDVol)

                    ' Only the cross-section area is taken here; the height is applied in the
                    ' net-volume line below.
                    Dim countArea As Double
                    Select Case strAreaType
                        Case "外矩"
                            Dim startWidth As Double = 0, startLength As Double = 0
                            CalcArea(CurGraphy, startWidth, startLength, 0)
                            strArea = "【外皮矩形宽度】" & CTDbl(startWidth / 1000) & "*【外皮矩形长度】" & CTDbl(startLength / 1000)
                            countArea = startWidth * startLength
                        Case "圆形外接"
                            Dim r As Double = Math.Abs(Math.Sqrt(CurGraphy.CalcArea / Math.PI))
                            strArea = "【圆柱半径】" & CTDbl(r / 1000) & "*" & CTDbl(r / 1000) & "*3.14"
                            countArea = r * r * 3.14
                        Case "按面积"
                            countArea = CurGraphy.CalcArea
                            strArea = "【截面积】" & CTDbl(countArea / 1000 / 1000)
                        Case Else
                            strArea = "数据出错"
                            countArea = 0
                    End Select
                    ' In both branches the formula shows band height, then slab thickness in
                    ' metres, then each deducted volume.
                    If isInterBoardCulDed = True Then
                        strArea = strArea & "*" & CTDbl(duanHeight / 1000) _
             & "-" & CTDbl(interBoardAverPly / 1000) _
             & "-" & CTDbl(interYZZVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(interYZNEQVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(interYZBVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(interZmVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(interTWallVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(interYZQVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(interRFQGirderVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(interQLVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(interMCDVol / 1000 / 1000 / 1000)
                    Else
                        strArea = strArea & "*" & CTDbl(duanHeight / 1000) _
             & "-" & CTDbl(interBoardAverPly / 1000) _
             & "-" & CTDbl(interYZZVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(interYZNEQVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(interYZBVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(interZmVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(interTWallVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(interYZQVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(interRFQGirderVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(interQLVol / 1000 / 1000 / 1000) _
             & "-" & CTDbl(interMCDVol / 1000 / 1000 / 1000)
                    End If
                    ' Net band volume is section area times (band height minus slab thickness),
                    ' minus the intersection volumes, in cubic metres. For example, a 400 by 400
                    ' section, a 1000 band, a 120 slab and no other deductions give 160000*880/1e9
                    ' = 0.1408.
                    duanResult = (countArea * (duanHeight - interBoardAverPly) - interYZZVol - interYZNEQVol - interTWallVol - interYZBVol - interYZQVol - interZmVol - interRFQGirderVol - interQLVol - interMCDVol) / 1000 / 1000 / 1000
                End If
                ' Each band is weighted by its index: band 1 counts once, band 2 twice, and so on.
                strArea = "【】" & strArea & "*" & KK
                ' Example: band volumes 0.14 and 0.10 give 0.14*1 + 0.10*2 = 0.34.
                duanResult *= KK
                ' The first band replaces any formula and result already in calcResult; later
                ' bands are appended with "+".
                If KK = 1 Then
                    calcResult.formula = strArea
                    calcResult.result = duanResult
                ElseIf KK > 1 Then
                    calcResult.formula &= "+" & strArea
                    calcResult.result += duanResult
                End If

            Next

        End If

        ' Runs whether or not any band was added, so the deduction check always receives the
        ' collected sub-components.
        GetDedectionsCheckContent(curEle, colTotalInerSubSpecialComponent, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
#End Region
End Class
