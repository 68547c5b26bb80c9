' Works out the side area of a circular column element for a quantity calculation and writes the
' formula text, numeric result, remark and characteristic into a CalcResult. The single method
' first checks a guard condition and then derives the column's height span. Next it gathers the
' neighbouring element collections that the rule keywords in arrRule name. It then takes one of
' three routes: hand the work to CalcKJZSplitCGArea, subtract per-face overlap areas from
' GetPoleSubArea, or subtract overlap areas from the wall/pole and girder/board helpers. It reads
' many PoleClass fields, such as curEle, CGCondition, ZJCCondition, upheight, zcDownHeight and the
' col* element collections, so these must be filled before it is called.
Option Strict Off
Imports System.Math
Imports System.Collections.Generic
Imports Autodesk.Revit.UI
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports GraphicsMathLib
Imports System.Windows.Forms
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.ApplicationServices
Imports System.Data.SqlClient
Imports Autodesk.Revit.Creation
Imports Autodesk.Revit.DB.Structure
Imports CptLib
Imports ElevationLib

Partial Public Class PoleClass
    Inherits BaseGraphy

#Region "私有变量"
    '整根柱子的高度
    '计算柱子的下返高度
    '计算柱子的上翻高度

#End Region

#Region "计算圆柱侧面模数面积"

#Region "计算圆柱侧面抹灰面积"

    ''' <summary>
    ''' Radius and heights are in millimetres, and areas are turned into square metres by dividing
    ''' by 1000 twice. elem is only forwarded to CalcKJZSplitCGArea, while every other geometry call
    ''' works on the field curEle.
    ''' </summary>
    Private Sub CalcQZCircleCGArea(elem As Autodesk.Revit.DB.Element, cursolid As Solid, _
                                              curFaceArr As FaceArray, _
                                           radius As Double, _
                                           zcHeight As Double, _
                                           zcUpHeight As Double, _
                                           arrRule As ArrayList, _
                                           CGAreaMethod As CalcMethod, _
                                           CGAddFloorMethod As CalcMethod, _
                                           CGSplitMethod As CalcMethod, _
                                           mbGirderCondition As Double, _
                                           colLJYParam As Collection, ByRef calcResult As CalcResult, _
                                countItem As String, characteristic As String)
        ' aOverObj collects, per element category, the neighbouring elements whose overlap is
        ' deducted. isExistObj becomes True only when a filtered category or one of the 柜台, 卡台 and
        ' 拉台 collections is non-empty, and it selects the face-based route below.
        Dim aOverObj As New PoleAreaInterElem
        Dim colPoleKPole As Collection, colPoleGPole As Collection, colPoleQPole As Collection
        Dim isExistObj As Boolean = False
        Dim m_colLJYParam As Collection = Nothing
        Dim colJCLGirder As Collection = Nothing
        Dim areaGirder As Double = 0
        Dim areaBoard As Double = 0
        Dim areaGirderJCL As Double = 0
        Dim areaJCL As Double = 0
        Dim areaStairsLanding As Double = 0
        ' Filled by the area helpers and reported at the end through GetDedectionsCheckContent.
        Dim detectionsArr As New Collection '检测构件数组
        ' When the rule name lacks the text 只算洞口的面 and CGCondition is 0, no area is computed: only
        ' the detection content for curEle is written and the method ends.
        If curCalcRuleName.Contains("只算洞口的面") = False AndAlso CGCondition = 0 Then
            Call GetDedectionsCheckContent(curEle, detectionsArr, MemoryProperDataClass.CurType, countItem, calcResult)
            Return
        End If
        ' Height span used in the cylinder term, e.g. upheight 3600 and zcDownHeight 600 give 3000
        ' mm. The span is held as an Integer, so with Option Strict Off a fractional difference is
        ' rounded.
        Dim ObjUpDownHeight As Integer = upheight - zcDownHeight
        ' Columns with a down pillar take their span from the absolute heights instead, as dDown
        ' minus dUp.
        If IsHaveCTDownPiller(m_doc, m_app, curEle) = True Then
            Dim dDown As Integer = 0, dUp As Integer = 0
            MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, curEle, dDown, dUp)
            ObjUpDownHeight = dDown - dUp
        End If
        ' Side area is computed only when the column height exceeds CGCondition and the mode is
        ' not 实际面积. Otherwise the result and formula are left as they were, and only the detection
        ' content is added at the end.
        If zcHeight > CGCondition AndAlso CGAreaMethod.mode <> "实际面积" Then
            '增加侧面面积
            Dim subJLCGCondition As Double = 0
            Dim jlSub As Boolean

            ' In 展开面积 mode nothing is taken off the span. In any other mode CGCondition is
            ' subtracted and jlSub tells the overlap helpers to apply the same deduction, e.g.
            ' span 3000 and CGCondition 500 give an effective height of 2500 mm.
            If CGAreaMethod.mode = "展开面积" Then
                subJLCGCondition = 0
                jlSub = False
            Else
                subJLCGCondition = CGCondition
                jlSub = True
            End If

            If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then

                ' Categories passed through FilterIntersectElement keep only elements found
                ' against curEle, and a non-empty result marks isExistObj. The whole-collection
                ' assignments further down leave isExistObj alone, except the 柜台, 卡台 and 拉台 ones.
                If arrRule.Contains("竖模") Then
                    aOverObj.colInterZM = FilterIntersectElement(curEle, colZM, True)
                    If aOverObj.colInterZM IsNot Nothing AndAlso aOverObj.colInterZM.Count > 0 Then isExistObj = True
                End If

                If arrRule.Contains("竖膜") Then
                    aOverObj.colInterZD = FilterIntersectElement(curEle, colZD, True)
                    If aOverObj.colInterZD IsNot Nothing AndAlso aOverObj.colInterZD.Count > 0 Then isExistObj = True
                End If

                If arrRule.Contains("墨吐机") Then
                    aOverObj.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                    If aOverObj.colInterMTJ IsNot Nothing AndAlso aOverObj.colInterMTJ.Count > 0 Then isExistObj = True
                End If

                If arrRule.Contains("电梯井") OrElse arrRule.Contains("电梯井壁") Then
                    aOverObj.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                    If aOverObj.colInterDLJC IsNot Nothing AndAlso aOverObj.colInterDLJC.Count > 0 Then isExistObj = True
                End If

                If arrRule.Contains("集水井") Then
                    aOverObj.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                    If aOverObj.colInterJSJ IsNot Nothing AndAlso aOverObj.colInterJSJ.Count > 0 Then isExistObj = True
                End If

                If arrRule.Contains("集成料") Then
                    aOverObj.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                    If aOverObj.colInterJCL IsNot Nothing AndAlso aOverObj.colInterJCL.Count > 0 Then isExistObj = True
                End If

                If arrRule.Contains("通讯机井") OrElse arrRule.Contains("通讯机架") Then
                    aOverObj.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                    If aOverObj.colInterTXJC IsNot Nothing AndAlso aOverObj.colInterTXJC.Count > 0 Then isExistObj = True
                End If

                If arrRule.Contains("上部结构") Then
                    aOverObj.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                    If aOverObj.colInterSBJC IsNot Nothing AndAlso aOverObj.colInterSBJC.Count > 0 Then isExistObj = True
                End If

                ' colPoleKPole, colPoleGPole and colPoleQPole stay Nothing unless their keyword is
                ' present.
                If arrRule.Contains("设备基础") Then
                    aOverObj.listInterRFQPole = colRFQPole
                    colPoleKPole = colKPole
                End If
                If arrRule.Contains("隔墙") Then
                    colPoleGPole = colGPole
                End If
                If arrRule.Contains("墙垛") Then
                    colPoleQPole = colQPole
                End If
                ' Order matters here: if 柱子 is in the rules, the assignment just below replaces
                ' aOverObj.colInterPole with colPole after these two calls.
                AddTwoCollection(colPoleKPole, colPoleGPole, aOverObj.colInterPole)
                AddTwoCollection(colPoleQPole, Nothing, aOverObj.colInterPole)

                If arrRule.Contains("柱子") Then
                    aOverObj.colInterPole = colPole
                    aOverObj.listInterRFQPole = colRFQPole
                End If
                If arrRule.Contains("砼墙") Then
                    aOverObj.colInterTWall = colTwall
                End If
                If arrRule.Contains("砼梁") Then
                    aOverObj.colInterGirder = colGirder
                    aOverObj.listInterRFQGirder = colRFQGirder
                End If
                ' The split helper and GetPoleModuleOverGirderAndBoardArea receive colJCLGirder
                ' rather than aOverObj.colInterGirder. It must therefore be built after both the
                ' girder and the 集成料 collections have been set above.
                AddTwoCollection(aOverObj.colInterGirder, aOverObj.colInterJCL, colJCLGirder)
                If arrRule.Contains("板") Then
                    aOverObj.colInterBoard = colFloor
                End If
                If arrRule.Contains("楼梯平台板") Then
                    aOverObj.colInterStairsLanding = colStairsLanding
                End If
                If arrRule.Contains("垃圾仓") Then
                    m_colLJYParam = colLJYParam
                    aOverObj.colInterLJY = colLJY
                End If
                If arrRule.Contains("圆柱帽") Then
                    aOverObj.colInterYZZ = colYZZ
                End If
                If arrRule.Contains("圆柱脚") Then
                    aOverObj.colInterYZL = colYZL
                End If
                ' Both 圆柱墩 and 弧形圆柱墩 copy into the same colInterYZQ collection.
                If arrRule.Contains("圆柱墩") Then
                    CopyCollection(colYZQ, aOverObj.colInterYZQ)
                End If
                If arrRule.Contains("弧形圆柱墩") Then
                    CopyCollection(colYZNEQ, aOverObj.colInterYZQ)
                End If
                If arrRule.Contains("圆柱篮") Then
                    aOverObj.colInterYZB = colYZB
                End If
                If arrRule.Contains("柜台") Then
                    aOverObj.colInterYZYTB = colYZYTB
                    If aOverObj.colInterYZYTB IsNot Nothing AndAlso aOverObj.colInterYZYTB.Count > 0 Then isExistObj = True
                End If
                If arrRule.Contains("卡台") Then
                    aOverObj.colInterYZKTB = colYZKTB
                    If aOverObj.colInterYZKTB IsNot Nothing AndAlso aOverObj.colInterYZKTB.Count > 0 Then isExistObj = True
                End If
                If arrRule.Contains("拉台") Then
                    aOverObj.colInterYZLT = colYZLT
                    If aOverObj.colInterYZLT IsNot Nothing AndAlso aOverObj.colInterYZLT.Count > 0 Then isExistObj = True
                End If
            End If

            If isPoleAmountByHeight Then calcResult.remark &= "," & CTDbl(zcHeight) & "柱子上翻高度大于0，边线外存在阴角，分摊面积按圆面积和构件面积求差计算"

            '获取加术高度
            Call GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, zcHeight, CGCondition, ZJCCondition)
            ' addFloorCount starts at 0 and is passed to GetAddfloor only when ZJCCondition is
            ' greater than 0. It later multiplies the result in the 法国立柱 split mode, where a count
            ' of 0 gives a result of 0.
            Dim addFloorCount As Integer = 0
            If ZJCCondition > 0 Then
                calcResult.remark &= GetAddfloor(zcHeight, CGCondition, ZJCCondition, CGAddFloorMethod.mode, addFloorCount) & "。"
                calcResult.characteristic = characteristic & ",加术0.5增加层数为" & addFloorCount & "层。"
            End If
            ' 分段计算 hands everything to CalcKJZSplitCGArea and returns at once, so the
            ' GetDedectionsCheckContent call at the end is not reached on this path.
            If CGAreaMethod.mode = "分段计算" Then
                Call CalcKJZSplitCGArea(elem, cursolid, zcHeight, zcUpHeight, isExistObj, aOverObj, CGAddFloorMethod, CGSplitMethod, calcResult, countItem, characteristic, Nothing, mbGirderCondition, m_colLJYParam, colJCLGirder)
                Return
            ElseIf isExistObj OrElse isGenericModel Then  '存在边线外的构件时，按构件扣减面积，否则直接用圆柱面积
                ' Face-based route starts from the full solid and its faces unless the 法国立柱 mode
                ' trims them.
                Dim disCutSolid As Solid = cursolid
                Dim arrMoudleFace As FaceArray = curFaceArr
                '按法国立柱的方式进行处理
                If CGAreaMethod.mode = "法国立柱" Then
                    ' Horizontal plane at zcDownHeight + CGCondition, converted from millimetres
                    ' to Revit's internal feet by 304.8. CutWithHalfSpace keeps the part of the
                    ' solid on the side the normal points to, which is above the plane, and the
                    ' faces are then re-read from the trimmed solid.
                    Dim curPlane As Plane = RevitLib.RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + CGCondition) / 304.8))
                    disCutSolid = BooleanOperationsUtils.CutWithHalfSpace(cursolid, curPlane)
                    arrMoudleFace = GetPoleMoudle(disCutSolid)
                End If

                ' The Inter*Module values are subtracted unscaled while the cylinder term is
                ' divided by 1000 twice, so they are used as square metres.
                Dim poleArea As PoleModuleInfo = GetPoleSubArea(disCutSolid, arrMoudleFace, True, aOverObj, detectionsArr, countItem)
                ' Formula text lists the same 24 deductions as the result below, in a different
                ' order. Any term added or removed must be changed in both places.
                calcResult.formula = "3.14x" & CTDbl(radius / 1000) & "x2x(" & CTDbl(ObjUpDownHeight / 1000) & "-" & CTDbl(subJLCGCondition / 1000) & ")-" & _
CTDbl(poleArea.InterYZZModule) & _
"-" & CTDbl(poleArea.InterYZLModule) & _
"-" & CTDbl(poleArea.InterYZQModule) & _
"-" & CTDbl(poleArea.InterYZNEQModule) & _
"-" & CTDbl(poleArea.InterYZBModule) & _
"-" & CTDbl(poleArea.InterYZYTBModule) & _
"-" & CTDbl(poleArea.InterYZKTBModule) & _
"-" & CTDbl(poleArea.InterYZLTModule) & _
"-" & CTDbl(poleArea.InterMTJModule) & _
"-" & CTDbl(poleArea.InterDLJCModule) & _
"-" & CTDbl(poleArea.InterZDModule) & _
"-" & CTDbl(poleArea.InterJSJModule) & _
"-" & CTDbl(poleArea.InterJCLModule) & _
"-" & CTDbl(poleArea.InterTXJCModule) & _
"-" & CTDbl(poleArea.InterSBJCModule) & _
"-" & CTDbl(poleArea.InterZMModule) & _
"-" & CTDbl(poleArea.InterPoleModule) & _
"-" & CTDbl(poleArea.InterTWallModule) & _
"-" & CTDbl(poleArea.InterGirderModule) & _
"-" & CTDbl(poleArea.InterRFQGirderModule) & _
"-" & CTDbl(poleArea.InterBoardModule) & _
"-" & CTDbl(poleArea.InterStairsLandingModule) & _
"-" & CTDbl(poleArea.InterMCDModule) & _
"-" & CTDbl(poleArea.InterLJYModule)
                ' Computes 2·3.14·r·h in mm², converted to m², minus the deductions. For example,
                ' radius 300, span 3000 and subJLCGCondition 0 give 300×3.14×2×3000/10^6 = 5.652
                ' m² before deductions.
                calcResult.result = (radius * 3.14 * 2 * (ObjUpDownHeight - subJLCGCondition) / 1000 / 1000) - _
                (poleArea.InterYZZModule + poleArea.InterYZLModule + poleArea.InterYZLTModule + poleArea.InterYZQModule + poleArea.InterYZNEQModule + poleArea.InterYZBModule + poleArea.InterYZYTBModule + poleArea.InterYZKTBModule + poleArea.InterMTJModule + poleArea.InterDLJCModule + poleArea.InterZDModule + poleArea.InterJSJModule + poleArea.InterJCLModule + poleArea.InterTXJCModule + poleArea.InterSBJCModule + poleArea.InterZMModule + poleArea.InterPoleModule + poleArea.InterTWallModule + poleArea.InterGirderModule + poleArea.InterRFQGirderModule + poleArea.InterBoardModule + poleArea.InterStairsLandingModule + poleArea.InterMCDModule + poleArea.InterLJYModule)
            Else
                ' Overlap route, used when no filtered neighbour was found and the element is not
                ' a generic model. All areas here are in mm², and the whole expression is divided
                ' by 10^6 once.
                Dim aPoleArea As Double = 0
                Dim InterHeight As Double = 0
                Dim interRFQPoleList As List(Of OverObjClass) = Nothing
                Dim areaYZZ As Double = 0
                Dim areaYZL As Double = 0
                Dim areaYZQ As Double = 0
                Dim InterPB As Double = 0
                Dim InterPA As Double = 0
                Dim InterPK As Double = 0
                ' Returns the wall and pole overlap, and the area variables passed to it are
                ' subtracted below. The interRFQPoleList it receives is handed on to the girder
                ' and board helper.
                aPoleArea = GetPoleModuleOverWallPoleArea(curEle, aOverObj.colInterYZZ, aOverObj.colInterYZL, aOverObj.colInterYZQ, aOverObj.colInterTWall, aOverObj.colInterPole, aOverObj.listInterRFQPole, Nothing, False, False, Nothing, jlSub, CGCondition, interRFQPoleList, areaYZZ, areaYZL, areaYZQ, InterHeight, InterPK, detectionsArr, InterPA, aOverObj.colInterYZB, InterPB)

                Dim areaRFQGirder As Double = 0
                ' Girder, RFQ girder, 集成料, board and stairs-landing overlaps are gathered here,
                ' using mbGirderCondition and the same jlSub and CGCondition height deduction.
                GetPoleModuleOverGirderAndBoardArea(curEle, mbGirderCondition, aOverObj.colInterBoard, colJCLGirder, aOverObj.listInterRFQGirder, aOverObj.colInterStairsLanding, False, False, jlSub, CGCondition, interRFQPoleList, m_colLJYParam, Nothing, areaGirderJCL, areaGirder, areaRFQGirder, areaJCL, areaBoard, areaStairsLanding, detectionsArr)
                '获取加术高度
                Call GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, zcHeight, CGCondition, ZJCCondition)
                ' Fourteen deductions appear both in this text and in the result below, so they
                ' must stay matched.
                calcResult.formula = "3.14x" & CTDbl(radius / 1000) & "x2x(" & CTDbl(ObjUpDownHeight / 1000) & "-" & CTDbl(subJLCGCondition / 1000) & ")" & _
"-" & CTDbl(areaYZZ / 1000 / 1000) & _
"-" & CTDbl(areaYZL / 1000 / 1000) & _
"-" & CTDbl(areaYZQ / 1000 / 1000) & _
"-" & CTDbl(InterPB / 1000 / 1000) & _
"-" & CTDbl(InterPA / 1000 / 1000) & _
"-" & CTDbl(InterHeight / 1000 / 1000) & _
"-" & CTDbl(InterPK / 1000 / 1000) & _
"-" & CTDbl(aPoleArea / 1000 / 1000) & _
"-" & CTDbl(areaGirder / 1000 / 1000) & _
"-" & CTDbl(areaRFQGirder / 1000 / 1000) & _
"-" & CTDbl(areaBoard / 1000 / 1000) & _
"-" & CTDbl(areaGirderJCL / 1000 / 1000) & _
"-" & CTDbl(areaJCL / 1000 / 1000) & _
"-" & CTDbl(areaStairsLanding / 1000 / 1000)
                ' For example, radius 300, span 3000 and CGCondition 500 in a non-展开面积 mode, with
                ' 500000 mm² of deductions, give (300×3.14×2×2500 − 500000)/10^6 = 4.71 − 0.5 =
                ' 4.21 m².
                calcResult.result = (radius * 3.14 * 2 * (ObjUpDownHeight - subJLCGCondition) - areaYZZ - areaYZL - areaYZQ - InterPB - InterPA - InterHeight - InterPK - aPoleArea - areaGirder - areaBoard - areaGirderJCL - areaJCL - areaStairsLanding - areaRFQGirder) / 1000 / 1000
            End If
            ' CGSplitMethod 法国立柱 counts the column's own area once per level, e.g. 4.21 m² with
            ' addFloorCount 2 becomes 8.42 m².
            If CGSplitMethod.mode = "法国立柱" Then
                calcResult.formula = "仅计算圆柱自身的分段算量，" & calcResult.formula & "，分级次数为" & addFloorCount
                calcResult.result *= addFloorCount
            End If
        End If

        ' Reached on every path except the early return and the 分段计算 return. Here the face array
        ' is passed instead of curEle.
        Call GetDedectionsCheckContent(curFaceArr, detectionsArr, MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub

#End Region

#End Region

End Class
