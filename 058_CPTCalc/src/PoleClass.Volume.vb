' Computes the concrete volume of one pole-type component for one calculation item and writes the
' formula text, the numeric result, the remark and the characteristic into calcResult. The method
' first fixes the effective height. It then uses the rule keys in arrRule to choose which
' neighbouring element collections take part in deductions. Finally it takes one of several
' routes: area times height; the clipped Revit solid minus intersected volumes; area times height
' minus intersected volumes; or area times height minus the outputs of the wall and board helpers.
' A split mode hands the whole job to CalcKJZSplitCGVol. Many inputs (curEle, upheight,
' zcDownHeight, CGCondition, ZJCCondition, the col* collections) are not declared in the method,
' so that outside state must be ready before the call.
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CadLib.CADCommon
Imports CadLib.ShapeCompute.ComputeVector
Imports ComponentProper.DocumentFormat.OpenXml.Drawing.Diagrams
Imports CptLib
Imports CptLib.AddfloorDIC
Imports ComponentProper
Imports CptLib.OverObjClass
Imports ElevationLib
Imports ElevationLib.MemoryProperDataClass
Imports RevitLib

Partial Public Class PoleClass

    Inherits BaseGraphy
#Region "私有字段"
#End Region
    ''' <summary>
    ''' 根据布尔运算后的实体计算砼构件各个部分的体积
    ''' </summary>
    ''' <param name="elem">砼构件运算体实体</param>
    Private Sub CalcKJZPolyCGVol(elem As Element, cursolid As Solid, area As Double, zcHeight As Double,
                                 arrRule As ArrayList, CGVolMethod As CalcMethod, CGAddFloorMethod As CalcMethod,
                                 CGSplitMethod As CalcMethod, curXGAreaObj As CadLib.GraphicsBlock,
                                 thickestBoardPly As Double,
                                 ByRef calcResult As CalcResult, countItem As String, characteristic As String)
        ' Effective height in millimetres, used by the area-times-height formulas below. For
        ' example, upheight 3000 and zcDownHeight 0 give 3000.
        Dim Upheight1 As Integer = upheight - zcDownHeight
        ' When IsHaveCTDownPiller reports a match, the plain difference is replaced by
        ' tempDownHeight minus tempAcDwonH, as filled in by GetPoleAbsoluteUDHeight. Both values
        ' start at 0, so if the helper leaves them untouched the height becomes 0.
        If (IsHaveCTDownPiller(m_doc, m_app, curEle)) Then
            Dim tempDownHeight As Integer = 0
            Dim tempAcDwonH As Integer = 0
            Call MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, curEle, tempDownHeight, tempAcDwonH)
            Upheight1 = tempDownHeight - tempAcDwonH
        End If
        ' Gates the whole computation: when CGVolMethod.mode equals this looked-up value, nothing
        ' is written to calcResult and GetDedectionsCheckContent is not called.
        If CGVolMethod.mode <> btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11608) Then '线段+高度
            ' CGCondition and ZJCCondition are passed here with zcHeight, and every later branch
            ' reads them: as the cut height, as the height subtracted from formulas, and as the
            ' add-floor switch.
            GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, zcHeight, CGCondition, ZJCCondition)
            ' Collects, per rule key, the neighbouring elements whose volumes GetPoleSubVol,
            ' GetPoleWallVolume and GetPoleBoardAverPly may deduct. Any collection left unset is
            ' passed on as its default value.
            Dim curInterElem As New PoleVolInterElem
            ' Stays Nothing unless the rule list carries the key handled first below. In that case
            ' basearea further down remains 0.
            Dim ResultGraphy As CadLib.GraphicsBlock = Nothing
            Dim basearea As Double = 0 'xg在剪体时，截面面积不需要扣除xg,需要加上
            Dim hasXGIntef As Boolean = False '是否需要执行布尔运算减去其它构件体积
            ' Marks that the rule list contained that same first key. Only GetPoleSubVol and
            ' CalcKJZSplitCGVol receive this flag.
            Dim bln_RuleXG As Boolean = False
            ' Height subtracted in the all-floors formula. It stays 0 unless the board rule key is
            ' present.
            Dim Bm_qh As Double = 0
            Dim spacecg As Double = 0
            Dim haveSpace As Boolean = False
            ' Receives entries from the deduction helpers and is handed to
            ' GetDedectionsCheckContent at the end. On paths where no helper runs, it reaches that
            ' call empty.
            Dim deductItems As New Collection
            ' When the mode matches, no height is subtracted (spacecg 0) and haveSpace tells the
            ' wall and board helpers to ignore CGCondition. Otherwise CGCondition becomes both the
            ' subtracted height and the helpers' cut height.
            If (CGVolMethod.mode = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7304)) Then '高度或1.3m
                spacecg = 0
                haveSpace = False
            Else
                spacecg = CGCondition
                haveSpace = True
            End If
            '自动寻找相交物体以扣除体积，并且add 计算规则的过滤
            If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
                ' Each rule key below is tested independently, so several can apply at once. A key
                ' missing from arrRule leaves its collection unset and adds no deduction.
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10970)) Then '线管
                    bln_RuleXG = True
                    ResultGraphy = curXGAreaObj
                    ' Keeps only those linear elements that FilterIntersectElement reports against
                    ' curEle, and remembers curXGAreaObj as the cross-section area to subtract in
                    ' the area-based route.
                    curInterElem.colInterXG = FilterIntersectElement(curEle, colXG, True)
                    ' With isNotStanderXG false, hasXGIntef is set only if at least one
                    ' intersecting element was found. With it true, hasXGIntef is set regardless
                    ' of intersection.
                    If Not isNotStanderXG Then '如果含有标准线管则该elem必须与线管相交，否则直接过滤
                        If Not curInterElem.colInterXG Is Nothing AndAlso curInterElem.colInterXG.Count > 0 Then
                            hasXGIntef = True
                        End If
                    Else
                        hasXGIntef = True
                    End If
                End If
                ' This and the following filtered rules set hasXGIntef only when their filtered
                ' collection is non-empty. That in turn steers the face route toward solid-based
                ' deductions.
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10960)) Then
                    curInterElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                    If curInterElem.colInterZM IsNot Nothing AndAlso curInterElem.colInterZM.Count > 0 Then
                        hasXGIntef = True
                    End If
                End If
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7636)) Then '非实体规则:砖垛
                    curInterElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                    If curInterElem.colInterZD IsNot Nothing AndAlso curInterElem.colInterZD.Count > 0 Then
                        hasXGIntef = True
                    End If
                End If
                ' The board rule passes every floor without filtering and does not set hasXGIntef.
                ' Its second effect is feeding thickestBoardPly into Bm_qh for the all-floors
                ' formula.
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4678)) Then '板
                    curInterElem.colInterBoard = colFloor
                    Bm_qh = thickestBoardPly
                End If
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7518)) Then '脚手架
                    curInterElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                    If curInterElem.colInterMTJ IsNot Nothing AndAlso curInterElem.colInterMTJ.Count > 0 Then
                        hasXGIntef = True
                    End If
                End If
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7532)) OrElse arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7556)) Then '吊顶构件
                    curInterElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                    If curInterElem.colInterDLJC IsNot Nothing AndAlso curInterElem.colInterDLJC.Count > 0 Then
                        hasXGIntef = True
                    End If
                End If
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7602)) Then '计算结果集
                    curInterElem.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                    If curInterElem.colInterJSJ IsNot Nothing AndAlso curInterElem.colInterJSJ.Count > 0 Then
                        hasXGIntef = True
                    End If
                End If
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7614)) Then '基础梁
                    curInterElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                    If curInterElem.colInterJCL IsNot Nothing AndAlso curInterElem.colInterJCL.Count > 0 Then
                        hasXGIntef = True
                    End If
                End If
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7480)) OrElse arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7504)) Then '条形基础
                    curInterElem.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                    If curInterElem.colInterTXJC IsNot Nothing AndAlso curInterElem.colInterTXJC.Count > 0 Then
                        hasXGIntef = True
                    End If
                End If
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10946)) Then
                    curInterElem.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                    If curInterElem.colInterSBJC IsNot Nothing AndAlso curInterElem.colInterSBJC.Count > 0 Then
                        hasXGIntef = True
                    End If
                End If
                ' Pole-type collections from here down are assigned whole, without
                ' FilterIntersectElement, so the later helpers receive every element in them.
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4652)) Then '柱
                    curInterElem.colInterPole = colKQPole1
                End If
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11030)) Then '圆柱 
                    curInterElem.colInterYZZ = colYZZ
                End If
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11042)) Then '方柱
                    curInterElem.colInterYZL = colYZL
                End If
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11054)) Then '弧形柱
                    ' Both this rule and the next one pass their source collection to
                    ' CopyCollection with the same target, colInterYZQ. Neither sets hasXGIntef.
                    CopyCollection(colYZQ, curInterElem.colInterYZQ)
                End If
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11066)) Then '扭曲型柱
                    CopyCollection(colYZNEQ, curInterElem.colInterYZQ)
                End If
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11082)) Then '变形柱
                    curInterElem.colInterYZB = colYZB
                End If
                ' Unlike the other unfiltered pole collections, these last three rules set
                ' hasXGIntef whenever the assigned collection holds any element.
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11094)) Then '异形梯柱
                    curInterElem.colInterYZYTB = colYZYTB
                    If curInterElem.colInterYZYTB IsNot Nothing AndAlso curInterElem.colInterYZYTB.Count > 0 Then
                        hasXGIntef = True
                    End If
                End If
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11110)) Then '空腔梯柱
                    curInterElem.colInterYZKTB = colYZKTB
                    If curInterElem.colInterYZKTB IsNot Nothing AndAlso curInterElem.colInterYZKTB.Count > 0 Then
                        hasXGIntef = True
                    End If
                End If
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11126)) Then '拉梯柱
                    curInterElem.colInterYZLT = colYZLT
                    If curInterElem.colInterYZLT IsNot Nothing AndAlso curInterElem.colInterYZLT.Count > 0 Then
                        hasXGIntef = True
                    End If
                End If
            End If
            ' Floor count for add-floor handling. It stays 0 unless GetAddfloor changes it.
            Dim intFloor As Integer = 0
            ' Rule-name branch: the volume is plain area times height minus Bm_qh. No solid or
            ' intersection work is done, and deductItems stays empty.
            If curCalcRuleName.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(27938)) Then '房钢建筑
                '如果"高/面积"个数不为0
                '加计计算=开始高度（标高+标准层层高，如果标准层层高设置为0，则为标高+负一层层高）
                '层数=（加计结束高度-加计开始高度）/标准层层高
                '加计计算=加计计算(面积乘以箍高)乘以层数
                If zcHeight > 0 AndAlso ZJCCondition > 0 Then
                    ' Called only when both zcHeight and ZJCCondition are positive. The text
                    ' GetAddfloor returns is appended to the remark, and intFloor is embedded in
                    ' the characteristic.
                    calcResult.remark += GetAddfloor(zcHeight, CGCondition, ZJCCondition, CGAddFloorMethod.mode, intFloor) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                    calcResult.characteristic = characteristic & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11392) & intFloor & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4646)
                End If
                ' The formula shows area divided by 1000 twice and heights divided by 1000 once,
                ' so area is in square millimetres and heights in millimetres.
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8356) + CTDbl(area / 1000 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13616) + CTDbl(Upheight1 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5504) + CTDbl(Bm_qh / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)
                ' For example, area 160000 mm², Upheight1 3000 and Bm_qh 120 give 160000 × 2880 /
                ' 10^9 = 0.4608 m³.
                calcResult.result = area * (Upheight1 - Bm_qh) / 1000 / 1000 / 1000
                ' Multiplies by the floor count. If GetAddfloor was skipped above, intFloor is
                ' still 0 here and the result becomes 0.
                If CGSplitMethod.mode = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7274) Then
                    calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8052) + calcResult.formula + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11406) + CStr(intFloor)
                    calcResult.result *= intFloor
                End If
                GetDedectionsCheckContent(curEle, deductItems, MemoryProperDataClass.CurType, countItem, calcResult)
            Else
                ' Split mode delegates to CalcKJZSplitCGVol with the gathered intersections and
                ' returns at once. The final GetDedectionsCheckContent call is therefore not
                ' reached on this path.
                If CGVolMethod.mode = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15552) Then '拆分计算
                    CalcKJZSplitCGVol(elem, cursolid, zcHeight, hasXGIntef, bln_RuleXG, curInterElem, CGVolMethod, CGAddFloorMethod, CGSplitMethod, ResultGraphy, calcResult, countItem, characteristic)
                    Exit Sub
                End If
                ' When zcHeight does not exceed CGCondition, no formula or result is written, and
                ' only the final GetDedectionsCheckContent call runs.
                If zcHeight > CGCondition Then
                    ' The IsUD result picks the route. False takes the solid route, which uses the
                    ' Revit solid's own volume. True takes the face route below.
                    If IsUD(m_doc, curEle, CurGraphy) = False Then
                        If ZJCCondition > 0 Then
                            calcResult.remark += GetAddfloor(zcHeight, CGCondition, ZJCCondition, CGAddFloorMethod.mode, intFloor) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                            calcResult.characteristic = characteristic & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11392) & intFloor & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4646)
                        End If
                        Dim BasicSolid As Solid = cursolid
                        ' In this mode the solid is clipped at zcDownHeight + CGCondition.
                        ' CutWithHalfSpace keeps the part on the side the plane normal points to,
                        ' so with BasisZ only the part above that height is measured.
                        If CGVolMethod.mode = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7274) Then
                            ' The plane height is converted from millimetres to Revit internal
                            ' feet by dividing by 304.8. For example, zcDownHeight 0 and
                            ' CGCondition 3600 give a plane at about 11.811 ft.
                            Dim tmpPlane As Plane = RevitVersionClass.NewPlane(XYZ.BasisZ, New XYZ(0, 0, (zcDownHeight + CGCondition) / 304.8))
                            BasicSolid = Autodesk.Revit.DB.BooleanOperationsUtils.CutWithHalfSpace(cursolid, tmpPlane)
                        End If
                        ' Multiplying the volume by 304.8 three times turns cubic feet into cubic
                        ' millimetres, the unit of every intersected volume below.
                        Dim BSVolueVal As Double = BasicSolid.Volume * 304.8 * 304.8 * 304.8
                        '各种物体与砼构件相交的体积
                        Dim interVol As PoleVolInfo = GetPoleSubVol(BasicSolid, bln_RuleXG, curInterElem, deductItems, countItem)

                        ' Each label is followed by one intersected volume converted to cubic
                        ' metres. Any deduction type added to PoleVolInfo must be added both here
                        ' and in the sum below, or the displayed formula and the result will
                        ' disagree.
                        calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(28232) + CTDbl(BSVolueVal / 1000 / 1000 / 1000) +
                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(27744) + CTDbl(interVol.InterYZZVol / 1000 / 1000 / 1000) +
                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11186) + CTDbl(interVol.InterYZLVol / 1000 / 1000 / 1000) +
                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11202) + CTDbl(interVol.InterYZQVol / 1000 / 1000 / 1000) +
                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11218) + CTDbl(interVol.InterYZNEQVol / 1000 / 1000 / 1000) +
                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11256) + CTDbl(interVol.InterYZBVol / 1000 / 1000 / 1000) +
                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11272) + CTDbl(interVol.InterYZYTBVol / 1000 / 1000 / 1000) +
                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11292) + CTDbl(interVol.InterYZKTBVol / 1000 / 1000 / 1000) +
                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11312) + CTDbl(interVol.InterYZLTVol / 1000 / 1000 / 1000) +
                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11330) + CTDbl(interVol.InterXGVol / 1000 / 1000 / 1000) +
                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7692) + CTDbl(interVol.InterMTJVol / 1000 / 1000 / 1000) +
                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7710) + CTDbl(interVol.InterDLJCVol / 1000 / 1000 / 1000) +
                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7728) + CTDbl(interVol.InterZDVol / 1000 / 1000 / 1000) +
                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7754) + CTDbl(interVol.InterJSJVol / 1000 / 1000 / 1000) +
                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7770) + CTDbl(interVol.InterJCLVol / 1000 / 1000 / 1000) +
                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7786) + CTDbl(interVol.InterTXJCVol / 1000 / 1000 / 1000) +
                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11238) + CTDbl(interVol.InterSBJCVol / 1000 / 1000 / 1000) +
                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11344) + CTDbl(interVol.InterZMVol / 1000 / 1000 / 1000) +
                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7742) + CTDbl(interVol.InterPoleVol / 1000 / 1000 / 1000) +
                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5534) + CTDbl(interVol.InterTWallVol / 1000 / 1000 / 1000) +
                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7834) + CTDbl(interVol.InterGirderVol / 1000 / 1000 / 1000) +
                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(27762) + CTDbl(interVol.InterRFQGirderVol / 1000 / 1000 / 1000) +
                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7860) + CTDbl(interVol.InterBoardVol / 1000 / 1000 / 1000) +
                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13524) + CTDbl(interVol.InterMCDVol / 1000 / 1000 / 1000) +
                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13540) + CTDbl(interVol.InterQLVol / 1000 / 1000 / 1000)

                        ' Subtracts the sum of the 24 intersected volumes from the clipped solid
                        ' volume. Both are in cubic millimetres before the division by 1000 three
                        ' times. The order of terms differs from the formula, which does not
                        ' change the sum.
                        calcResult.result = BSVolueVal / 1000 / 1000 / 1000 -
                                (interVol.InterYZZVol +
                                     interVol.InterYZLVol +
                                     interVol.InterYZQVol +
                                     interVol.InterYZNEQVol +
                                     interVol.InterYZBVol +
                                     interVol.InterYZYTBVol +
                                     interVol.InterYZKTBVol +
                                     interVol.InterYZLTVol +
                                     interVol.InterXGVol +
                                     interVol.InterMTJVol +
                                     interVol.InterDLJCVol +
                                     interVol.InterZDVol +
                                     interVol.InterJSJVol +
                                     interVol.InterJCLVol +
                                     interVol.InterTXJCVol +
                                     interVol.InterSBJCVol +
                                     interVol.InterZMVol +
                                     interVol.InterPoleVol +
                                     interVol.InterTWallVol +
                                     interVol.InterGirderVol +
                                     interVol.InterBoardVol +
                                     interVol.InterMCDVol +
                                     interVol.InterRFQGirderVol +
                                     interVol.InterQLVol) / 1000 / 1000 / 1000
                    Else '柱面

                        ' Same add-floor handling as the solid route. It runs only when
                        ' ZJCCondition is positive, so otherwise intFloor stays 0.
                        If ZJCCondition > 0 Then
                            calcResult.remark += GetAddfloor(zcHeight, CGCondition, ZJCCondition, CGAddFloorMethod.mode, intFloor) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                            calcResult.characteristic = characteristic & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11392) & intFloor & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4646)
                        End If

                        ' Face route with intersections: used when any rule produced an
                        ' intersection flag, or when isGenericModel is set. Otherwise the
                        ' area-based helpers below are used.
                        If (hasXGIntef OrElse isGenericModel) Then

                            ' Here the clipped solid only bounds the intersected volumes. The base
                            ' volume comes from area times height instead of the solid.
                            Dim BasicSolid As Solid = cursolid
                            If CGVolMethod.mode = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7274) Then
                                Dim tmpPlane As Plane = RevitVersionClass.NewPlane(XYZ.BasisZ, New XYZ(0, 0, (zcDownHeight + CGCondition) / 304.8))
                                BasicSolid = Autodesk.Revit.DB.BooleanOperationsUtils.CutWithHalfSpace(cursolid, tmpPlane)
                            End If
                            '各种物体与砼构件相交的体积
                            Dim interVol As PoleVolInfo = GetPoleSubVol(BasicSolid, bln_RuleXG, curInterElem, deductItems, countItem)
                            ' Lists the area, the height and spacecg, then every intersected
                            ' volume, using the same labels as the solid route's formula.
                            calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8356) + CTDbl(area / 1000 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13616) + CTDbl(Upheight1 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4064) + CTDbl(spacecg / 1000) +
                            btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(27744) + CTDbl(interVol.InterYZZVol / 1000 / 1000 / 1000) +
                            btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11186) + CTDbl(interVol.InterYZLVol / 1000 / 1000 / 1000) +
                            btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11202) + CTDbl(interVol.InterYZQVol / 1000 / 1000 / 1000) +
                            btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11218) + CTDbl(interVol.InterYZNEQVol / 1000 / 1000 / 1000) +
                            btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11256) + CTDbl(interVol.InterYZBVol / 1000 / 1000 / 1000) +
                            btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11272) + CTDbl(interVol.InterYZYTBVol / 1000 / 1000 / 1000) +
                            btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11292) + CTDbl(interVol.InterYZKTBVol / 1000 / 1000 / 1000) +
                            btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11312) + CTDbl(interVol.InterYZLTVol / 1000 / 1000 / 1000) +
                            btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11330) + CTDbl(interVol.InterXGVol / 1000 / 1000 / 1000) +
                            btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7692) + CTDbl(interVol.InterMTJVol / 1000 / 1000 / 1000) +
                            btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7710) + CTDbl(interVol.InterDLJCVol / 1000 / 1000 / 1000) +
                            btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7728) + CTDbl(interVol.InterZDVol / 1000 / 1000 / 1000) +
                            btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7754) + CTDbl(interVol.InterJSJVol / 1000 / 1000 / 1000) +
                            btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7770) + CTDbl(interVol.InterJCLVol / 1000 / 1000 / 1000) +
                            btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7786) + CTDbl(interVol.InterTXJCVol / 1000 / 1000 / 1000) +
                            btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11238) + CTDbl(interVol.InterSBJCVol / 1000 / 1000 / 1000) +
                            btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11344) + CTDbl(interVol.InterZMVol / 1000 / 1000 / 1000) +
                            btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7742) + CTDbl(interVol.InterPoleVol / 1000 / 1000 / 1000) +
                            btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5534) + CTDbl(interVol.InterTWallVol / 1000 / 1000 / 1000) +
                            btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7834) + CTDbl(interVol.InterGirderVol / 1000 / 1000 / 1000) +
                            btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(27762) + CTDbl(interVol.InterRFQGirderVol / 1000 / 1000 / 1000) +
                            btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7860) + CTDbl(interVol.InterBoardVol / 1000 / 1000 / 1000) +
                            btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13524) + CTDbl(interVol.InterMCDVol / 1000 / 1000 / 1000) +
                            btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13540) + CTDbl(interVol.InterQLVol / 1000 / 1000 / 1000)


                            ' For example, area 160000 mm², Upheight1 4500 and spacecg 3600 give
                            ' 160000 × 900 / 10^9 = 0.144 m³, before the intersected volumes are
                            ' subtracted.
                            calcResult.result = area * (Upheight1 - spacecg) / 1000 / 1000 / 1000 -
                                (interVol.InterYZZVol +
                                 interVol.InterYZLVol +
                                 interVol.InterYZQVol +
                                 interVol.InterYZNEQVol +
                                 interVol.InterYZBVol +
                                 interVol.InterYZYTBVol +
                                 interVol.InterYZKTBVol +
                                 interVol.InterYZLTVol +
                                 interVol.InterXGVol +
                                 interVol.InterMTJVol +
                                 interVol.InterDLJCVol +
                                 interVol.InterZDVol +
                                 interVol.InterJSJVol +
                                 interVol.InterJCLVol +
                                 interVol.InterTXJCVol +
                                 interVol.InterSBJCVol +
                                 interVol.InterZMVol +
                                 interVol.InterPoleVol +
                                 interVol.InterTWallVol +
                                 interVol.InterGirderVol +
                                 interVol.InterBoardVol +
                                 interVol.InterMCDVol +
                                 interVol.InterRFQGirderVol +
                                 interVol.InterQLVol) / 1000 / 1000 / 1000
                        Else

                            ' Passed to both helpers below as extra cut graphics carrying curEle's
                            ' id and up and down heights. It stays empty when ResultGraphy is
                            ' Nothing.
                            Dim resultGraphyList As New List(Of OverObjClass)

                            If ResultGraphy IsNot Nothing Then
                                Dim obj As New OverObjClass
                                obj.obj = ResultGraphy
                                obj.upHeight = upheight
                                obj.downHeight = downHeight
                                obj.id = curEle.Id.IntegerValue
                                resultGraphyList.Add(obj)
                                ' Cross-section area of the remembered graphic, taken off the pole
                                ' area in the result. Without that graphic it stays 0.
                                basearea = ResultGraphy.CalcArea
                            End If
                            Dim poleWallVol As Double = 0.0
                            Dim WallVol As Double = 0.0
                            Dim YzybVol As Double = 0.0
                            Dim QtjyzVol As Double = 0.0
                            Dim brickVol As Double = 0
                            Dim quedaoArea As Double = 0
                            ' Fills the wall, pole-wall, YZYB, QTJYZ, brick and quedaoArea amounts
                            ' from the pole, wall and cylinder collections. haveSpace and
                            ' CGCondition limit the height considered.
                            GetPoleWallVolume(curEle,
                                                CurGraphy,
                                                curInterElem.colInterYZZ,
                                                curInterElem.colInterYZL,
                                                curInterElem.colInterYZQ,
                                                curInterElem.colInterPole,
                                                curInterElem.colInterTWall,
                                                haveSpace,
                                                CGCondition,
                                                resultGraphyList,
                                                poleWallVol,
                                                WallVol,
                                                YzybVol,
                                                quedaoArea,
                                                Nothing,
                                                deductItems,
                                                brickVol,
                                                curInterElem.colInterYZB, QtjyzVol)

                            Dim girderaver As Double = 0.0

                            Dim hasTopArea As Double = 0.0, notopTface As Double = 0.0, besidesArea As Double = 0.0

                            ' The returned value is subtracted from the height together with
                            ' spacecg. The other output values it fills are not used in this
                            ' method.
                            Dim boardAver As Double = GetPoleBoardAverPly(curEle, CurGraphy, curInterElem.colInterBoard, Nothing, Nothing, resultGraphyList, haveSpace, CGCondition, girderaver, hasTopArea, notopTface, besidesArea, deductItems)

                            ' Records the area, the subtracted graphic area, the height, the board
                            ' value, spacecg and each helper amount, in the units the result
                            ' formula uses.
                            calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13502) + CTDbl(area / 1000 / 1000) +
                                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11330) + CTDbl(basearea / 1000 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4914) + CTDbl(Upheight1 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5504) + CTDbl(boardAver / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4064) + CTDbl(spacecg / 1000) +
                                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23004) + CTDbl(poleWallVol / 1000 / 1000 / 1000) +
                                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23026) + CTDbl(WallVol / 1000 / 1000 / 1000) +
                                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23046) + CTDbl(YzybVol / 1000 / 1000 / 1000) +
                                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23066) + CTDbl(QtjyzVol / 1000 / 1000 / 1000) +
                                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23090) + CTDbl(brickVol / 1000 / 1000 / 1000) +
                                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14130) + CTDbl(quedaoArea / 1000 / 1000 / 1000)

                            ' For example, area 160000, basearea 10000, Upheight1 4500, boardAver
                            ' 120 and spacecg 3600 give 150000 × 780 = 117,000,000 mm³, which is
                            ' 0.117 m³ before the helper amounts are subtracted.
                            calcResult.result = ((area - basearea) * (Upheight1 - boardAver - spacecg) - poleWallVol - WallVol - brickVol - YzybVol - QtjyzVol - quedaoArea) / 1000 / 1000 / 1000
                        End If
                    End If
                    ' Applies to all three routes above. The result is multiplied by intFloor, so
                    ' with no add-floor count it becomes 0.
                    If CGSplitMethod.mode = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7274) Then
                        calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8052) + calcResult.formula + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11406) + CStr(intFloor)
                        calcResult.result *= intFloor
                    End If
                End If
                ' Runs for every path inside the gate except split mode, and receives whatever
                ' deductItems the helpers filled.
                GetDedectionsCheckContent(curEle, deductItems, MemoryProperDataClass.CurType, countItem, calcResult)
            End If
        End If
    End Sub


End Class
