' Both routines in this partial PoleClass compute an area for the current element through the same
' sequence of steps. First they read the rule strings in arrRule and fill a PoleAreaInterElem with
' collections of related elements: some come from intersection filtering and others are assigned
' directly from class-level collections. They then record whether any filtered group was
' non-empty. If the height test and the area-mode test pass, they write a perimeter-based formula
' and result into calcResult and hand everything to a shared CG module. The YS variant compares
' zcHeight with cgHeight and uses CalcGZZCGModule with an extra shape-area collection; the YX
' variant compares it with CGCondition and calls CalcGZZCGModule1.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports CPTCalc.PubClass
Imports CPTCalc.PubModule
Imports CptLib
Imports System.Math

Partial Public Class PoleClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Intersection filtering runs on curEle, the class-level element, and not on the elem
    ''' argument. calcResult is ByRef and is changed only when the height and mode test further down
    ''' passes; otherwise the caller's value stays as it was.
    ''' </summary>
    Private Sub CalcGZZPolyCGYSArea(elem As Element, cursolid As Solid, curFaceArr As FaceArray, len As Double, zcHeight As Double, arrRule As ArrayList, cgHeight As Double, CGAreaMethod As CalcMethod, CGAddFloorMethod As CalcMethod, CGSplitMethod As CalcMethod, mbGirderCondition As Double, colLJYParam As Collection, ByRef calcResult As CalcResult, countItem As String, characteristic As String)
        ' Holds one collection per related-element kind. A slot is filled only when its matching
        ' rule string is in arrRule, so the CG module sees only the groups that the rules switched
        ' on.
        Dim interelement As New PoleAreaInterElem
        ' Starts False and becomes True only when a filtered or YZ-type group ends up non-empty.
        ' The directly assigned pole, wall, girder, board, stairs-landing, YZZ, YZL, YZQ and YZB
        ' collections never set it.
        Dim haveIntersect As Boolean = False
        ' dicShape stays Nothing here and is passed that way to the CG module. dicShapeArea is a
        ' new empty collection that is given only to CalcGZZCGModule.
        Dim dicShape As Collection = Nothing
        Dim dicShapeArea = New Collection
        ' Is never changed in this routine, so the CG module always receives False for it.
        Dim lineIsInSolid = False
        ' With a null or empty rule list every slot in interelement stays unset and haveIntersect
        ' stays False, but the height test below still runs.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("1.找泛光灯相交件，空格不识别") Then
                ' Each FilterIntersectElement call uses True as its third argument. Its result may
                ' be Nothing, and the null-and-count check that follows accepts that case.
                interelement.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If interelement.colInterZM IsNot Nothing AndAlso interelement.colInterZM.Count > 0 Then
                    haveIntersect = True
                End If
            End If
            If arrRule.Contains("0.不找照明灯相交件") Then
                interelement.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If interelement.colInterZD IsNot Nothing AndAlso interelement.colInterZD.Count > 0 Then
                    haveIntersect = True
                End If
            End If
            If arrRule.Contains("1.不扣除密透电线槽") Then
                interelement.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If interelement.colInterMTJ IsNot Nothing AndAlso interelement.colInterMTJ.Count > 0 Then
                    haveIntersect = True
                End If
            End If
            ' Either of these two rule strings selects the same filter, so both being present
            ' causes no second run.
            If arrRule.Contains("1.不扣除电缆沟槽") OrElse arrRule.Contains("2.按最大外接矩形面积扣除沟槽") Then
                interelement.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If interelement.colInterDLJC IsNot Nothing AndAlso interelement.colInterDLJC.Count > 0 Then
                    haveIntersect = True
                End If
            End If
            If arrRule.Contains("1.不扣除机房地沟埋管") Then
                interelement.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                If interelement.colInterJSJ IsNot Nothing AndAlso interelement.colInterJSJ.Count > 0 Then
                    haveIntersect = True
                End If
            End If
            If arrRule.Contains("1.不扣除机房线槽") Then
                interelement.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If interelement.colInterJCL IsNot Nothing AndAlso interelement.colInterJCL.Count > 0 Then
                    haveIntersect = True
                End If
            End If
            If arrRule.Contains("1.不扣除通讯基础") OrElse arrRule.Contains("2.按最大外接矩形面积扣除通信基础") Then
                interelement.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                If interelement.colInterTXJC IsNot Nothing AndAlso interelement.colInterTXJC.Count > 0 Then
                    haveIntersect = True
                End If
            End If
            If arrRule.Contains("2.找上下水基础相交件") Then
                interelement.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                If interelement.colInterSBJC IsNot Nothing AndAlso interelement.colInterSBJC.Count > 0 Then
                    haveIntersect = True
                End If
            End If
            ' Pole and girder rules fill two slots each: a collection and a separate RFQ list,
            ' both taken from class-level members without filtering.
            If arrRule.Contains("【柱】1.扣除凹面部分") Then
                interelement.colInterPole = colPole
                interelement.listInterRFQPole = colRFQPole
            End If
            If arrRule.Contains("【墙】1.扣除凹面部分") Then
                interelement.colInterTWall = colTwall
            End If
            If arrRule.Contains("【梁】1.扣除凹面部分") Then
                interelement.colInterGirder = colGirder
                interelement.listInterRFQGirder = colRFQGirder
            End If
            If arrRule.Contains("【板】1.扣除凹面部分") Then
                interelement.colInterBoard = colFloor
            End If
            If arrRule.Contains("2.自动识别电缆沟槽、管沟、集水坑相关联的整体楼梯的楼梯平台面积") Then
                interelement.colInterStairsLanding = colStairsLanding
            End If
            If arrRule.Contains("1.获取与座椅类设备相关联的集水坑的面积") Then
                interelement.colInterYZZ = colYZZ
            End If
            If arrRule.Contains("1.获取与柜类设备相关联的集水坑的面积") Then
                interelement.colInterYZL = colYZL
            End If

            ' This rule and the next one both target colInterYZQ. When both are present, colYZQ is
            ' passed to CopyCollection first and colYZNEQ second.
            If arrRule.Contains("1.获取与桥架类设备相关联的集水坑面积") Then
                CopyCollection(colYZQ, interelement.colInterYZQ)
            End If
            If arrRule.Contains("1.获取与桥架类设备相关联的集水坑面积(内桥架-夹具)") Then
                CopyCollection(colYZNEQ, interelement.colInterYZQ)
            End If

            If arrRule.Contains("1.获取与变压器类设备相关联的集水坑的面积") Then
                interelement.colInterYZB = colYZB
            End If
            ' This group, together with YZKTB and YZLT below, is assigned without filtering but
            ' still sets haveIntersect when it holds any items.
            If arrRule.Contains("1.不扣承台,筏板(弧形)") Then
                interelement.colInterYZYTB = colYZYTB
                If interelement.colInterYZYTB IsNot Nothing AndAlso interelement.colInterYZYTB.Count > 0 Then
                    haveIntersect = True
                End If
            End If

            If arrRule.Contains("1.不扣设备基础（环状桥架）") Then
                interelement.colInterYZKTB = colYZKTB
                If interelement.colInterYZKTB IsNot Nothing AndAlso interelement.colInterYZKTB.Count > 0 Then
                    haveIntersect = True
                End If
            End If

            If arrRule.Contains("【拆改】1.集水坑相关联的拆改面积") Then
                interelement.colInterYZLT = colYZLT
                If interelement.colInterYZLT IsNot Nothing AndAlso interelement.colInterYZLT.Count > 0 Then
                    haveIntersect = True
                End If
            End If
        End If
        Dim colReinCondition As New Collection
        ' The formula is built only when zcHeight is strictly greater than cgHeight and the area
        ' mode is not the excluded mode string. Equal heights skip the whole calculation.
        If zcHeight > cgHeight AndAlso CGAreaMethod.mode <> "按外皮面积（暗封）" Then
            ' Writes the formula as a fixed label, "=", and then len divided by 1000. For example,
            ' len 12500 gives the text ending "=12.5" and a result of 12.5, which the module
            ' receives already set.
            calcResult.formula = "周长*平台或梯井高度" & "=" & CTDbl(len / 1000)
            calcResult.result = len / 1000
            ' The module receives curEle rather than elem, the literal 0 in the position after
            ' cgHeight, the mode strings of the three CalcMethod arguments, and dicShapeArea. That
            ' last argument is the one way this call differs from CalcGZZCGModule1.
            CalcGZZCGModule(curEle, cursolid, curFaceArr, haveIntersect, lineIsInSolid, cgHeight, 0, CGAddFloorMethod.mode, CGSplitMethod.mode, CGAreaMethod.mode, interelement, dicShape, countItem, calcResult, dicShapeArea, characteristic)
        End If
    End Sub

    ''' <summary>
    ''' Matches the routine above step for step, except for the height threshold and the module it
    ''' calls. A change to the rule handling usually has to be made in both routines.
    ''' </summary>
    Private Sub CalcGZZPolyCGYXArea(elem As Element, cursolid As Solid, curFaceArr As FaceArray, len As Double, zcHeight As Double, arrRule As ArrayList, cgHeight As Double, CGAreaMethod As CalcMethod, CGAddFloorMethod As CalcMethod, CGSplitMethod As CalcMethod, mbGirderCondition As Double, colLJYParam As Collection, ByRef calcResult As CalcResult, countItem As String, characteristic As String)
        ' Builds its own PoleAreaInterElem, so nothing is shared with the YS routine except the
        ' class-level source collections.
        Dim interelement As New PoleAreaInterElem
        Dim haveIntersect As Boolean = False
        Dim dicShape As Collection = Nothing
        Dim lineIsInSolid = False
        ' Rule strings are compared as exact values through ArrayList.Contains, so a string that
        ' differs in any character, including full-width punctuation, does not match.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("1.找泛光灯相交件，空格不识别") Then
                interelement.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If interelement.colInterZM IsNot Nothing AndAlso interelement.colInterZM.Count > 0 Then
                    haveIntersect = True
                End If
            End If
            If arrRule.Contains("0.不找照明灯相交件") Then
                interelement.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If interelement.colInterZD IsNot Nothing AndAlso interelement.colInterZD.Count > 0 Then
                    haveIntersect = True
                End If
            End If
            If arrRule.Contains("1.不扣除密透电线槽") Then
                interelement.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If interelement.colInterMTJ IsNot Nothing AndAlso interelement.colInterMTJ.Count > 0 Then
                    haveIntersect = True
                End If
            End If
            ' As in the YS routine, two different rule strings lead to the single DLJC filter
            ' pass.
            If arrRule.Contains("1.不扣除电缆沟槽") OrElse arrRule.Contains("2.按最大外接矩形面积扣除沟槽") Then
                interelement.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If interelement.colInterDLJC IsNot Nothing AndAlso interelement.colInterDLJC.Count > 0 Then
                    haveIntersect = True
                End If
            End If
            If arrRule.Contains("1.不扣除机房地沟埋管") Then
                interelement.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                If interelement.colInterJSJ IsNot Nothing AndAlso interelement.colInterJSJ.Count > 0 Then
                    haveIntersect = True
                End If
            End If
            If arrRule.Contains("1.不扣除机房线槽") Then
                interelement.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If interelement.colInterJCL IsNot Nothing AndAlso interelement.colInterJCL.Count > 0 Then
                    haveIntersect = True
                End If
            End If
            If arrRule.Contains("1.不扣除通讯基础") OrElse arrRule.Contains("2.按最大外接矩形面积扣除通信基础") Then
                interelement.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                If interelement.colInterTXJC IsNot Nothing AndAlso interelement.colInterTXJC.Count > 0 Then
                    haveIntersect = True
                End If
            End If
            If arrRule.Contains("2.找上下水基础相交件") Then
                interelement.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                If interelement.colInterSBJC IsNot Nothing AndAlso interelement.colInterSBJC.Count > 0 Then
                    haveIntersect = True
                End If
            End If
            If arrRule.Contains("【柱】1.扣除凹面部分") Then
                interelement.colInterPole = colPole
                interelement.listInterRFQPole = colRFQPole
            End If
            If arrRule.Contains("【墙】1.扣除凹面部分") Then
                interelement.colInterTWall = colTwall
            End If
            If arrRule.Contains("【梁】1.扣除凹面部分") Then
                interelement.colInterGirder = colGirder
                interelement.listInterRFQGirder = colRFQGirder
            End If
            If arrRule.Contains("【板】1.扣除凹面部分") Then
                interelement.colInterBoard = colFloor
            End If
            If arrRule.Contains("2.自动识别电缆沟槽、管沟、集水坑相关联的整体楼梯的楼梯平台面积") Then
                interelement.colInterStairsLanding = colStairsLanding
            End If
            If arrRule.Contains("1.获取与座椅类设备相关联的集水坑的面积") Then
                interelement.colInterYZZ = colYZZ
            End If
            If arrRule.Contains("1.获取与柜类设备相关联的集水坑的面积") Then
                interelement.colInterYZL = colYZL
            End If

            ' The same two rules both write into colInterYZQ, with colYZQ copied before colYZNEQ.
            If arrRule.Contains("1.获取与桥架类设备相关联的集水坑面积") Then
                CopyCollection(colYZQ, interelement.colInterYZQ)
            End If
            If arrRule.Contains("1.获取与桥架类设备相关联的集水坑面积(内桥架-夹具)") Then
                CopyCollection(colYZNEQ, interelement.colInterYZQ)
            End If

            If arrRule.Contains("1.获取与变压器类设备相关联的集水坑的面积") Then
                interelement.colInterYZB = colYZB
            End If
            ' An empty colYZYTB is still assigned to the slot, but it leaves haveIntersect
            ' unchanged.
            If arrRule.Contains("1.不扣承台,筏板(弧形)") Then
                interelement.colInterYZYTB = colYZYTB
                If interelement.colInterYZYTB IsNot Nothing AndAlso interelement.colInterYZYTB.Count > 0 Then
                    haveIntersect = True
                End If
            End If

            If arrRule.Contains("1.不扣设备基础（环状桥架）") Then
                interelement.colInterYZKTB = colYZKTB
                If interelement.colInterYZKTB IsNot Nothing AndAlso interelement.colInterYZKTB.Count > 0 Then
                    haveIntersect = True
                End If
            End If

            If arrRule.Contains("【拆改】1.集水坑相关联的拆改面积") Then
                interelement.colInterYZLT = colYZLT
                If interelement.colInterYZLT IsNot Nothing AndAlso interelement.colInterYZLT.Count > 0 Then
                    haveIntersect = True
                End If
            End If
        End If
        ' The threshold here is CGCondition, a value outside this routine, rather than the
        ' cgHeight argument. cgHeight is still passed to the module.
        If zcHeight > CGCondition AndAlso CGAreaMethod.mode <> "按外皮面积（暗封）" Then
            ' Writes the same formula and the same result as the YS routine, for example len 8000
            ' gives 8.
            calcResult.formula = "周长*平台或梯井高度" & "=" & CTDbl(len / 1000)
            calcResult.result = len / 1000
            ' Calls CalcGZZCGModule1 with the same arguments as the YS call, minus dicShapeArea.
            ' Any shape areas it builds therefore do not reach this routine.
            CalcGZZCGModule1(curEle, cursolid, curFaceArr, haveIntersect, lineIsInSolid, cgHeight, 0, CGAddFloorMethod.mode, CGSplitMethod.mode, CGAreaMethod.mode, interelement, dicShape, countItem, calcResult, characteristic)
        End If
    End Sub

End Class
