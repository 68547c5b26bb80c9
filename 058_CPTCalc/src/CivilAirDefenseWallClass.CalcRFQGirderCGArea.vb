' Computes the formwork-style area under a civil air defense wall's girders and drives the wall's
' overall calculation. CalcRFQGirderCGArea reads a list of rule strings and uses them to fill one
' GirderModuleInterElem with the intersecting-element collections and flags that decide what is
' deducted. It then hands the same collections to calcGirderArea once for the top side and once
' for the bottom side. The two results are summed, along with a readable formula. Calc validates
' the element first, then sets its position, prepares and gathers intersecting elements, and
' finally runs the wall calculation.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture

Imports CADLib
Imports CptLib
Imports RevitLib
Imports ComponentLib
Imports Func
Imports System.Data.SqlClient


Partial Public Class CivilAirDefenseWallClass : Inherits BaseGraphy

#Region "模块交接面信息定义"
    '模块接体柱交接体
    '防空地下室内墙交接的楼板
    '防空地下室内墙或外墙
    '防空地下室内墙与防空地下室内墙相交的梁
    '顶棚线
    '模板条(人防墙和非人防墙交线)
    '挑檐
    '挑檐板
    '踏步(防空地下室内墙与防空地下室踏步相交)
    '剪力键
    '条形基础
    '独立基础
    '壳墙体(依体系定)
    '填芯体混凝土要素拉结体图形交接体
    '圆洞(交接洞)
    '圆孔板
    '台阶
#End Region
#Region "核五级钢筋混凝土防空地下室外墙"

    ''' <summary>
    ''' The result and formula come back through ByRef. The two GirderCalcInfo objects passed in are
    ''' also changed, because their isSubGirder and isSubTwall flags are rewritten here, so callers
    ''' see those new values afterwards.
    ''' </summary>
    Private Sub CalcRFQGirderCGArea(topGirderInfo As GirderCalcInfo, bottomGirderInfo As GirderCalcInfo, holeSolid As Solid, wallSideFace As Face,
                                  arrRuleGirder As ArrayList, colRFQPole As Collection, colYXParam As Collection, colLJYParam As Collection, colTYTGParam As Collection,
                                  addNum As Integer, CGSplitMethod As CalcMethod,
                                  ByRef result As Double, ByRef formula As String, col3DCheckId As Collection, countItem As String)

        ' The top and bottom area calls receive this same instance, so both sides are deducted
        ' against identical intersecting sets.
        Dim IE As New GirderModuleInterElem
        ' Set to True as soon as any filtered intersection collection below turns out non-empty,
        ' then passed to calcGirderArea.
        Dim opening As Boolean = False

        '获取扣减体中的相交体信息
        Dim colInterYX As Collection = Nothing
        ' These locals stay Nothing unless their rule matches, so calcGirderArea can receive
        ' Nothing for any of the three parameter collections.
        Dim colInterTYTG As Collection = Nothing
        Dim colInterLJY As Collection = Nothing
        Dim b3ModuleWall As Boolean = False
        Dim bKKT4LeftInGirder As Boolean = False
        Dim bCGNotCalcFY As Boolean = False
        ' The flags are reset on every call so values from an earlier girder do not carry over.
        ' Only the "梁" rule and the two ceiling rules set isSubGirder back to True, and isSubTwall
        ' is never set to True here.
        topGirderInfo.isSubGirder = False
        bottomGirderInfo.isSubGirder = False
        topGirderInfo.isSubTwall = False
        bottomGirderInfo.isSubTwall = False

        ' Each of these flags is set by exactly one wall rule. Several of those rules assign the
        ' same ColTWall, so the flag records which rule matched.
        Dim bKKT2NotCalcInBoard As Boolean = False
        Dim bKKT2NotCalcInWall As Boolean = False
        Dim bKKT2NotCalcInColumn As Boolean = False
        Dim bKKT2NotCalcInLJY As Boolean = False


        ' With a Nothing or empty rule list, every branch is skipped. IE then keeps only what its
        ' constructor gives, opening stays False and all the flags stay False.
        If arrRuleGirder IsNot Nothing AndAlso arrRuleGirder.Count > 0 Then

            '如果构件要扣减壳墙体，则将相交体中的壳墙体参与计算
            If arrRuleGirder.Contains("壳墙体(依体系定)") Then
                IE.colInterPole = ColKQZ
                '人防墙作为剪力墙时参与扣减的圆柱
                IE.colInterRFQPole = colRFQPole
            End If
            If arrRuleGirder.Contains("模板条(人防墙和非人防墙交线)") Then
                ' Only collections narrowed by FilterIntersectElement against curEle can set
                ' opening. Collections that are assigned whole, such as ColGirder or ColFloor,
                ' never affect opening.
                IE.colInterZM = FilterIntersectElement(curEle, ColZM, True)
                If IE.colInterZM IsNot Nothing AndAlso IE.colInterZM.Count > 0 Then
                    opening = True
                End If
            End If
            If arrRuleGirder.Contains("踏步(防空地下室内墙及外墙与防空地下室踏步相交)") Then
                IE.colInterStairs = FilterIntersectElement(curEle, ColStairs, True)
                If IE.colInterStairs IsNot Nothing AndAlso IE.colInterStairs.Count > 0 Then
                    opening = True
                End If
            End If

            If arrRuleGirder.Contains("战时为防空地下室内墙") Then
                IE.colInterTWall = ColTWall
                bKKT2NotCalcInBoard = True
            End If


            If arrRuleGirder.Contains("防空地下室内墙及外墙（依体系定）") OrElse
                arrRuleGirder.Contains("战时除防护单元临空墙外的防空地下室内墙或外墙") Then
                IE.colInterTWall = ColTWall
                bKKT2NotCalcInWall = True
            End If

            If arrRuleGirder.Contains("战时为临空墙或单建防空掩蔽体的顶板") Then
                IE.colInterTWall = ColTWall
                bKKT2NotCalcInColumn = True
            End If

            If arrRuleGirder.Contains("防空地下室外墙（依体系定）") Then
                IE.colInterTWall = ColTWall
                bKKT2NotCalcInLJY = True
            End If
            If arrRuleGirder.Contains("梁") Then
                IE.colInterGirder1 = ColGirder
                topGirderInfo.isSubGirder = True
                bottomGirderInfo.isSubGirder = True
            End If

            If arrRuleGirder.Contains("板") Then
                IE.colInterBoard = ColFloor
            End If

            If arrRuleGirder.Contains("填芯体混凝土要素拉结体图形交接部分") Then
                colInterTYTG = colTYTGParam
                IE.colInterTYTG = ColTYTG
            End If

            If arrRuleGirder.Contains("地下室外墙墙体外的顶棚面积") Then
                bCGNotCalcFY = True
            End If

            ' This does the same as the "梁" rule, and it additionally raises b3ModuleWall for
            ' calcGirderArea.
            If arrRuleGirder.Contains("第1片顶棚34444面积") Then
                '增加顶棚面积
                IE.colInterGirder1 = ColGirder
                topGirderInfo.isSubGirder = True
                bottomGirderInfo.isSubGirder = True
                b3ModuleWall = True
            End If

            '第1片顶棚相交体
            If arrRuleGirder.Contains("第1片顶棚面积") Then
                '增加顶棚面积
                IE.colInterGirder1 = ColGirder
                topGirderInfo.isSubGirder = True
                bottomGirderInfo.isSubGirder = True

            End If

            '第4片顶棚相交体
            If arrRuleGirder.Contains("第4片顶棚面积") Then
                '增加顶棚面积
                bKKT4LeftInGirder = True

            End If

            If arrRuleGirder.Contains("踏步（防空地下室内墙及外墙与防空地下室相交）") Then

                IE.colInterStairsLanding = ColStairsLanding
            End If

            If arrRuleGirder.Contains("虹吸管") Then
                colInterYX = colYXParam
                IE.colInterYX = ColYX
            End If
            If arrRuleGirder.Contains("雨水管") Then
                colInterLJY = colLJYParam
                IE.colInterLJY = ColLJY
            End If
            If arrRuleGirder.Contains("圆孔板") Then
                IE.colInterYP = ColYP
            End If
            If arrRuleGirder.Contains("模板条") Then
                IE.colInterMTJ = FilterIntersectElement(curEle, ColMtj, True)
                If IE.colInterMTJ IsNot Nothing AndAlso IE.colInterMTJ.Count > 0 Then
                    opening = True
                End If
            End If
            If arrRuleGirder.Contains("顶棚线") Then
                IE.colInterDLJC = FilterIntersectElement(curEle, ColDLJC, True)
                If IE.colInterDLJC IsNot Nothing AndAlso IE.colInterDLJC.Count > 0 Then
                    opening = True
                End If
            End If
            If arrRuleGirder.Contains("剪力键") Then
                IE.colInterJSJ = FilterIntersectElement(curEle, ColJSJ, True)
                If IE.colInterJSJ IsNot Nothing AndAlso IE.colInterJSJ.Count > 0 Then
                    opening = True
                End If
            End If
            If arrRuleGirder.Contains("挑檐") Then
                IE.colInterJCL = FilterIntersectElement(curEle, ColJCL, True)
                If IE.colInterJCL IsNot Nothing AndAlso IE.colInterJCL.Count > 0 Then
                    opening = True
                End If
            End If
            If arrRuleGirder.Contains("条形基础") Then
                IE.colInterTXJC = FilterIntersectElement(curEle, ColTXJC, True)
                If IE.colInterTXJC IsNot Nothing AndAlso IE.colInterTXJC.Count > 0 Then
                    opening = True
                End If
            End If
            If arrRuleGirder.Contains("独立基础") Then
                IE.colInterSBJC = FilterIntersectElement(curEle, ColSBJC, True)
                If IE.colInterSBJC IsNot Nothing AndAlso IE.colInterSBJC.Count > 0 Then
                    opening = True
                End If
            End If
        End If

        Dim topQuality As String = ""
        Dim topResult As Double = 0.0
        ' A side whose zcheight does not exceed CGCondition adds 0 and leaves its quality text
        ' empty.
        If topGirderInfo.zcheight > CGCondition Then
            topResult += calcGirderArea(topGirderInfo, bKKT2NotCalcInBoard, bKKT2NotCalcInWall, bKKT2NotCalcInColumn, bKKT2NotCalcInLJY, IE, holeSolid, wallSideFace, opening, b3ModuleWall, bCGNotCalcFY, bKKT4LeftInGirder, colInterTYTG, colInterYX, colInterLJY, topQuality, col3DCheckId)

            ' Both parts are multiplied in segment mode, the bottom one when ZJCCondition is positive,
            ' as in the volume. For example, a top area of 2.5 with addNum 3 gives 7.5, and the text
            ' gains the prefix and "*3".
            If CGSplitMethod.mode = "分段计算" Then
                topQuality = "分段计算(" & topQuality & "*" & addNum & ")"
                topResult = topResult * addNum
            End If

        End If

        Dim bottomQuality As String = ""
        Dim bottomResult As Double = 0.0
        ' The bottom side uses the same height test and the same deduction inputs as the top side.
        ' Only its quality text and the segment condition differ.
        If bottomGirderInfo.zcheight > CGCondition Then
            bottomResult += calcGirderArea(bottomGirderInfo, bKKT2NotCalcInBoard, bKKT2NotCalcInWall, bKKT2NotCalcInColumn, bKKT2NotCalcInLJY, IE, holeSolid, wallSideFace, opening, b3ModuleWall, bCGNotCalcFY, bKKT4LeftInGirder, colInterTYTG, colInterYX, colInterLJY, bottomQuality, col3DCheckId)
            If ZJCCondition > 0 AndAlso CGSplitMethod.mode = "分段计算" Then
                bottomQuality = "分段计算(" & bottomQuality & "*" & addNum & ")"
                bottomResult = bottomResult * addNum
            End If
        End If

        ' For example, a top area of 7.5 and a bottom area of 1.2 give a result of 8.7. The
        ' formula then names both parts, even when one of them contributes nothing.
        result = topResult + bottomResult
        formula = "上口面积(" + topQuality + ")+下口面积(" + bottomQuality + ")"

    End Sub


#End Region


    ''' <summary>
    ''' Returns at once, with no position or intersection setup, when ClassifyError reports True.
    ''' Otherwise it sets the position, then initialises and gathers the intersecting components
    ''' from the element's own document, and then calculates.
    ''' </summary>
    Public Overrides Sub Calc()
        '首先验证图形有效性
        If Me.ClassifyError(Me.curEle, Me.curValue.cptClass) = True Then
            Exit Sub
        End If
        Me.SetPosValue(True)
        '初始化所有相交构件容器
        Me.InitIntersectComponent()
        Me.GetAllWallInterElems(Me.curEle.Document, Me.curEle)
        Me.CalcCivilAirDefenseWall()

    End Sub
End Class
