' Computes a pole formwork area over the height above a cut condition and writes it into
' calcResult twice: as a running formula string and as a numeric result. The height factor comes
' first and multiplies the incoming result. Contact areas are then subtracted. For special or
' generic-model elements they come from the cut solid's own faces. Otherwise they come from
' overlap queries against walls, girders, boards and openings. Overlap objects found by the first
' query are handed on to the later queries. An optional floor multiplier is applied last, and
' deduction checks then run on the original faces.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Math
Imports CptLib
Imports ElevationLib

Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' calcResult and col3DCheckId are ByRef and accumulate across the steps. calcResult.result
    ''' must already hold the value that the height factor scales, because that step multiplies the
    ''' result rather than assigning it.
    ''' </summary>
    Private Sub CalcGZZCGModule(ByVal elem As Autodesk.Revit.DB.Element, ByVal curSolid As Autodesk.Revit.DB.Solid, ByVal curFaceArr As Autodesk.Revit.DB.FaceArray,
                                ByVal isSubSpecialCpt As Boolean, ByVal isAddWindowSide As Boolean, ByVal CGCondition As Double, ByVal mbGirderCondition As Double,
                                ByVal CGAddFloormode As String, ByVal CGSplitmode As String, ByVal CGAreamode As String, ByVal poleInterElem As PoleAreaInterElem,
                                ByVal uscolLJCParam As Collection, ByVal calcItem As String,
                                ByRef calcResult As CptLib.CalcResult, ByRef col3DCheckId As Collection, ByVal characteristic As String)
        '计算砌体墙的割减模板面积
        Dim IsInterPole As Boolean
        Dim CGConditionH As Double

        ' Only the "扣减墙" mode keeps the full height. Any other mode value deducts CGCondition from
        ' the height and passes IsInterPole as True to the overlap queries.
        If CGAreamode = "扣减墙" Then
            CGConditionH = 0
            IsInterPole = False
        Else
            CGConditionH = CGCondition
            IsInterPole = True
        End If

        ' Heights here are in millimetres. When a pillar exists below, the absolute up and down
        ' heights replace this difference.
        Dim curH As Integer = upheight - zcDownHeight

        ' udH and udbottom start at 0 before the lookup, and curH is rebuilt from them afterward.
        Dim udH, udbottom As Integer
        If IsHaveCTDownPiller(m_doc, m_app, curEle) Then
            udH = 0
            udbottom = 0
            MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, curEle, udH, udbottom)

            curH = udH - udbottom
        End If

        If isPoleAmountByHeight Then
            calcResult.remark += "该数量以" & CTDbl(zcHeight) & "为高度递增"
        End If
        ' Example: curH 3000 and CGConditionH 1200 append 3 and 1.2 in metres and scale the result
        ' by 1.8. In the "扣减墙" mode the same pole scales the result by 3.
        calcResult.formula += "(" & CTDbl(curH / 1000) & "-" & CTDbl(CGConditionH / 1000) & ")"
        calcResult.result *= (curH - CGConditionH) / 1000

        '计算高度条件 
        Call GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, zcHeight, CGCondition, ZJCCondition)

        ' iAddfloor stays 0 unless ZJCCondition is positive and GetAddfloor sets it. If the split
        ' mode matches at the end, a value of 0 zeroes the whole result.
        Dim iAddfloor As Integer = 0
        If ZJCCondition > 0 Then
            calcResult.remark += GetAddfloor(zcHeight, CGCondition, ZJCCondition, CGAddFloormode, iAddfloor) & ""
            calcResult.characteristic = characteristic & "（增加" & iAddfloor & "）"
        End If

        '计算特殊构件
        If isSubSpecialCpt OrElse isGenericModel Then
            Dim cutSolid As Solid = curSolid
            Dim cutFaceArr As FaceArray = curFaceArr
            If CGAreamode = "扣减后墙" Then
                ' Dividing by 304.8 converts millimetres to Revit's internal feet, so the
                ' horizontal plane sits CGCondition above the pole's bottom height.
                Dim cutPlane As Plane = RevitLib.RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + CGCondition) / 304.8))
                cutSolid = BooleanOperationsUtils.CutWithHalfSpace(curSolid, cutPlane)
                ' The faces are rebuilt from the cut solid, so the area and opening-side lookups
                ' below measure the cut shape rather than the whole pole.
                cutFaceArr = GetPoleMoudle(cutSolid)
            End If

            Dim curPoleInfo As PoleModuleInfo = GetPoleSubArea(cutSolid, cutFaceArr, False, poleInterElem, col3DCheckId, calcItem)

            '计算开洞侧面 
            Dim tempMCDArea As Double = 0
            If isAddWindowSide Then
                tempMCDArea = GetMCDSideArea(cutSolid, colMCD)
            End If

            ' Each contact area is written into the formula without unit scaling, unlike the
            ' millimetre values in the other branch. The next statement subtracts their sum
            ' together with the opening side area. tempMCDArea stays 0 when window sides are not
            ' added.
            calcResult.formula += ("-" & CTDbl(curPoleInfo.InterYZZModule) & "-" & CTDbl(curPoleInfo.InterYZLModule) & "-" &
                CTDbl(curPoleInfo.InterYZQModule) & "-" & CTDbl(curPoleInfo.InterYZNEQModule) & "-" & CTDbl(curPoleInfo.InterYZBModule) & "-" &
                CTDbl(curPoleInfo.InterYZYTBModule) & "-" & CTDbl(curPoleInfo.InterYZKTBModule) &
                "-" & CTDbl(curPoleInfo.InterYZLTModule) & "-" & CTDbl(curPoleInfo.InterZDModule) & "-" & CTDbl(curPoleInfo.InterZMModule) &
                "-" & CTDbl(curPoleInfo.InterSBJCModule) & "-" & CTDbl(curPoleInfo.InterDLJCModule) &
                "-" & CTDbl(curPoleInfo.InterTXJCModule) & "-" & CTDbl(curPoleInfo.InterMTJModule) &
                "-" & CTDbl(curPoleInfo.InterJSJModule) & "-" & CTDbl(curPoleInfo.InterPoleModule) & "-" & CTDbl(curPoleInfo.InterTWallModule) & "-" & CTDbl(curPoleInfo.InterGirderModule) & "-" & CTDbl(curPoleInfo.InterRFQGirderModule) & "-" & CTDbl(curPoleInfo.InterJCLModule) & "-" &
                CTDbl(curPoleInfo.InterBoardModule) & "-" & CTDbl(curPoleInfo.InterStairsLandingModule) & "-" & CTDbl(curPoleInfo.InterMCDModule) & "-" & CTDbl(curPoleInfo.InterLJYModule) & "-" & CTDbl(tempMCDArea))
            calcResult.result -= (curPoleInfo.InterYZZModule + curPoleInfo.InterYZLModule + curPoleInfo.InterYZQModule +
                curPoleInfo.InterYZNEQModule + curPoleInfo.InterYZBModule + curPoleInfo.InterYZYTBModule + curPoleInfo.InterYZKTBModule +
                 curPoleInfo.InterYZLTModule + curPoleInfo.InterRFQGirderModule + curPoleInfo.InterZDModule +
                curPoleInfo.InterZMModule + curPoleInfo.InterPoleModule + curPoleInfo.InterTWallModule + curPoleInfo.InterGirderModule +
                curPoleInfo.InterJCLModule + curPoleInfo.InterBoardModule + curPoleInfo.InterStairsLandingModule + curPoleInfo.InterMCDModule +
                curPoleInfo.InterLJYModule + curPoleInfo.InterJSJModule + curPoleInfo.InterSBJCModule + curPoleInfo.InterDLJCModule +
                curPoleInfo.InterTXJCModule + curPoleInfo.InterMTJModule + tempMCDArea)
        Else
            '计算构件的面积
            '计算三面模板面积
            Dim colTemp As Collection
            ' colTemp starts as Nothing and receives the girder and JCL collections together, so
            ' both are measured as girders in the girder/board query.
            colTemp = Nothing
            AddTwoCollection(poleInterElem.colInterGirder, poleInterElem.colInterJCL, colTemp)

            Dim temp1 As Double
            Dim bms, bmsyz, bmscd, bmszd, bmswall, bmstwall, bmsqwall As Double
            Dim overObjsZZ As List(Of OverObjClass) = Nothing
            ' The first overlap query covers the YZZ, YZL, T-wall, YZQ and YZB collections. The
            ' totals gathered here and below are in square millimetres, which is why the formula
            ' divides each by 1,000,000.
            temp1 = GetPoleModuleOverWallArea(curEle, poleInterElem.colInterYZZ, poleInterElem.colInterYZL, poleInterElem.colInterTWall, Nothing, Nothing, False, True, Nothing, IsInterPole, CGCondition, overObjsZZ,
                          bmsyz, bmswall, bms, col3DCheckId, bmstwall, poleInterElem.colInterYZQ, bmsqwall, poleInterElem.colInterYZB, bmscd, bmszd)

            '计算两面模板面积
            Dim overObjsCG As List(Of OverObjClass) = New List(Of OverObjClass)
            ' Overlap objects from the first query are copied into overObjsCG. This way the
            ' girder/board query and the opening query receive what has already been found.
            If Not overObjsZZ Is Nothing AndAlso overObjsZZ.Count > 0 Then
                overObjsCG.AddRange(overObjsZZ)
            End If
            Dim temp2, tempGirder, tempBoard, tempCD, tempZD As Double
            tempGirder = 0
            temp2 = 0
            tempBoard = 0
            tempCD = 0
            tempZD = 0
            Dim tempRFQGirder As Double = 0
            GetPoleModuleOverGirderAndBoardArea(curEle, mbGirderCondition, poleInterElem.colInterBoard, colTemp, poleInterElem.listInterRFQGirder, poleInterElem.colInterStairsLanding, True, True, IsInterPole, CGCondition, overObjsZZ, uscolLJCParam, overObjsCG, tempGirder, temp2, tempRFQGirder, tempBoard, tempCD, tempZD, col3DCheckId)

            Dim tempMCD As Double
            ' The second wall query targets the Qwall and MCD collections. It reuses overObjsCG
            ' and passes bms and bmszd again.
            tempMCD = GetPoleModuleOverWallArea(curEle, Nothing, Nothing, poleInterElem.colinterQwall, Nothing, poleInterElem.colInterMCD, True, True, overObjsCG, IsInterPole, CGCondition, Nothing, 0, 0, bms, col3DCheckId, 0, Nothing, 0, Nothing, 0, bmszd)

            calcResult.formula += "-" & CTDbl(bmsyz / 1000 / 1000) & "-" & CTDbl(bmswall / 1000 / 1000) &
                "-" & CTDbl(bmstwall / 1000 / 1000) & "-" & CTDbl(bmscd / 1000 / 1000) & "-" & CTDbl(bmsqwall / 1000 / 1000) & "-" & CTDbl(temp1 / 1000 / 1000) & "-" & CTDbl(tempMCD / 1000 / 1000) & "-" & CTDbl(temp2 / 1000 / 1000) & "-" &
                 CTDbl(tempRFQGirder / 1000 / 1000) & "-" & CTDbl(tempCD / 1000 / 1000) & "-" & CTDbl(tempGirder / 1000 / 1000) & "-" & CTDbl(tempBoard / 1000 / 1000) & "-" & CTDbl(tempZD / 1000 / 1000) & "-" & CTDbl(bmszd / 1000 / 1000) & "-" & CTDbl(bms / 1000 / 1000)
            ' Example: bms of 5,000,000 with deductions totalling 2,000,000 adds 3 to the result.
            ' This branch adds a net area, whereas the special branch only subtracts.
            calcResult.result += (bms - (bmsyz + bmswall + bmstwall + bmscd + bmsqwall + temp1 + tempMCD + temp2 + tempCD + tempGirder + tempBoard + tempZD + tempRFQGirder + bmszd)) / 1000 / 1000
        End If

        '计算割减后的结果
        If CGSplitmode = "扣减后墙" Then
            ' The whole accumulated formula is wrapped in parentheses before multiplying, so the
            ' floor count applies to the height term and to every deduction.
            calcResult.formula = "(" & calcResult.formula & ")*" & CStr(iAddfloor)
            calcResult.result *= iAddfloor
        End If

        '计算特殊判断 
        Call GetDedectionsCheckContent(curFaceArr, col3DCheckId, MemoryProperDataClass.CurType, calcItem, calcResult)
    End Sub

End Class
