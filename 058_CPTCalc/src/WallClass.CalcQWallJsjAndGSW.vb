' Computes wall surface quantities for the current element, using neighbour element collections
' held as class state (colKPole, colTwall, colGirder, colFloor and others). Each method first
' chooses which of those shared collections take part by testing whether arrRule contains the
' localized rule names from ElementManager.GetString, and only then measures geometry. The two Jsj
' methods build an area formula and result in calcResult, either from solid intersections or, for
' plain rectangular walls, from GetWallSubArea1. The two GSW methods return pole and girder
' figures through ByRef outputs, passing one pair of hole-curve and deduction collections to the
' pole routine and then to the girder routine. Apart from the near-zero volume exits, every path
' ends by handing the gathered deductions to GetDedectionsCheckContent.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.Architecture
Imports System.Text
Imports System.Windows.Forms
Imports CptLib
Imports Line = Autodesk.Revit.DB.Line
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI.Events

Partial Public Class WallClass
    Inherits BaoWenDecorateBase
    '查询柱下子图元集合变量

    Private Sub CalcQWallJsj1(ByVal colFace As List(Of Autodesk.Revit.DB.Face), ByVal calculatedVolWall As Double, ByVal wallLen As Double, ByVal CurGraphy As CadLib.GraphicsBlock, ByVal zply As Double, ByVal tempHeight As Double, ByVal arrRule As ArrayList, _
                                    ByVal colGirder1 As Microsoft.VisualBasic.Collection, ByVal colGirder2 As Microsoft.VisualBasic.Collection, ByVal colFloor1 As Microsoft.VisualBasic.Collection, ByVal colFloor2 As Microsoft.VisualBasic.Collection, ByVal isQdOrDe As Boolean,
                                    ByRef calcResult As CalcResult, ByVal countItem As String)
        ' Volumes below 0.00001 count as no wall: formula and result are cleared and the method
        ' returns before the deduction check, so GetDedectionsCheckContent is not called for this
        ' element.
        If calculatedVolWall < 0.00001 Then
            calcResult.formula = ""
            calcResult.result = 0
            Return
        End If
        ' interElem holds only the neighbour collections that the rule list switches on; any
        ' category whose rule name is absent stays Nothing and is passed on as Nothing to the
        ' geometry routines.
        Dim interElem As New WallClass.WallInterElem '墙的侧面相建元素
        Dim colKPole2 As Collection = Nothing '柱子相建元素2
        Dim collInterPole1 As Collection = Nothing
        Dim collInterPole As Collection = Nothing
        Dim collInterPole2 As Collection = Nothing
        Dim isExistFCB As Boolean = False
        Dim downHeightCalc As Double = 0
        Dim formulaAll As String = ""
        Dim colDeductionsZM As New Collection '洞内部分墙面积>0.5m2保存的平面区域或在墙体内的构建
        ' With a Nothing or empty arrRule no neighbour collection is set and isExistFCB stays
        ' False, so a rectangular wall then goes to the GetWallSubArea1 branch.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(ElementManager.GetString("wallKPoleType")) Then
                colKPole2 = colKPole
            End If
            If arrRule.Contains(ElementManager.GetString("wallQPoleType")) Then
                collInterPole1 = colQPole
            End If
            If arrRule.Contains(ElementManager.GetString("wallKQPoleType")) Then
                collInterPole2 = colGPole
            End If
            ' Pole sets are paired in two steps, first the K and Q sets into collInterPole, then
            ' that result with the G set into interElem.colInterPole; a category left out by the
            ' rules is passed as Nothing.
            Call AddTwoCollection(colKPole2, collInterPole1, collInterPole)
            Call AddTwoCollection(collInterPole, collInterPole2, interElem.colInterPole)
            If arrRule.Contains(ElementManager.GetString("wallTType")) Then
                interElem.colInterTWall = colTwall
            End If
            If arrRule.Contains(ElementManager.GetString("wallQType")) Then
                interElem.colInterQWall = colQwall
            End If
            ' The T and Q wall sets are paired the same way into colInterWall, but
            ' GetQQIntersectArea below receives the two separate sets rather than colInterWall.
            Call AddTwoCollection(interElem.colInterTWall, interElem.colInterQWall, interElem.colInterWall)
            '2013/9/26 与构件相交的梁集合（包括矩形梁，三角过梁）
            If arrRule.Contains(ElementManager.GetString("wallLType")) Then
                interElem.colInterGirder = colGirder
            End If
            '楼板集合
            If arrRule.Contains(ElementManager.GetString("wallBType")) Then
                interElem.colInterBoard = colFloor
            End If
            ' isExistFCB becomes True only when a railing, opening or handrail collection is
            ' selected and non-empty; it forces the solid-intersection branch even for a
            ' rectangular wall.
            If arrRule.Contains(ElementManager.GetString("wallLJYType")) Then
                interElem.colInterLJY = colLJY
                If interElem.colInterLJY IsNot Nothing AndAlso interElem.colInterLJY.Count > 0 Then
                    isExistFCB = True
                End If
            End If
            '开洞-真石漆
            If arrRule.Contains(ElementManager.GetString("wallZMType")) Then
                interElem.colInterZM = colZM
                If interElem.colInterZM IsNot Nothing AndAlso interElem.colInterZM.Count > 0 Then
                    isExistFCB = True
                End If
            End If
            If arrRule.Contains(ElementManager.GetString("wallBJType")) Then
                '扶手栏杆
                interElem.colInterBJY = colBJY
                If interElem.colInterBJY IsNot Nothing AndAlso interElem.colInterBJY.Count > 0 Then
                    isExistFCB = True
                End If
            End If
        End If
        ' Reset here so both branches below start from an empty formula and a zero result.
        calcResult.formula = ""
        calcResult.result = 0
        ' Non-rectangular walls, or walls with railing or opening neighbours, are measured by
        ' intersecting solids; a rectangular wall without them takes the planar sub-area route in
        ' the Else branch.
        If Not isRectWall OrElse isExistFCB Then
            '组合实体
            Dim geoCom As Solid = GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
            If geoCom Is Nothing Then
                geoCom = CalcGeometry3D.GetSolid(curEle, ViewDetailLevel.Medium)
            End If
            Dim allIntersecArea As Integer = 0
            Dim areaPoleCol As Double = 0.0 '柱子区域
            Dim areaWallCol As Double = 0.0 '砖墙区域
            Dim areaGirderCol As Double = 0.0 '梁区域
            Dim areaBoardCol As Double = 0.0 '楼板区域
            Dim areaLJY As Double = 0 '楼梯栏杆相交面积
            Dim areaZM As Double = 0 '洞口相交面积
            Dim areaBJY As Double = 0 '扶手栏杆相交面积
            ' Fills every area variable by ByRef and may add regions to colDeductionsZM; the areas
            ' are treated as square millimetres, which is why each is divided by 1000 twice below.
            Call Me.GetQQIntersectArea(geoCom, colFace, interElem.colInterPole, interElem.colInterTWall, interElem.colInterGirder, _
                                       interElem.colInterBoard, interElem.colInterQWall, interElem.colInterLJY, interElem.colInterZM, _
                                       interElem.colInterBJY, allIntersecArea, areaPoleCol, areaWallCol, areaGirderCol, areaBoardCol,
                                       areaLJY, areaZM, areaBJY, colDeductionsZM, countItem)
            ' A positive polygonWallArea is used as the base as it stands; otherwise the first
            ' face's area, which Revit reports in square feet, is converted with 0.3048 squared,
            ' e.g. 100 ft² becomes 9.290304 m².
            If polygonWallArea > 0 Then
                calcResult.formula = CTDbl(polygonWallArea)
                calcResult.result = polygonWallArea
            Else

                Dim wallArea As Double = colFace(0).Area * 0.3048 * 0.3048
                calcResult.formula = CTDbl(wallArea)
                calcResult.result = wallArea
            End If
            '误差控制在2厘米，即踢脚高大于1200mm时，才能计算踢脚
            If tempHeight - downHeightCalc > 1200 AndAlso tempHeight - downHeightCalc <= 3600 Then
                ' The text writes the total intersection with a minus and the neighbour areas with
                ' plus signs, which reads as subtracting total less neighbours, the same quantity
                ' the result line computes.
                calcResult.formula += "-" & CTDbl(allIntersecArea / 1000 / 1000) & "+" & CTDbl(areaPoleCol / 1000 / 1000) & "+" & CTDbl(areaZM / 1000 / 1000) & "+" & _
                CTDbl(areaLJY / 1000 / 1000) & "+" & CTDbl(areaBJY / 1000 / 1000) & "+" & CTDbl(areaWallCol / 1000 / 1000) & "+" & CTDbl(areaGirderCol / 1000 / 1000) & "+" & CTDbl(areaBoardCol / 1000 / 1000)

                ' Worked example: allIntersecArea 2,000,000, areaPoleCol 500,000 and all other
                ' areas 0 give (2,000,000 - 500,000) / 1,000,000 = 1.5, so 1.5 m² comes off the
                ' base area.
                calcResult.result -= (allIntersecArea - areaPoleCol - areaWallCol - areaGirderCol - areaZM - areaLJY - areaBJY - areaBoardCol) / 1000 / 1000
            Else
                calcResult.formula = ""
                calcResult.result = 0
            End If
        Else
            Dim partLJY As Double = 0
            Dim partBJY As Double = 0
            Dim areaLJY As Double = 0
            Dim areaBJY As Double = 0
            ' The wall's line graphic supplies the length used to turn the railing and handrail
            ' areas into average heights.
            Dim lineGraphy As CadLib.GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, curEle)
            ' Fills the two part values and the two area values for the railings by ByRef, and may
            ' add regions to colDeductionsZM for the final check.
            GetWallSubArea1(curEle, interElem, partLJY, partBJY, areaLJY, areaBJY, colDeductionsZM)
            Dim allLen As Double = lineGraphy.CalcLen()
            ' Area divided by length gives an average height per railing type, e.g. areaLJY
            ' 600,000 over allLen 3000 is 200. If CalcLen returns 0, these Double divisions give
            ' Infinity or NaN rather than an exception, and the range test below then fails.
            Dim areaRateLJY As Double = areaLJY / allLen
            Dim areaRateBJY As Double = areaBJY / allLen
            ' Uses the same 1200 to 3600 window as above, applied to tempHeight less both average
            ' railing heights; e.g. 3000 - 200 - 100 = 2700 passes.
            If tempHeight - areaRateLJY - areaRateBJY > 1200 AndAlso tempHeight - areaRateLJY - areaRateBJY <= 3600 Then
                formulaAll = "-" & CTDbl(areaLJY / allLen / 1000) & "-" & CTDbl(areaBJY / allLen / 1000)
                ' Only the formula text is assigned on this path; calcResult.result keeps the 0
                ' set before the branch.
                calcResult.formula = "(" & CTDbl(allLen / 1000) & "-" & CTDbl(tempHeight / 1000) & formulaAll & ")*" & CTDbl(partLJY / 1000 / 1000) & "-" & CTDbl(partBJY / 1000 / 1000)
            End If

        End If
        ' Runs after either branch, so the deductions gathered by GetQQIntersectArea or
        ' GetWallSubArea1 are checked against this element and countItem.
        GetDedectionsCheckContent(curEle, colDeductionsZM, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Same rule-driven selection and two branches as CalcQWallJsj1, but the height gate uses the
    ''' full opening height and only lets heights above 3600 through.
    ''' </summary>
    Private Sub CalcQWallJsj2(ByVal colFace As List(Of Autodesk.Revit.DB.Face), ByVal calculatedVolWall As Double, ByVal tempWallLen As Double, ByVal tempCurGraphy As CadLib.GraphicsBlock, ByVal zply As Double, ByVal arrRule As ArrayList, _
                                     ByVal colGirder1 As Microsoft.VisualBasic.Collection, ByVal colGirder2 As Microsoft.VisualBasic.Collection, ByVal colFloor1 As Microsoft.VisualBasic.Collection, ByVal colFloor2 As Microsoft.VisualBasic.Collection, ByVal isQdOrDe As Boolean,
                                     ByRef calcResult As CalcResult, ByVal countItem As String)
        ' Same near-zero volume exit as CalcQWallJsj1, which also skips the deduction check.
        If calculatedVolWall < 0.00001 Then
            calcResult.formula = ""
            calcResult.result = 0
            Return
        End If
        Dim interElem As New WallClass.WallInterElem '墙的侧面相建元素
        Dim colKPole2 As Collection = Nothing
        Dim collInterPole1 As Collection = Nothing
        Dim collInterPole As Collection = Nothing
        Dim collInterPole2 As Collection = Nothing
        Dim colDeductionsZM As New Collection '洞内部分墙面积>0.5m2保存的平面区域或在墙体内的构建
        Dim isExistFCB As Boolean = False
        ' Declared Integer, so the height difference is stored as a whole number.
        Dim allDoorHeight As Integer = 0
        '2016/6/22洞高=洞口的全部高
        If Not isRectWall Then
            allDoorHeight = zcUpHeight - zcDownHeight
        Else
            allDoorHeight = upheight - zcDownHeight
        End If
        Dim downHeightCalc As Double = 0
        Dim formulaAll As String = ""
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(ElementManager.GetString("wallKPoleType")) Then
                colKPole2 = colKPole
            End If
            If arrRule.Contains(ElementManager.GetString("wallQPoleType")) Then
                collInterPole1 = colQPole
            End If
            If arrRule.Contains(ElementManager.GetString("wallKQPoleType")) Then
                collInterPole2 = colGPole
            End If
            Call AddTwoCollection(colKPole2, collInterPole1, collInterPole)
            Call AddTwoCollection(collInterPole, collInterPole2, interElem.colInterPole)
            If arrRule.Contains(ElementManager.GetString("wallTType")) Then
                interElem.colInterTWall = colTwall
            End If
            If arrRule.Contains(ElementManager.GetString("wallQType")) Then
                interElem.colInterQWall = colQwall
            End If
            Call AddTwoCollection(interElem.colInterTWall, interElem.colInterQWall, interElem.colInterWall)
            '2013/9/26 与构件相交的梁集合（包括矩形梁，三角过梁）
            If arrRule.Contains(ElementManager.GetString("wallLType")) Then
                interElem.colInterGirder = colGirder
            End If
            '楼板集合
            If arrRule.Contains(ElementManager.GetString("wallBType")) Then
                interElem.colInterBoard = colFloor
            End If
            If arrRule.Contains(ElementManager.GetString("wallLJYType")) Then
                interElem.colInterLJY = colLJY
                If interElem.colInterLJY IsNot Nothing AndAlso interElem.colInterLJY.Count > 0 Then
                    isExistFCB = True
                End If
            End If
            '开洞-真石漆
            If arrRule.Contains(ElementManager.GetString("wallZMType")) Then
                interElem.colInterZM = colZM
                If interElem.colInterZM IsNot Nothing AndAlso interElem.colInterZM.Count > 0 Then
                    isExistFCB = True
                End If
            End If
            If arrRule.Contains(ElementManager.GetString("wallBJType")) Then
                '扶手栏杆
                interElem.colInterBJY = colBJY
                If interElem.colInterBJY IsNot Nothing AndAlso interElem.colInterBJY.Count > 0 Then
                    isExistFCB = True
                End If
            End If
        End If
        ' Only heights above 3600 are measured: 3600 exits here, 3700 goes on. This exit runs the
        ' deduction check with colDeductionsZM still empty and does not reset calcResult first,
        ' because the reset comes after it.
        If allDoorHeight - downHeightCalc <= 3600 Then
            GetDedectionsCheckContent(curEle, colDeductionsZM, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
            Return
        End If
        calcResult.formula = ""
        calcResult.result = 0
        ' Uses the same branch choice as CalcQWallJsj1; the height window has already been checked
        ' above.
        If Not isRectWall OrElse isExistFCB Then
            '组合实体
            Dim geoCom As Solid = GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
            If geoCom Is Nothing Then
                geoCom = CalcGeometry3D.GetSolid(curEle, ViewDetailLevel.Medium)
            End If

            Dim allIntersecArea As Integer = 0
            Dim areaPoleCol As Double = 0.0 '柱子区域
            Dim areaWallCol As Double = 0.0 '砖墙区域
            Dim areaGirderCol As Double = 0.0 '梁区域
            Dim areaBoardCol As Double = 0.0 '楼板区域
            Dim areaLJY As Double = 0 '楼梯栏杆相交面积
            Dim areaZM As Double = 0 '洞口相交面积
            Dim areaBJY As Double = 0 '扶手栏杆相交面积
            Call Me.GetQQIntersectArea(geoCom, colFace, interElem.colInterPole, interElem.colInterTWall, interElem.colInterGirder, _
                                       interElem.colInterBoard, interElem.colInterQWall, interElem.colInterLJY, interElem.colInterZM, _
                                       interElem.colInterBJY, allIntersecArea, areaPoleCol, areaWallCol, areaGirderCol, areaBoardCol,
                                       areaLJY, areaZM, areaBJY, colDeductionsZM, countItem)
            If polygonWallArea > 0 Then
                calcResult.formula = CTDbl(polygonWallArea)
                calcResult.result = polygonWallArea
            Else

                Dim wallArea As Double = colFace(0).Area * 0.3048 * 0.3048
                calcResult.formula = CTDbl(wallArea)
                calcResult.result = wallArea
            End If


            ' Unlike CalcQWallJsj1, the deduction is applied with no further height test, since
            ' reaching this line already needed allDoorHeight above 3600.
            calcResult.formula += "-" & CTDbl(allIntersecArea / 1000 / 1000) & "+" & CTDbl(areaPoleCol / 1000 / 1000) & "+" & CTDbl(areaZM / 1000 / 1000) & "+" & CTDbl(areaLJY / 1000 / 1000) & "+" & CTDbl(areaBJY / 1000 / 1000) _
            & "+" & CTDbl(areaWallCol / 1000 / 1000) & "+" & CTDbl(areaGirderCol / 1000 / 1000) & "+" & CTDbl(areaBoardCol / 1000 / 1000)

            ' Computes the same net deduction as in CalcQWallJsj1: the total intersection less
            ' every neighbour area, from mm² to m².
            calcResult.result -= (allIntersecArea - areaPoleCol - areaWallCol - areaGirderCol - areaZM - areaLJY - areaBJY - areaBoardCol) / 1000 / 1000
        Else
            Dim partLJY As Double = 0
            Dim partBJY As Double = 0
            Dim areaLJY As Double = 0
            Dim areaBJY As Double = 0
            Dim curGraphy = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, curEle)
            GetWallSubArea1(curEle, interElem, partLJY, partBJY, areaLJY, areaBJY, colDeductionsZM)
            Dim allLen As Double = curGraphy.CalcLen()
            Dim areaRateLJY As Double = areaLJY / allLen
            Dim areaRateBJY As Double = areaBJY / allLen
            ' The test uses allDoorHeight less the average railing heights and needs more than
            ' 3600, with no upper bound; e.g. 4000 - 300 - 200 = 3500 fails and leaves the formula
            ' empty.
            If allDoorHeight - areaRateLJY - areaRateBJY > 3600 Then
                formulaAll = "-" & CTDbl(areaLJY / allLen / 1000) & "-" & CTDbl(areaBJY / allLen / 1000)
                ' As in CalcQWallJsj1, only the formula text is set; the result stays 0 from the
                ' reset above.
                calcResult.formula = "(" & CTDbl(allLen / 1000) & "-" & CTDbl(allDoorHeight / 1000) & formulaAll & ")*" & CTDbl(partLJY / 1000 / 1000) & "-" & CTDbl(partBJY / 1000 / 1000)
            End If
        End If

        ' Runs after both measured branches, collecting the deductions each one gathered.
        GetDedectionsCheckContent(curEle, colDeductionsZM, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    '踢脚线工图则1-门 踢脚线工图则2-窗
    'isCalcBottom 计算窗户下墙
    Private Sub CalcQWallGSW1(ByVal colWallSideFace As List(Of Autodesk.Revit.DB.Face), ByVal arrRule As ArrayList, ByVal isCalcBottom As Boolean,
                              ByRef calcResult As CalcResult, ByRef poleResult As Double, ByRef poleFormula As String, ByRef poleResultGZZ As Double, ByRef poleFormulaGZZ As String,
                              ByRef girderResult As Double, ByRef girderFormula As String, ByVal countItem As String)
        ' All six ByRef outputs start at "0" or 0, so with a Nothing or empty arrRule the caller
        ' gets zeros. poleResultGZZ and poleFormulaGZZ are not assigned again in this method.
        girderFormula = "0"
        girderResult = 0
        poleFormula = "0"
        poleResult = 0
        poleFormulaGZZ = "0"
        poleResultGZZ = 0
        Dim isCalHeigthRegion As Boolean = False '是否需要特殊计算局部高度
        ' colDeductions and colHoleCurves are handed first to the pole routine and then to the
        ' girder routine, and the final check receives the same two collections.
        Dim colDeductions As New Collection '保存最终的洞口区域
        Dim colHoleCurves As New List(Of Curve) '洞口区域
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            Dim colKPole2 As Microsoft.VisualBasic.Collection = Nothing '柱子相建元素2
            Dim collInterPole1 As Microsoft.VisualBasic.Collection = Nothing
            Dim collInterPole As Microsoft.VisualBasic.Collection = Nothing
            Dim collInterPole2 As Microsoft.VisualBasic.Collection = Nothing
            Dim collInterPole3 As Microsoft.VisualBasic.Collection = Nothing
            Dim colInterTWall As Microsoft.VisualBasic.Collection = Nothing '保存砖墙相交的元素
            Dim colInterQWall As Microsoft.VisualBasic.Collection = Nothing '保存剪力墙相交的元素
            Dim colInterWall As Microsoft.VisualBasic.Collection = Nothing '保存砖墙/剪力墙相交的元素
            Dim colInterGirder As Microsoft.VisualBasic.Collection = Nothing '保存梁相交的元素
            Dim colInterBoard As Microsoft.VisualBasic.Collection = Nothing
            Dim colInterMCD As Microsoft.VisualBasic.Collection = Nothing
            Dim collInterLJY As Microsoft.VisualBasic.Collection = Nothing
            Dim collInterLJY2 As Microsoft.VisualBasic.Collection = Nothing
            Dim collInterLJYAll As Microsoft.VisualBasic.Collection = Nothing
            Dim collInterBJY As Microsoft.VisualBasic.Collection = Nothing
            Dim collInterLJYBJY As Microsoft.VisualBasic.Collection = Nothing
            Dim collInterBJY2 As Microsoft.VisualBasic.Collection = Nothing
            Dim collInterOther As Microsoft.VisualBasic.Collection = Nothing
            Dim isCalcReal As Boolean = False '是否计算木构件
            If arrRule.Contains(ElementManager.GetString("wallKPoleType")) Then
                colKPole2 = colKPole
            End If
            If arrRule.Contains(ElementManager.GetString("wallQPoleType")) Then
                collInterPole1 = colQPole
            End If
            If arrRule.Contains(ElementManager.GetString("wallKQPoleType")) Then
                collInterPole2 = colGPole
            End If
            Call AddTwoCollection(colKPole2, collInterPole1, collInterPole)
            Call AddTwoCollection(collInterPole, collInterPole2, collInterPole3)
            If arrRule.Contains(ElementManager.GetString("wallTType")) Then
                colInterTWall = colTwall
            End If
            If arrRule.Contains(ElementManager.GetString("wallQType")) Then
                colInterQWall = colQwall
            End If
            Call AddTwoCollection(colInterTWall, colInterQWall, colInterWall)
            '2013/9/26 与构件相交的梁集合（包括矩形梁，三角过梁）
            If arrRule.Contains(ElementManager.GetString("wallLType")) Then
                colInterGirder = colGirder
            End If
            '楼板集合
            If arrRule.Contains(ElementManager.GetString("wallBType")) Then
                colInterBoard = colFloor
            End If
            ' isCalcReal is passed to GetPoleWallGswHeight for Wall elements and to
            ' GetGirderGSWLLenNEW; it selects no collection here.
            If arrRule.Contains(ElementManager.GetString("wallPoleNoSyncType")) Then
                '允许构造柱不随砖墙的高度发生变化
                '2014/1/10 存在一种情况，如果结构柱下的砖墙一旦设置不随砖墙变化，那么对应的构造柱需要向下计算
                isCalcReal = True
            End If
            If arrRule.Contains(ElementManager.GetString("wallMCDType")) Then
                colInterMCD = colMCD
            End If
            ' This flag decides the pole set below: colPole when the rule is present, colKQPole
            ' otherwise. The per-category pole selections merged into collInterPole3 go to the
            ' girder routine instead.
            If arrRule.Contains(ElementManager.GetString("wallHeightRegionType")) Then
                isCalHeigthRegion = True
            End If
            If arrRule.Contains(ElementManager.GetString("wallQLType")) Then
                collInterLJY = colQL
            End If
            If arrRule.Contains(ElementManager.GetString("wallFLType")) Then
                collInterLJY2 = colFL
            End If
            If arrRule.Contains(ElementManager.GetString("wallGLType")) Then
                collInterBJY = colGL
            End If
            If arrRule.Contains(ElementManager.GetString("wallCTType")) Then
                collInterBJY2 = colCT
            End If
            ' The QL, FL, GL and CT selections are paired step by step into collInterOther, while
            ' the girder routine receives the four separate sets.
            Call AddTwoCollection(collInterLJY, collInterLJY2, collInterLJYAll)
            Call AddTwoCollection(collInterLJYAll, collInterBJY, collInterLJYBJY)
            Call AddTwoCollection(collInterLJYBJY, collInterBJY2, collInterOther)
            ' Revit Wall elements use GetPoleWallGswHeight with the line graphic; other elements
            ' use GetPoleWallGswHeightNEW with the side faces, passing False as its third
            ' argument.
            If TypeOf curEle Is Wall Then
                If isCalHeigthRegion Then
                    poleResult = GetPoleWallGswHeight(curEle, isCalcReal, colPole, colTwall, CurGraphy, colInterGirder, colInterBoard, colQwall, colInterMCD, _
                                                      poleFormula, colHoleCurves, colDeductions)
                Else
                    ' These calls pass the whole colTwall and colQwall fields, not the
                    ' rule-selected colInterTWall and colInterQWall.
                    poleResult = GetPoleWallGswHeight(curEle, isCalcReal, colKQPole, colTwall, CurGraphy, colInterGirder, colInterBoard, colQwall, colInterMCD, _
                                                      poleFormula, colHoleCurves, colDeductions)
                End If

            Else
                If isCalHeigthRegion Then
                    poleResult = GetPoleWallGswHeightNEW(curEle, colWallSideFace, False, colPole, colTwall, colInterGirder, _
                                                         colInterBoard, colInterMCD, poleFormula, colHoleCurves, colDeductions)
                Else
                    poleResult = GetPoleWallGswHeightNEW(curEle, colWallSideFace, False, colKQPole, colTwall, colInterGirder, _
                                                         colInterBoard, colInterMCD, poleFormula, colHoleCurves, colDeductions)
                End If
            End If
            ' Runs after the pole call on the same colHoleCurves and colDeductions. isCalcBottom
            ' is passed through and the next flag is False, while CalcQWallGSW2 passes False and
            ' True in those two places.
            girderResult = GetGirderGSWLLenNEW(curEle, colWallSideFace, isCalcBottom, False, isCalcReal, colGirder, colFloor, collInterLJY, collInterLJY2, collInterBJY, _
                                       collInterBJY2, CurGraphy, colInterMCD, collInterPole3, colInterWall, girderFormula, colHoleCurves, colDeductions, countItem)

        End If
        ' This overload takes the hole curves instead of the element, and it runs even when
        ' arrRule is empty.
        GetDedectionsCheckContent(colHoleCurves, colDeductions, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Shares CalcQWallGSW1's rule selection but has no isCalcBottom parameter. Wall elements use
    ''' GetBXCDPoleWallGswLen, and it passes True where CalcQWallGSW1 passes False.
    ''' </summary>
    Private Sub CalcQWallGSW2(ByVal colWallSideFace As List(Of Autodesk.Revit.DB.Face), ByVal arrRule As ArrayList,
                              ByRef calcResult As CalcResult, ByRef poleResult As Double, ByRef poleFormula As String, ByRef poleResultGZZ As Double, ByRef poleFormulaGZZ As String,
                              ByRef girderResult As Double, ByRef girderFormula As String, ByVal countItem As String)

        ' Outputs are zeroed the same way as in CalcQWallGSW1. poleResultGZZ is never assigned
        ' afterwards, but poleFormulaGZZ can be filled below.
        girderFormula = "0"
        girderResult = 0
        poleFormula = "0"
        poleResult = 0
        poleFormulaGZZ = "0"
        poleResultGZZ = 0
        Dim isCalHeigthRegion As Boolean = False '是否需要特殊计算局部高度
        Dim colDeductions As New Collection '保存最终的洞口区域
        Dim colHoleCurves As New List(Of Curve) '洞口区域
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            Dim colKPole2 As Microsoft.VisualBasic.Collection = Nothing '柱子相建元素2
            Dim collInterPole1 As Microsoft.VisualBasic.Collection = Nothing
            Dim collInterPole As Microsoft.VisualBasic.Collection = Nothing
            Dim collInterPole2 As Microsoft.VisualBasic.Collection = Nothing
            Dim collInterPole3 As Microsoft.VisualBasic.Collection = Nothing
            Dim colInterTWall As Microsoft.VisualBasic.Collection = Nothing '保存砖墙相交的元素
            Dim colInterQWall As Microsoft.VisualBasic.Collection = Nothing '保存剪力墙相交的元素
            Dim colInterWall As Microsoft.VisualBasic.Collection = Nothing '保存砖墙/剪力墙相交的元素
            Dim colInterGirder As Microsoft.VisualBasic.Collection = Nothing '保存梁相交的元素
            Dim colInterBoard As Microsoft.VisualBasic.Collection = Nothing
            Dim colInterMCD As Microsoft.VisualBasic.Collection = Nothing
            Dim collInterLJY As Microsoft.VisualBasic.Collection = Nothing
            Dim collInterLJY2 As Microsoft.VisualBasic.Collection = Nothing
            Dim collInterLJYAll As Microsoft.VisualBasic.Collection = Nothing
            Dim collInterBJY As Microsoft.VisualBasic.Collection = Nothing
            Dim collInterLJYBJY As Microsoft.VisualBasic.Collection = Nothing
            Dim collInterBJY2 As Microsoft.VisualBasic.Collection = Nothing
            Dim collInterOther As Microsoft.VisualBasic.Collection = Nothing
            Dim isCalcReal As Boolean = False '是否计算木构件
            If arrRule.Contains(ElementManager.GetString("wallKPoleType")) Then
                colKPole2 = colKPole
            End If
            If arrRule.Contains(ElementManager.GetString("wallQPoleType")) Then
                collInterPole1 = colQPole
            End If
            If arrRule.Contains(ElementManager.GetString("wallKQPoleType")) Then
                collInterPole2 = colGPole
            End If
            Call AddTwoCollection(colKPole2, collInterPole1, collInterPole)
            Call AddTwoCollection(collInterPole, collInterPole2, collInterPole3)

            If arrRule.Contains(ElementManager.GetString("wallTType")) Then
                colInterTWall = colTwall
            End If
            If arrRule.Contains(ElementManager.GetString("wallQType")) Then
                colInterQWall = colQwall
            End If
            Call AddTwoCollection(colInterTWall, colInterQWall, colInterWall)
            '2013/9/26 与构件相交的梁集合（包括矩形梁，三角过梁）
            If arrRule.Contains(ElementManager.GetString("wallLType")) Then
                colInterGirder = colGirder
            End If
            '楼板集合
            If arrRule.Contains(ElementManager.GetString("wallBType")) Then
                colInterBoard = colFloor
            End If
            If arrRule.Contains(ElementManager.GetString("wallPoleNoSyncType")) Then
                '允许构造柱不随砖墙的高度发生变化
                '2014/1/10 存在一种情况，如果结构柱下的砖墙一旦设置不随砖墙变化，那么对应的构造柱需要向下计算
                isCalcReal = True
            End If
            If arrRule.Contains(ElementManager.GetString("wallMCDType")) Then
                colInterMCD = colMCD
            End If
            If arrRule.Contains(ElementManager.GetString("wallHeightRegionType")) Then
                isCalHeigthRegion = True
            End If
            If arrRule.Contains(ElementManager.GetString("wallQLType")) Then
                collInterLJY = colQL
            End If
            If arrRule.Contains(ElementManager.GetString("wallFLType")) Then
                collInterLJY2 = colFL
            End If
            If arrRule.Contains(ElementManager.GetString("wallGLType")) Then
                collInterBJY = colGL
            End If
            If arrRule.Contains(ElementManager.GetString("wallCTType")) Then
                collInterBJY2 = colCT
            End If
            Call AddTwoCollection(collInterLJY, collInterLJY2, collInterLJYAll)
            Call AddTwoCollection(collInterLJYAll, collInterBJY, collInterLJYBJY)
            Call AddTwoCollection(collInterLJYBJY, collInterBJY2, collInterOther)
            ' With the height-region rule the formula from GetBXCDPoleWallGswLen goes to
            ' poleFormula, otherwise to poleFormulaGZZ, while the value goes to poleResult in both
            ' cases.
            If TypeOf curEle Is Wall Then
                If isCalHeigthRegion Then
                    poleResult = GetBXCDPoleWallGswLen(curEle, isCalcReal, colPole, colTwall, CurGraphy, colInterGirder, colInterBoard, colQwall, colInterMCD, poleFormula, colHoleCurves, colDeductions)
                Else
                    poleResult = GetBXCDPoleWallGswLen(curEle, isCalcReal, colKQPole, colTwall, CurGraphy, colInterGirder, colInterBoard, colQwall, colInterMCD, poleFormulaGZZ, colHoleCurves, colDeductions)
                End If
            Else
                ' Non-wall elements call GetPoleWallGswHeightNEW with True as the third argument,
                ' and the formula output is split between poleFormula and poleFormulaGZZ in the
                ' same way.
                If isCalHeigthRegion Then
                    poleResult = GetPoleWallGswHeightNEW(curEle, colWallSideFace, True, colPole, colTwall, colInterGirder, colInterBoard, colInterMCD, poleFormula, colHoleCurves, colDeductions)
                Else
                    poleResult = GetPoleWallGswHeightNEW(curEle, colWallSideFace, True, colKQPole, colTwall, colInterGirder, colInterBoard, colInterMCD, poleFormulaGZZ, colHoleCurves, colDeductions)
                End If
            End If

            ' Passes False then True for the two flags after the faces, the reverse of
            ' CalcQWallGSW1's isCalcBottom then False, and shares the hole curves and deductions
            ' the pole routine received.
            girderResult = GetGirderGSWLLenNEW(curEle, colWallSideFace, False, True, isCalcReal, colGirder, colFloor, collInterLJY, collInterLJY2, collInterBJY, collInterBJY2, CurGraphy, colInterMCD, collInterPole3, colInterWall, girderFormula, colHoleCurves, colDeductions, countItem)
        End If
        ' Runs whether or not arrRule had entries, so an empty rule list still yields a check on
        ' empty collections.
        GetDedectionsCheckContent(colHoleCurves, colDeductions, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
End Class
