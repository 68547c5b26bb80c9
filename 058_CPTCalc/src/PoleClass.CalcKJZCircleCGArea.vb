' Computes the cylindrical side area of a round pole above a cut-off height, minus the areas where
' it meets other model elements chosen by the calculation rules. The method first decides whether
' any area is owed and works out the pole's height. It then gathers the intersecting collections
' rule by rule into one PoleAreaInterElem, and either hands off to the part-splitting routine or
' computes the area itself. Filtered intersections send it down a solid-based path through
' GetPoleSubArea; otherwise overlap routines for walls, poles, girders and boards supply the
' deductions. The formula text, remarks and result all go into the shared CalcResult, and a
' duplicate-deduction check closes the method.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CADLib
Imports CptLib
Imports ElevationLib
Imports [Lib].Func.Pub
Imports RevitLib

Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Lengths are in millimetres: radius and heights are divided by 1000 for metres and by 304.8
    ''' for Revit feet. elem only reaches the split routine; every other step works on the curEle
    ''' field. Fields such as CGCondition, zcDownHeight and the col* model collections must already
    ''' be set for the current pole before the call.
    ''' </summary>
    Private Sub CalcKJZCircleCGArea(elem As Element, cursolid As Solid, curFaceArr As FaceArray, radius As Double, zcHeight As Double, zcupHeight As Double, arrRule As ArrayList, CGAreaMethod As CalcMethod, CGAddFloorMethod As CalcMethod, CGSplitMethod As CalcMethod, mbGirderCondition As Double, colLJYParam As Collection, ByRef calcResult As CalcResult, countItem As String, characteristic As String)
        ' Holds the per-rule collections that the deduction routines subtract; fields stay empty
        ' unless their rule is present in arrRule.
        Dim interElem As New PoleAreaInterElem
        Dim colInterKPole As Collection = Nothing, colInterQPole As Collection = Nothing, colInterGPole As Collection = Nothing
        ' Set when a rule finds a real intersection (filtered elements or a non-empty precast
        ' slab, panel or bracket collection). It forces the solid-based area path.
        Dim pdredu As Boolean = False
        ' Shared with both overlap routines and the split routine, so objects already handled by
        ' one can be seen by the next.
        Dim overElemList As List(Of OverObjClass) = Nothing
        ' Girders merged with the pit-type intersections, so both are deducted together by the
        ' girder and board overlap routine.
        Dim colInterGirder1 As Collection = Nothing
        ' Stays Nothing unless the ramp, roof and handrail rule is present, so those parameters
        ' only reach the girder and board routine under that rule.
        Dim colupLJYParam As Collection = Nothing
        ' These accumulators start at zero. The overlap routines called further down fill them,
        ' and each value is subtracted as mm² before conversion to m².
        Dim overPoleArea As Double = 0
        Dim doubleUpGirderArea As Double = 0
        Dim overBoardArea As Double = 0
        Dim overGirderArea As Double = 0
        Dim upNoBoardArea As Double = 0
        Dim doubleUpBoardArea As Double = 0
        ' Every deduction routine adds to this list, and the final duplicate check reads it.
        Dim tempModuleList As New Collection


        ' With no cut-off height (CGCondition 0) and no rule marking the pole as counted, no area
        ' is computed; only the duplicate check runs before leaving.
        If curCalcRuleName.Contains(ModelFinalProperty.Pole_NotIncludedInArea) = False AndAlso CGCondition = 0 Then
            '去重检查
            GetDedectionsCheckContent(curEle, tempModuleList, MemoryProperDataClass.CurType, countItem, calcResult)
            Exit Sub
        End If

        ' This local shadows the upheight field and is truncated to Integer. For example, a field
        ' value of 4500 with zcDownHeight 300 gives 4200.
        Dim upheight As Integer = Me.upheight - zcDownHeight

        ' A pole standing on a lower pier uses its absolute top minus bottom height instead. This
        ' replaces the value derived above.
        If IsHaveCTDownPiller(m_doc, m_app, curEle) Then
            Dim uszh As Integer = 0
            Dim xszh As Integer = 0
            MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, curEle, uszh, xszh)
            upheight = uszh - xszh
        End If

        ' Area is only owed when the pier height exceeds the cut-off, and never in section mode.
        If zcHeight > CGCondition AndAlso CGAreaMethod.mode <> MoudleSection Then
            Dim cgHeight As Double
            Dim isTop As Boolean
            ' Full mode counts the whole height from zero and tells the overlap routines not to
            ' restrict to the top part. Other modes subtract the cut-off height and pass isTop
            ' True.
            If CGAreaMethod.mode = rulePole_Full Then
                cgHeight = 0
                isTop = False
            Else
                cgHeight = CGCondition
                isTop = True
            End If
            '有计算规则时，判断柱支墩标高是否在顶墩金额内，
            If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
                '柱与下列模型相交不扣除（目前只支持单个柱子一个模型与之相交求交面积）
                If arrRule.Contains(RuleContent_PoleToZM) = True Then
                    ' These rules filter the model collection for elements actually touching
                    ' curEle. Any hit switches to the solid path through pdredu.
                    interElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                    If interElem.colInterZM IsNot Nothing AndAlso interElem.colInterZM.Count > 0 Then pdredu = True
                End If
                If arrRule.Contains(RuleContent_PoleToMtj) = True Then
                    interElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                    If interElem.colInterMTJ IsNot Nothing AndAlso interElem.colInterMTJ.Count > 0 Then pdredu = True
                End If

                '电梯基础
                If arrRule.Contains(RuleContent_PoleToDLJC) = True OrElse arrRule.Contains(RuleContent_PoleInArea) = True Then
                    ' Lift bases are also gathered under the generic in-area rule, not only under
                    ' their own rule.
                    interElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                    If interElem.colInterDLJC IsNot Nothing AndAlso interElem.colInterDLJC.Count > 0 Then pdredu = True
                End If

                '设备基础
                If arrRule.Contains(RuleContent_PoleToSBJC) = True Then
                    interElem.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                    If interElem.colInterSBJC IsNot Nothing AndAlso interElem.colInterSBJC.Count > 0 Then pdredu = True
                End If

                If arrRule.Contains(RuleContent_PoleToJSJ) = True Then
                    interElem.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                    If interElem.colInterJSJ IsNot Nothing AndAlso interElem.colInterJSJ.Count > 0 Then pdredu = True
                End If
                '集水坑或者设备基础
                If arrRule.Contains(RuleContent_PoleToJSK) = True Then
                    interElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                    If interElem.colInterJCL IsNot Nothing AndAlso interElem.colInterJCL.Count > 0 Then pdredu = True
                End If

                If arrRule.Contains(RuleContent_PoleToLJC) = True OrElse arrRule.Contains(RuleContent_PoleInArea) = True Then
                    interElem.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                    If interElem.colInterTXJC IsNot Nothing AndAlso interElem.colInterTXJC.Count > 0 Then pdredu = True
                End If

                If arrRule.Contains(RuleContent_PoleToZD) = True Then
                    interElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                    If interElem.colInterZD IsNot Nothing AndAlso interElem.colInterZD.Count > 0 Then pdredu = True
                End If

                ' From here on, most rules assign the whole global collection without filtering.
                ' Their overlap is measured later by the deduction routines.
                If arrRule.Contains(ModelFinalProperty.Pole_Cross_Civil_Def_Wall) = True Then
                    '查询人防墙上的柱
                    interElem.listInterRFQPole = colRFQPole
                    colInterKPole = colKPole
                End If
                If arrRule.Contains(RuleContent_PoleToGPole) = True Then
                    colInterGPole = colGPole
                End If

                If arrRule.Contains(RuleContent_PoleToQPole) = True Then
                    colInterQPole = colQPole
                End If

                '创建柱和柱子群集合
                AddTwoCollection(colInterKPole, colInterGPole, interElem.colInterPole)
                AddTwoCollection(colInterQPole, Nothing, interElem.colInterPole)
                '柱与柱求交面积
                If arrRule.Contains(RuleContent_PoleToPole) = True Then
                    ' The pole-to-pole rule replaces whatever the merges above put into
                    ' colInterPole with the full pole collection.
                    interElem.colInterPole = colPole
                    interElem.listInterRFQPole = colRFQPole
                End If
                '墙
                If arrRule.Contains(RuleContent_PoleToWall) = True Then
                    interElem.colInterTWall = colTwall
                End If
                '梁
                If arrRule.Contains(RuleContent_PoleToBeam) = True Then
                    interElem.colInterGirder = colGirder
                    interElem.listInterRFQGirder = colRFQGirder '求交人防墙上的梁
                End If
                '板
                If arrRule.Contains(RuleContent_PoleToFloor) = True Then
                    interElem.colInterBoard = colFloor
                End If
                '楼梯休息平台
                If arrRule.Contains(RuleContent_PoleToStairsLanding) = True Then
                    interElem.colInterStairsLanding = colStairsLanding
                End If
                '扣坡道与集水坑
                AddTwoCollection(interElem.colInterGirder, interElem.colInterJCL, colInterGirder1)

                '坡道屋面扶手
                If arrRule.Contains(RuleContent_PoleToPDWM) = True Then
                    colupLJYParam = colLJYParam
                    interElem.colInterLJY = colLJY
                End If

                '预制梁-主龙骨
                If arrRule.Contains(RuleContent_PoleToYZLZLG) = True Then
                    interElem.colInterYZZ = colYZZ
                End If

                If arrRule.Contains(RuleContent_PoleToYZLBCLG) = True Then
                    interElem.colInterYZL = colYZL '次龙骨和边次龙骨都扣主结构
                End If

                If arrRule.Contains(RuleContent_PoleToYZLQLG) = True Then     '悬挂龙骨和隔墙龙骨
                    ' Both hanger-keel rules copy into the same colInterYZQ, so with both rules
                    ' present it receives both sources.
                    CopyCollection(colYZQ, interElem.colInterYZQ)
                End If

                If arrRule.Contains(RuleContent_PoleToYZLGQLG) = True Then     '悬挂龙骨和隔墙龙骨
                    CopyCollection(colYZNEQ, interElem.colInterYZQ)
                End If

                '预制板
                If arrRule.Contains(RuleContent_PoleToYZB) = True Then
                    interElem.colInterYZB = colYZB
                End If
                '预制一字板(异形板)
                If arrRule.Contains(RuleContent_PoleToYZYTB) = True Then
                    ' Unlike the other precast collections, these three mark pdredu whenever they
                    ' are non-empty, even though they are not filtered against the pole.
                    interElem.colInterYZYTB = colYZYTB
                    If interElem.colInterYZYTB IsNot Nothing AndAlso interElem.colInterYZYTB.Count > 0 Then pdredu = True
                End If
                '凯特板
                If arrRule.Contains(RuleContent_PoleToYZKTB) = True Then
                    interElem.colInterYZKTB = colYZKTB
                    If interElem.colInterYZKTB IsNot Nothing AndAlso interElem.colInterYZKTB.Count > 0 Then pdredu = True
                End If
                '预制梁托
                If arrRule.Contains(RuleContent_PoleToYZLT) = True Then
                    interElem.colInterYZLT = colYZLT
                    If interElem.colInterYZLT IsNot Nothing AndAlso interElem.colInterYZLT.Count > 0 Then pdredu = True
                End If

            End If

            Dim jjsl As Integer
            Dim strTitle As String
            ' When amounts are counted by height, the remark starts with the pier height, for
            ' example "柱墩高度:4200/".
            If isPoleAmountByHeight Then
                strTitle = "柱墩高度:" & CTDbl(zcHeight) & "/"
                calcResult.remark &= strTitle
            End If

            '导墙，集水坑，电梯基础，地台坑等扣减
            GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, zcHeight, CGCondition, ZJCCondition)

            ' jjsl stays 0 unless GetAddfloor below supplies it. The final multiplication under
            ' cut-split mode uses this value.
            jjsl = 0
            If ZJCCondition > 0 Then
                ' Appends the added-floor text plus "+1" to the remark and records jjsl in the
                ' characteristic as "|夹角数:n|".
                calcResult.remark = calcResult.remark & GetAddfloor(CInt(zcHeight), CInt(CGCondition), ZJCCondition, CGAddFloorMethod.mode, jjsl) & "+1"
                calcResult.characteristic = characteristic & "|夹角数:" & jjsl & "|"
            End If

            ' Part-split mode delegates the whole area to CalcKJZSplitCGArea with the gathered
            ' collections. Leaving here also skips this method's closing duplicate check.
            If CGAreaMethod.mode = "零件分割" Then
                CalcKJZSplitCGArea(elem, cursolid, zcHeight, zcupHeight,
                               pdredu, interElem, CGAddFloorMethod, CGSplitMethod, calcResult, countItem, characteristic, overElemList,
                               mbGirderCondition, colupLJYParam, colInterGirder1)
                Exit Sub
            End If

            '面积
            Dim newsolid As Solid
            Dim smallFaceArray As FaceArray

            Dim moduleInfo As PoleModuleInfo

            ' Real intersections or a generic model are measured from the solid's faces. Otherwise
            ' the overlap routines in the Else branch compute the deductions.
            If pdredu OrElse isGenericModel = True Then
                newsolid = cursolid
                smallFaceArray = curFaceArr
                If CGAreaMethod.mode = RulePole_Cut Then
                    ' The plane sits at the cut-off elevation converted from mm to feet. For
                    ' example, zcDownHeight 0 and CGCondition 3600 give z ≈ 11.81. With an upward
                    ' normal, CutWithHalfSpace keeps the part of the solid above that plane.
                    Dim cutPlane As Plane = RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + CGCondition) / 304.8))
                    newsolid = BooleanOperationsUtils.CutWithHalfSpace(cursolid, cutPlane)
                    ' The face array is rebuilt from the cut solid so GetPoleSubArea measures only
                    ' the remaining part.
                    smallFaceArray = GetPoleMoudle(newsolid)
                End If

                ' The Inter*Module values returned here are already in m². That is why the result
                ' below subtracts them without further division.
                moduleInfo = GetPoleSubArea(newsolid, smallFaceArray, True, interElem, tempModuleList, countItem)
                calcResult.formula = "((" & CTDbl(radius / 1000) & "*3.14*2*(" & CTDbl(upheight / 1000) & "-" & CTDbl(cgHeight / 1000) &
                                     ")m2-(" & CTDbl(moduleInfo.InterYZZModule) & "+" & CTDbl(moduleInfo.InterYZLModule) &
                                     "+" & CTDbl(moduleInfo.InterYZQModule) & "+" & CTDbl(moduleInfo.InterYZNEQModule) & "+" & CTDbl(moduleInfo.InterYZBModule) &
                                     "+" & CTDbl(moduleInfo.InterYZYTBModule) & "+" & CTDbl(moduleInfo.InterYZKTBModule) & "+" & CTDbl(moduleInfo.InterYZLTModule) & "+" & CTDbl(moduleInfo.InterMTJModule) &
                                     "+" & CTDbl(moduleInfo.InterDLJCModule) & "+" & CTDbl(moduleInfo.InterZDModule) &
                                     "+" & CTDbl(moduleInfo.InterJSJModule) & "+" & CTDbl(moduleInfo.InterJCLModule) & "+" & CTDbl(moduleInfo.InterTXJCModule) & "+" & CTDbl(moduleInfo.InterSBJCModule) & "+" & CTDbl(moduleInfo.InterZMModule) & "+" & CTDbl(moduleInfo.InterPoleModule) & "+" & CTDbl(moduleInfo.InterTWallModule) & "+" & CTDbl(moduleInfo.InterGirderModule) & "+" & CTDbl(moduleInfo.InterRFQGirderModule) & "+" & CTDbl(moduleInfo.InterBoardModule) &
                                     "+" & CTDbl(moduleInfo.InterStairsLandingModule) & "+" & CTDbl(moduleInfo.InterMCDModule) & "+" & CTDbl(moduleInfo.InterLJYModule) & ")))"
                ' Gross side area is 2·3.14·r·h in mm², converted by /1000/1000. For example, r
                ' 300, upheight 4500 and cgHeight 3600 give 300·3.14·2·900 = 1,695,600 mm² =
                ' 1.6956 m², before any module is subtracted.
                calcResult.result = (radius * 3.14 * 2 * (upheight - cgHeight) / 1000 / 1000) -
                                    (moduleInfo.InterYZZModule +
                                    moduleInfo.InterYZLModule + moduleInfo.InterYZQModule + moduleInfo.InterYZNEQModule + moduleInfo.InterYZBModule +
                                    moduleInfo.InterYZYTBModule + moduleInfo.InterYZKTBModule + moduleInfo.InterYZLTModule + moduleInfo.InterMTJModule +
                                    moduleInfo.InterDLJCModule + moduleInfo.InterZDModule + moduleInfo.InterJSJModule + moduleInfo.InterJCLModule +
                                    moduleInfo.InterTXJCModule + moduleInfo.InterSBJCModule + moduleInfo.InterZMModule +
                                    moduleInfo.InterPoleModule + moduleInfo.InterTWallModule + moduleInfo.InterGirderModule +
                                    moduleInfo.InterRFQGirderModule + moduleInfo.InterBoardModule + moduleInfo.InterStairsLandingModule +
                                    moduleInfo.InterMCDModule + moduleInfo.InterLJYModule)

            Else
                Dim upNoWallArea As Double = 0
                Dim doubleUpPoleArea As Double = 0
                Dim overTWallArea As Double = 0
                Dim overYZBArea As Double = 0
                Dim doubleUpTWallArea As Double = 0
                Dim upNoPoleGirderArea As Double = 0
                Dim upNoGirderArea As Double = 0
                ' Handles walls, poles, precast keels and precast slabs. The returned value is
                ' itself one more deduction, and the other areas come back through the arguments.
                Dim upNoPoleArea As Double = GetPoleModuleOverWallPoleArea(curEle, interElem.colInterYZZ, interElem.colInterYZL, interElem.colInterYZQ, interElem.colInterTWall, _
                                                             interElem.colInterPole, interElem.listInterRFQPole, Nothing, False, False, Nothing, isTop, CGCondition, overElemList, upNoWallArea, doubleUpPoleArea, _
                                                             overTWallArea, overPoleArea, upNoPoleGirderArea, tempModuleList, doubleUpTWallArea, interElem.colInterYZB, overYZBArea)

                Dim overGirderElemList As List(Of OverObjClass) = Nothing
                ' Handles girders merged with pits, protected-wall girders, floors and stair
                ' landings. It adds objects to the same overElemList used by the wall and pole
                ' routine.
                GetPoleModuleOverGirderAndBoardArea(curEle, mbGirderCondition, interElem.colInterBoard, colInterGirder1, _
                                                    interElem.listInterRFQGirder, interElem.colInterStairsLanding, False, False, isTop, CGCondition, overElemList, _
                                                    colupLJYParam, overGirderElemList, overGirderArea, doubleUpGirderArea, upNoGirderArea, upNoBoardArea, _
                                                    overBoardArea, doubleUpBoardArea, tempModuleList)

                ' The formula text lists each deduction in m² so the printed expression matches
                ' the result line below.
                calcResult.formula = "((" & CTDbl(radius / 1000) & "*3.14*2*(" & CTDbl(upheight / 1000) & "-" & CTDbl(cgHeight / 1000) & ")" _
                                   & "m2-" & CTDbl(upNoWallArea / 1000 / 1000) & "-" & CTDbl(doubleUpPoleArea / 1000 / 1000) _
                                   & "-" & CTDbl(overTWallArea / 1000 / 1000) & "-" & CTDbl(overYZBArea / 1000 / 1000) & "-" & CTDbl(doubleUpTWallArea / 1000 / 1000) & "-" & CTDbl(overPoleArea / 1000 / 1000) & "-" & CTDbl(upNoPoleGirderArea / 1000 / 1000) _
                                   & "-" & CTDbl(upNoPoleArea / 1000 / 1000) & "-" & CTDbl(doubleUpGirderArea / 1000 / 1000) & "-" & CTDbl(upNoGirderArea / 1000 / 1000) _
                                   & "-" & CTDbl(overBoardArea / 1000 / 1000) & "-" & CTDbl(overGirderArea / 1000 / 1000) & "-" & CTDbl(upNoBoardArea / 1000 / 1000) & "-" & CTDbl(doubleUpBoardArea / 1000 / 1000) & "))"

                ' Here every deduction is still in mm², so the whole difference is divided by
                ' 1000·1000 once. With no overlaps, the example above again gives 1.6956 m².
                calcResult.result = (radius * 3.14 * 2 * (upheight - cgHeight) - upNoWallArea - doubleUpPoleArea - overTWallArea - overYZBArea - doubleUpTWallArea - overPoleArea - upNoPoleGirderArea - upNoPoleArea _
                                    - doubleUpGirderArea - overBoardArea - overGirderArea - upNoBoardArea - doubleUpBoardArea - upNoGirderArea) / 1000 / 1000
            End If

            ' In cut-split mode the single-segment area is repeated jjsl times. For example,
            ' 1.6956 with jjsl 3 gives 5.0868. The duplicate check then runs on the pole's face
            ' array.
            If CGSplitMethod.mode = RulePole_Cut Then
                calcResult.formula = "(" & calcResult.formula & ")*" & jjsl
                calcResult.result = calcResult.result * jjsl
            End If
        End If
        '去重检查
        GetDedectionsCheckContent(curFaceArr, tempModuleList, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

End Class
