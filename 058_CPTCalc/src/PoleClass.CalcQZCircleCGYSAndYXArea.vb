' Computes the side formwork area of a circular column, in two variants that share the same
' rule-driven setup. Each method reads the rule strings in arrRule and fills a fresh
' PoleAreaInterElem with the class-level element collections that the formwork must be checked
' against. It also raises a flag when certain filtered intersections are found. If the height test
' passes and the area method is not "无", it writes the perimeter formula into calcResult and hands
' everything to the shared side-formwork routine. Option Strict Off allows the implicit
' conversions used when building the formula string.
Option Strict Off
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Math
Imports CPTCalc.MathClass
Imports Autodesk.Revit.DB.Structure
Imports DrawLib = Graphics2DLib
Imports System.Windows.Media.Color
Imports MathLib = GraphicsMathLib
Imports EntLib = CadLib.Entity
Imports TableLib = CadLib.CadTable
Imports RevitComponentLib
Imports CptLib

Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Variant that gates on cgHeight and calls CalcPoleCGModule with an extra group-result
    ''' collection. The intersection filtering and the module call both use the class field curEle,
    ''' not the elem parameter. calcResult is ByRef, so the formula and result set here, and
    ''' whatever the module changes, reach the caller.
    ''' </summary>
    Private Sub CalcQZCircleCGYSArea(elem As Element, cursolid As Solid, curFaceArr As FaceArray, radius As Double, zcHeight As Double, arrRule As ArrayList, cgHeight As Double _
                                      , CGAreaMethod As CalcMethod, CGAddFloorMethod As CalcMethod, CGSplitMethod As CalcMethod, mbGirderCondition As Double, colLJYParam As Collection _
                                      , ByRef calcResult As CalcResult, countItem As String, characteristic As String)
        ' A new holder on every call, so no intersection list carries over from a previous column;
        ' any group whose rule is absent stays at the holder's defaults.
        Dim curPole As PoleAreaInterElem = New PoleAreaInterElem()
        ' Not initialised, so each of these stays Nothing unless its rule string is present, and
        ' AddTwoCollection below can receive Nothing for any of them.
        Dim colKPoleRule As Collection, colGPoleRule As Collection, colQPoleRule As Collection
        Dim ruleColumnFlag As Boolean = False   '默认为False
        Dim colLjyFilter As Collection = Nothing
        ' Passed into CalcPoleCGModule but never read afterwards in this method.
        Dim colGroupResult As New Collection

        ' With a null or empty rule list the whole block is skipped: ruleColumnFlag stays False,
        ' colLjyFilter stays Nothing, and the height check below still runs.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("支模") Then
                ' The supports, top, foundation, pile-cap, grade-beam, strip-foundation and
                ' equipment-foundation groups are filtered against curEle with
                ' FilterIntersectElement. A non-empty filtered result sets ruleColumnFlag, which
                ' is passed on to the side-formwork calculation.
                curPole.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If curPole.colInterZM IsNot Nothing AndAlso curPole.colInterZM.Count > 0 Then
                    ruleColumnFlag = True
                End If
            End If
            If arrRule.Contains("置顶") Then
                curPole.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If curPole.colInterZD IsNot Nothing AndAlso curPole.colInterZD.Count > 0 Then
                    ruleColumnFlag = True
                End If
            End If
            If arrRule.Contains("满堂基础") Then
                curPole.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If curPole.colInterMTJ IsNot Nothing AndAlso curPole.colInterMTJ.Count > 0 Then
                    ruleColumnFlag = True
                End If
            End If
            If arrRule.Contains("地沟") OrElse arrRule.Contains("双方向地沟") Then
                curPole.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If curPole.colInterDLJC IsNot Nothing AndAlso curPole.colInterDLJC.Count > 0 Then
                    ruleColumnFlag = True
                End If
            End If
            If arrRule.Contains("桩基承台") Then
                curPole.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                If curPole.colInterJSJ IsNot Nothing AndAlso curPole.colInterJSJ.Count > 0 Then
                    ruleColumnFlag = True
                End If
            End If
            If arrRule.Contains("基础梁") Then
                curPole.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If curPole.colInterJCL IsNot Nothing AndAlso curPole.colInterJCL.Count > 0 Then
                    ruleColumnFlag = True
                End If
            End If
            If arrRule.Contains("条形基础") OrElse arrRule.Contains("双方向条形基础") Then
                curPole.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                If curPole.colInterTXJC IsNot Nothing AndAlso curPole.colInterTXJC.Count > 0 Then
                    ruleColumnFlag = True
                End If
            End If
            If arrRule.Contains("设备基础") Then
                curPole.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                If curPole.colInterSBJC IsNot Nothing AndAlso curPole.colInterSBJC.Count > 0 Then
                    ruleColumnFlag = True
                End If
            End If
            ' The column groups are only chosen here; merging happens after all three checks so
            ' that any combination of the three rules feeds one colInterPole.
            If arrRule.Contains("构造柱") Then
                curPole.listInterRFQPole = colRFQPole
                colKPoleRule = colKPole
            End If
            If arrRule.Contains("钢柱") Then
                colGPoleRule = colGPole
            End If
            If arrRule.Contains("所有柱") Then
                colQPoleRule = colQPole
            End If
            '根据条件选择柱
            AddTwoCollection(colKPoleRule, colGPoleRule, curPole.colInterPole)
            AddTwoCollection(colQPoleRule, Nothing, curPole.colInterPole)
            ' This assignment comes after the merge, so when this rule is present it replaces
            ' whatever the two AddTwoCollection calls put into colInterPole with the full colPole.
            If arrRule.Contains("模板与所有柱交") Then
                curPole.colInterPole = colPole
                curPole.listInterRFQPole = colRFQPole
            End If

            ' Wall, girder, board, landing, railing-seat, cylinder and cone groups are assigned
            ' directly without filtering, and none of them sets ruleColumnFlag.
            If arrRule.Contains("模板与所有墙交") Then
                curPole.colInterTWall = colTwall
            End If
            If arrRule.Contains("模板与所有梁梁交") Then
                curPole.colInterGirder = colGirder
                curPole.listInterRFQGirder = colRFQGirder
            End If
            If arrRule.Contains("模板与所有板交") Then
                curPole.colInterBoard = colFloor
            End If
            If arrRule.Contains("模板与所有楼梯平台板平面交") Then
                curPole.colInterStairsLanding = colStairsLanding
            End If
            ' colLjyFilter is passed to the side-formwork routine only under this rule; otherwise
            ' it goes as Nothing.
            If arrRule.Contains("模板与栏架座交") Then
                colLjyFilter = colLJYParam
                curPole.colInterLJY = colLJY
            End If
            If arrRule.Contains("模板与圆柱体交") Then
                curPole.colInterYZZ = colYZZ
            End If
            If arrRule.Contains("模板与圆锥体立体交") Then
                curPole.colInterYZL = colYZL
            End If
            ' Both arc-wall rules copy into the same colInterYZQ, so when both are present both
            ' source collections are handed to it.
            If arrRule.Contains("模板与圆弧墙") Then
                CopyCollection(colYZQ, curPole.colInterYZQ)
            End If
            If arrRule.Contains("模板与弧形墙") Then
                CopyCollection(colYZNEQ, curPole.colInterYZQ)
            End If
            If arrRule.Contains("模板与弧形板") Then
                curPole.colInterYZB = colYZB
            End If
            ' Of the directly assigned groups, only this one and the next two set ruleColumnFlag,
            ' and only when the assigned collection is non-empty.
            If arrRule.Contains("模板与圆弧形坡度板相交") Then
                curPole.colInterYZYTB = colYZYTB
                If curPole.colInterYZYTB IsNot Nothing AndAlso curPole.colInterYZYTB.Count > 0 Then
                    ruleColumnFlag = True
                End If
            End If
            If arrRule.Contains("模板与扩展板体积相交") Then
                curPole.colInterYZKTB = colYZKTB
                If curPole.colInterYZKTB IsNot Nothing AndAlso curPole.colInterYZKTB.Count > 0 Then
                    ruleColumnFlag = True
                End If
            End If
            If arrRule.Contains("模板与弧形楼梯") Then
                curPole.colInterYZLT = colYZLT
                If curPole.colInterYZLT IsNot Nothing AndAlso curPole.colInterYZLT.Count > 0 Then
                    ruleColumnFlag = True
                End If
            End If
        End If
        Dim colCGGroup As Collection = New Collection()

        '如果高度小于基准板上表面高度，不计算侧柱模板
        If zcHeight > cgHeight Then
            ' With mode "无" nothing is written to calcResult and no side-formwork calculation
            ' runs, even when the height test passes.
            If CGAreaMethod.mode <> "无" Then
                ' The formula text and the numeric result both use radius/1000 and 3.14, so they
                ' agree. For example, radius 500 gives formula "=" followed by CTDbl(0.5) and
                ' "*3.14*2", and result 500*3.14*2/1000 = 3.14.
                calcResult.formula = "=" + CTDbl(radius / 1000.0) + "*3.14*2"
                calcResult.result = radius * 3.14 * 2 / 1000.0
                '计算侧柱模板、支模、置顶及相交遮挡
                CalcPoleCGModule(curEle, cursolid, curFaceArr, True, ruleColumnFlag, cgHeight, mbGirderCondition, CGAddFloorMethod.mode, CGSplitMethod.mode, CGAreaMethod.mode _
                                 , curPole, colLjyFilter, countItem, calcResult, colGroupResult, characteristic)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same setup as CalcQZCircleCGYSArea, but it gates on the class member CGCondition instead of
    ''' the cgHeight argument. It calls CalcPoleCGModule1, which takes no group-result collection;
    ''' cgHeight is still passed through to that call.
    ''' </summary>
    Private Sub CalcQZCircleCGYXArea(elem As Element, cursolid As Solid, curFaceArr As FaceArray, radius As Double, zcHeight As Double, arrRule As ArrayList, cgHeight As Double _
                                      , CGAreaMethod As CalcMethod, CGAddFloorMethod As CalcMethod, CGSplitMethod As CalcMethod, mbGirderCondition As Double, colLJYParam As Collection _
                                      , ByRef calcResult As CalcResult, countItem As String, characteristic As String)
        ' A fresh holder per call, as in the other variant; groups without a matching rule keep
        ' their defaults.
        Dim curPole As PoleAreaInterElem = New PoleAreaInterElem()
        Dim colKPoleRule As Collection, colGPoleRule As Collection, colQPoleRule As Collection
        Dim ruleColumnFlag As Boolean = False   '默认为False
        Dim colLjyFilter As Collection = Nothing

        ' An empty or null rule list skips the selection and leaves ruleColumnFlag False and
        ' colLjyFilter Nothing.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("支模") Then
                ' Only the filtered foundation and support groups here, and the three arc groups
                ' further down, can set ruleColumnFlag.
                curPole.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If curPole.colInterZM IsNot Nothing AndAlso curPole.colInterZM.Count > 0 Then
                    ruleColumnFlag = True
                End If
            End If
            If arrRule.Contains("置顶") Then
                curPole.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If curPole.colInterZD IsNot Nothing AndAlso curPole.colInterZD.Count > 0 Then
                    ruleColumnFlag = True
                End If
            End If
            If arrRule.Contains("满堂基础") Then
                curPole.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If curPole.colInterMTJ IsNot Nothing AndAlso curPole.colInterMTJ.Count > 0 Then
                    ruleColumnFlag = True
                End If
            End If
            If arrRule.Contains("地沟") OrElse arrRule.Contains("双方向地沟") Then
                curPole.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If curPole.colInterDLJC IsNot Nothing AndAlso curPole.colInterDLJC.Count > 0 Then
                    ruleColumnFlag = True
                End If
            End If
            If arrRule.Contains("桩基承台") Then
                curPole.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                If curPole.colInterJSJ IsNot Nothing AndAlso curPole.colInterJSJ.Count > 0 Then
                    ruleColumnFlag = True
                End If
            End If
            If arrRule.Contains("基础梁") Then
                curPole.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If curPole.colInterJCL IsNot Nothing AndAlso curPole.colInterJCL.Count > 0 Then
                    ruleColumnFlag = True
                End If
            End If
            If arrRule.Contains("条形基础") OrElse arrRule.Contains("双方向条形基础") Then
                curPole.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                If curPole.colInterTXJC IsNot Nothing AndAlso curPole.colInterTXJC.Count > 0 Then
                    ruleColumnFlag = True
                End If
            End If
            If arrRule.Contains("设备基础") Then
                curPole.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                If curPole.colInterSBJC IsNot Nothing AndAlso curPole.colInterSBJC.Count > 0 Then
                    ruleColumnFlag = True
                End If
            End If
            ' The column rules only pick source collections; the merge into colInterPole follows
            ' after all three checks.
            If arrRule.Contains("构造柱") Then
                curPole.listInterRFQPole = colRFQPole
                colKPoleRule = colKPole
            End If
            If arrRule.Contains("钢柱") Then
                colGPoleRule = colGPole
            End If
            If arrRule.Contains("所有柱") Then
                colQPoleRule = colQPole
            End If
            '根据条件选择柱
            AddTwoCollection(colKPoleRule, colGPoleRule, curPole.colInterPole)
            AddTwoCollection(colQPoleRule, Nothing, curPole.colInterPole)
            ' Placed after the merge, so this rule overrides the merged column set with colPole
            ' and also sets listInterRFQPole.
            If arrRule.Contains("模板与所有柱交") Then
                curPole.colInterPole = colPole
                curPole.listInterRFQPole = colRFQPole
            End If

            If arrRule.Contains("模板与所有墙交") Then
                curPole.colInterTWall = colTwall
            End If
            If arrRule.Contains("模板与所有梁梁交") Then
                curPole.colInterGirder = colGirder
                curPole.listInterRFQGirder = colRFQGirder
            End If
            If arrRule.Contains("模板与所有板交") Then
                curPole.colInterBoard = colFloor
            End If
            If arrRule.Contains("模板与所有楼梯平台板平面交") Then
                curPole.colInterStairsLanding = colStairsLanding
            End If
            ' The railing-seat parameter filter is forwarded only under this rule.
            If arrRule.Contains("模板与栏架座交") Then
                colLjyFilter = colLJYParam
                curPole.colInterLJY = colLJY
            End If
            If arrRule.Contains("模板与圆柱体交") Then
                curPole.colInterYZZ = colYZZ
            End If
            If arrRule.Contains("模板与圆锥体立体交") Then
                curPole.colInterYZL = colYZL
            End If
            ' The circular-arc and arc-wall rules both copy into colInterYZQ.
            If arrRule.Contains("模板与圆弧墙") Then
                CopyCollection(colYZQ, curPole.colInterYZQ)
            End If
            If arrRule.Contains("模板与弧形墙") Then
                CopyCollection(colYZNEQ, curPole.colInterYZQ)
            End If
            If arrRule.Contains("模板与弧形板") Then
                curPole.colInterYZB = colYZB
            End If
            If arrRule.Contains("模板与圆弧形坡度板相交") Then
                curPole.colInterYZYTB = colYZYTB
                If curPole.colInterYZYTB IsNot Nothing AndAlso curPole.colInterYZYTB.Count > 0 Then
                    ruleColumnFlag = True
                End If
            End If
            If arrRule.Contains("模板与扩展板体积相交") Then
                curPole.colInterYZKTB = colYZKTB
                If curPole.colInterYZKTB IsNot Nothing AndAlso curPole.colInterYZKTB.Count > 0 Then
                    ruleColumnFlag = True
                End If
            End If
            If arrRule.Contains("模板与弧形楼梯") Then
                curPole.colInterYZLT = colYZLT
                If curPole.colInterYZLT IsNot Nothing AndAlso curPole.colInterYZLT.Count > 0 Then
                    ruleColumnFlag = True
                End If
            End If
        End If
        ' The threshold here is the class member CGCondition rather than cgHeight, so the two
        ' variants can disagree for the same column height.
        If zcHeight > CGCondition Then
            ' With mode "无" calcResult is left untouched and CalcPoleCGModule1 is not called.
            If CGAreaMethod.mode <> "无" Then
                ' Perimeter of the circle with radius scaled by 1/1000 and pi taken as 3.14. For
                ' example, radius 300 gives result 300*3.14*2/1000 = 1.884, set before the call so
                ' CalcPoleCGModule1 receives calcResult already holding the perimeter.
                calcResult.formula = "=" + CTDbl(radius / 1000.0) + "*3.14*2"
                calcResult.result = radius * 3.14 * 2 / 1000.0
                '计算侧柱模板、支模、置顶及相交遮挡
                CalcPoleCGModule1(curEle, cursolid, curFaceArr, True, ruleColumnFlag, cgHeight, mbGirderCondition, CGAddFloorMethod.mode, CGSplitMethod.mode, CGAreaMethod.mode _
                                 , curPole, colLjyFilter, countItem, calcResult, characteristic)
            End If
        End If
    End Sub
End Class
