' Computes the quantity of one pole element in cubic metres and fills a CalcResult with both a
' readable subtraction formula and its numeric result. The rule list decides which categories of
' nearby elements go into a PoleVolInterElem: some are filtered for intersection with curEle, and
' others are taken whole from class-level collections. One of three paths is then chosen. When
' IsUD is false, the Revit solid's own volume is used. Otherwise, if a rule produced a hit or
' isGenericModel is set, footprint area times Me.height is used; else the area less any
' effect-graph area is multiplied by the height less the average board thickness. The first two
' paths subtract sub-volumes from GetPoleSubVol, the third subtracts those from GetPoleWallVolume,
' and every path ends with GetDedectionsCheckContent.
Imports Autodesk.Revit.DB
Imports BaseControlLib.PlatformUIUtil
Imports CADLib.CADFrame
Imports CPTCalc.Function_Revit
Imports Func.Operation
Imports Func.PublicFormAndFunc
Imports Func.STDESRailing
Imports Func.Structure.Column
Imports Func.SysPrefrence
Imports Func.UI.FormAndControls
Imports GraphicsMathLib.RoomCoord
Imports LockClass.GrphyFunc
Imports LockClass.Inspect
Imports Revit1301VB.FunctionsToCalcSolid
Imports Func.OutPut
Imports Graphics2DLib.SortData
Imports LockClass.CRTFun
Imports ComponentLib
Imports ComponentLib.ComponentGlobal
Imports Func.RevitFunc.General
Imports CPTCalc.MathCalculate
Imports CptLib
Imports Func.Structure
Imports ComponentLib.Function
Imports GraphicsMathLib
Imports CPTCalc.Function_CPT
Imports GraphicsMathLib.BaseArithmetic
Imports DevExpress.Data.Utils
Imports System.Data.Common
Imports Autodesk.Revit.UI
Imports Func.Operation.ExcelOperation
Imports Func.Structure.Absorber
Imports Func.Structure.RailingAbsorber
Imports UIFramework

Partial Public Class PoleClass
    Inherits BaseGraphy


    '计算框选结合体类体积,当在洞内与其求交洞为工程量
    Private Sub CalcKJZPolyVol(ByVal elem As Autodesk.Revit.DB.Element,
                               ByVal cursolid As Autodesk.Revit.DB.Solid,
                               ByVal area As Double, ByVal zcHeight As Double, ByVal arrRule As ArrayList,
                               ByVal curXGAreaObj As CadLib.GraphicsBlock, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        ' Holds one collection per deduction category. Categories whose rule keyword is absent
        ' keep whatever the PoleVolInterElem constructor gives them, and the same object feeds
        ' both GetPoleSubVol and GetPoleWallVolume below.
        Dim interelem As New PoleVolInterElem()
        ' Set only under the 柱子顶外 rule; it is what later makes the third path subtract an
        ' effect-graph area from the footprint.
        Dim xgGraphy As CadLib.GraphicsBlock = Nothing '效果图
        Dim xgArea As Double = 0
        ' Becomes True when a rule yields at least one candidate, and in the IsUD branch it
        ' selects area*height with full sub-volume deduction over the board-thickness formula. The
        ' 洞, 柱子壳内, 圆柱钻, 圆柱沉, 圆柱缺, 不规则圆柱钻 and 圆柱半 rules fill their collections but never set it.
        Dim colIntersect As Boolean = False
        '是否为顶外效果图
        Dim isTopXG As Boolean = False
        '洞口直接与找到的图元相交
        Dim colInterFindElem As New Collection
        '求出相交的构件
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            '门
            If arrRule.Contains("门") Then
                ' Elements of colZM are filtered against curEle, the class's current element, not
                ' the elem argument. The result may be Nothing, hence the Nothing check before
                ' Count in each block.
                interelem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If Not interelem.colInterZM Is Nothing AndAlso interelem.colInterZM.Count > 0 Then
                    colIntersect = True
                End If
            End If
            '窗
            If arrRule.Contains("窗") Then
                interelem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If Not interelem.colInterZD Is Nothing AndAlso interelem.colInterZD.Count > 0 Then
                    colIntersect = True
                End If
            End If
            '板
            If arrRule.Contains("洞") Then
                ' Floors are handed on whole, without an intersection filter, and do not set
                ' colIntersect.
                interelem.colInterBoard = colFloor
            End If
            '效果图
            If arrRule.Contains("柱子顶外") Then
                '效果图相交
                isTopXG = True
                xgGraphy = curXGAreaObj
                interelem.colInterXG = FilterIntersectElement(curEle, colXG, True)

                ' With isNotStanderXG set, this rule counts as a hit even when no effect-graph
                ' element intersects.
                If isNotStanderXG OrElse (Not interelem.colInterXG Is Nothing AndAlso interelem.colInterXG.Count > 0) Then
                    colIntersect = True
                End If
            End If
            '马头脚
            If arrRule.Contains("马头脚") Then
                interelem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If Not interelem.colInterMTJ Is Nothing AndAlso interelem.colInterMTJ.Count > 0 Then
                    colIntersect = True
                End If
            End If
            '垫铃井槽
            If arrRule.Contains("垫铃井槽") OrElse arrRule.Contains("垫铃槽") Then
                interelem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If Not interelem.colInterDLJC Is Nothing AndAlso interelem.colInterDLJC.Count > 0 Then
                    colIntersect = True
                End If
            End If
            '机械孔
            If arrRule.Contains("机械孔") Then
                interelem.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                If Not interelem.colInterJSJ Is Nothing AndAlso interelem.colInterJSJ.Count > 0 Then
                    colIntersect = True
                End If
            End If

            '变电站
            If arrRule.Contains("变电站") Then
                interelem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If Not interelem.colInterJCL Is Nothing AndAlso interelem.colInterJCL.Count > 0 Then
                    colIntersect = True
                End If
            End If
            '通讯井槽
            If arrRule.Contains("通讯井槽") OrElse arrRule.Contains("通信管槽") Then
                interelem.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                If Not interelem.colInterTXJC Is Nothing AndAlso interelem.colInterTXJC.Count > 0 Then
                    colIntersect = True
                End If
            End If
            '设备基础
            If arrRule.Contains("设备基础") Then
                interelem.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                If Not interelem.colInterSBJC Is Nothing AndAlso interelem.colInterSBJC.Count > 0 Then
                    colIntersect = True
                End If
            End If
            '壳内
            If arrRule.Contains("柱子壳内") Then
                ' From here down to 圆柱半, collections are assigned straight from class-level
                ' collections without filtering, and they do not affect colIntersect.
                interelem.colInterPole = colKQPole1
            End If
            '圆柱钻
            If arrRule.Contains("圆柱钻") Then
                interelem.colInterYZZ = colYZZ
            End If
            '圆柱沉
            If arrRule.Contains("圆柱沉") Then
                interelem.colInterYZL = colYZL
            End If
            '圆柱缺
            If arrRule.Contains("圆柱缺") Then
                ' Both 圆柱缺 and 不规则圆柱钻 pass colInterYZQ as the CopyCollection target, unlike the
                ' neighbouring rules, which assign.
                CopyCollection(colYZQ, interelem.colInterYZQ)
            End If
            '不规则
            If arrRule.Contains("不规则圆柱钻") Then
                CopyCollection(colYZNEQ, interelem.colInterYZQ)
            End If
            '圆柱半
            If arrRule.Contains("圆柱半") Then
                interelem.colInterYZB = colYZB
            End If
            '圆台扣
            If arrRule.Contains("圆台扣") Then
                ' Unlike the cylinder rules above, the 圆台扣, 矩台扣 and 沈降平台 rules assign unfiltered
                ' collections, yet still set colIntersect when those collections are non-empty.
                interelem.colInterYZYTB = colYZYTB
                If Not interelem.colInterYZYTB Is Nothing AndAlso interelem.colInterYZYTB.Count > 0 Then
                    colIntersect = True
                End If
            End If
            '矩台扣
            If arrRule.Contains("矩台扣") Then
                interelem.colInterYZKTB = colYZKTB
                If Not interelem.colInterYZKTB Is Nothing AndAlso interelem.colInterYZKTB.Count > 0 Then
                    colIntersect = True
                End If
            End If
            '沈降平台
            If arrRule.Contains("沈降平台") Then
                interelem.colInterYZLT = colYZLT
                If Not interelem.colInterYZLT Is Nothing AndAlso interelem.colInterYZLT.Count > 0 Then
                    colIntersect = True
                End If
            End If


        End If

        ' IsUD decides between the measured-solid path and the two area-based paths.
        If Not IsUD(m_doc, curEle, CurGraphy) Then
            ' Revit reports Solid.Volume in cubic feet, and multiplying by 304.8 three times gives
            ' cubic millimetres. For example, 1 ft³ becomes about 28,316,847 mm³, and the later
            ' division by 1000 three times turns that into about 0.0283 m³.
            Dim solidFloorVol As Double = (cursolid.Volume * 304.8 * 304.8 * 304.8)
            ' colInterFindElem is one Collection instance passed here, to the wall and board
            ' helpers, and finally to GetDedectionsCheckContent, so anything recorded into it
            ' during the volume work reaches the deduction check. The sub-volumes come back in
            ' mm³. The formula text below lists the same 24 terms that the result subtracts, so a
            ' new category must be added to both to keep text and number in step.
            Dim innerInter As PoleVolInfo = GetPoleSubVol(cursolid, isTopXG, interelem, colInterFindElem, countItem)
            '规则柱子工程量不计算板内墙
            '升降
            calcResult.formula = CTDbl(solidFloorVol / 1000 / 1000 / 1000) & "-" &
                CTDbl(innerInter.InterYZZVol / 1000 / 1000 / 1000) & "-" & CTDbl(innerInter.InterYZLVol / 1000 / 1000 / 1000) & "-" &
                CTDbl(innerInter.InterYZQVol / 1000 / 1000 / 1000) & "-" & CTDbl(innerInter.InterYZNEQVol / 1000 / 1000 / 1000) & "-" &
                CTDbl(innerInter.InterYZBVol / 1000 / 1000 / 1000) & "-" & CTDbl(innerInter.InterYZYTBVol / 1000 / 1000 / 1000) & "-" &
                CTDbl(innerInter.InterYZKTBVol / 1000 / 1000 / 1000) & "-" & CTDbl(innerInter.InterYZLTVol / 1000 / 1000 / 1000) & "-" &
                CTDbl(innerInter.InterXGVol / 1000 / 1000 / 1000) & "-" & CTDbl(innerInter.InterMTJVol / 1000 / 1000 / 1000) & "-" &
                CTDbl(innerInter.InterDLJCVol / 1000 / 1000 / 1000) & "-" & CTDbl(innerInter.InterZDVol / 1000 / 1000 / 1000) & "-" & CTDbl(innerInter.InterJSJVol / 1000 / 1000 / 1000) & "-" &
                CTDbl(innerInter.InterJCLVol / 1000 / 1000 / 1000) & "-" & CTDbl(innerInter.InterTXJCVol / 1000 / 1000 / 1000) & "-" &
                CTDbl(innerInter.InterSBJCVol / 1000 / 1000 / 1000) & "-" & CTDbl(innerInter.InterZMVol / 1000 / 1000 / 1000) & "-" &
                CTDbl(innerInter.InterPoleVol / 1000 / 1000 / 1000) & "-" &
                CTDbl(innerInter.InterTWallVol / 1000 / 1000 / 1000) & "-" & CTDbl(innerInter.InterGirderVol / 1000 / 1000 / 1000) & "-" &
                CTDbl(innerInter.InterRFQGirderVol / 1000 / 1000 / 1000) & "-" & CTDbl(innerInter.InterBoardVol / 1000 / 1000 / 1000) & "-" & CTDbl(innerInter.InterMCDVol / 1000 / 1000 / 1000) & "-" & CTDbl(innerInter.InterQLVol / 1000 / 1000 / 1000)

            '规则柱子工程量不计算板内墙  升降不减去大样
            calcResult.result = (solidFloorVol / 1000 / 1000 / 1000) - (innerInter.InterYZZVol + innerInter.InterYZLVol + innerInter.InterYZQVol + innerInter.InterYZNEQVol + innerInter.InterYZBVol +
                innerInter.InterYZYTBVol + innerInter.InterYZKTBVol + innerInter.InterYZLTVol + innerInter.InterXGVol + innerInter.InterMTJVol + innerInter.InterDLJCVol + innerInter.InterZDVol +
                innerInter.InterJSJVol + innerInter.InterJCLVol + innerInter.InterTXJCVol + innerInter.InterSBJCVol + innerInter.InterZMVol + innerInter.InterPoleVol +
                innerInter.InterTWallVol + innerInter.InterGirderVol + innerInter.InterBoardVol + innerInter.InterMCDVol + innerInter.InterRFQGirderVol + innerInter.InterQLVol) / 1000 / 1000 / 1000
        Else
            ' isGenericModel forces the area*height formula even when no rule matched. Area is in
            ' mm² and Me.height in mm, so area/1e6 and height/1000 give m² and m. For example,
            ' 400,000 mm² by 3,000 mm gives 0.4*3 = 1.2 m³ before deductions.
            If colIntersect OrElse isGenericModel Then
                Dim innerInter As PoleVolInfo = GetPoleSubVol(cursolid, isTopXG, interelem, colInterFindElem, countItem)
                calcResult.formula = CTDbl(area / 1000 / 1000) & "*" & CTDbl(height / 1000) & "-" & CTDbl(innerInter.InterYZZVol / 1000 / 1000 / 1000) & "-" & CTDbl(innerInter.InterYZLVol / 1000 / 1000 / 1000) & "-" &
                    CTDbl(innerInter.InterYZQVol / 1000 / 1000 / 1000) & "-" & CTDbl(innerInter.InterYZNEQVol / 1000 / 1000 / 1000) & "-" &
                    CTDbl(innerInter.InterYZBVol / 1000 / 1000 / 1000) & "-" & CTDbl(innerInter.InterYZYTBVol / 1000 / 1000 / 1000) & "-" &
                    CTDbl(innerInter.InterYZKTBVol / 1000 / 1000 / 1000) & "-" & CTDbl(innerInter.InterYZLTVol / 1000 / 1000 / 1000) & "-" &
                    CTDbl(innerInter.InterXGVol / 1000 / 1000 / 1000) & "-" & CTDbl(innerInter.InterMTJVol / 1000 / 1000 / 1000) & "-" &
                    CTDbl(innerInter.InterDLJCVol / 1000 / 1000 / 1000) & "-" & CTDbl(innerInter.InterZDVol / 1000 / 1000 / 1000) & "-" & CTDbl(innerInter.InterJSJVol / 1000 / 1000 / 1000) & "-" &
                    CTDbl(innerInter.InterJCLVol / 1000 / 1000 / 1000) & "-" & CTDbl(innerInter.InterTXJCVol / 1000 / 1000 / 1000) & "-" &
                    CTDbl(innerInter.InterSBJCVol / 1000 / 1000 / 1000) & "-" & CTDbl(innerInter.InterZMVol / 1000 / 1000 / 1000) & "-" &
                    CTDbl(innerInter.InterPoleVol / 1000 / 1000 / 1000) & "-" & CTDbl(innerInter.InterTWallVol / 1000 / 1000 / 1000) & "-" & CTDbl(innerInter.InterGirderVol / 1000 / 1000 / 1000) & "-" &
                    CTDbl(innerInter.InterRFQGirderVol / 1000 / 1000 / 1000) & "-" & CTDbl(innerInter.InterBoardVol / 1000 / 1000 / 1000) & "-" & CTDbl(innerInter.InterMCDVol / 1000 / 1000 / 1000) & "-" & CTDbl(innerInter.InterQLVol / 1000 / 1000 / 1000)
                ' Sub-volumes are summed in mm³ and divided once by 1e9, so they subtract in the
                ' same m³ units as the area*height term.
                calcResult.result = ((area * Me.height) / 1000 / 1000 / 1000) - (innerInter.InterYZZVol + innerInter.InterYZLVol + innerInter.InterYZQVol + innerInter.InterYZNEQVol + innerInter.InterYZBVol +
                    innerInter.InterYZYTBVol + innerInter.InterYZKTBVol + innerInter.InterYZLTVol + innerInter.InterXGVol + innerInter.InterMTJVol + innerInter.InterDLJCVol + innerInter.InterZDVol +
                    innerInter.InterJSJVol + innerInter.InterJCLVol + innerInter.InterTXJCVol + innerInter.InterSBJCVol + innerInter.InterZMVol + innerInter.InterPoleVol +
                    innerInter.InterTWallVol + innerInter.InterGirderVol + innerInter.InterBoardVol + innerInter.InterMCDVol + innerInter.InterRFQGirderVol + innerInter.InterQLVol) / 1000 / 1000 / 1000
            Else


                ' Starts empty and gets at most the one effect-graph entry added below; it is
                ' handed to both GetPoleWallVolume and GetPoleBoardAverPly.
                Dim allPolyeOver As New List(Of CptLib.OverObjClass)

                '求效果图体积
                If Not xgGraphy Is Nothing Then
                    Dim curOverObj As New CptLib.OverObjClass
                    '取效果图面积，顶部法
                    curOverObj.obj = xgGraphy
                    ' upheight and downHeight are class-level values, and the Revit element id
                    ' tags the entry with the element being measured.
                    curOverObj.upHeight = upheight
                    curOverObj.downHeight = downHeight
                    curOverObj.id = curEle.Id.IntegerValue
                    allPolyeOver.Add(curOverObj)
                    ' The effect-graph area is taken off the footprint in the result below;
                    ' without the 柱子顶外 rule, xgArea stays 0 and the full area is used.
                    xgArea = xgGraphy.CalcArea
                End If

                ' These locals start at zero and are passed to GetPoleWallVolume. Whatever they
                ' hold afterwards is subtracted in mm³, and any that remain 0 subtract nothing.
                Dim interYZZVol As Double = 0
                Dim interYZLVol As Double = 0
                Dim interYZQVol As Double = 0

                Dim InterPoleVol As Double = 0
                Dim InterPoleWallVol As Double = 0
                Dim InterYZBVol As Double = 0

                ' Only the cylinder, shell-pole, wall and half-cylinder collections are passed
                ' here, so the other categories gathered by the rules are not deducted on this
                ' path.
                GetPoleWallVolume(curEle, CurGraphy, interelem.colInterYZZ, interelem.colInterYZL, interelem.colInterYZQ, interelem.colInterPole, interelem.colInterTWall,
             False, 0, allPolyeOver, interYZZVol, interYZLVol, interYZQVol, InterYZBVol, 0, colInterFindElem, InterPoleWallVol, interelem.colInterYZB, InterPoleVol)
                Dim boardHeight As Double = 0
                ' The returned average board thickness, in mm, is taken off the pole height in the
                ' result below.
                Dim avePly As Double = GetPoleBoardAverPly(curEle, CurGraphy, interelem.colInterBoard, Nothing, Nothing, allPolyeOver, False, PubModule.CGCondition, boardHeight, 0, 0, 0, colInterFindElem)

                ' The formula text mirrors the result: the footprint minus the effect-graph area
                ' in m², times the height minus the average board thickness in m, then six volume
                ' terms. They are the same six the result subtracts, in a different order.
                calcResult.formula = "(" & CTDbl(area / 1000 / 1000) & "-" & CTDbl(xgArea / 1000 / 1000) & ")*(" & CTDbl(Me.height / 1000) & "-" & CTDbl(avePly / 1000) & ")-" &
                    CTDbl(interYZZVol / 1000 / 1000 / 1000) & "-" & CTDbl(interYZLVol / 1000 / 1000 / 1000) & "-" & CTDbl(interYZQVol / 1000 / 1000 / 1000) & "-" &
                    CTDbl(InterPoleVol / 1000 / 1000 / 1000) & "-" & CTDbl(InterPoleWallVol / 1000 / 1000 / 1000) & "-" & CTDbl(InterYZBVol / 1000 / 1000 / 1000)
                ' Worked example: area 400,000 mm², xgArea 0, height 3,000 mm, avePly 120 mm and
                ' no other deductions give 400,000*2,880 = 1.152e9 mm³, which is 1.152 m³. After
                ' any of the three paths, GetDedectionsCheckContent runs with the shared
                ' colInterFindElem and calcResult.
                calcResult.result = ((area - xgArea) * (Me.height - avePly) - InterYZBVol - interYZZVol -
                    interYZLVol - InterPoleWallVol - interYZQVol - InterPoleVol) / 1000 / 1000 / 1000
            End If

        End If
        '荷载扣减查账
        GetDedectionsCheckContent(curEle, colInterFindElem, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub


End Class
