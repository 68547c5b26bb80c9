' Computes a column's surface area above the haunch height in stacked bands and writes each band's
' formula and the running total into a CalcResult. Band limits come from class-level conditions
' that are loaded first. Each band's gross side area comes from the section shape (rectangle,
' circle or arc) and is then reduced by overlaps with other members. Special or generic-model
' columns take overlaps from the Revit solid clipped to the band; dimension-driven columns take
' them from two area routines given the band's height limits. One collection of haunch top faces
' is passed to every overlap routine and to the final deduction check.
Imports System.Math
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Structure
Imports System.Windows.Forms
Imports System.Drawing.Point
Imports System.Xml.Serialization
Imports Autodesk.Revit.UI.Selection
Imports CPTCalc.Elevation
Imports CPTCalc.PubModule
Imports CptLib
Imports ComponentLib

Partial Public Class PoleClass
    Inherits BaseGraphy


    ''' <summary>
    ''' Works in millimetres throughout and converts to feet only when building Revit planes.
    ''' calcResult is ByRef: formula is replaced by the first band, and result is added to rather
    ''' than reset, so any value the caller set is kept.
    ''' </summary>
    Private Sub CalcKJZSplitCGArea(ByVal elem As Element, ByVal cursolid As Solid _
                                   , ByVal zcHeight As Double _
                                   , ByVal zcUpHeight As Double _
                                   , ByVal isSubSpecialCpt As Boolean _
                                   , ByVal poleInterElem As PoleAreaInterElem _
                                   , ByVal CGAddFloorMethod As CptLib.CalcMethod _
                                   , ByVal CGSplitMethod As CptLib.CalcMethod _
                                   , ByRef calcResult As CptLib.CalcResult _
                                   , ByVal countItem As String _
                                   , ByVal characteristic As String _
                                   , ByVal ruleWallLineParam As List(Of OverObjClass) _
                                   , ByVal mbGirderCondition As Double _
                                   , ByVal uscolLJCParam As Collection _
                                   , ByVal uscolGirderAndJCL As Collection)
        ' Every case of both Select blocks assigns surArea before anything is subtracted, so no
        ' value carries over from one band to the next.
        Dim surArea As Double


        ' CGCondition and ZJCCondition are not declared here; this call must come first because
        ' every height below is derived from them.
        Call GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, zcHeight, CGCondition, ZJCCondition)   '获取是否执行梁下加腋


        ' Stays 0 unless GetAddfloor sets it, so when ZJCCondition is not positive the band loop
        ' runs zero times.
        Dim AddFloorBeamFaceNum As Integer = 0
        Dim uscolAddFloorBeamFace As New Collection '加腋区域的顶面
        ' Columns no taller than the haunch height skip banding entirely but still reach the
        ' deduction check at the end.
        If zcHeight > CGCondition Then
            If ZJCCondition > 0 Then
                ' The remark is appended with a line break, while characteristic is overwritten
                ' with the caller's text plus the band count.
                calcResult.remark &= GetAddfloor(zcHeight, CGCondition, ZJCCondition, CGAddFloorMethod.mode, AddFloorBeamFaceNum) & vbCrLf
                calcResult.characteristic = characteristic & "分" & AddFloorBeamFaceNum & "个区域计算将柱加腋部分归为柱,以上为实际"
            End If

            ' Example: zcDownHeight 0, CGCondition 3000, ZJCCondition 1000 and three bands give
            ' bands 3000–4000, 4000–5000 and 5000 up to zcUpHeight.
            For k As Integer = 1 To AddFloorBeamFaceNum
                ' This is the band's lower limit despite its name; band k starts (k-1) steps of
                ' ZJCCondition above the haunch height.
                Dim zc_uppt As Double = zcDownHeight + CGCondition + (k - 1) * ZJCCondition

                Dim zcH As Double
                ' The last band runs to the real column top rather than a full step, so a top of
                ' 5600 leaves the third band only 600 high.
                If k = AddFloorBeamFaceNum Then
                    zcH = zcUpHeight
                Else
                    zcH = zcDownHeight + CGCondition + k * ZJCCondition
                End If

                ' Assigning a Double to an Integer rounds to the nearest whole number, so
                ' fractional band heights are rounded before use in area and text.
                Dim parkDH As Integer = zcH - zc_uppt
                Dim str2 As String
                If isSubSpecialCpt OrElse isGenericModel Then '判断是否为特殊构件
                    ' CutWithHalfSpace keeps the side the normal points to; a downward normal at
                    ' zcH keeps the part below the band top, and /304.8 turns millimetres into
                    ' feet.
                    Dim planeup As Plane = RevitLib.RevitVersionClass.NewPlane(New XYZ(0, 0, -1), New XYZ(0, 0, zcH / 304.8))  '定义切面
                    Dim newsolid As Solid = BooleanOperationsUtils.CutWithHalfSpace(cursolid, planeup)

                    ' An upward normal at the band's lower limit keeps only what lies above it,
                    ' leaving the solid for this band alone.
                    Dim planedown As Plane = RevitLib.RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, zc_uppt / 304.8))  '定义切面
                    newsolid = BooleanOperationsUtils.CutWithHalfSpace(newsolid, planedown)

                    ' These faces and the clipped solid go to GetPoleSubArea.
                    Dim poleGeoList As FaceArray = GetPoleMoudle(newsolid)


                    Select Case strAreaType
                        Case "矩"
                            Dim filletCx As Double = 0
                            Dim filletCy As Double = 0
                            Call CalcArea(CurGraphy, filletCx, filletCy)
                            ' Rectangle: perimeter times band height. With sides 600 and 400 and
                            ' height 1000, (600+400)*2*1000 / 1000 / 1000 / 1000 gives 0.002.
                            str2 = "矩面积扣除面积=【" & CTDbl(filletCx / 1000) & "+" & CTDbl(filletCy / 1000) & "】*2*" & CTDbl(parkDH / 1000)
                            surArea = (filletCx + filletCy) * 2 * parkDH / 1000 / 1000 / 1000
                        Case "圆"
                            ' Radius is recovered from the section area, so an area of π*250²
                            ' gives r = 250.
                            Dim r As Double = Abs(Sqrt(CurGraphy.CalcArea / PI))
                            str2 = "圆面积扣除面积=【" & CTDbl(r / 1000) & "】【2πR=" & CTDbl(parkDH / 1000) & "】"
                            ' Uses 3.14 for π: r 250 and height 1000 give 2*250*3.14*1000 / 10^9 =
                            ' 0.00157.
                            surArea = 2 * r * 3.14 * parkDH / 1000 / 1000 / 1000
                        Case "弧"
                            ' For arcs, the section length times band height is the side area.
                            Dim filletCx As Double = CurGraphy.CalcLen()
                            str2 = "弧扣除面积=【" & CTDbl(filletCx / 1000 / 1000) & "】*" & CTDbl(parkDH / 1000)
                            surArea = filletCx * parkDH / 1000 / 1000 / 1000
                        Case Else
                            ' Any other shape contributes nothing before deductions.
                            str2 = "异形面积扣除面积不计算"
                            surArea = 0
                    End Select

                    '计算柱包括的构件小面积
                    Dim cpArea As PoleModuleInfo = GetPoleSubArea(newsolid, poleGeoList, True, poleInterElem, uscolAddFloorBeamFace, countItem)
                    ' The formula lists the same 24 overlap fields, in the same order, that the
                    ' next line subtracts.
                    str2 &= "-柱居中相交体积=" _
                        & CTDbl(cpArea.InterYZZModule) & "-有墙了=" _
                        & CTDbl(cpArea.InterYZLModule) & "-圈=" _
                        & CTDbl(cpArea.InterYZQModule) & "-圈不扣体积=" _
                        & CTDbl(cpArea.InterYZNEQModule) & "-板=" _
                        & CTDbl(cpArea.InterYZBModule) & "-圆=" _
                        & CTDbl(cpArea.InterYZYTBModule) & "-矩=" _
                        & CTDbl(cpArea.InterYZKTBModule) & "-实=" _
                        & CTDbl(cpArea.InterYZLTModule) & "-墙垛=" _
                        & CTDbl(cpArea.InterMTJModule) & "-垂直交错=" _
                        & CTDbl(cpArea.InterDLJCModule) & "-砖垛=" _
                        & CTDbl(cpArea.InterZDModule) & "-砼垛=" _
                        & CTDbl(cpArea.InterJSJModule) & "-抱框=" _
                        & CTDbl(cpArea.InterJCLModule) & "-填芯=" _
                        & CTDbl(cpArea.InterTXJCModule) & "-矩不计算=" _
                        & CTDbl(cpArea.InterSBJCModule) & "-砖墙=" _
                        & CTDbl(cpArea.InterZMModule) & "-另外的柱=" _
                        & CTDbl(cpArea.InterPoleModule) & "-暗墙=" _
                        & CTDbl(cpArea.InterTWallModule) & "-梁=" _
                        & CTDbl(cpArea.InterGirderModule) & "-W=" _
                        & CTDbl(cpArea.InterRFQGirderModule) & "-板=" _
                        & CTDbl(cpArea.InterBoardModule) & "-楼梯休息板=" _
                       & CTDbl(cpArea.InterStairsLandingModule) & "-墙垫层=" _
                       & CTDbl(cpArea.InterMCDModule) & "-梁垫层=" _
                       & CTDbl(cpArea.InterLJYModule)
                    ' These fields are subtracted as returned, with no unit scaling, unlike the
                    ' dimension branch, which divides its values by 1000 twice.
                    surArea += -(cpArea.InterYZZModule + cpArea.InterYZLModule + cpArea.InterYZQModule + cpArea.InterYZNEQModule + cpArea.InterYZBModule + cpArea.InterYZYTBModule + cpArea.InterYZKTBModule + cpArea.InterYZLTModule + cpArea.InterMTJModule + cpArea.InterDLJCModule + cpArea.InterZDModule + cpArea.InterJSJModule + cpArea.InterJCLModule + cpArea.InterTXJCModule + cpArea.InterSBJCModule + cpArea.InterZMModule + cpArea.InterPoleModule + cpArea.InterTWallModule + cpArea.InterGirderModule + cpArea.InterRFQGirderModule + cpArea.InterBoardModule + cpArea.InterStairsLandingModule + cpArea.InterMCDModule + cpArea.InterLJYModule)
                Else  '尺寸柱
                    ' Filled by the girder-and-board call below and reported in the formula.
                    Dim onlyOverArea As Double = 0
                    Dim overGirderSideArea As Double = 0
                    Dim overStairsLandingArea As Double = 0
                    Dim overGirderBoardArea As Double = 0
                    Dim overMCDArea As Double = 0
                    Dim overLJYArea As Double = 0
                    Select Case strAreaType
                        Case "矩"
                            Dim filletCx As Double = 0
                            Dim filletCy As Double = 0
                            Call CalcArea(CurGraphy, filletCx, filletCy)
                            str2 = "矩面积扣除面积=【" & CTDbl(filletCx / 1000) & "+" & CTDbl(filletCy / 1000) & "】*2*" & CTDbl(parkDH / 1000)
                            surArea = (filletCx + filletCy) * 2 * parkDH / 1000 / 1000 / 1000
                        Case "圆"
                            Dim cirCx As Double = System.Math.Abs(System.Math.Sqrt(CurGraphy.CalcArea / PI))
                            str2 = "圆面积扣除面积=【" & CTDbl(cirCx / 1000) & "】【2πR=" & CTDbl(parkDH / 1000) & "】"
                            surArea = 2 * cirCx * 3.14 * parkDH / 1000 / 1000 / 1000
                        Case "弧"
                            Dim specialCArea As Double = CurGraphy.CalcLen()
                            str2 = "弧扣除面积=【" & CTDbl(specialCArea / 1000 / 1000) & "】*" & CTDbl(parkDH / 1000)
                            surArea = specialCArea * parkDH / 1000 / 1000 / 1000
                        Case Else
                            str2 = "异形面积扣除面积不计算"
                            surArea = 0
                    End Select

                    ' Filled by the wall-and-column call, which also returns the non-counted
                    ' overlap as its own result.
                    Dim overWallArea As Double = 0
                    Dim onlywallArea As Double = 0
                    Dim overGirderArea As Double = 0
                    Dim overBoardArea As Double = 0
                    Dim overGJCLArea As Double = 0 '计算加腋下捆筋扣除面积
                    Dim overJCLArea As Double = 0 '计算加捆筋扣除面积
                    Dim overRFQGirderArea As Double = 0

                    ' Both area calls get the same band limits (zcH top, zc_uppt bottom),
                    ' CGCondition and the shared haunch-face collection, so they measure overlaps
                    ' within this band only.
                    Dim noOverArea As Double = GetPoleModuleOverWallPoleArea1(curEle, zcH, zc_uppt, poleInterElem.colInterYZZ, poleInterElem.colInterYZL _
                                                          , poleInterElem.colInterYZQ, poleInterElem.colInterTWall, poleInterElem.colInterPole _
                                                          , poleInterElem.listInterRFQPole, Nothing, False, False, Nothing, False _
                                                          , CGCondition, ruleWallLineParam, overWallArea _
                                                          , onlywallArea, overGirderArea, onlyOverArea _
                                                          , overJCLArea, uscolAddFloorBeamFace, overGJCLArea, poleInterElem.colInterYZB, overBoardArea)
                    GetPoleModuleOverGirderAndBoardArea1(curEle, zcH, zc_uppt, mbGirderCondition _
                                                         , poleInterElem.colInterBoard, uscolGirderAndJCL _
                                                         , poleInterElem.listInterRFQGirder, poleInterElem.colInterStairsLanding _
                                                         , False, False, False, CGCondition, ruleWallLineParam, uscolLJCParam _
                                                         , Nothing, overGirderBoardArea, overGirderSideArea, overRFQGirderArea _
                                                         , overMCDArea, overStairsLandingArea, overLJYArea, uscolAddFloorBeamFace)
                    ' Each overlap is shown divided by 1000 twice, matching the scaling used when
                    ' it is subtracted.
                    str2 &= "- 实际相交体积=" & CTDbl(overWallArea / 1000 / 1000) _
                                         & "-暗柱=" & CTDbl(onlywallArea / 1000 / 1000) _
                                         & "-梁=" & CTDbl(overGirderArea / 1000 / 1000) _
                                         & "-板=" & CTDbl(overBoardArea / 1000 / 1000) _
                                         & "-加腋下捆筋=" & CTDbl(overGJCLArea / 1000 / 1000) _
                                         & "-暗梁=" & CTDbl(onlyOverArea / 1000 / 1000) _
                                         & "-加腋捆筋=" & CTDbl(overJCLArea / 1000 / 1000) _
                                         & "-不计算相交体积=" & CTDbl(noOverArea / 1000 / 1000) _
                                         & "-梁侧=" & CTDbl(overGirderSideArea / 1000 / 1000) _
                                         & "-W=" & CTDbl(overRFQGirderArea / 1000 / 1000) _
                                         & "-楼梯休息板=" & CTDbl(overStairsLandingArea / 1000 / 1000) _
                                         & "-梁板=" & CTDbl(overGirderBoardArea / 1000 / 1000) _
                                         & "-梁垫层=" & CTDbl(overMCDArea / 1000 / 1000) _
                                         & "-墙垫层=" & CTDbl(overLJYArea / 1000 / 1000)
                    ' The fourteen values listed in the formula are summed, scaled by 1/1000/1000,
                    ' and subtracted from the gross area.
                    surArea += (-overWallArea - onlywallArea - overGirderArea - overBoardArea - overGJCLArea - onlyOverArea - overJCLArea - noOverArea - overGirderSideArea - overStairsLandingArea - overGirderBoardArea - overMCDArea - overLJYArea - overRFQGirderArea) / 1000 / 1000
                End If
                ' The band index is appended so each formula line can be matched to its band.
                str2 = "柱顶面标高=" & str2 & "第" & k

                ' Band k's net area is multiplied by k: a net 0.002 in band 3 adds 0.006 to the
                ' result.
                surArea = surArea * k

                ' The first band replaces any earlier formula text; later bands are appended on
                ' new lines, and every band adds to result.
                If k = 1 Then
                    calcResult.formula = str2
                    calcResult.result += surArea

                Else
                    calcResult.formula &= vbCrLf & str2
                    calcResult.result += surArea
                End If
            Next
        End If


        ' Runs whether or not any band was computed, with the haunch-face collection possibly
        ' empty.
        GetDedectionsCheckContent(curEle, uscolAddFloorBeamFace, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

End Class
