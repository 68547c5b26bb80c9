' Two pole routines work out an area for a circular pole and hand the rest of the work to a shared
' module. Each one reads a rule list and fills a PoleAreaInterElem for every rule key it finds.
' Some element groups are first narrowed by FilterIntersectElement against curEle. Others are
' taken whole from collections held outside the methods. One flag records whether any of the
' narrowed groups, or three of the whole groups, hold elements, and a second flag records the
' skylight rule. When the pole is tall enough and the area mode is not "NotCalculation", the
' routine puts a base formula and value into calcResult and passes everything to CalcGZZCGModule
' or CalcGZZCGModule1.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB.Architecture
Imports CptLib
Imports GraphicsMathLib
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit
Imports Microsoft.Office.Interop

Imports CommonLib
Imports CommonLib.LogTxt

Partial Public Class PoleClass
    Inherits BaseGraphy


    '画面积
    Private Sub CalcGZZCircleCGYSArea(ByVal elem As Element, ByVal cursolid As Solid, ByVal curFaceArr As FaceArray, ByVal radius As Double, ByVal zcHeight As Double, ByVal arrRule As ArrayList, ByVal cgHeight As Double,
    ByVal CGAreaMethod As CalcMethod, ByVal CGAddFloorMethod As CalcMethod, ByVal CGSplitMethod As CalcMethod,
                                 ByVal mbGirderCondition As Double, ByVal colLJYParam As Collection, ByRef calcResult As CalcResult, ByVal countItem As String, ByVal characteristic As String)

        ' Holds every element group the area calculation may interact with. A group whose rule key
        ' is missing from arrRule is never assigned here, so it keeps whatever the
        ' PoleAreaInterElem constructor gives it.
        Dim PoleAreaInterElem = New PoleAreaInterElem()
        ' Becomes True only when a filtered group, or one of the YZYTB, YZKTB or YZLT groups, is
        ' non-empty. It goes to the module as the fourth argument.
        Dim bInterGJg As Boolean = False '是否有重叠构件
        ' Stays Nothing in this method and is passed to the module unchanged.
        Dim colSeperateSolidElem As Collection = Nothing '切割实体柱齐梁、板用到的的柱子
        ' Starts empty. This method adds nothing to it before passing it to CalcGZZCGModule.
        Dim colSubInterElem As New Collection '获取装修相减计算

        ' Becomes True only when the Nav_Pole_Elem_Skylight_MCD rule is present, and is passed to
        ' the module as the fifth argument.
        Dim blnMCD As Boolean = False '排除墙垛

        ' With a Nothing or empty rule list no groups are collected and both flags stay False. The
        ' area step further down still runs if its height and mode conditions hold.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then

            ' Pattern for the filtered groups: FilterIntersectElement narrows a shared collection
            ' against curEle, with True as the third argument. The result is stored in its own
            ' member, and any non-empty result raises bInterGJg. A Nothing result is allowed and
            ' simply leaves the flag alone.
            If arrRule.Contains("Nav_Pole_Elem_ZM") Then     '10960
                PoleAreaInterElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If Not PoleAreaInterElem.colInterZM Is Nothing AndAlso PoleAreaInterElem.colInterZM.Count > 0 Then
                    bInterGJg = True
                End If
            End If

            If arrRule.Contains("Nav_Pole_Elem_ZD") Then    '7636
                PoleAreaInterElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If Not PoleAreaInterElem.colInterZD Is Nothing AndAlso PoleAreaInterElem.colInterZD.Count > 0 Then
                    bInterGJg = True
                End If
            End If

            If arrRule.Contains("Nav_Pole_Elem_MTJ") Then   '7518
                PoleAreaInterElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If Not PoleAreaInterElem.colInterMTJ Is Nothing AndAlso PoleAreaInterElem.colInterMTJ.Count > 0 Then
                    bInterGJg = True
                End If
            End If

            If arrRule.Contains("Nav_Pole_Elem_SBJC") Then  '10946
                PoleAreaInterElem.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                If Not PoleAreaInterElem.colInterSBJC Is Nothing AndAlso PoleAreaInterElem.colInterSBJC.Count > 0 Then
                    bInterGJg = True
                End If
            End If

            If arrRule.Contains("Nav_Pole_Elem_JCL") Then       '7614
                PoleAreaInterElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If Not PoleAreaInterElem.colInterJCL Is Nothing AndAlso PoleAreaInterElem.colInterJCL.Count > 0 Then
                    bInterGJg = True
                End If
            End If

            If arrRule.Contains("Nav_Pole_Elem_SBJC") Then  '10946
                PoleAreaInterElem.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                If Not PoleAreaInterElem.colInterSBJC Is Nothing AndAlso PoleAreaInterElem.colInterSBJC.Count > 0 Then
                    bInterGJg = True
                End If
            End If


            ' Either of two rule keys enables the same DLJC group, so the group is filtered once
            ' even when both keys are present.
            If arrRule.Contains("Nav_Pole_Elem_DLJC") OrElse arrRule.Contains("Nav_Pole_Elem_CHENDIANC") Then       '7532,7556
                PoleAreaInterElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If Not PoleAreaInterElem.colInterDLJC Is Nothing AndAlso PoleAreaInterElem.colInterDLJC.Count > 0 Then
                    bInterGJg = True
                End If
            End If

            ' Likewise, either key enables the single TXJC group.
            If arrRule.Contains("Nav_Pole_Elem_TXJC") OrElse arrRule.Contains("Nav_Pole_Elem_Stair_Foot") Then         '7480,7504
                PoleAreaInterElem.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                If Not PoleAreaInterElem.colInterTXJC Is Nothing AndAlso PoleAreaInterElem.colInterTXJC.Count > 0 Then
                    bInterGJg = True
                End If
            End If

            ' From here on, groups are assigned as whole collections without filtering, and most
            ' of them do not touch bInterGJg. The pole and girder rules each set two members: a
            ' collection and a matching RFQ list.
            If arrRule.Contains("Nav_Pole_Elem_Column_Z") Then
                PoleAreaInterElem.colInterPole = colPole
                PoleAreaInterElem.listInterRFQPole = colRFQPole
            End If

            If arrRule.Contains("Nav_Pole_Elem_Wall_Q") Then  '4660
                PoleAreaInterElem.colInterTWall = colTwall
            End If

            If arrRule.Contains("Nav_Pole_Elem_Girder_L") Then
                PoleAreaInterElem.colInterGirder = colGirder
                PoleAreaInterElem.listInterRFQGirder = colRFQGirder
            End If

            If arrRule.Contains("Nav_Pole_Elem_Board_B") Then  '4678
                PoleAreaInterElem.colInterBoard = colFloor
            End If

            If arrRule.Contains("Nav_Pole_Elem_StairsLanding") Then
                PoleAreaInterElem.colInterStairsLanding = colStairsLanding
            End If

            ' Apart from storing its group, this rule is the only thing that sets blnMCD.
            If arrRule.Contains("Nav_Pole_Elem_Skylight_MCD") Then  '5282
                blnMCD = True
                PoleAreaInterElem.colInterMCD = colMCD
            End If
            If arrRule.Contains("Nav_Pole_Elem_YZZ") Then           '11030
                PoleAreaInterElem.colInterYZZ = colYZZ
            End If
            If arrRule.Contains("Nav_Pole_Elem_YZL") Then           '11042
                PoleAreaInterElem.colInterYZL = colYZL
            End If
            ' The YZQ and YZNEQ rules both write into colInterYZQ through CopyCollection. With
            ' both rules present, what that member ends up holding depends on how CopyCollection
            ' treats a target that already has content.
            If arrRule.Contains("Nav_Pole_Elem_YZQ") Then           '11054
                CopyCollection(colYZQ, PoleAreaInterElem.colInterYZQ)
            End If
            If arrRule.Contains("Nav_Pole_Elem_YZNEQ") Then         '11066
                CopyCollection(colYZNEQ, PoleAreaInterElem.colInterYZQ)
            End If
            If arrRule.Contains("Nav_Pole_Elem_FTB") Then           '11082
                PoleAreaInterElem.colInterYZB = colYZB
            End If
            ' These last three groups are taken whole, yet unlike the other unfiltered groups they
            ' still raise bInterGJg when non-empty.
            If arrRule.Contains("Nav_Pole_Elem_YZYTB") Then         '11094
                PoleAreaInterElem.colInterYZYTB = colYZYTB
                If Not PoleAreaInterElem.colInterYZYTB Is Nothing AndAlso PoleAreaInterElem.colInterYZYTB.Count > 0 Then
                    bInterGJg = True
                End If
            End If
            If arrRule.Contains("Nav_Pole_Elem_YZKTB") Then         '11110
                PoleAreaInterElem.colInterYZKTB = colYZKTB
                If Not PoleAreaInterElem.colInterYZKTB Is Nothing AndAlso PoleAreaInterElem.colInterYZKTB.Count > 0 Then
                    bInterGJg = True
                End If
            End If
            If arrRule.Contains("Nav_Pole_Elem_YZLT") Then          '11126
                PoleAreaInterElem.colInterYZLT = colYZLT
                If Not PoleAreaInterElem.colInterYZLT Is Nothing AndAlso PoleAreaInterElem.colInterYZLT.Count > 0 Then
                    bInterGJg = True
                End If
            End If
        End If

        Dim colLJYFace As New Collection '零件样面集合

        ' The comparison is strict, so a pole exactly cgHeight tall gets no area here. A mode of
        ' "NotCalculation" also skips this block, and in either case calcResult is left as the
        ' caller passed it.
        If zcHeight > cgHeight AndAlso   '柱高大于墙体高
         CGAreaMethod.mode <> "NotCalculation" Then
            ' Base formula text: the radius is scaled by 1/1000 and 3.14 is the constant. For
            ' radius 500 it reads "S=" followed by CTDbl(0.5) and "*3.14*2".
            calcResult.formula = "S=" & CTDbl(radius / 1000) & "*3.14*2"
            ' The same product worked out numerically: radius 500 gives 500*3.14*2/1000 = 3.14,
            ' and radius 300 gives 1.884.
            calcResult.result = radius * 3.14 * 2 / 1000
            ' calcResult is passed ByRef with the base formula and value already set, so the
            ' module starts from them. The literal 0 and the Nothing in colSeperateSolidElem are
            ' fixed arguments of this call.
            CalcGZZCGModule(curEle, cursolid, curFaceArr, bInterGJg, blnMCD, cgHeight, 0, CGAddFloorMethod.mode, CGSplitMethod.mode, CGAreaMethod.mode, PoleAreaInterElem, colSeperateSolidElem, countItem, calcResult, colSubInterElem, characteristic)
        End If

    End Sub

    '画面积
    Private Sub CalcGZZCircleCGYXArea(ByVal elem As Element, ByVal cursolid As Solid, ByVal curFaceArr As FaceArray, ByVal radius As Double, ByVal zcHeight As Double, ByVal arrRule As ArrayList, ByVal cgHeight As Double,
     ByVal CGAreaMethod As CalcMethod, ByVal CGAddFloorMethod As CalcMethod, ByVal CGSplitMethod As CalcMethod,
                                 ByVal mbGirderCondition As Double, ByVal colLJYParam As Collection, ByRef calcResult As CalcResult, ByVal countItem As String, ByVal characteristic As String)
        ' Follows the same collection steps as CalcGZZCircleCGYSArea, but the rule checks run in a
        ' different order. The order has no effect because each block writes only its own member
        ' or the shared flags, which are only ever set to True.
        Dim PoleAreaInterElem = New PoleAreaInterElem()
        Dim bInterGJg As Boolean = False '是否有重叠构件
        Dim colSeperateSolidElem As Collection = Nothing '切割实体柱齐梁、板用到的的柱子

        Dim blnMCD As Boolean = False '排除墙垛

        ' A Nothing or empty rule list collects no groups, and both flags stay False.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then

            ' Same filter-then-flag pattern as above: the filtered result is stored, and a
            ' non-empty result raises bInterGJg.
            If arrRule.Contains("Nav_Pole_Elem_ZM") Then     '10960
                PoleAreaInterElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If Not PoleAreaInterElem.colInterZM Is Nothing AndAlso PoleAreaInterElem.colInterZM.Count > 0 Then
                    bInterGJg = True
                End If
            End If

            If arrRule.Contains("Nav_Pole_Elem_ZD") Then    '7636
                PoleAreaInterElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If Not PoleAreaInterElem.colInterZD Is Nothing AndAlso PoleAreaInterElem.colInterZD.Count > 0 Then
                    bInterGJg = True
                End If
            End If

            If arrRule.Contains("Nav_Pole_Elem_MTJ") Then   '7518
                PoleAreaInterElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If Not PoleAreaInterElem.colInterMTJ Is Nothing AndAlso PoleAreaInterElem.colInterMTJ.Count > 0 Then
                    bInterGJg = True
                End If
            End If

            If arrRule.Contains("Nav_Pole_Elem_DLJC") OrElse arrRule.Contains("Nav_Pole_Elem_CHENDIANC") Then       '7532,7556
                PoleAreaInterElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If Not PoleAreaInterElem.colInterDLJC Is Nothing AndAlso PoleAreaInterElem.colInterDLJC.Count > 0 Then
                    bInterGJg = True
                End If
            End If

            If arrRule.Contains("Nav_Pole_Elem_JCL") Then       '7614
                PoleAreaInterElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If Not PoleAreaInterElem.colInterJCL Is Nothing AndAlso PoleAreaInterElem.colInterJCL.Count > 0 Then
                    bInterGJg = True
                End If
            End If

            If arrRule.Contains("Nav_Pole_Elem_SBJC") Then  '10946
                PoleAreaInterElem.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                If Not PoleAreaInterElem.colInterSBJC Is Nothing AndAlso PoleAreaInterElem.colInterSBJC.Count > 0 Then
                    bInterGJg = True
                End If
            End If

            If arrRule.Contains("Nav_Pole_Elem_TXJC") OrElse arrRule.Contains("Nav_Pole_Elem_Stair_Foot") Then         '7480,7504
                PoleAreaInterElem.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                If Not PoleAreaInterElem.colInterTXJC Is Nothing AndAlso PoleAreaInterElem.colInterTXJC.Count > 0 Then
                    bInterGJg = True
                End If
            End If

            If arrRule.Contains("Nav_Pole_Elem_Column_Z") Then
                PoleAreaInterElem.colInterPole = colPole
                PoleAreaInterElem.listInterRFQPole = colRFQPole
            End If

            If arrRule.Contains("Nav_Pole_Elem_Wall_Q") Then  '4660
                PoleAreaInterElem.colInterTWall = colTwall
            End If

            If arrRule.Contains("Nav_Pole_Elem_Girder_L") Then
                PoleAreaInterElem.colInterGirder = colGirder
                PoleAreaInterElem.listInterRFQGirder = colRFQGirder
            End If

            If arrRule.Contains("Nav_Pole_Elem_Board_B") Then  '4678
                PoleAreaInterElem.colInterBoard = colFloor
            End If

            If arrRule.Contains("Nav_Pole_Elem_StairsLanding") Then
                PoleAreaInterElem.colInterStairsLanding = colStairsLanding
            End If

            If arrRule.Contains("Nav_Pole_Elem_Skylight_MCD") Then  '5282
                blnMCD = True
                PoleAreaInterElem.colInterMCD = colMCD
            End If
            ' The YZ-prefixed groups are assigned whole, as in the first routine.
            If arrRule.Contains("Nav_Pole_Elem_YZZ") Then           '11030
                PoleAreaInterElem.colInterYZZ = colYZZ
            End If
            If arrRule.Contains("Nav_Pole_Elem_YZL") Then           '11042
                PoleAreaInterElem.colInterYZL = colYZL
            End If
            ' Both this rule and the next write into colInterYZQ through CopyCollection.
            If arrRule.Contains("Nav_Pole_Elem_YZQ") Then           '11054
                CopyCollection(colYZQ, PoleAreaInterElem.colInterYZQ)
            End If
            If arrRule.Contains("Nav_Pole_Elem_YZNEQ") Then         '11066
                CopyCollection(colYZNEQ, PoleAreaInterElem.colInterYZQ)
            End If
            If arrRule.Contains("Nav_Pole_Elem_FTB") Then           '11082
                PoleAreaInterElem.colInterYZB = colYZB
            End If
            ' As before, these three whole groups still raise bInterGJg when non-empty.
            If arrRule.Contains("Nav_Pole_Elem_YZYTB") Then         '11094
                PoleAreaInterElem.colInterYZYTB = colYZYTB
                If Not PoleAreaInterElem.colInterYZYTB Is Nothing AndAlso PoleAreaInterElem.colInterYZYTB.Count > 0 Then
                    bInterGJg = True
                End If
            End If
            If arrRule.Contains("Nav_Pole_Elem_YZKTB") Then         '11110
                PoleAreaInterElem.colInterYZKTB = colYZKTB
                If Not PoleAreaInterElem.colInterYZKTB Is Nothing AndAlso PoleAreaInterElem.colInterYZKTB.Count > 0 Then
                    bInterGJg = True
                End If
            End If
            If arrRule.Contains("Nav_Pole_Elem_YZLT") Then          '11126
                PoleAreaInterElem.colInterYZLT = colYZLT
                If Not PoleAreaInterElem.colInterYZLT Is Nothing AndAlso PoleAreaInterElem.colInterYZLT.Count > 0 Then
                    bInterGJg = True
                End If
            End If
        End If

        ' Here the threshold is PubModule.CGCondition rather than the cgHeight argument, while
        ' cgHeight is still passed to the module below. The test is strict, and "NotCalculation"
        ' skips the area as before.
        If zcHeight > PubModule.CGCondition AndAlso   '柱高大于墙体高
         CGAreaMethod.mode <> "NotCalculation" Then
            ' Same base formula and value as in CalcGZZCircleCGYSArea: radius 1000 gives
            ' 1000*3.14*2/1000 = 6.28.
            calcResult.formula = "S=" & CTDbl(radius / 1000) & "*3.14*2"
            calcResult.result = radius * 3.14 * 2 / 1000
            ' CalcGZZCGModule1 takes no subtraction collection, so this routine passes one
            ' argument fewer than the first. The literal 0 and the Nothing in colSeperateSolidElem
            ' are again passed unchanged.
            CalcGZZCGModule1(curEle, cursolid, curFaceArr, bInterGJg, blnMCD, cgHeight, 0, CGAddFloorMethod.mode, CGSplitMethod.mode, CGAreaMethod.mode, PoleAreaInterElem, colSeperateSolidElem, countItem, calcResult, characteristic)
        End If

    End Sub

End Class
