' Part of PoleClass that works out a pole's area quantity over its over-height part and writes
' both the figure and a readable formula into a CptLib.CalcResult. The incoming result is scaled
' by a height span, then one of two deduction paths runs. Special or generic-model poles have
' their solid cut to the height band and the areas reported by GetPoleSubArea subtracted. Ordinary
' poles get overlaps with walls, girders, boards and similar elements worked out in millimetres.
' The total may then be multiplied by the added-floor count, and the gathered intersecting
' elements feed GetDedectionsCheckContent.
Imports Autodesk.Revit.DB
Imports ElevationLib.MemoryProperDataClass
Imports GraphicsMathLib.MathClass
Imports System.Math

Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' calcResult is read and rewritten in place, so the caller must fill result and formula with
    ''' the per-metre figure before calling; heights here are in millimetres.
    ''' </summary>
    Private Sub CalcGZZCGModule1(elem As Element, curSolid As Solid, curFaceArr As FaceArray, isSubSpecialCpt As Boolean, isAddWindowSide As Boolean _
                  , cgHeight As Double, mbGirderCondition As Double _
                  , CGAddFloormode As String, CGSplitmode As String, CGAreamode As String _
                  , poleInterElem As PoleAreaInterElem, uscolLJCParam As Collection _
                  , calcItem As String, ByRef calcResult As CptLib.CalcResult, characteristic As String)

        Dim colIntersectingElem As New Collection
        Dim btmHeight As Double = 0
        Dim isCGCondition As Boolean = False
        ' In the CGArea mode the span starts at the pole base; otherwise it starts at CGCondition
        ' and the overlap helpers are told so through isCGCondition.
        If CGAreamode = Form1.CGArea Then
            btmHeight = 0
            isCGCondition = False
        Else
            btmHeight = CGCondition
            isCGCondition = True
        End If
        ' tmpHeight is an Integer, so a fractional cgHeight assigned to it by the cap below is
        ' rounded.
        Dim tmpHeight As Integer = upheight - zcDownHeight
        ' When the pole has a lower pole below it, the absolute top and bottom heights replace the
        ' pole's own span.
        If IsHaveCTDownPiller(m_doc, m_app, curEle) Then '如果是地铁下柱，连带下柱的计算高度
            Dim dDown As Integer = 0
            Dim dup As Integer = 0
            GetPoleAbsoluteUDHeight(m_doc, curEle, dup, dDown)
            tmpHeight = dup - dDown
        End If
        ' Caps the span at cgHeight.
        If tmpHeight > cgHeight Then tmpHeight = cgHeight


        If isPoleAmountByHeight Then '按照高度统计时
            calcResult.remark = calcResult.remark & "柱高" & CTDbl(zcHeight) & "时"
        End If
        calcResult.formula = calcResult.formula & "(" & CTDbl(tmpHeight / 1000) & " - " & CTDbl(btmHeight / 1000) & ")"
        ' Example: tmpHeight 4500, btmHeight 3600 and an incoming result of 2.0 give 2.0 × 0.9 =
        ' 1.8.
        calcResult.result = calcResult.result * ((tmpHeight - btmHeight) / 1000)
        ' Takes its conditions from zcHeight, so the added-floor step below depends on it.
        Call GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, zcHeight, CGCondition, ZJCCondition)
        Dim baseFloor As Integer = 0    '楼层数量
        If ZJCCondition > 0 Then
            ' GetAddfloor gets the smaller of zcHeight and cgHeight; if ZJCCondition is not
            ' positive, baseFloor stays 0.
            calcResult.remark = calcResult.remark & GetAddfloor(CInt(If(zcHeight > cgHeight, cgHeight, zcHeight)), CInt(CGCondition), ZJCCondition, CGAddFloormode, baseFloor) & "层 "
            calcResult.Characteristic = characteristic & "高柱超高附加层数:" & baseFloor & "层"
        End If
        If isSubSpecialCpt OrElse isGenericModel Then
            ' Dividing millimetres by 304.8 gives Revit's internal feet; the downward normal keeps
            ' the part of the solid below the top of the band.
            Dim dplane As Plane = RevitLib.RevitVersionClass.NewPlane(New XYZ(0, 0, -1), New XYZ(0, 0, (zcDownHeight + cgHeight) / 304.8))
            Dim tmpsolid As Solid = BooleanOperationsUtils.CutWithHalfSpace(curSolid, dplane)

            Dim poleface = GetPoleMoudle(tmpsolid)
            Dim bplane As Plane
            ' The upward normal keeps only the part above zcDownHeight + CGCondition, and the face
            ' data is rebuilt from the trimmed solid.
            If CGAreamode = Form1.CGArea Then
                bplane = RevitLib.RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + CGCondition) / 304.8))
                tmpsolid = BooleanOperationsUtils.CutWithHalfSpace(tmpsolid, bplane)
                poleface = GetPoleMoudle(tmpsolid)
            End If
            ' Also fills colIntersectingElem, which the final check step reads.
            Dim re As PoleModuleInfo = GetPoleSubArea(tmpsolid, poleface, False, poleInterElem, colIntersectingElem, calcItem)
            Dim sideclArea As Double = 0
            ' The door or window side area is deducted only when isAddWindowSide is set.
            If isAddWindowSide Then sideclArea = GetMCDSideArea(tmpsolid, colMCD)

            '扣除穿模板量
            calcResult.formula = calcResult.formula & "-（" & CTDbl(re.InterYZZModule) & "+" & CTDbl(re.InterYZLModule) & "+" & CTDbl(re.InterYZQModule) & "+" & CTDbl(re.InterYZNEQModule) & "+" &
            CTDbl(re.InterYZBModule) & "+" & CTDbl(re.InterYZYTBModule) & "+" & CTDbl(re.InterYZKTBModule) & "+" & CTDbl(re.InterYZLTModule) & "+" & CTDbl(re.InterZDModule) & "+" & CTDbl(re.InterZMModule) & "+" & CTDbl(re.InterSBJCModule) & "+" &
            CTDbl(re.InterDLJCModule) & "+" & CTDbl(re.InterTXJCModule) & "+" & CTDbl(re.InterMTJModule) & "+" & CTDbl(re.InterPoleModule) & "+" & CTDbl(re.InterTWallModule) & "+" & CTDbl(re.InterGirderModule) & "+" & CTDbl(re.InterRFQGirderModule) & "+" & CTDbl(re.InterJCLModule) & "+" &
            CTDbl(re.InterBoardModule) & "+" & CTDbl(re.InterStairsLandingModule) & "+" & CTDbl(re.InterMCDModule) & "+" & CTDbl(re.InterLJYModule) & "+" &
                CTDbl(sideclArea)
            ' These values are subtracted without unit conversion, unlike the millimetre figures
            ' in the other branch.
            calcResult.result = calcResult.result - (re.InterYZZModule + re.InterYZLModule + re.InterYZQModule + re.InterYZNEQModule +
                re.InterYZBModule + re.InterYZYTBModule + re.InterYZKTBModule + re.InterYZLTModule + re.InterZDModule + re.InterZMModule +
                re.InterPoleModule + re.InterTWallModule + re.InterGirderModule + re.InterRFQGirderModule + re.InterJCLModule + re.InterBoardModule + re.InterStairsLandingModule + re.InterMCDModule + re.InterLJYModule +
                re.InterSBJCModule + re.InterDLJCModule + re.InterTXJCModule + re.InterMTJModule +
                sideclArea)
        Else '普通柱子
            '普通柱子计算

            Dim ColAllGirder As Collection = Nothing       '包括梁和栓接件
            ' Girders and the JCL collection are merged so the girder overlap call below treats
            ' them as one set.
            AddTwoCollection(poleInterElem.colInterGirder, poleInterElem.colInterJCL, ColAllGirder)
            Dim colFaceBaseArea As List(Of CptLib.OverObjClass) = Nothing, girderHeight As Double = 0, FengTop As Double = 0, girderArea As Double = 0, PSijiao As Double = 0, girderOverWallLineLen As Double = 0, LJCDouWallLineLen As Double = 0
            Dim FengTopH As Double = 0

            ' Apart from the returned wall area, this fills colFaceBaseArea and several ByRef
            ' lengths and areas used in the sum below.
            Dim wallBaseArea As Double = GetPoleModuleOverWallArea(curEle, poleInterElem.colInterYZZ, poleInterElem.colInterYZL, poleInterElem.colInterTWall, Nothing, Nothing, False, True, Nothing, isCGCondition, CGCondition, cgHeight,
                                            colFaceBaseArea, girderHeight, girderOverWallLineLen, girderArea, colIntersectingElem, PSijiao, poleInterElem.colInterYZQ, FengTop, poleInterElem.colInterYZB, FengTopH, LJCDouWallLineLen)

            Dim colFaceInterParam1 As New List(Of CptLib.OverObjClass), girderHeight1 As Double = 0, FengTop1 As Double = 0, girderArea3 As Double = 0, girderOverWallLineLen3 As Double = 0, LJCDouWallLineLen1 As Double = 0, FengTopH1 As Double = 0
            ' The face list is seeded with faces from the first wall call and then passed to the
            ' next two calls.
            If colFaceBaseArea IsNot Nothing AndAlso colFaceBaseArea.Count > 0 Then
                colFaceInterParam1.AddRange(colFaceBaseArea)
            End If

            ' The ...1 and ...3 totals it returns are added to the deductions below, separately
            ' from the first wall call's figures.
            GetPoleModuleOverGirderAndBoardArea(curEle, mbGirderCondition, poleInterElem.colInterBoard, ColAllGirder, poleInterElem.listInterRFQGirder, poleInterElem.colInterStairsLanding, True, True, isCGCondition, CGCondition, cgHeight, colFaceBaseArea, uscolLJCParam, colFaceInterParam1,
                                                       girderHeight1, FengTop1, LJCDouWallLineLen1, girderOverWallLineLen3, girderArea3, FengTopH1, colIntersectingElem)

            Dim wallBaseArea1 As Double = 0

            ' Second wall pass for the remaining walls and colInterMCD, using the combined face
            ' list; it can update girderArea and LJCDouWallLineLen again.
            wallBaseArea1 = GetPoleModuleOverWallArea(curEle, Nothing, Nothing, poleInterElem.colinterQwall, Nothing, poleInterElem.colInterMCD, True, True,
                                                   colFaceInterParam1, isCGCondition, CGCondition, cgHeight, Nothing, 0, 0, girderArea, colIntersectingElem, 0, Nothing, 0, Nothing, 0, LJCDouWallLineLen)

            calcResult.formula = calcResult.formula & "-（" & CTDbl(girderHeight / 1000 / 1000) & "+" &
                CTDbl(girderOverWallLineLen / 1000 / 1000) & "+" &
                CTDbl(PSijiao / 1000 / 1000) & "+" &
                CTDbl(FengTopH / 1000 / 1000) & "+" &
                CTDbl(FengTop / 1000 / 1000) & "+" &
                CTDbl(wallBaseArea / 1000 / 1000) & "+" &
                CTDbl(wallBaseArea1 / 1000 / 1000) & "+" &
                CTDbl(FengTop1 / 1000 / 1000) & "+" &
                CTDbl(LJCDouWallLineLen1 / 1000 / 1000) & "+" &
                CTDbl(girderArea3 / 1000 / 1000) & "+" &
                CTDbl(girderHeight1 / 1000 / 1000) & "+" &
                CTDbl(girderOverWallLineLen3 / 1000 / 1000) & "+" &
                CTDbl(FengTopH1 / 1000 / 1000) & "+" &
                CTDbl(LJCDouWallLineLen / 1000 / 1000) & "+" &
                CTDbl(girderArea / 1000 / 1000)
            ' Values are in square millimetres, so /1000/1000 gives square metres; girderArea is
            ' added and all other overlaps are subtracted.
            calcResult.result = calcResult.result + (girderArea - (girderHeight + girderOverWallLineLen + PSijiao + FengTopH + FengTop + wallBaseArea + wallBaseArea1 +
                                                     FengTop1 + girderArea3 + girderHeight1 + girderOverWallLineLen3 + FengTopH1 + LJCDouWallLineLen1 + LJCDouWallLineLen)) / 1000 / 1000
        End If

        ' In the CGArea split mode the whole figure is multiplied by baseFloor, so a baseFloor of
        ' 0 makes the result 0.
        If CGSplitmode = Form1.CGArea Then
            calcResult.formula = "(" & calcResult.formula & ")" & "×" & CStr(baseFloor)
            calcResult.result = calcResult.result * (baseFloor)
        End If

        ' Runs last so that colIntersectingElem holds what either branch gathered.
        Call GetDedectionsCheckContent(curFaceArr, colIntersectingElem, CurType, calcItem, calcResult)

    End Sub

End Class
