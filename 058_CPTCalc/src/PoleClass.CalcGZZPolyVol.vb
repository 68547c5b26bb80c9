' Computes a column's net volume and a matching formula string for one calculation item, and
' writes both into curCalcResult. It first walks the rule list and, for each rule entry present,
' stores the elements of that kind in a PoleVolInterElem object, noting whether any of them calls
' for the solid-based route. That route, also forced by isGenericModel, asks GetPoleSubVol for one
' volume per element kind and subtracts them all from area times height. Otherwise
' GetGZZWallVolume and GetPoleBoardAverPly return deductions and a slab thickness, and the
' thickness is taken off the height first. Either way, the detail entries gathered along the way
' go to GetDedectionsCheckContent last.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Runtime.InteropServices
Imports System.Math
Imports CptLib
Imports CptLib.Method
Imports CptLib.CptExtend
Imports CptLib.CptExtend.ExtendCode
Imports System.Data.SqlClient
Imports CadLib
Imports CADGZZClass = CptLib.CADGZZClass
Imports System.Windows.Forms
Imports System.Windows
Imports SqlDB.SqlData
Imports ElevationLib
Imports ComponentLib
Imports CPTCalc.SuperEEAdaptiveSet
Imports DevExpress.Utils.Drawing
Imports Autodesk.Revit.DB.Mechanical
Imports System.Linq
Imports System.Data.SqlServerCe
Imports DevExpress.XtraEditors
Imports ProjectXmlAndImge.ElevationIniInfo
Imports System.CodeDom
Imports SqlDB
Imports System.Data.SQLite

Partial Public Class PoleClass
    Inherits BaseGraphy
    '柱模
    '柱垫
    '圆柱体
    '圆柱体罗
    '圆柱体球
    '椭圆柱体
    '圆八边体
    '圆增加体
    '圆柱减体
    '圆柱螺体

    ''' <summary>
    ''' 计算柱体积
    ''' </summary>
    ''' <param name="elem">待计算柱子</param>
    ''' <param name="cursolid">柱子的总实体</param>
    ''' <param name="area">柱子总面积</param>
    ''' <param name="zcHeight">柱子高度</param>
    ''' <param name="arrRule">运算规则</param>
    Private Sub CalcGZZPolyVol(ByVal elem As Element, _
                               ByVal cursolid As Solid, _
                               ByVal area As Double, _
                               ByVal zcHeight As Double, _
                               ByVal arrRule As ArrayList, _
                               ByVal curXGAreaObj As GraphicsBlock, _
                               ByRef curCalcResult As CalcResult, _
                               ByVal countItem As String)

        ' Holds, per element kind, the collection this column is checked against; a member whose
        ' rule entry is absent is never assigned here and reaches the helpers as the object left
        ' it.
        Dim poleVolInters As New PoleVolInterElem
        ' 柱子的项目数与对应的计算规则不符
        '如果计算规则中包含柱模、柱垫、文本框、门垛、直接变长物体、阶形柱时，需要再判断
        Dim isNeedRecalc As Boolean = False
        ' Only the planar path fills and reads this value, through GetGZZWallVolume; the solid
        ' path neither sets nor uses it.
        Dim bzrp_vol As Double

        '近似实体的柱模、柱垫、阶形柱、翻梁、翻板实体，如果与不需要进行柱模运算的柱子相交，需要重新按照精细计算柱体积
        Dim isNeedRecalcWithClipDisk As Boolean = False

        ' Shared by both paths: the helpers receive it for their check entries, and
        ' GetDedectionsCheckContent reads it at the end, so it must exist before either path runs.
        Dim colwallDetail As Collection = New Collection '用于生成检查明细
        ' With no rules (Nothing or empty) nothing is collected and isNeedRecalc stays False, so
        ' the planar path runs, unless isGenericModel is set, with every collection in
        ' poleVolInters unassigned.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            ' 柱模
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10960)) Then
                ' Filtering works on the class-level curEle and colZM, not on the elem parameter;
                ' only a non-empty filtered result switches the column to the solid path.
                poleVolInters.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If poleVolInters.colInterZM IsNot Nothing AndAlso poleVolInters.colInterZM.Count > 0 Then
                    ' 可能新增了柱模的数量
                    isNeedRecalc = True
                End If
            End If
            ' 柱垫
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7636)) Then
                ' Same pattern as above: filter against curEle, store the result, and switch paths
                ' only when at least one element comes back.
                poleVolInters.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If poleVolInters.colInterZD IsNot Nothing AndAlso poleVolInters.colInterZD.Count > 0 Then
                    ' 可能新增了柱垫的数量
                    isNeedRecalc = True
                End If
            End If
            ' 模形柱 直接变长物体项
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7518)) Then
                poleVolInters.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If poleVolInters.colInterMTJ IsNot Nothing AndAlso poleVolInters.colInterMTJ.Count > 0 Then
                    isNeedRecalc = True
                End If
            End If
            ' 门垛
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7532)) OrElse arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7556)) Then
                ' Either of two rule entries enables this check, and both lead to the same
                ' filtered collection and the same path switch.
                poleVolInters.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If poleVolInters.colInterDLJC IsNot Nothing AndAlso poleVolInters.colInterDLJC.Count > 0 Then
                    ' 可能插入了门垛
                    isNeedRecalc = True
                End If
            End If
            ' 孔
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7614)) Then
                poleVolInters.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If poleVolInters.colInterJCL IsNot Nothing AndAlso poleVolInters.colInterJCL.Count > 0 Then
                    ' 可能新增了孔洞
                    isNeedRecalc = True
                End If
            End If
            ' 加数板
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7602)) Then
                poleVolInters.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                If poleVolInters.colInterJSJ IsNot Nothing AndAlso poleVolInters.colInterJSJ.Count > 0 Then
                    ' 可能新增了加数板
                    isNeedRecalc = True
                End If
            End If
            '如果与线性物体（线生物体、文本框）相交，则按照精细计算柱子体积
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7480)) OrElse arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7504)) Then
                ' As with the check above that is keyed by two entries, either entry runs one
                ' filter, and any hit sends the column to the solid path.
                poleVolInters.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                If poleVolInters.colInterTXJC IsNot Nothing AndAlso poleVolInters.colInterTXJC.Count > 0 Then
                    isNeedRecalc = True
                End If
            End If
            ' 扫脚线
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10946)) Then
                poleVolInters.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                If poleVolInters.colInterSBJC IsNot Nothing AndAlso poleVolInters.colInterSBJC.Count > 0 Then
                    isNeedRecalc = True
                End If
            End If
            ' Unlike the filtered kinds, this collection is stored whole, with no intersection
            ' filter, and it never changes the path by itself.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(28246)) OrElse arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(28266)) Then
                poleVolInters.colInterQL = colQl
            End If
            ' Walls are also stored unfiltered; they change the path only through the midline test
            ' below.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4660)) Then ' 墙
                poleVolInters.colInterTWall = colTwall
                ' A Nothing or empty wall collection skips the midline test and leaves the path
                ' choice as it was.
                If poleVolInters.colInterTWall IsNot Nothing AndAlso poleVolInters.colInterTWall.Count > 0 Then
                    '判断墙的中心线是否存在，如果不存在就需要考虑精细计算
                    For Each CurWall In colTwall
                        Dim CurWallObj As Element = CType(CurWall, Element)
                        If BaseGraphy.GetWallMidlineObj(CurWallObj) Is Nothing Then
                            isNeedRecalc = True
                        End If
                    Next
                End If
            End If
            ' 梁
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4702)) Then
                ' One rule entry supplies both the beam collection and the list for the second
                ' beam kind; neither affects the path choice.
                poleVolInters.colInterGirder = colGirder
                poleVolInters.listInterRFQGirder = colRFQGirder
            End If
            ' 板
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4678)) Then
                ' Slab and pad-layer collections are stored whole and only feed the deductions of
                ' whichever path runs.
                poleVolInters.colInterBoard = colFloor
            End If
            ' 模垫层
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4690)) Then
                poleVolInters.colInterMCD = colMCD
            End If
            '画笔项目------------------------------------------------------------------------------------------------------
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11030)) Then
                ' From here on the collections are stored whole; only the last three kinds below
                ' switch to the solid path, and only when non-empty.
                poleVolInters.colInterYZZ = colYZZ
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11042)) Then
                poleVolInters.colInterYZL = colYZL
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11054)) Then
                ' This rule and the next both target colInterYZQ, so when both entries are present
                ' the second copy goes into the same collection as the first.
                CopyCollection(colYZQ, poleVolInters.colInterYZQ)
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11066)) Then
                CopyCollection(colYZNEQ, poleVolInters.colInterYZQ)
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11082)) Then
                poleVolInters.colInterYZB = colYZB
            End If

            ' A non-empty collection for this rule or either of the next two forces the solid
            ' path, even though none of them is filtered against the column.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11094)) Then
                poleVolInters.colInterYZYTB = colYZYTB
                If poleVolInters.colInterYZYTB IsNot Nothing AndAlso poleVolInters.colInterYZYTB.Count > 0 Then
                    isNeedRecalc = True
                End If
            End If

            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11110)) Then
                poleVolInters.colInterYZKTB = colYZKTB
                If poleVolInters.colInterYZKTB IsNot Nothing AndAlso poleVolInters.colInterYZKTB.Count > 0 Then
                    isNeedRecalc = True
                End If
            End If

            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11126)) Then
                poleVolInters.colInterYZLT = colYZLT
                If poleVolInters.colInterYZLT IsNot Nothing AndAlso poleVolInters.colInterYZLT.Count > 0 Then
                    isNeedRecalc = True
                End If
            End If
        End If

        ' The solid path runs when any collected kind asked for it or the column is a generic
        ' model; the planar path covers every other case, including an empty rule list.
        If isNeedRecalc OrElse isGenericModel = True Then
            ' isNeedRecalcWithClipDisk reaches GetPoleSubVol as False, because no step above
            ' changes it.
            Dim subVolInfo As PoleVolInfo = GetPoleSubVol(cursolid, isNeedRecalcWithClipDisk, poleVolInters, colwallDetail, countItem)
            ' The text alternates a label from the string lookup with a value: area is divided by
            ' 1000 twice (mm² to m²), height once (mm to m) and each sub-volume three times (mm³
            ' to m³), each passed through CTDbl; a label must stay paired with the value that
            ' follows it.
            curCalcResult.formula =
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13502) _
                & CTDbl(area / 1000# / 1000#) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13424) _
                & CTDbl(height / 1000#) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(27744) _
                & CTDbl(subVolInfo.InterYZZVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11186) _
                & CTDbl(subVolInfo.InterYZLVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11202) _
                & CTDbl(subVolInfo.InterYZQVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11218) _
                & CTDbl(subVolInfo.InterYZNEQVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11256) _
                & CTDbl(subVolInfo.InterYZBVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11272) _
                & CTDbl(subVolInfo.InterYZYTBVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11292) _
                & CTDbl(subVolInfo.InterYZKTBVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11312) _
                & CTDbl(subVolInfo.InterYZLTVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11330) _
                & CTDbl(subVolInfo.InterXGVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7728) _
                & CTDbl(subVolInfo.InterZDVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11344) _
                & CTDbl(subVolInfo.InterZMVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7692) _
                & CTDbl(subVolInfo.InterMTJVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7754) _
                & CTDbl(subVolInfo.InterJSJVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7710) _
                & CTDbl(subVolInfo.InterDLJCVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7770) _
                & CTDbl(subVolInfo.InterJCLVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7786) _
                & CTDbl(subVolInfo.InterTXJCVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11238) _
                & CTDbl(subVolInfo.InterSBJCVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5534) _
                & CTDbl(subVolInfo.InterTWallVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7834) _
                & CTDbl(subVolInfo.InterGirderVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(27762) _
                & CTDbl(subVolInfo.InterRFQGirderVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7860) _
                & CTDbl(subVolInfo.InterBoardVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13524) _
                & CTDbl(subVolInfo.InterMCDVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13540) _
                & CTDbl(subVolInfo.InterQLVol / 1000 / 1000 / 1000)
            ' Here height is the class-level value, not zcHeight. The gross prism minus every
            ' sub-volume, all in m³: area 160,000 mm² by height 3,000 mm gives 0.48 m³;
            ' sub-volumes summing to 40,000,000 mm³ leave 0.48 − 0.04 = 0.44 m³. A new kind must
            ' be added both to this sum and to the formula text above.
            curCalcResult.result = (area * height / 1000# / 1000# / 1000# _
                                 - (subVolInfo.InterYZZVol + subVolInfo.InterYZLVol + subVolInfo.InterYZQVol + subVolInfo.InterYZNEQVol + subVolInfo.InterYZBVol +
                                   subVolInfo.InterYZYTBVol + subVolInfo.InterYZKTBVol + subVolInfo.InterYZLTVol + subVolInfo.InterXGVol + subVolInfo.InterZDVol + subVolInfo.InterZMVol + subVolInfo.InterTWallVol +
                                   subVolInfo.InterGirderVol + subVolInfo.InterRFQGirderVol + subVolInfo.InterBoardVol + subVolInfo.InterMCDVol + subVolInfo.InterJSJVol + subVolInfo.InterQLVol + subVolInfo.InterMTJVol + subVolInfo.InterDLJCVol + subVolInfo.InterJCLVol + subVolInfo.InterTXJCVol + subVolInfo.InterSBJCVol) / 1000 / 1000 / 1000)

        Else
            '如果柱子计算不需要与其它构件相交，则进行以下操作
            Dim outHoleNode As List(Of CptLib.OverObjClass) = Nothing
            ' These start at zero, so a deduction the helpers leave untouched drops out of both
            ' the formula and the result.
            Dim zdvol As Double = 0
            Dim yzzvol As Double = 0
            Dim gzzvol As Double = 0
            ' 柱圈
            Dim cqVol As Double = 0
            Dim txjcVol As Double = 0
            ' outHoleNode enters as Nothing and is passed on to GetPoleBoardAverPly next, so
            ' whatever this call leaves in it reaches the slab calculation; keep the two calls in
            ' this order. The locals after CGCondition are read afterwards as deductions.
            GetGZZWallVolume(curEle,
                          CurGraphy,
                          poleVolInters.colInterYZZ,
                          poleVolInters.colInterYZL,
                          poleVolInters.colInterYZQ,
                          poleVolInters.colInterTWall,
                          False,
                          CGCondition,
                          outHoleNode,
                          gzzvol,
                          zdvol,
                          yzzvol,
                          txjcVol,
                          colwallDetail, bzrp_vol, poleVolInters.colInterYZB, cqVol)
            Dim mcdVol As Double = 0
            Dim bzplyvol As Double = 0 ' 板块投影厚度
            Dim bzARVol As Double = 0
            Dim bzvol As Double = 0
            ' bzNeedMinus only chooses between the two formula texts below; the numeric result is
            ' computed the same way in both cases.
            Dim bzNeedMinus As Boolean = False
            Dim bzCapArea As Double = 0 ' 板的顶面面积
            Dim bzDifVol As Double = 0 '板的差异体积
            ' The return value is the slab's average thickness in mm, and it is subtracted
            ' from the height below. The ByRef arguments receive the slab, cap, difference and
            ' pad volumes. This call takes the slab and beam collections kept above, which are
            ' set only when the slab or beam rules are present.
            Dim bzDb As Double = GetPoleBoardAverPly(curEle,
                                                CurGraphy,
                                                poleVolInters.colInterBoard,
                                                poleVolInters.colInterGirder,
                                                poleVolInters.listInterRFQGirder,
                                                outHoleNode,
                                                False,
                                                CGCondition,
                                                bzplyvol,
                                                bzARVol,
                                                bzvol,
                                                mcdVol,
                                                bzNeedMinus,
                                                colwallDetail,
                                                poleVolInters.colInterQL, bzDifVol, poleVolInters.colInterMCD, bzCapArea)
            ' The two branches build identical text except for the label that follows the height
            ' value; bzDb, the slab thickness returned above, appears in both.
            If bzNeedMinus Then '如果柱子中扣了板的非投影信息，则阶形柱的计算公式要加上柱垫、柱模的体积计算文本
                curCalcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8356) _
              & CTDbl(area / 1000# / 1000#) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13616) _
              & CTDbl(height / 1000#) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14972) _
              & CTDbl(bzDb / 1000#) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23004) _
              & CTDbl(gzzvol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23026) _
              & CTDbl(zdvol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23046) _
              & CTDbl(yzzvol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23066) _
              & CTDbl(cqVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23090) _
              & CTDbl(bzrp_vol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14182) _
              & CTDbl(txjcVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(27762) _
              & CTDbl(bzvol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(28318) _
              & CTDbl(bzDifVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(28336) _
              & CTDbl(bzCapArea / 1000 / 1000 / 1000)
            Else
                curCalcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8356) _
              & CTDbl(area / 1000# / 1000#) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13616) _
              & CTDbl(height / 1000#) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5504) _
              & CTDbl(bzDb / 1000#) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23004) _
              & CTDbl(gzzvol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23026) _
              & CTDbl(zdvol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23046) _
              & CTDbl(yzzvol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23066) _
              & CTDbl(cqVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23090) _
              & CTDbl(bzrp_vol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14182) _
              & CTDbl(txjcVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(27762) _
              & CTDbl(bzvol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(28318) _
              & CTDbl(bzDifVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(28336) _
              & CTDbl(bzCapArea / 1000 / 1000 / 1000)
            End If

            ' The slab thickness comes off the height before multiplying, then the other
            ' deductions are subtracted. Example: area 160,000 mm², height 3,000 mm and bzDb 120
            ' mm give 160,000 × 2,880 = 460,800,000 mm³; with gzzvol 20,000,000 and the rest zero,
            ' the result is 440,800,000 / 10⁹ = 0.4408 m³. bzCapArea is subtracted in the same sum
            ' as the volumes.
            curCalcResult.result = (area * (height - bzDb) _
                                 - gzzvol - zdvol - cqVol - bzrp_vol - yzzvol - txjcVol - bzvol - bzDifVol - bzCapArea) / 1000 / 1000 / 1000
        End If
        ' Runs after either path, once curCalcResult holds its formula and result, so the check
        ' content is built from the detail entries the chosen path added to colwallDetail.
        GetDedectionsCheckContent(curEle, colwallDetail, ElevationLib.MemoryProperDataClass.CurType, countItem, curCalcResult)
    End Sub
End Class
