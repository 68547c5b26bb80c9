' Computes the formwork (mould) quantity for a polygon-section girder and writes the formula, the
' numeric result and the check content into calcResult. The rule strings in arrRule first decide
' which class-level element collections go into a GirderModuleInterElem and which flags are
' raised. That object and those flags go to GetPolygonGirderIntersectMouldArea1, and sometimes
' also to GetPolygonGirderIntersectMouldArea2; these return the deduction for each category in a
' GirderModuleInfo. The base quantity is the mould area, or the mould length times the girder
' length, converted from millimetres; all deductions are then subtracted and dtArea is added. The
' class-level IsMouldOfArea flag ties the re-measurement step to the choice between the area
' formula and the length formula.
Imports System.Collections.ObjectModel
Imports Autodesk.Revit.UI
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.Creation
Imports CommonLib
Imports CptLib.ComponentProper
Imports System.Math
Partial Public Class GriderClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Values come in as millimetres: lengths are divided by 1000 and areas by 1000*1000 when
    ''' written into calcResult. calcResult is ByRef. Its formula and result are set only when the
    ''' height, side-area or size condition holds and IsAnGirder is False; the check routines at the
    ''' end receive it in every case.
    ''' </summary>
    Private Sub CalcPolygonKjlGDArea(ByVal mouldFace As Collection, ByVal dtface As Collection, ByVal listSideFace As List(Of Face), ByVal lowestFace As Face, ByVal girderLength As Double, ByVal sideArea As Double, ByVal mouldArea As Double, ByVal mouldLen As Double, ByVal lowestLen As Double, ByVal lowestArea As Double, ByVal dtArea As Double, ByVal IsAnGirder As Boolean, ByVal zcHeight As Double, _
                                              ByVal zcHeightCondition As Double, ByVal plyCondition As Double, ByVal crossCondition As Double, ByVal arrRule As ArrayList, ByVal colCrossGirder1 As Collection, ByVal colCrossGirder2 As Collection, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String, ByVal sizeCondition As Boolean)
        ' Collects, per rule, the element collections that the deduction pass intersects with the
        ' girder; categories whose rule is absent are not assigned here.
        Dim girderModuleInter As New GirderModuleInterElem
        ' Working copies taken at entry; the lowest-face subtraction and the final result use
        ' these copies rather than the parameters.
        Dim mouldArea1 As Double = mouldArea
        Dim mouldLen1 As Double = mouldLen
        ' Shared by both intersect calls and by GetDedectionsCheckContent at the end.
        Dim deductionFace As New Collection
        ' These flags are set only by the rule strings below and are passed to the intersect
        ' helpers; IsLowestDown also decides whether the lowest face is subtracted from the mould
        ' quantity.
        Dim IsKqzMB As Boolean = False
        Dim IsLowestDown As Boolean = False
        Dim IsWallInterModuel As Boolean = False
        Dim IsDownCrossYP As Boolean = False
        Dim IsCrossScope As Boolean = False
        Dim IsSmallHoleIntercept As Boolean = False
        ''过滤局部构件模数
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            ' 扣孔柱 and 楼梯 store the whole class-level collection, while the categories that call
            ' FilterIntersectElement store only the elements it returns for curEle.
            If arrRule.Contains("扣孔柱") Then
                girderModuleInter.colInterPole = colKQZ
                Dim pCount As Double = 0
                For Each elem As Element In colKQZ
                    If TypeOf elem Is FamilyInstance AndAlso CType(elem, FamilyInstance).IsSlantedColumn = True Then
                        pCount = pCount + 1
                    End If
                Next
            End If
            If arrRule.Contains("构造柱") Then
                girderModuleInter.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If girderModuleInter.colInterZM IsNot Nothing Then
                    If girderModuleInter.colInterZM.Count >= 2 Then
                    End If
                End If
            End If
            If arrRule.Contains("楼梯") Then
                girderModuleInter.colInterStairs = colStairs
                If girderModuleInter.colInterStairs IsNot Nothing Then
                    If girderModuleInter.colInterStairs.Count >= 2 Then
                    End If
                End If
            End If
            If arrRule.Contains("机电套管") Then
                girderModuleInter.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If girderModuleInter.colInterMTJ IsNot Nothing Then
                    If girderModuleInter.colInterMTJ.Count >= 2 Then
                    End If
                End If
            End If
            ' Either of two rule strings enables the same category; the two 弱电井槽 rules below work
            ' the same way.
            If arrRule.Contains("电力井槽") OrElse arrRule.Contains("电力井槽五") Then
                girderModuleInter.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If girderModuleInter.colInterDLJC IsNot Nothing Then
                    If girderModuleInter.colInterDLJC.Count >= 2 Then
                    End If
                End If
            End If
            If arrRule.Contains("接线箱") Then
                girderModuleInter.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
                If girderModuleInter.colInterJSJ IsNot Nothing Then
                    If girderModuleInter.colInterJSJ.Count >= 2 Then
                    End If
                End If
            End If
            If arrRule.Contains("集成金属箱体") Then
                girderModuleInter.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If girderModuleInter.colInterJCL IsNot Nothing Then
                    If girderModuleInter.colInterJCL.Count >= 2 Then
                    End If
                End If
            End If
            If arrRule.Contains("弱电井槽两") OrElse arrRule.Contains("弱电井槽五") Then
                girderModuleInter.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                If girderModuleInter.colInterTXJC IsNot Nothing Then
                    If girderModuleInter.colInterTXJC.Count >= 2 Then
                    End If
                End If
            End If
            If arrRule.Contains("设备井槽") Then
                girderModuleInter.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                If girderModuleInter.colInterSBJC IsNot Nothing Then
                    If girderModuleInter.colInterSBJC.Count >= 2 Then
                    End If
                End If
            End If
            ' Visual Basic names are case-insensitive, so colInterTWall and colInterTwall are one
            ' member. The four wall-related rules load the same collection and differ only in the
            ' flag each one raises for the intersect helpers.
            If arrRule.Contains("墙") Then
                girderModuleInter.colInterTWall = colTwall
                IsWallInterModuel = True
            End If
            ' 挑檐模数过滤 and 至顶高度小于4过滤 both raise IsDownCrossYP.
            If arrRule.Contains("挑檐模数过滤") OrElse arrRule.Contains("至顶高度小于4过滤") Then
                girderModuleInter.colInterTwall = colTwall
                IsDownCrossYP = True
            End If
            If arrRule.Contains("等截面") Then '025.1
                girderModuleInter.colInterTwall = colTwall
                IsCrossScope = True
            End If
            If arrRule.Contains("悬挂立板") Then '034
                girderModuleInter.colInterTwall = colTwall
                IsSmallHoleIntercept = True
            End If
            If arrRule.Contains("梁") Then
                girderModuleInter.colInterGirder1 = colCrossGirder1
                girderModuleInter.colInterGirder2 = colCrossGirder2
            End If
            ''过滤中板跟加腋和墙和柱
            If arrRule.Contains("板") Then
                girderModuleInter.colInterBoard = colFloor
            End If
            If arrRule.Contains("加腋过滤") Then
                girderModuleInter.colInterHJD = colHJD
            End If
            If arrRule.Contains("填充墙") Then '0022
                girderModuleInter.colInterTYTG = colTYTG
            End If
            If arrRule.Contains("梁过滤") Then
                girderModuleInter.colInterGirder1 = colCrossGirder1
                girderModuleInter.colInterGirder2 = colCrossGirder2
            End If
            If arrRule.Contains("梁不翻模过滤") Then
                girderModuleInter.colInterGirder1 = colCrossGirder1
                girderModuleInter.colInterGirder2 = colCrossGirder2
            End If
            ' Only raises IsKqzMB, which goes to both intersect helpers and to
            ' GetSideFaceCheckContent; no collection is attached for this rule.
            If arrRule.Contains("降过滤") Then
                IsKqzMB = True
            End If
            ' When this is True, the later subtraction of lowestArea and lowestLen is skipped.
            If arrRule.Contains("降钢筋过滤最底") Then '添加最底面过滤
                IsLowestDown = True
            End If
            If arrRule.Contains("楼梯休息平台") Then
                girderModuleInter.colInterStairsLanding = colStairsLanding
            End If
            If arrRule.Contains("圈边梁过滤") Then
                girderModuleInter.colInterYX = colYX
            End If
            If arrRule.Contains("压顶") Then
                girderModuleInter.colInterYP = colYP
            End If
            If arrRule.Contains("滤井腋") Then
                girderModuleInter.colInterLJY = colLJY
            End If
            '泛光模数
            If arrRule.Contains("有柱帽") Then
                girderModuleInter.colInterYZZ = colYZZ
            End If
            If arrRule.Contains("有柱帽") Then
                girderModuleInter.colInterYZL = colYZL
            End If
            ' 圈边梁下有墙 sends both colYZQ and colYZNEQ through CopyCollection into the single
            ' colInterYZQ target.
            If arrRule.Contains("圈边梁下有墙") Then
                CopyCollection(colYZQ, girderModuleInter.colInterYZQ)
            End If
            If arrRule.Contains("圈边梁下有墙") Then
                CopyCollection(colYZNEQ, girderModuleInter.colInterYZQ)
            End If
            ' New有墙压顶 loads both colYZB and colYZYTB.
            If arrRule.Contains("New有墙压顶") Then '有墙上有压顶
                girderModuleInter.colInterYZB = colYZB
            End If
            If arrRule.Contains("New有墙压顶") Then '有墙上有压顶
                girderModuleInter.colInterYZYTB = colYZYTB
                If girderModuleInter.colInterYZYTB IsNot Nothing Then
                    Dim ycb As Integer = girderModuleInter.colInterYZYTB.Count
                End If
            End If
            If arrRule.Contains("New有墙矩台板") Then '矩台板过滤二个
                girderModuleInter.colInterYZKTB = colYZKTB
                If girderModuleInter.colInterYZKTB IsNot Nothing Then
                    Dim ycb As Integer = girderModuleInter.colInterYZKTB.Count
                End If
            End If
            If arrRule.Contains("New有墙有梁托 ") Then '033
                girderModuleInter.colInterYZLT = colYZLT
                If girderModuleInter.colInterYZLT IsNot Nothing Then
                    Dim ycb As Integer = girderModuleInter.colInterYZLT.Count
                End If
            End If
        End If
        ' Deductions are computed only when the height to the top exceeds zcHeightCondition, the
        ' side area exceeds crossCondition, or sizeCondition is True. Otherwise this block is
        ' skipped and only the check content below reaches calcResult. For example, zcHeight 3500
        ' against a condition of 4000, with sideArea under crossCondition and sizeCondition False,
        ' skips the whole block.
        If zcHeight > zcHeightCondition OrElse sideArea > crossCondition OrElse sizeCondition = True Then
            Dim DeductOK As Boolean = False
            Dim girderModuleInfo As GirderModuleInfo
            ' The first pass returns the deduction for each category. DeductOK, per its comment,
            ' signals that the filtered face area came out as zero; in that case the mould is
            ' measured again and a second pass runs.
            girderModuleInfo = GetPolygonGirderIntersectMouldArea1(curEle, IsWallInterModuel, IsDownCrossYP, IsCrossScope, IsSmallHoleIntercept, IsKqzMB, mouldFace, dtface, girderModuleInter, IsLowestDown, lowestFace, dtArea, deductionFace, countItem, DeductOK)
            If DeductOK Then 'DeductOK 表示过滤面为0
                Dim lstEdges1 As New List(Of Curve) '存放防腋后的侧面
                Dim lstEdges2 As New List(Of Curve) '存放当前梁中分线
                Dim IntersectSolidFin As Solid '存放求中分线的Solid
                ' The solid of the current girder, used only by the mid-line measuring overloads
                ' below.
                IntersectSolidFin = CreationClass.CreateGirderSolid(curEle) '求得当前梁中的Solid
                ' FamilyInstance or Wall elements with a curve location are measured along that
                ' curve. Any other element gets a mid line from GetMidLine1, and
                ' GetPolygonGirderMBLength3 is used when no mid line is found.
                If (TypeOf curEle Is FamilyInstance OrElse TypeOf curEle Is Wall) AndAlso curEle.Location IsNot Nothing AndAlso TypeOf curEle.Location Is LocationCurve Then
                    GetPolygonGirderMBLength2(PubModule.m_app, curEle, mouldLen, 0, mouldArea, mouldFace, lowestFace, lowestLen, lowestArea, dtface)
                Else
                    GetMidLine1(curEle, lstEdges2)
                    ' Setting the class-level IsMouldOfArea here makes the result below use the
                    ' mould-area formula instead of length times girder length.
                    IsMouldOfArea = True
                    If lstEdges2.Count > 0 Then
                        GetPolygonGirderMBLength2(curEle, IntersectSolidFin, lstEdges2, mouldArea, mouldFace, lowestFace, lowestArea, listSideFace, New List(Of Face), dtface)
                    Else
                        GetPolygonGirderMBLength3(curEle, IntersectSolidFin, mouldArea, mouldFace, lowestFace, lowestArea, listSideFace, New List(Of Face))
                    End If
                End If
                ' The second pass replaces girderModuleInfo, so only its deductions reach the
                ' result; unlike the first pass it takes no DeductOK argument.
                girderModuleInfo = GetPolygonGirderIntersectMouldArea2(curEle, IsWallInterModuel, IsDownCrossYP, IsCrossScope, IsSmallHoleIntercept, IsKqzMB, mouldFace, dtface, girderModuleInter, IsLowestDown, lowestFace, dtArea, deductionFace, countItem)
            End If
            ' Example: mouldArea1 2,400,000 mm² with lowestArea 300,000 gives 2,100,000, and
            ' mouldLen1 1500 with lowestLen 300 gives 1200.
            If IsLowestDown = False Then '如果没找到，则相减
                mouldArea1 = mouldArea1 - lowestArea
                mouldLen1 = mouldLen1 - lowestLen
            End If
            ' When IsAnGirder is True, the remark, formula and result are left untouched.
            If IsAnGirder = False Then
                If isGirderAmountByHeight Then
                    calcResult.remark = calcResult.remark & "至顶高度<=" & CTDbl(zcHeight) & "过滤;"
                End If
                ' IsCantilevelred or IsMouldOfArea selects the area form, so 2,100,000 mm² gives
                ' "@=2.1" and result 2.1. Otherwise the length form applies: mouldLen1 1200 and
                ' girderLength 6000 give "@=1.2*6" and result 7.2.
                If IsCantilevelred OrElse IsMouldOfArea Then '033.1
                    calcResult.formula = "@=" & CTDbl(mouldArea1 / 1000 / 1000)
                    calcResult.result = (mouldArea1 / 1000 / 1000)
                Else
                    calcResult.formula = "@=" & CTDbl(mouldLen1 / 1000) & "*" & CTDbl(girderLength / 1000)
                    calcResult.result = (mouldLen1 * girderLength / 1000 / 1000)
                End If
                ' The formula text lists the 26 deductions from girderModuleInfo in a fixed order
                ' inside parentheses, then adds dtArea converted to square metres; the numeric sum
                ' below covers the same 26 members.
                calcResult.formula = calcResult.formula & "-(" & CTDbl(girderModuleInfo.interYZZModule) & _
                                                        "+" & CTDbl(girderModuleInfo.interYZLModule) & _
                                                        "+" & CTDbl(girderModuleInfo.interYZQModule) & _
                                                        "+" & CTDbl(girderModuleInfo.interYZNEQModule) & _
                                                        "+" & CTDbl(girderModuleInfo.interYZBModule) & _
                                                        "+" & CTDbl(girderModuleInfo.interYZYTBModule) & _
                                                        "+" & CTDbl(girderModuleInfo.interYZKTBModule) & _
                                                        "+" & CTDbl(girderModuleInfo.interYZLTModule) & _
                                                        "+" & CTDbl(girderModuleInfo.interMTJModule) & _
                                                        "+" & CTDbl(girderModuleInfo.interDLJCModule) & _
                                                        "+" & CTDbl(girderModuleInfo.interJSJModule) & _
                                                        "+" & CTDbl(girderModuleInfo.interJCLModule) & _
                                                        "+" & CTDbl(girderModuleInfo.interTXJCModule) & _
                                                        "+" & CTDbl(girderModuleInfo.interSBJCModule) & _
                                                        "+" & CTDbl(girderModuleInfo.interZMModule) & _
                                                        "+" & CTDbl(girderModuleInfo.interPoleModule) & _
                                                        "+" & CTDbl(girderModuleInfo.interHJDModule) & _
                                                        "+" & CTDbl(girderModuleInfo.interGirderModule) & _
                                                        "+" & CTDbl(girderModuleInfo.interTWallModule) & _
                                                        "+" & CTDbl(girderModuleInfo.interBoardModule) & _
                                                        "+" & CTDbl(girderModuleInfo.interStairsModule) & _
                                                        "+" & CTDbl(girderModuleInfo.interStairsLandingModule) & _
                                                        "+" & CTDbl(girderModuleInfo.interYPModule) & _
                                                        "+" & CTDbl(girderModuleInfo.interTYTGModule) & _
                                                        "+" & CTDbl(girderModuleInfo.interYXModule) & _
                                                        "+" & CTDbl(girderModuleInfo.interLJYModule) & _
                                                        ")+" & CTDbl(dtArea / 1000 / 1000)

                ' The deduction values are used as returned, while dtArea is divided by 1000*1000.
                ' Example: result 7.2, dtArea 500,000 mm² and deductions totalling 1.2 give 7.2 +
                ' 0.5 - 1.2 = 6.5.
                calcResult.result = calcResult.result + (dtArea / 1000 / 1000 - (girderModuleInfo.interYZZModule + girderModuleInfo.interYZLModule + girderModuleInfo.interYZQModule + girderModuleInfo.interYZNEQModule + _
                                                        girderModuleInfo.interYZBModule + girderModuleInfo.interYZYTBModule + girderModuleInfo.interYZKTBModule + girderModuleInfo.interYZLTModule + _
                                                        girderModuleInfo.interZMModule + girderModuleInfo.interPoleModule + _
                                                        girderModuleInfo.interHJDModule + girderModuleInfo.interGirderModule + _
                                                        girderModuleInfo.interTWallModule + girderModuleInfo.interMTJModule + _
                                                        girderModuleInfo.interDLJCModule + girderModuleInfo.interJSJModule + girderModuleInfo.interJCLModule + _
                                                        girderModuleInfo.interBoardModule + girderModuleInfo.interStairsModule + girderModuleInfo.interTXJCModule + girderModuleInfo.interSBJCModule + girderModuleInfo.interStairsLandingModule + girderModuleInfo.interYPModule + _
                                                        girderModuleInfo.interTYTGModule + girderModuleInfo.interYXModule + girderModuleInfo.interLJYModule))

            End If
        End If
        ' Runs whether or not the deduction block ran. It passes the side faces, the deduction
        ' faces, the lowest face, dtface and the two flags to the check routines together with
        ' calcResult.
        GetDedectionsCheckContent(listSideFace, deductionFace, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
        GetSideFaceCheckContent(IsLowestDown, IsKqzMB, lowestFace, dtface, calcResult)
    End Sub
End Class
