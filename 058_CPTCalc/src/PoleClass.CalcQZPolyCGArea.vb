' Computes an area quantity for the current column element and writes the formula text and numeric
' result into calcResult, with the remark and characteristic text as side outputs. If the rule
' name lacks "区域法" and PubModule.CGCondition is zero, it only records deduction check content and
' returns. Otherwise, when zcHeight exceeds CGCondition and the mode is not "不扣除", each rule name
' in arrRule selects which class-level element collections go into one PoleAreaInterElem.
' CGAreaMethod.mode then picks one of four paths: delegate to CalcKJZSplitCGArea, sum sloped faces
' of the solid, take length times height minus solid intersections, or take length times height
' minus measured overlaps. Any path that does not exit early ends with GetDedectionsCheckContent
' on curFaceArr.
Imports System.Windows.Controls
Imports Autodesk.Revit
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports System.Math
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.UI.Events
Imports CPTCalc.PubModule

Partial Public Class PoleClass : Inherits BaseGraphy


#Region "变量声明"

    ''' <summary>
    ''' The % suffix makes these Integer fields, so heights held here are whole millimetres;
    ''' upheight minus zcDownHeight gives the default height span used below.
    ''' </summary>
    Dim upheight% '顶标高
    ''' <summary>
    ''' Bottom height in millimetres, used in the default span and as the base of the horizontal cut
    ''' plane in the "从上往下" mode.
    ''' </summary>
    Dim zcDownHeight%
    ''' <summary>
    ''' Inside CalcQZPolyCGArea the parameter of the same name hides this field, so that method
    ''' reads only the parameter.
    ''' </summary>
    Dim zcUpHeight%


#End Region

    ''' <summary>
    ''' 计算区域法柱抹灰面积
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="cursolid"></param>
    ''' <param name="len"></param>
    ''' <param name="zcHeight"></param>
    ''' <param name="zcUpHeight"></param>
    ''' <param name="arrRule"></param>
    ''' <remarks></remarks>
    Private Sub CalcQZPolyCGArea(elem As Element, cursolid As Solid, curFaceArr As FaceArray, len As Double,
                                 zcHeight As Double, zcUpHeight As Double, arrRule As ArrayList,
                                 CGAreaMethod As CptLib.CalcMethod, CGAddFloorMethod As CptLib.CalcMethod,
                                 CGSplitMethod As CptLib.CalcMethod, mbGirderCondition As Double,
                                 colLJYParam As Collection,
                                 ByRef calcResult As CptLib.CalcResult, countItem As String, characteristic As String)
        ' Collects, per category, the elements the selected rules ask to deduct; a category whose
        ' rule is absent from arrRule keeps whatever PoleAreaInterElem starts with.
        Dim allIntersectElement As New PoleAreaInterElem
        ' These stay unassigned unless their rule is present, and are handed to AddTwoCollection
        ' either way.
        Dim colInterKPole, colInterQPole, colInterGPole As Collection
        ' Set to True when any of the filtered categories, or a prefab stair category, is
        ' non-empty; it picks the solid-intersection branch below and is forwarded to
        ' CalcKJZSplitCGArea.
        Dim hasKZBase As Boolean = False    '关联扣增基体
        ' Filled by merging the girder and foundation beam collections, then used by the overlap
        ' branch and by CalcKJZSplitCGArea.
        Dim colInterGirderLoc As Collection = Nothing

        ' Gets colLJYParam only when the "集油盒" rule is present; otherwise Nothing is forwarded.
        Dim colintertmpLJYParam As Collection = Nothing

        ' These accumulators are filled by reference only in the last branch and hold square
        ' millimetres, which is why that branch divides by 1000 twice.
        Dim MintersectAreaPole As Double = 0    '与柱相交
        Dim MintersectAreaTwall As Double = 0   '与墙相交
        Dim MintersectAreaGirder As Double = 0  '与梁相交
        Dim MintersectVolumeFloor As Double = 0 '与板相交
        Dim MintersectVolumeGirder As Double = 0    '与梁
        Dim MintersectVolumeTwall As Double = 0     '与墙
        Dim MintersectVolumePole As Double = 0      '与柱
        ' Receives the intersected elements found by the area routines and is handed to
        ' GetDedectionsCheckContent at the end, so it may be empty when no deduction path runs.
        Dim allIntersectEle As Collection = New Collection
        ' The early exit passes curEle to GetDedectionsCheckContent, while the normal end passes
        ' curFaceArr; geometry throughout uses the class member curEle, and elem is only forwarded
        ' to CalcKJZSplitCGArea.
        If PubModule.curCalcRuleName.Contains("区域法") = False AndAlso PubModule.CGCondition = 0 Then
            '此构件在抹灰分部下单独列项计算，在此不计算工程量
            GetDedectionsCheckContent(curEle, allIntersectEle, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
            Exit Sub
        End If
        Dim zy As Integer '顶标高---增加判断顶标高所在位置 20170426
        Dim dy As Integer '底标高---增加判断底标高所在位置  20170426
        ' Default span, e.g. upheight 4500 and zcDownHeight 500 give ddyy = 4000, later shown as 4
        ' m in the formula.
        Dim ddyy As Integer = upheight - zcDownHeight
        ' When this check is true, zy and dy are reset and filled by reference with absolute top
        ' and bottom heights, and ddyy is replaced by zy - dy, e.g. 6200 - 2000 = 4200.
        If IsHaveCTDownPiller(PubModule.m_doc, PubModule.m_app, curEle) Then
            zy = 0
            dy = 0
            ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(PubModule.m_doc, curEle, zy, dy)
            ddyy = zy - dy
        End If

        ' The comparison is strict, so a clear height equal to CGCondition skips every calculation
        ' and only the final check-content call runs, leaving result and formula untouched here.
        If zcHeight > PubModule.CGCondition AndAlso CGAreaMethod.mode <> "不扣除" Then
            '遍历用户设置所有的扣减规则  分类汇总需要扣减的构件

            Dim mcondition As Double = 0
            ' mcondition is the height subtracted from ddyy in the length-times-height formulas;
            ' ishaveCondition tells the overlap routines whether CGCondition applies.
            Dim ishaveCondition As Boolean = False
            ' "按具体高度" uses the full height (mcondition 0), while every other mode removes
            ' CGCondition, e.g. ddyy 4000 and CGCondition 1200 leave 2800.
            If CGAreaMethod.mode = "按具体高度" Then
                mcondition = 0
                ishaveCondition = False
            Else
                mcondition = PubModule.CGCondition
                ishaveCondition = True
            End If

            ' With a Nothing or empty arrRule no category is selected, hasKZBase stays False and
            ' the later branches deduct nothing from the rule collections.
            If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then


                ' ArrayList.Contains compares whole entries with Equals, so "柱" matches only an
                ' entry equal to "柱", never "构造柱" or "预制柱".
                If arrRule.Contains("构造柱") Then
                    ' Each filtered category below follows one pattern: FilterIntersectElement
                    ' narrows the class collection against curEle, the result is stored in its
                    ' slot, and a non-empty result sets hasKZBase.
                    allIntersectElement.colInterZM = FilterIntersectElement(curEle, colZM, True)
                    If Not allIntersectElement.colInterZM Is Nothing AndAlso allIntersectElement.colInterZM.Count > 0 Then
                        hasKZBase = True
                    End If
                End If
                If arrRule.Contains("滴水") Then
                    allIntersectElement.colInterZD = FilterIntersectElement(curEle, colZD, True)
                    If Not allIntersectElement.colInterZD Is Nothing AndAlso allIntersectElement.colInterZD.Count > 0 Then
                        hasKZBase = True
                    End If
                End If
                If arrRule.Contains("面层梁") Then
                    allIntersectElement.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                    If Not allIntersectElement.colInterMTJ Is Nothing AndAlso allIntersectElement.colInterMTJ.Count > 0 Then
                        hasKZBase = True
                    End If
                End If
                ' Either rule name selects the same collection, so listing both rules does not add
                ' it twice.
                If arrRule.Contains("底梁") OrElse arrRule.Contains("底梁加垫层") Then
                    allIntersectElement.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                    If Not allIntersectElement.colInterDLJC Is Nothing AndAlso allIntersectElement.colInterDLJC.Count > 0 Then
                        hasKZBase = True
                    End If
                End If
                If arrRule.Contains("集水井") Then
                    allIntersectElement.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                    If Not allIntersectElement.colInterJSJ Is Nothing AndAlso allIntersectElement.colInterJSJ.Count > 0 Then
                        hasKZBase = True
                    End If
                End If
                If arrRule.Contains("基础梁") Then
                    allIntersectElement.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                    If Not allIntersectElement.colInterJCL Is Nothing AndAlso allIntersectElement.colInterJCL.Count > 0 Then
                        hasKZBase = True
                    End If
                End If
                If arrRule.Contains("土方开挖") OrElse arrRule.Contains("土石方开挖") Then
                    allIntersectElement.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                    If Not allIntersectElement.colInterTXJC Is Nothing AndAlso allIntersectElement.colInterTXJC.Count > 0 Then
                        hasKZBase = True
                    End If
                End If

                If arrRule.Contains("设备基础") Then
                    allIntersectElement.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                    If Not allIntersectElement.colInterSBJC Is Nothing AndAlso allIntersectElement.colInterSBJC.Count > 0 Then
                        hasKZBase = True
                    End If
                End If
                ' These plain assignments share the class collections rather than filtering them
                ' against curEle.
                If arrRule.Contains("附墙柱") Then
                    '找出相交的柱与跟构件相交的柱合并
                    allIntersectElement.listInterRFQPole = colRFQPole '柱
                    colInterKPole = colKPole
                End If
                If arrRule.Contains("剪力墙") Then
                    colInterGPole = colGPole
                End If
                If arrRule.Contains("构造柱") Then
                    colInterQPole = colQPole  '构造柱
                End If
                ' Combines the columns chosen by the "附墙柱" and "剪力墙" rules into colInterPole; the
                ' next call adds the "构造柱" columns with Nothing as the second source.
                AddTwoCollection(colInterKPole, colInterGPole, allIntersectElement.colInterPole)
                AddTwoCollection(colInterQPole, Nothing, allIntersectElement.colInterPole)

                ' This runs after the merges, so when "柱" is present the assignment replaces
                ' whatever the merges put into colInterPole and listInterRFQPole.
                If arrRule.Contains("柱") Then
                    allIntersectElement.colInterPole = colPole
                    allIntersectElement.listInterRFQPole = colRFQPole
                End If
                If arrRule.Contains("墙") Then
                    allIntersectElement.colInterTWall = colTwall
                End If
                If arrRule.Contains("梁") Then
                    allIntersectElement.colInterGirder = colGirder
                    allIntersectElement.listInterRFQGirder = colRFQGirder
                End If
                If arrRule.Contains("板") Then
                    allIntersectElement.colInterBoard = colFloor
                End If

                If arrRule.Contains("楼梯平台板") Then
                    allIntersectElement.colInterStairsLanding = colStairsLanding
                End If
                ' Must follow both the "基础梁" and "梁" steps so that both girder sources are already
                ' set before they are merged.
                AddTwoCollection(allIntersectElement.colInterGirder, allIntersectElement.colInterJCL, colInterGirderLoc)

                ' The parameter collection and the element collection are taken together so the
                ' overlap routines get both for this category.
                If arrRule.Contains("集油盒") Then
                    colintertmpLJYParam = colLJYParam
                    allIntersectElement.colInterLJY = colLJY
                End If

                '预制构件扣减-------
                If arrRule.Contains("预制柱") Then
                    allIntersectElement.colInterYZZ = colYZZ
                End If
                If arrRule.Contains("预制梁") Then
                    allIntersectElement.colInterYZL = colYZL
                End If
                ' "预制墙" and "预制内隔墙" both copy into colInterYZQ, so with both rules present that
                ' slot holds both sources.
                If arrRule.Contains("预制墙") Then
                    CopyCollection(colYZQ, allIntersectElement.colInterYZQ)
                End If
                If arrRule.Contains("预制内隔墙") Then
                    CopyCollection(colYZNEQ, allIntersectElement.colInterYZQ)
                End If
                If arrRule.Contains("预制板") Then
                    allIntersectElement.colInterYZB = colYZB
                End If
#Region "预制楼梯"
                ' Prefab stair collections are assigned without FilterIntersectElement, yet any
                ' non-empty one still sets hasKZBase.
                If arrRule.Contains("预制楼梯(有梯板)") Then
                    allIntersectElement.colInterYZYTB = colYZYTB
                    If Not allIntersectElement.colInterYZYTB Is Nothing AndAlso allIntersectElement.colInterYZYTB.Count > 0 Then
                        hasKZBase = True
                    End If
                End If
                If arrRule.Contains("预制楼梯(无梯板)") Then
                    allIntersectElement.colInterYZKTB = colYZKTB
                    If Not allIntersectElement.colInterYZKTB Is Nothing AndAlso allIntersectElement.colInterYZKTB.Count > 0 Then
                        hasKZBase = True
                    End If
                End If
                If arrRule.Contains("预制楼梯(楼梯)") Then
                    allIntersectElement.colInterYZLT = colYZLT
                    If Not allIntersectElement.colInterYZLT Is Nothing AndAlso allIntersectElement.colInterYZLT.Count > 0 Then
                        hasKZBase = True
                    End If
                End If
#End Region
            End If

            ' For example zcHeight 3600 appends 3.6 after the remark text.
            If isPoleAmountByHeight Then
                ' The remark records the clear height in metres, converted from millimetres.
                calcResult.remark += "按净高分段计算；" & CTDbl(zcHeight / 1000) & "m"
            End If
            ' This mode hands all inputs to CalcKJZSplitCGArea and exits, so the final
            ' GetDedectionsCheckContent call is not made here.
            If CGAreaMethod.mode = "区域法" Then
                CalcKJZSplitCGArea(elem, cursolid, zcHeight, zcUpHeight, hasKZBase, allIntersectElement, CGAddFloorMethod, CGSplitMethod, calcResult, countItem, characteristic, Nothing, mbGirderCondition, colintertmpLJYParam, colInterGirderLoc)
                Exit Sub
            Else
                ' PubModule.CGCondition and PubModule.ZJCCondition are passed in and read straight
                ' afterwards, so the order of this call and the checks below matters.
                Call BaseGraphy.GetJLCGZJCCondition(PubModule.JLCGConditions, PubModule.JLZJCConditions, zcHeight, PubModule.CGCondition,
                                    PubModule.ZJCCondition)
                ' dimadd stays 0 unless ZJCCondition is positive, in which case GetAddfloor is
                ' given it along with the heights and mode, and its returned text goes to the
                ' remark.
                Dim dimadd As Integer = 0
                If PubModule.ZJCCondition > 0 Then
                    calcResult.remark += GetAddfloor(zcHeight, PubModule.CGCondition, PubModule.ZJCCondition, CGAddFloorMethod.mode, dimadd) + "；"
                    calcResult.characteristic = characteristic & "增加增加层数：" & dimadd & "层"
                End If

                ' The first branch measures sloped faces of the solid, and the other two compute
                ' length times height minus deductions.
                If IsUD(PubModule.m_doc, curEle, CurGraphy) = False Then  '避免非地梁立柱被计算两遍  20170314

                    '处理底板
                    Dim modelsolid As Solid = cursolid
                    Dim modelFaceList As FaceArray = curFaceArr
                    If CGAreaMethod.mode = "从上往下" Then
                        ' The cut plane sits at (zcDownHeight + CGCondition) mm converted to Revit
                        ' feet, e.g. 500 + 1200 = 1700 mm gives about 5.577 ft; CutWithHalfSpace
                        ' keeps the part on the side the +Z normal points to, and the face list is
                        ' rebuilt from the cut solid.
                        Dim curplanepole As Plane = RevitLib.RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + PubModule.CGCondition) / 304.8))
                        modelsolid = BooleanOperationsUtils.CutWithHalfSpace(cursolid, curplanepole)
                        modelFaceList = GetPoleMoudle(modelsolid)
                    End If

                    Dim topface As FaceArray = New FaceArray()
                    Dim maddBaseSectionModuleArea As Double = 0 '计算加腋顶板面积
                    ' Faces are taken from modelsolid itself, not modelFaceList; a face counts
                    ' only when its normal at UV (0.5, 0.5) has a Z strictly between 0 and 0.99 or
                    ' between -0.99 and 0, so vertical and near-horizontal faces are left out.
                    For Each face1 As Face In modelsolid.Faces
                        Dim normalVec As XYZ = face1.ComputeNormal(New UV(0.5, 0.5))
                        If normalVec.Z < 0.99 And normalVec.Z > 0 Then
                            topface.Append(face1)
                        ElseIf normalVec.Z > -0.99 And normalVec.Z < 0 Then
                            topface.Append(face1)
                        End If
                    Next
                    If Not topface Is Nothing Then
                        For Each face1 As Face In topface
                            ' Revit areas are square feet; multiplying by 304.8 twice gives square
                            ' millimetres, e.g. 1 ft² becomes 92903.04 mm², about 0.0929 m² after
                            ' the division below.
                            maddBaseSectionModuleArea += face1.Area * 304.8 * 304.8
                        Next
                    End If
                    calcResult.formula += "本图元下人工挖土" & CTDbl(maddBaseSectionModuleArea / 1000 / 1000) & "(m2)-"
                    ' This adds to calcResult.result instead of assigning it, so the value carried
                    ' in on calcResult is kept.
                    calcResult.result += maddBaseSectionModuleArea / 1000 / 1000
                    Dim allmodelsectionModuleArea As PoleModuleInfo
                    ' GetPoleSubArea returns one area per deduction category and also fills
                    ' allIntersectEle; those areas are subtracted without further scaling.
                    allmodelsectionModuleArea = GetPoleSubArea(modelsolid, modelFaceList, True, allIntersectElement, allIntersectEle, countItem)

                    calcResult.formula += "-与柱相交面积" & CTDbl(allmodelsectionModuleArea.InterYZZModule) _
                            & "-与预制梁相交面积" & CTDbl(allmodelsectionModuleArea.InterYZLModule) _
                            & "-与预制墙相交面积" & CTDbl(allmodelsectionModuleArea.InterYZQModule) _
                            & "-与预制内隔墙相交面积" & CTDbl(allmodelsectionModuleArea.InterYZNEQModule) _
                            & "-与预制板相交面积" & CTDbl(allmodelsectionModuleArea.InterYZBModule) _
                            & "-与预制楼梯(有梯板)相交面积" & CTDbl(allmodelsectionModuleArea.InterYZYTBModule) _
                            & "-与预制楼梯(无梯板)相交面积" & CTDbl(allmodelsectionModuleArea.InterYZKTBModule) _
                            & "-与预制楼梯(楼梯)相交面积" & CTDbl(allmodelsectionModuleArea.InterYZLTModule) _
                            & "-与面层梁相交面积" & CTDbl(allmodelsectionModuleArea.InterMTJModule) _
                            & "-与底梁相交面积" & CTDbl(allmodelsectionModuleArea.InterDLJCModule) _
                            & "-与滴水相交面积" & CTDbl(allmodelsectionModuleArea.InterZDModule) _
                            & "-与集水井相交面积" & CTDbl(allmodelsectionModuleArea.InterJSJModule) _
                            & "-与基础梁相交面积" & CTDbl(allmodelsectionModuleArea.InterJCLModule) _
                            & "-与土石方开挖相交面积" & CTDbl(allmodelsectionModuleArea.InterTXJCModule) _
                            & "-与设备基础相交面积" & CTDbl(allmodelsectionModuleArea.InterSBJCModule) _
                            & "-与构造柱相交面积" & CTDbl(allmodelsectionModuleArea.InterZMModule) _
                            & "-与柱相交面积" & CTDbl(allmodelsectionModuleArea.InterPoleModule) _
                            & "-与墙相交面积" & CTDbl(allmodelsectionModuleArea.InterTWallModule) _
                            & "-与梁相交面积" & CTDbl(allmodelsectionModuleArea.InterGirderModule) _
                            & "-与人防墙¨相交面积" & CTDbl(allmodelsectionModuleArea.InterRFQGirderModule) _
                            & "-与板相交面积" & CTDbl(allmodelsectionModuleArea.InterBoardModule) _
                            & "-与楼梯平台相交面积" & CTDbl(allmodelsectionModuleArea.InterStairsLandingModule) _
                            & "-与马蹄恺相交面积" & CTDbl(allmodelsectionModuleArea.InterMCDModule) _
                            & "-与集油盒相交面积" & CTDbl(allmodelsectionModuleArea.InterLJYModule)

                    ' Subtracts the sum of the same category fields listed in the formula text
                    ' above.
                    calcResult.result -= allmodelsectionModuleArea.InterYZZModule + allmodelsectionModuleArea.InterYZLTModule + allmodelsectionModuleArea.InterYZLModule + allmodelsectionModuleArea.InterYZQModule + allmodelsectionModuleArea.InterYZNEQModule + allmodelsectionModuleArea.InterYZBModule + allmodelsectionModuleArea.InterYZYTBModule + allmodelsectionModuleArea.InterYZKTBModule + allmodelsectionModuleArea.InterMTJModule + allmodelsectionModuleArea.InterDLJCModule + allmodelsectionModuleArea.InterZDModule + allmodelsectionModuleArea.InterJSJModule + allmodelsectionModuleArea.InterJCLModule + allmodelsectionModuleArea.InterTXJCModule + allmodelsectionModuleArea.InterSBJCModule + allmodelsectionModuleArea.InterZMModule + allmodelsectionModuleArea.InterPoleModule + allmodelsectionModuleArea.InterTWallModule + allmodelsectionModuleArea.InterGirderModule + allmodelsectionModuleArea.InterRFQGirderModule + allmodelsectionModuleArea.InterBoardModule + allmodelsectionModuleArea.InterStairsLandingModule + allmodelsectionModuleArea.InterMCDModule + allmodelsectionModuleArea.InterLJYModule
                ElseIf hasKZBase OrElse isGenericModel Then
                    ' The same optional "从上往下" cut as in the first branch is applied before the
                    ' intersections are measured.
                    Dim modelsolid As Solid = cursolid
                    Dim modelFaceList As FaceArray = curFaceArr
                    If CGAreaMethod.mode = "从上往下" Then
                        Dim curplanepole As Plane = RevitLib.RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + PubModule.CGCondition) / 304.8))
                        modelsolid = BooleanOperationsUtils.CutWithHalfSpace(cursolid, curplanepole)
                        modelFaceList = GetPoleMoudle(modelsolid)
                    End If
                    Dim allmodelsectionModuleArea As PoleModuleInfo
                    allmodelsectionModuleArea = GetPoleSubArea(modelsolid, modelFaceList, True, allIntersectElement, allIntersectEle, countItem)

                    calcResult.formula = "面积" & CTDbl(len / 1000) & "*(" & CTDbl(ddyy / 1000) & "-" & CTDbl(mcondition / 1000) & ")-" _
                            & "与预制柱相交面积" & CTDbl(allmodelsectionModuleArea.InterYZZModule) _
                            & "-与预制梁相交面积" & CTDbl(allmodelsectionModuleArea.InterYZLModule) _
                            & "-与预制墙相交面积" & CTDbl(allmodelsectionModuleArea.InterYZQModule) _
                            & "-与预制内隔墙相交面积" & CTDbl(allmodelsectionModuleArea.InterYZNEQModule) _
                            & "-与预制板相交面积" & CTDbl(allmodelsectionModuleArea.InterYZBModule) _
                            & "-与预制楼梯(有梯板)相交面积" & CTDbl(allmodelsectionModuleArea.InterYZYTBModule) _
                            & "-与预制楼梯(无梯板)相交面积" & CTDbl(allmodelsectionModuleArea.InterYZKTBModule) _
                            & "-与预制楼梯(楼梯)相交面积" & CTDbl(allmodelsectionModuleArea.InterYZLTModule) _
                            & "-与面层梁相交面积" & CTDbl(allmodelsectionModuleArea.InterMTJModule) _
                            & "-与底梁相交面积" & CTDbl(allmodelsectionModuleArea.InterDLJCModule) _
                            & "-与滴水相交面积" & CTDbl(allmodelsectionModuleArea.InterZDModule) _
                            & "-与集水井相交面积" & CTDbl(allmodelsectionModuleArea.InterJSJModule) _
                            & "-与基础梁相交面积" & CTDbl(allmodelsectionModuleArea.InterJCLModule) _
                            & "-与土石方开挖相交面积" & CTDbl(allmodelsectionModuleArea.InterTXJCModule) _
                            & "-与设备基础相交面积" & CTDbl(allmodelsectionModuleArea.InterSBJCModule) _
                            & "-与构造柱相交面积" & CTDbl(allmodelsectionModuleArea.InterZMModule) _
                            & "-与柱相交面积" & CTDbl(allmodelsectionModuleArea.InterPoleModule) _
                            & "-与墙相交面积" & CTDbl(allmodelsectionModuleArea.InterTWallModule) _
                            & "-与梁相交面积" & CTDbl(allmodelsectionModuleArea.InterGirderModule) _
                            & "-与人防墙¨相交面积" & CTDbl(allmodelsectionModuleArea.InterRFQGirderModule) _
                            & "-与板相交面积" & CTDbl(allmodelsectionModuleArea.InterBoardModule) _
                            & "-与楼梯平台相交面积" & CTDbl(allmodelsectionModuleArea.InterStairsLandingModule) _
                            & "-与马蹄恺相交面积" & CTDbl(allmodelsectionModuleArea.InterMCDModule) _
                            & "-与集油盒相交面积" & CTDbl(allmodelsectionModuleArea.InterLJYModule)

                    ' Worked case: len 2000, ddyy 4000, mcondition 1200 give 2000 × 2800 / 1000 /
                    ' 1000 = 5.6 before the intersection areas are removed.
                    calcResult.result = len * (ddyy - mcondition) / 1000 / 1000 - (allmodelsectionModuleArea.InterYZZModule + allmodelsectionModuleArea.InterYZLTModule + allmodelsectionModuleArea.InterYZLModule + allmodelsectionModuleArea.InterYZQModule + allmodelsectionModuleArea.InterYZNEQModule + allmodelsectionModuleArea.InterYZBModule + allmodelsectionModuleArea.InterYZYTBModule + allmodelsectionModuleArea.InterYZKTBModule + allmodelsectionModuleArea.InterMTJModule + allmodelsectionModuleArea.InterDLJCModule + allmodelsectionModuleArea.InterZDModule + allmodelsectionModuleArea.InterJSJModule + allmodelsectionModuleArea.InterJCLModule + allmodelsectionModuleArea.InterTXJCModule + allmodelsectionModuleArea.InterSBJCModule + allmodelsectionModuleArea.InterZMModule + allmodelsectionModuleArea.InterPoleModule + allmodelsectionModuleArea.InterTWallModule + allmodelsectionModuleArea.InterGirderModule + allmodelsectionModuleArea.InterRFQGirderModule + allmodelsectionModuleArea.InterBoardModule + allmodelsectionModuleArea.InterStairsLandingModule + allmodelsectionModuleArea.InterMCDModule + allmodelsectionModuleArea.InterLJYModule)
                Else
                    '计算柱自身平台板相交面积
                    Dim dicq As Double = 0
                    Dim dbq As Double = 0
                    Dim dwq As Double = 0
                    Dim dmtjq As Double = 0  '面层梁
                    Dim dbjgq As Double = 0 '板加垫层
                    Dim dsljq As Double = 0 '素垫层
                    Dim dldmjhnq As Double = 0
                    ' Starts as Nothing, is filled by the wall and column call, and is then read
                    ' by the girder and board call, so the two calls must run in this order.
                    Dim LJYIntersectInfo As List(Of CptLib.OverObjClass) = Nothing
                    ' The return value becomes MintersectAreaPole, and the other accumulators, all
                    ' in square millimetres, are filled by reference.
                    MintersectAreaPole = GetPoleModuleOverWallPoleArea(curEle, allIntersectElement.colInterYZZ, allIntersectElement.colInterYZL, allIntersectElement.colInterYZQ, allIntersectElement.colInterTWall, allIntersectElement.colInterPole, allIntersectElement.listInterRFQPole, Nothing, False, False, Nothing, ishaveCondition, PubModule.CGCondition, LJYIntersectInfo, dicq, dbq, dwq, MintersectAreaTwall, dsljq, allIntersectEle, dbjgq, allIntersectElement.colInterYZB, dmtjq)
                    Dim allAreaInfo As List(Of CptLib.OverObjClass) = Nothing
                    ' Uses the merged girder and foundation beam collection and the same
                    ' CGCondition switch, and fills the girder, wall, floor and column
                    ' accumulators by reference.
                    Call GetPoleModuleOverGirderAndBoardArea(curEle, mbGirderCondition, allIntersectElement.colInterBoard, colInterGirderLoc,
                                            allIntersectElement.listInterRFQGirder, allIntersectElement.colInterStairsLanding, False, False, ishaveCondition, PubModule.CGCondition, LJYIntersectInfo, colintertmpLJYParam,
                                          allAreaInfo, MintersectVolumeGirder, MintersectAreaGirder, dldmjhnq, MintersectVolumeTwall, MintersectVolumeFloor, MintersectVolumePole, allIntersectEle)

                    calcResult.formula = "面积" & CTDbl(len / 1000) & "*(" & CTDbl(ddyy / 1000) & "-" & CTDbl(mcondition / 1000) & ")-" _
                    & "-与柱相交面积" & CTDbl(dicq / 1000 / 1000) _
                    & "-与墙相交面积" & CTDbl(dbq / 1000 / 1000) _
                    & "-与梁相交面积" & CTDbl(dwq / 1000 / 1000) _
                    & "-与板相交面积" & CTDbl(dmtjq / 1000 / 1000) _
                    & "-板与垫层相交面积" & CTDbl(dbjgq / 1000 / 1000) _
                    & "-墙体相交面积" & CTDbl(MintersectAreaTwall / 1000 / 1000) _
                    & "-平均厚度" & CTDbl(dsljq / 1000 / 1000) _
                    & "-马蹄恺相交面积" & CTDbl(MintersectAreaPole / 1000 / 1000) _
                    & "-梁体相交面积" & CTDbl(MintersectAreaGirder / 1000 / 1000) _
                    & "-与人防墙¨相交面积" & CTDbl(dldmjhnq / 1000 / 1000) _
                    & "-板体相交体积" & CTDbl(MintersectVolumeFloor / 1000 / 1000) _
                    & "-楼梯平台相交面积" & CTDbl(MintersectVolumeGirder / 1000 / 1000) _
                    & "-集油盒上盖相交体积" & CTDbl(MintersectVolumeTwall / 1000 / 1000) _
                    & "-集油盒相交面积" & CTDbl(MintersectVolumePole / 1000 / 1000)

                    ' Everything is in square millimetres until the final division; e.g. len 2000,
                    ' ddyy 4000, mcondition 0 give 8,000,000, and with 500,000 mm² of overlaps the
                    ' result is 7.5.
                    calcResult.result = ((len * (ddyy - mcondition)) - (MintersectAreaTwall) - (dsljq) - (MintersectAreaPole) - (MintersectAreaGirder) - (MintersectVolumeFloor) - (MintersectVolumeGirder) - (MintersectVolumeTwall) - (MintersectVolumePole) - dldmjhnq) / 1000 / 1000
                End If
                ' In this split mode the area is multiplied by dimadd, e.g. 5.6 × 2 = 11.2; when
                ' dimadd stayed 0 the result becomes 0.
                If CGSplitMethod.mode = "从上往下" Then
                    calcResult.formula = "柱本体成品量为" & calcResult.formula & "-增加层数" & CTDbl(dimadd)
                    calcResult.result *= dimadd
                End If

            End If
        End If

        ' Reached by every path that did not exit early, including the case where the height test
        ' failed and allIntersectEle is still empty.
        GetDedectionsCheckContent(curFaceArr, allIntersectEle, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub

End Class
