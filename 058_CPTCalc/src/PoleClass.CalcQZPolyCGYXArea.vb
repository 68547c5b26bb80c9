' Works out an area for the current pole element and accumulates the text formula, numeric result
' and remarks into a CalcResult. First it reads rule names from arrRule to decide which
' surrounding element collections (held in class fields) go into a PoleAreaInterElem, and whether
' intersection filtering applies. Then, if zcHeight exceeds CGCondition and the area mode is not
' "按清零关闭洞口", it picks one of two paths. When IsUD is false, it trims the element's solid by
' height, sums its inclined face areas, and subtracts the widths of intersecting modules.
' Otherwise it passes everything to CalcPoleCGModule1.
Imports Autodesk.Revit.DB
Imports ElevationLib
Imports RevitLib
Imports CptLib

Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' calcResult is passed ByRef and is appended to or overwritten depending on the branch. The
    ''' element to process is read from the class field curEle, together with the class-level
    ''' collections, m_doc, zcDownHeight and the CG and ZJC conditions.
    ''' </summary>
    Private Sub CalcQZPolyCGYXArea(ByVal elem As Element, ByVal cursolid As Solid, ByVal curFaceArr As FaceArray, ByVal len As Double, ByVal zcHeight As Double, ByVal arrRule As ArrayList, ByVal cgHeight As Double,
                                                                                 ByVal CGAreaMethod As CalcMethod, ByVal CGAddFloorMethod As CalcMethod, ByVal CGSplitMethod As CalcMethod, ByVal mbGirderCondition As Double,
                                                                                 colLJYParam As Collection, ByRef calcResult As CalcResult, ByVal countItem As String, ByVal characteristic As String)
        ' Gathers every neighbouring collection chosen by the rules so GetPoleSubArea or
        ' CalcPoleCGModule1 can subtract their overlaps in one call.
        Dim InterElem As New PoleAreaInterElem
        Dim colKPoles, colQPoles, colGPoles As Microsoft.VisualBasic.Collection
        ' Becomes True only when an intersection-filtered or preset collection for a listed rule
        ' turns out non-empty. It is read only on the CalcPoleCGModule1 path.
        Dim FilterIntersect As Boolean = False 'add 20180806
        Dim paramLjy As Collection = Nothing
        ' With a Nothing or empty rule list, InterElem keeps its defaults, FilterIntersect stays
        ' False and paramLjy stays Nothing.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            '墙面
            If arrRule.Contains("砖墙") Then
                ' These categories are narrowed by FilterIntersectElement to the elements meeting
                ' curEle, whereas the later rule blocks assign whole class collections unfiltered.
                InterElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If InterElem.colInterZM IsNot Nothing AndAlso InterElem.colInterZM.Count > 0 Then FilterIntersect = True
            End If
            If arrRule.Contains("构造柱") Then
                InterElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If InterElem.colInterZD IsNot Nothing AndAlso InterElem.colInterZD.Count > 0 Then FilterIntersect = True
            End If
            If arrRule.Contains("马道墙") Then
                InterElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If InterElem.colInterMTJ IsNot Nothing AndAlso InterElem.colInterMTJ.Count > 0 Then FilterIntersect = True
            End If
            If arrRule.Contains("电缆沟") OrElse arrRule.Contains("矩形排水沟") Then
                InterElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If InterElem.colInterDLJC IsNot Nothing AndAlso InterElem.colInterDLJC.Count > 0 Then FilterIntersect = True
            End If
            If arrRule.Contains("集水井") Then
                InterElem.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                If InterElem.colInterJSJ IsNot Nothing AndAlso InterElem.colInterJSJ.Count > 0 Then FilterIntersect = True
            End If
            If arrRule.Contains("集存漏") Then
                InterElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If InterElem.colInterJCL IsNot Nothing AndAlso InterElem.colInterJCL.Count > 0 Then FilterIntersect = True
            End If
            If arrRule.Contains("砼通信人孔井") OrElse arrRule.Contains("砼通信电源手孔井") Then
                InterElem.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                If InterElem.colInterTXJC IsNot Nothing AndAlso InterElem.colInterTXJC.Count > 0 Then FilterIntersect = True
            End If
            If arrRule.Contains("设备基础") Then
                InterElem.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                If InterElem.colInterSBJC IsNot Nothing AndAlso InterElem.colInterSBJC.Count > 0 Then FilterIntersect = True
            End If
            If arrRule.Contains("型钢柱") Then 'edit 20180524
                InterElem.listInterRFQPole = colRFQPole
                colKPoles = colKPole
            End If
            If arrRule.Contains("钢柱") Then
                colGPoles = colGPole
            End If
            If arrRule.Contains("墙柱") Then
                colQPoles = colQPole
            End If
            ' Merges the section-steel, steel and wall-column collections into colInterPole. Any
            ' of the three left unset by the rules above are still passed as Nothing.
            AddTwoCollection(colKPoles, colGPoles, InterElem.colInterPole)
            AddTwoCollection(colQPoles, Nothing, InterElem.colInterPole)
            If arrRule.Contains("独立柱") Then
                InterElem.colInterPole = colPole
                InterElem.listInterRFQPole = colRFQPole
            End If
            If arrRule.Contains("砖墙") Then
                InterElem.colInterTWall = colTwall
            End If
            If arrRule.Contains("构造柱") Then
                InterElem.colInterGirder = colGirder
                InterElem.listInterRFQGirder = colRFQGirder
            End If
            If arrRule.Contains("马道墙") Then
                InterElem.colInterBoard = colFloor
            End If
            If arrRule.Contains("楼梯平台") Then
                InterElem.colInterStairsLanding = colStairsLanding
            End If
            If arrRule.Contains("砌块墙") Then
                ' The block-wall parameters are forwarded only on the CalcPoleCGModule1 path. They
                ' stay Nothing when this rule is absent.
                paramLjy = colLJYParam
                InterElem.colInterLJY = colLJY
            End If
            '预制板
            If arrRule.Contains("预制L") Then
                InterElem.colInterYZZ = colYZZ
            End If
            If arrRule.Contains("预制倒L") Then
                InterElem.colInterYZL = colYZL
            End If
            If arrRule.Contains("预制挑檐板") Then
                ' Copied rather than assigned, so the air-conditioner louver block below can add
                ' its elements into the same target collection.
                CopyCollection(colYZQ, InterElem.colInterYZQ)
            End If
            If arrRule.Contains("预制空调百页") Then
                CopyCollection(colYZNEQ, InterElem.colInterYZQ) ' 挑檐板与空调百页通过折线合并，故存放在一个collection中
            End If
            If arrRule.Contains("预制八角帽") Then
                InterElem.colInterYZB = colYZB
            End If
            ' The last three precast rules also raise FilterIntersect when their collection is
            ' non-empty, unlike the other precast rules.
            If arrRule.Contains("预制雨水斗") Then
                InterElem.colInterYZYTB = colYZYTB
                If InterElem.colInterYZYTB IsNot Nothing AndAlso InterElem.colInterYZYTB.Count > 0 Then FilterIntersect = True
            End If
            If arrRule.Contains("预制靠墙板") Then
                InterElem.colInterYZKTB = colYZKTB
                If InterElem.colInterYZKTB IsNot Nothing AndAlso InterElem.colInterYZKTB.Count > 0 Then FilterIntersect = True
            End If
            If arrRule.Contains("预制线缆槽") Then
                InterElem.colInterYZLT = colYZLT
                If InterElem.colInterYZLT IsNot Nothing AndAlso InterElem.colInterYZLT.Count > 0 Then FilterIntersect = True
            End If
        End If

        ' Nothing at all is written to calcResult when zcHeight does not exceed CGCondition or the
        ' area mode is "按清零关闭洞口".
        If zcHeight > CGCondition AndAlso CGAreaMethod.mode <> "按清零关闭洞口" Then
            If Not IsUD(m_doc, curEle, CurGraphy) Then
                Dim InterColl As Collection = New Microsoft.VisualBasic.Collection

                Dim poleHeight As Integer = upheight - zcDownHeight '增加地面以下长度
                If IsHaveCTDownPiller(m_doc, m_app, curEle) Then

                    Dim nUp As Integer = 0
                    Dim nDown As Integer = 0
                    Call GetPoleAbsoluteUDHeight(m_doc, curEle, nUp, nDown)

                    poleHeight = nUp - nDown
                End If
                If poleHeight > cgHeight Then poleHeight = cgHeight
                If isPoleAmountByHeight Then calcResult.remark &= " (" & CTDbl(zcHeight) & ":)-"

                Call GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, zcHeight, CGCondition, ZJCCondition)

                Dim addFloorCount As Integer = 0

                '获取相交的单体 单体相减 获取剩余的solid 然后和不同的模块相交
                Dim planeNew As Plane = NewPlane(New XYZ(0, 0, -1), New XYZ(0, 0, (zcDownHeight + cgHeight) / 304.8))
                ' CutWithHalfSpace keeps the part of the solid on the side the plane normal points
                ' to. The downward normal therefore keeps everything below the zcDownHeight +
                ' cgHeight level.
                Dim solidNew As Solid = BooleanOperationsUtils.CutWithHalfSpace(cursolid, planeNew)
                Dim inters As FaceArray = GetPoleMoudle(solidNew)

                If CGAreaMethod.mode = "按模块清零" Then
                    ' In this mode an upward-facing plane at zcDownHeight + CGCondition also drops
                    ' everything below that level. This leaves a horizontal band, and the modules
                    ' are recomputed from the trimmed solid.
                    Dim planeNew2 As Plane = NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + CGCondition) / 304.8))
                    solidNew = BooleanOperationsUtils.CutWithHalfSpace(solidNew, planeNew2)
                    inters = GetPoleMoudle(solidNew)
                End If

                Dim faceArray As New FaceArray
                Dim area As Double = 0
                ' The normal is sampled at one UV point per face. Faces with |Z| ≥ 0.99 (near
                ' horizontal) and faces with Z exactly 0 (vertical) are skipped, so only inclined
                ' faces are summed.
                For Each f As Face In solidNew.Faces
                    Dim sigleNormal As XYZ
                    sigleNormal = f.ComputeNormal(New UV(0.5, 0.5))
                    If sigleNormal.Z < 0.99 And sigleNormal.Z > 0 Then
                        faceArray.Append(f)
                    ElseIf sigleNormal.Z > -0.99 And sigleNormal.Z < 0 Then
                        faceArray.Append(f)
                    End If
                Next
                If faceArray IsNot Nothing Then
                    For Each a As Face In faceArray
                        area += a.Area * 304.8 * 304.8
                    Next
                End If

                calcResult.formula &= "计算公式：单体清零洞口面积-相交构件示意图所示的扣减清零洞口相交面积后，面积：" & CTDbl(area / 1000 / 1000) & "；"
                calcResult.result += area / 1000 / 1000

                If ZJCCondition > 0 Then
                    ' The smaller of zcHeight and cgHeight is passed as the height, so a zcHeight
                    ' of 4000 with cgHeight 3000 uses 3000.
                    calcResult.remark &= GetAddfloor(If(zcHeight > cgHeight, cgHeight, zcHeight), CGCondition, ZJCCondition, CGAddFloorMethod.mode, addFloorCount) & ")-"
                End If
                '去除和单体模块相交的部分
                Dim qzLength As PoleModuleInfo

                qzLength = GetPoleSubArea(solidNew, inters, True, InterElem, InterColl, countItem)
                calcResult.formula &= "- 墙垛相交宽度：" & CTDbl(qzLength.InterYZZModule) & "，预制L相交宽度：" & CTDbl(qzLength.InterYZLModule) & "，预制挑檐板相交宽度：" & CTDbl(qzLength.InterYZQModule) & _
                                    "，预制八角帽相交宽度：" & CTDbl(qzLength.InterYZBModule) & "，预制空调百页相交宽度：" & CTDbl(qzLength.InterYZNEQModule) & "，预制雨水斗相交宽度：" & CTDbl(qzLength.InterYZYTBModule) & _
                                    "，预制靠墙板相交宽度：" & CTDbl(qzLength.InterYZKTBModule) & "，预制线缆槽相交宽度：" & CTDbl(qzLength.InterYZLTModule) & _
                                    "，墙面相交宽度：" & CTDbl(qzLength.InterMTJModule) & _
                                    "，电缆井相交宽度：" & CTDbl(qzLength.InterDLJCModule) & "，砖垛相交宽度：" & CTDbl(qzLength.InterZDModule) & "，集水井相交宽度：" & CTDbl(qzLength.InterJSJModule) &
                                    "，集存漏相交宽度：" & CTDbl(qzLength.InterJCLModule) & "，砼通信相交宽度：" & CTDbl(qzLength.InterTXJCModule) & "，设备基础相交宽度：" & CTDbl(qzLength.InterSBJCModule) & "，墙柱相交宽度：" & CTDbl(qzLength.InterZMModule) & _
                                    "，独立柱相交宽度：" & CTDbl(qzLength.InterPoleModule) &
                                    "，砖墙相交宽度：" & CTDbl(qzLength.InterTWallModule) & "，构造柱相交宽度：" & CTDbl(qzLength.InterGirderModule) & "，构造柱相交宽度（软查询）：" & CTDbl(qzLength.InterRFQGirderModule) & "，马道墙相交宽度：" & CTDbl(qzLength.InterBoardModule) & _
                                    "，楼梯平台相交宽度：" & CTDbl(qzLength.InterStairsLandingModule) & "，耳墙垛相交宽度：" & CTDbl(qzLength.InterMCDModule) & "，砌块墙相交宽度：" & CTDbl(qzLength.InterLJYModule)
                Dim mdd As Double = qzLength.InterYZZModule + qzLength.InterYZLModule + qzLength.InterYZQModule + qzLength.InterYZNEQModule + qzLength.InterYZBModule + qzLength.InterYZYTBModule + qzLength.InterYZKTBModule + qzLength.InterYZLTModule + qzLength.InterMTJModule +
                                qzLength.InterDLJCModule + qzLength.InterZDModule + qzLength.InterJSJModule + qzLength.InterJCLModule + qzLength.InterTXJCModule + qzLength.InterSBJCModule + qzLength.InterZMModule +
                                qzLength.InterPoleModule + qzLength.InterTWallModule + qzLength.InterGirderModule + qzLength.InterRFQGirderModule + qzLength.InterBoardModule + qzLength.InterStairsLandingModule + qzLength.InterMCDModule + qzLength.InterLJYModule

                calcResult.result -= mdd
                ' This tests CGSplitMethod, not CGAreaMethod. It wraps the whole formula text in
                ' brackets and scales the result by addFloorCount, so a net 1.2 with three counts
                ' becomes 3.6.
                If CGSplitMethod.mode = "按模块清零" Then '按模块清零扣减高度超过 计算方法：未按模块清零*条数 20180702
                    calcResult.formula = "（" & calcResult.formula & "）" & "*" & CStr(addFloorCount)
                    calcResult.result *= addFloorCount
                End If
                ' Runs last so the check sees the final result and the intersections gathered in
                ' InterColl.
                Call GetDedectionsCheckContent(curFaceArr, InterColl, CurType, countItem, calcResult)

            Else
                ' Unlike the other path, this branch overwrites the formula and result with len /
                ' 1000 instead of appending to them. CalcPoleCGModule1 then continues from that
                ' value through calcResult.
                calcResult.formula = "洞口面积计算：" & CTDbl(len / 1000)
                calcResult.result = len / 1000

                ' The mode strings of all three CalcMethod arguments are passed, together with
                ' FilterIntersect and paramLjy from the rule pass, so the rule selection made
                ' above also applies on this path.
                Call CalcPoleCGModule1(curEle, cursolid, curFaceArr, True, FilterIntersect, cgHeight, mbGirderCondition, CGAddFloorMethod.mode, CGSplitMethod.mode, CGAreaMethod.mode, InterElem, paramLjy, countItem, calcResult, characteristic)
            End If
        End If

    End Sub

End Class
