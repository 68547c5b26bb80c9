' Works out the outer side area of a round pole above a height threshold (CGCondition), taking off
' the faces that touch neighbouring members, and writes the value, a readable formula and remarks
' into calcResult. It first picks which kinds of neighbours to include from the rule list arrRule
' and gathers them into one PoleAreaInterElem. It then either hands the job to CalcKJZSplitCGArea,
' or computes 2·3.14·r·h and subtracts deductions. Deductions come from a cut solid when typed
' neighbours exist or the pole is a generic model, and from wall, girder and board overlap calls
' otherwise. colDedectionsCheck runs through every area call and ends in
' GetDedectionsCheckContent.
Imports Autodesk.Revit.DB
Imports CptLib
Imports ElevationLib
Imports RevitLib

''' <summary>
''' 柱子工程量计算背景
''' </summary> 
''' <remarks></remarks>
Partial Public Class PoleClass
    Inherits BaseGraphy

#Region "成员"

#End Region
#Region "算法"

    ''' <summary>
    ''' 计算圆形柱
    ''' </summary>
    ''' <param name="elem">柱子元素</param>
    ''' <param name="cursolid">当前单个实体</param>
    ''' <param name="curFaceArr">当前单个实体下的所有面</param>
    ''' <param name="radius">圆的半径</param>
    ''' <param name="arrRule">相交构件列表</param>
    ''' <param name="CGAreaMethod">成谷线下口面积算法</param>
    ''' <param name="CGAddFloorMethod">成谷线上加层算法</param>
    ''' <param name="CGSplitMethod">是否分层算法</param>
    ''' <remarks></remarks>
    Private Sub CalcGZZCircleCGArea(ByVal elem As Element, ByVal cursolid As Solid, ByVal curFaceArr As FaceArray, ByVal radius As Double,
                                    ByVal zcHeight As Double, ByVal zcUpHeight As Double, ByVal arrRule As ArrayList,
                                   ByVal CGAreaMethod As CalcMethod, ByVal CGAddFloorMethod As CalcMethod, ByVal CGSplitMethod As CalcMethod, mbGirderCondition As Double,
                                    ByVal colLJYParam As Collection, ByRef calcResult As CalcResult, countItem As String, characteristic As String)
        ' Holds, per neighbour kind, the collections the area routines below deduct from; each
        ' slot is set only when arrRule names that kind.
        Dim colAreaInterElem As New PoleAreaInterElem

        ' Turns True only when a filtered ZM, ZD, MTJ, JCL, SBJC, DLJC or TXJC set, or a YZYTB,
        ' YZKTB or YZLT set, is non-empty; walls, girders and boards never set it. When True, the
        ' solid-based branch is chosen.
        Dim isHaveType As Boolean = False

        ' Filled by AddTwoCollection from the TWall and QWall slots.
        Dim colWallInfo1 As Collection = Nothing
        ' Filled by AddTwoCollection from the girder and JCL slots, then passed to both the split
        ' routine and the girder/board overlap call.
        Dim colGirderInfo1 As Collection = Nothing
        ' Starts as Nothing and is passed as-is into the split routine and the first wall overlap
        ' call.
        Dim listOverObjInfo As List(Of OverObjClass) = Nothing
        ' Shared by every area call below and finally handed to GetDedectionsCheckContent, so
        ' entries gathered along the way reach the result.
        Dim colDedectionsCheck As New Collection

        '是否计算MCD族构件的侧面积
        Dim isCalcMCDSideArea As Boolean = False

        ' The area is computed only when the current rule name contains the decoded pool string or
        ' a threshold is set; otherwise the Else branch records the deduction check and leaves.
        If curCalcRuleName.Contains(StringPool.Table.Decode(12318)) OrElse CGCondition <> 0 Then

            ' Vertical span used for the lateral area. Integer subtraction truncates any
            ' fractional part of the two heights.
            Dim elevatorAreaByHeight As Integer = upheight - zcDownHeight

            '考虑柱子下沉的情况
            If IsHaveCTDownPiller(m_doc, m_app, curEle) Then
                ' Replaced by the pole's absolute upper and lower heights when IsHaveCTDownPiller
                ' reports a sunk pole.
                Dim uplevel_height As Integer = 0, downlevel_height As Integer = 0

                MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, curEle, uplevel_height, downlevel_height)

                elevatorAreaByHeight = uplevel_height - downlevel_height
            End If

            ' Passed to the wall and girder overlap calls. It stays False in one mode and also
            ' when CGCondition is 0, because that If branch is empty.
            Dim isCalcContainormwall As Boolean = False

            If CGAreaMethod.mode = StringPool.Table.Decode(7304) Then
                isCalcContainormwall = False
            Else
                If CGCondition = 0 Then
                Else
                    isCalcContainormwall = True
                End If
            End If

            ' A Nothing or empty rule list skips all gathering, so every slot stays empty,
            ' isHaveType stays False and the conventional branch runs with no neighbours.
            If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
                If arrRule.Contains(StringPool.Table.Decode(10960)) Then
                    ' These typed neighbours are narrowed to those touching curEle. The wall,
                    ' girder, board and YZ kinds further down are assigned the whole class-level
                    ' collection instead.
                    colAreaInterElem.colInterZM = FilterIntersectElement(curEle, colZM, True)

                    If Not colAreaInterElem.colInterZM Is Nothing AndAlso colAreaInterElem.colInterZM.Count > 0 Then
                        isHaveType = True
                    End If
                End If
                If arrRule.Contains(StringPool.Table.Decode(7636)) Then
                    colAreaInterElem.colInterZD = FilterIntersectElement(curEle, colZD, True)

                    If Not colAreaInterElem.colInterZD Is Nothing AndAlso colAreaInterElem.colInterZD.Count > 0 Then
                        isHaveType = True
                    End If
                End If
                If arrRule.Contains(StringPool.Table.Decode(7518)) Then
                    colAreaInterElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)

                    If Not colAreaInterElem.colInterMTJ Is Nothing AndAlso colAreaInterElem.colInterMTJ.Count > 0 Then
                        isHaveType = True
                    End If
                End If
                If arrRule.Contains(StringPool.Table.Decode(7614)) Then
                    colAreaInterElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)

                    If Not colAreaInterElem.colInterJCL Is Nothing AndAlso colAreaInterElem.colInterJCL.Count > 0 Then
                        isHaveType = True
                    End If
                End If
                If arrRule.Contains(StringPool.Table.Decode(10946)) Then
                    colAreaInterElem.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)

                    If Not colAreaInterElem.colInterSBJC Is Nothing AndAlso colAreaInterElem.colInterSBJC.Count > 0 Then
                        isHaveType = True
                    End If
                End If
                ' Either of two rule strings enables the same DLJC set; the TXJC block below does
                ' the same with its own pair.
                If arrRule.Contains(StringPool.Table.Decode(7532)) OrElse arrRule.Contains(StringPool.Table.Decode(7556)) Then
                    colAreaInterElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)

                    If Not colAreaInterElem.colInterDLJC Is Nothing AndAlso colAreaInterElem.colInterDLJC.Count > 0 Then
                        isHaveType = True
                    End If
                End If
                If arrRule.Contains(StringPool.Table.Decode(7480)) OrElse arrRule.Contains(StringPool.Table.Decode(7504)) Then
                    colAreaInterElem.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)

                    If Not colAreaInterElem.colInterTXJC Is Nothing AndAlso colAreaInterElem.colInterTXJC.Count > 0 Then
                        isHaveType = True
                    End If
                End If
                If arrRule.Contains(StringPool.Table.Decode(4660)) Then
                    colAreaInterElem.colInterTWall = colTwall
                End If
                If arrRule.Contains(StringPool.Table.Decode(4710)) Then
                    colAreaInterElem.colinterQwall = colQwall
                End If
                ' The girder rule brings in both the ordinary girders and the RFQ girder list.
                If arrRule.Contains(StringPool.Table.Decode(4702)) Then
                    colAreaInterElem.colInterGirder = colGirder

                    colAreaInterElem.listInterRFQGirder = colRFQGirder
                End If
                '循环获相交的梁
                Call AddTwoCollection(colAreaInterElem.colInterGirder, colAreaInterElem.colInterJCL, colGirderInfo1)

                If arrRule.Contains(StringPool.Table.Decode(4678)) Then
                    colAreaInterElem.colInterBoard = colFloor
                End If

                '循环获相交的墙
                Call AddTwoCollection(colAreaInterElem.colInterTWall, colAreaInterElem.colinterQwall, colWallInfo1)

                If arrRule.Contains(StringPool.Table.Decode(12894)) Then
                    colAreaInterElem.colInterStairsLanding = colStairsLanding
                End If
                ' The MCD rule also turns on the separate MCD side-area addition in the solid
                ' branch.
                If arrRule.Contains(StringPool.Table.Decode(5282)) Then
                    isCalcMCDSideArea = True

                    colAreaInterElem.colInterMCD = colMCD
                End If
                If arrRule.Contains(StringPool.Table.Decode(11030)) Then
                    colAreaInterElem.colInterYZZ = colYZZ
                End If
                If arrRule.Contains(StringPool.Table.Decode(11042)) Then
                    colAreaInterElem.colInterYZL = colYZL
                End If
                If arrRule.Contains(StringPool.Table.Decode(11054)) Then
                    ' YZQ and YZNEQ are both copied into the same colInterYZQ slot, so enabling
                    ' both rules merges them.
                    CopyCollection(colYZQ, colAreaInterElem.colInterYZQ)
                End If
                If arrRule.Contains(StringPool.Table.Decode(11066)) Then
                    CopyCollection(colYZNEQ, colAreaInterElem.colInterYZQ)
                End If
                If arrRule.Contains(StringPool.Table.Decode(11082)) Then
                    colAreaInterElem.colInterYZB = colYZB
                End If
                If arrRule.Contains(StringPool.Table.Decode(11094)) Then
                    colAreaInterElem.colInterYZYTB = colYZYTB

                    If Not colAreaInterElem.colInterYZYTB Is Nothing AndAlso colAreaInterElem.colInterYZYTB.Count > 0 Then
                        isHaveType = True
                    End If
                End If
                If arrRule.Contains(StringPool.Table.Decode(11110)) Then
                    colAreaInterElem.colInterYZKTB = colYZKTB

                    If Not colAreaInterElem.colInterYZKTB Is Nothing AndAlso colAreaInterElem.colInterYZKTB.Count > 0 Then
                        isHaveType = True
                    End If
                End If
                If arrRule.Contains(StringPool.Table.Decode(11126)) Then
                    colAreaInterElem.colInterYZLT = colYZLT

                    If Not colAreaInterElem.colInterYZLT Is Nothing AndAlso colAreaInterElem.colInterYZLT.Count > 0 Then
                        isHaveType = True
                    End If
                End If
            End If

            '当前GL下柱子四周梁的顶面面积
            Dim coverSubArea As Double = CalcCoverLB(curEle, True)

            '获取加层的参数
            Call GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, zcHeight, CGCondition, ZJCCondition)

            ' Runs after GetJLCGZJCCondition. Nothing is computed when the pole is no taller than
            ' the threshold or the excluded mode is chosen; only the trailing deduction check then
            ' runs.
            If zcHeight > CGCondition AndAlso CGAreaMethod.mode <> StringPool.Table.Decode(11608) Then
                ' Split mode delegates the whole calculation to CalcKJZSplitCGArea.
                ' listOverObjInfo is still Nothing when it is passed here.
                If CGAreaMethod.mode = StringPool.Table.Decode(15552) Then
                    '按成谷线截分求面积
                    CalcKJZSplitCGArea(elem, cursolid, zcHeight, zcUpHeight, isHaveType, colAreaInterElem, CGAddFloorMethod, CGSplitMethod, calcResult, countItem, characteristic, listOverObjInfo, mbGirderCondition, Nothing, colGirderInfo1)

                    ' Returning here also skips the trailing GetDedectionsCheckContent call for
                    ' the pole's faces.
                    Return
                End If

                If Me.isPoleAmountByHeight Then calcResult.remark &= StringPool.Table.Decode(11614) & CTDbl(zcHeight) & StringPool.Table.Decode(11628)

                ' Stays 0 unless ZJCCondition is positive. It multiplies the result at the end, so
                ' with the split mode matched and no added floors the result becomes 0.
                Dim addfloor As Integer = 0

                '柱子的加层
                If ZJCCondition > 0 Then
                    ' GetAddfloor supplies remark text from height, threshold, step and mode;
                    ' addfloor is read after this call.
                    calcResult.remark &= GetAddfloor(zcHeight, CGCondition, ZJCCondition, CGAddFloorMethod.mode, addfloor) & StringPool.Table.Decode(4626)
                    ' Rebuilt from the incoming characteristic, not appended to the current one,
                    ' so repeated calls do not pile up the floor suffix.
                    calcResult.characteristic = characteristic & StringPool.Table.Decode(11392) & addfloor & StringPool.Table.Decode(4646)
                End If

                ' The solid-based branch; generic-model poles always take it even with no typed
                ' neighbours.
                If isHaveType OrElse Me.isGenericModel Then
                    ' Defaults to the uncut solid and faces when the cut mode is not selected.
                    Dim calcSolid As Solid = cursolid
                    Dim calcFaceArr As FaceArray = curFaceArr

                    '采用模型切割的方式求面积
                    If CGAreaMethod.mode = StringPool.Table.Decode(7274) Then
                        ' Horizontal plane with +Z normal at the threshold height, converted from
                        ' millimetres to Revit feet by 304.8. For example, zcDownHeight 0 and
                        ' CGCondition 1000 place it at about 3.28 ft.
                        Dim leftSpace As Autodesk.Revit.DB.Plane = RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + CGCondition) / 304.8))

                        '切割柱子的实体
                        calcSolid = BooleanOperationsUtils.CutWithHalfSpace(cursolid, leftSpace)

                        ' CutWithHalfSpace keeps the part of the solid on the normal's positive
                        ' side, the part above the threshold. Faces are read again from that part
                        ' so GetPoleSubArea measures the same geometry.
                        calcFaceArr = GetPoleMoudle(calcSolid)
                    End If

                    '获取模型切割后的面积
                    Dim curInterModule As PoleModuleInfo = GetPoleSubArea(calcSolid, calcFaceArr, False, colAreaInterElem, colDedectionsCheck, countItem)

                    ' Measured on the uncut solid and added back to the result, not subtracted.
                    Dim mcdSideArea As Double = 0
                    If isCalcMCDSideArea Then mcdSideArea = GetMCDSideArea(cursolid, colMCD)

                    ' Lists radius, span and threshold in metres, then each deduction value in the
                    ' same order as the subtraction below.
                    calcResult.formula = StringPool.Table.Decode(13572) & CTDbl(radius / 1000) & StringPool.Table.Decode(28730) & CTDbl(elevatorAreaByHeight / 1000) & StringPool.Table.Decode(4064) & CTDbl(CGCondition / 1000) & StringPool.Table.Decode(28770) & CTDbl(curInterModule.InterYZZModule) & StringPool.Table.Decode(11186) & CTDbl(curInterModule.InterYZLModule) & StringPool.Table.Decode(11202) & CTDbl(curInterModule.InterYZQModule) & StringPool.Table.Decode(11218) & CTDbl(curInterModule.InterYZNEQModule) & StringPool.Table.Decode(11256) & CTDbl(curInterModule.InterYZBModule) & StringPool.Table.Decode(11272) & CTDbl(curInterModule.InterYZYTBModule) & StringPool.Table.Decode(11292) & CTDbl(curInterModule.InterYZKTBModule) & StringPool.Table.Decode(11312) & CTDbl(curInterModule.InterYZLTModule) & StringPool.Table.Decode(7728) & CTDbl(curInterModule.InterZDModule) & StringPool.Table.Decode(11344) & CTDbl(curInterModule.InterZMModule) & StringPool.Table.Decode(7742) & CTDbl(curInterModule.InterPoleModule) & StringPool.Table.Decode(7710) & CTDbl(curInterModule.InterDLJCModule) & StringPool.Table.Decode(7786) & CTDbl(curInterModule.InterTXJCModule) & StringPool.Table.Decode(11238) & CTDbl(curInterModule.InterSBJCModule) & StringPool.Table.Decode(7692) & CTDbl(curInterModule.InterMTJModule) & StringPool.Table.Decode(5534) & CTDbl(curInterModule.InterTWallModule) & StringPool.Table.Decode(7834) & CTDbl(curInterModule.InterGirderModule) & StringPool.Table.Decode(27762) & CTDbl(curInterModule.InterRFQGirderModule) & StringPool.Table.Decode(7770) & CTDbl(curInterModule.InterJCLModule) & StringPool.Table.Decode(7860) & CTDbl(curInterModule.InterBoardModule) & StringPool.Table.Decode(13718) & CTDbl(curInterModule.InterStairsLandingModule) & StringPool.Table.Decode(13524) & CTDbl(curInterModule.InterMCDModule) & StringPool.Table.Decode(11486) & CTDbl(curInterModule.InterLJYModule) & StringPool.Table.Decode(15920) & CTDbl(curInterModule.InterQWallModule) & StringPool.Table.Decode(28420) & CTDbl(mcdSideArea)
                    ' Lateral area uses 3.14 for pi and divides by 1000 twice (mm² to m²). The
                    ' module values are subtracted unscaled. Example: r 300, span 3000, threshold
                    ' 1000 gives 300·3.14·2·2000/1e6 = 3.768 before deductions.
                    calcResult.result = (radius * 3.14 * 2 * (elevatorAreaByHeight - CGCondition) / 1000 / 1000) - (curInterModule.InterYZZModule + curInterModule.InterYZLModule + curInterModule.InterYZQModule + curInterModule.InterYZNEQModule + curInterModule.InterYZBModule + curInterModule.InterYZYTBModule + curInterModule.InterYZKTBModule + curInterModule.InterYZLTModule + curInterModule.InterZDModule + curInterModule.InterZMModule + curInterModule.InterPoleModule + curInterModule.InterTWallModule + curInterModule.InterGirderModule + curInterModule.InterRFQGirderModule + curInterModule.InterJCLModule + curInterModule.InterBoardModule + curInterModule.InterStairsLandingModule + curInterModule.InterMCDModule + curInterModule.InterLJYModule + curInterModule.InterQWallModule + curInterModule.InterDLJCModule + curInterModule.InterTXJCModule + curInterModule.InterSBJCModule + curInterModule.InterMTJModule) + mcdSideArea
                Else
                    '采用常规相交的方式求面积
                    Dim CurJGWallArea As Double = 0
                    ' These start at 0 and go into the overlap calls below; whatever they hold
                    ' afterwards enters both formula and result.
                    Dim CurJCLArea As Double = 0
                    Dim CurGirderArea As Double = 0
                    Dim CurQWallArea As Double = 0
                    Dim CurBoardArea As Double = 0
                    Dim CurMCDArea As Double = 0
                    Dim coverArea As Double = 0

                    '墙的面积计算
                    Dim wallArea As Double = Me.GetPoleModuleOverWallArea(curEle, colAreaInterElem.colInterYZZ, colAreaInterElem.colInterYZL, colAreaInterElem.colInterTWall,
                                                                          Nothing, Nothing, False, True, Nothing,
                                                                          isCalcContainormwall, CGCondition, listOverObjInfo, CurJGWallArea, CurJCLArea,
                                                                          CurQWallArea, colDedectionsCheck, CurBoardArea, colAreaInterElem.colInterYZQ,
                                                                          CurMCDArea, colAreaInterElem.colInterYZB, coverArea, CurGirderArea)

                    '地面的面积计算
                    Dim tempListOverObjInfo As New List(Of OverObjClass)
                    ' A separate copy feeds the girder/board call and the QWall call. It stays
                    ' empty while listOverObjInfo is Nothing or empty.
                    If Not listOverObjInfo Is Nothing AndAlso listOverObjInfo.Count > 0 Then tempListOverObjInfo.AddRange(listOverObjInfo)

                    ' Per the existing note, the round-pole path fills mainly girder2Area; the
                    ' other girder totals enter the result but may stay 0.
                    Dim girder1Area As Double = 0
                    Dim girder2Area As Double = 0
                    Dim girder3Area As Double = 0
                    Dim mcdGirderArea As Double = 0
                    Dim qwallGirderArea As Double = 0

                    '梁的面积计算,标准圆的方法目前还是所有都存储到第二个参数
                    Me.GetPoleModuleOverGirderAndBoardArea(curEle, Nothing, colAreaInterElem.colInterBoard, colGirderInfo1, colAreaInterElem.listInterRFQGirder,
                                                           colAreaInterElem.colInterStairsLanding, True, True, isCalcContainormwall, CGCondition,
                                                           listOverObjInfo, Nothing, tempListOverObjInfo, girder2Area, girder1Area, qwallGirderArea, girder3Area, mcdGirderArea, 0, colDedectionsCheck)

                    ' Second wall pass for QWall and MCD members, using the copied overlap list
                    ' and reusing the CurQWallArea and CurGirderArea accumulators.
                    Dim qwallArea As Double = Me.GetPoleModuleOverWallArea(curEle, Nothing, Nothing, colAreaInterElem.colinterQwall,
                                                 Nothing, colAreaInterElem.colInterMCD, True, True,
                                                 tempListOverObjInfo, isCalcContainormwall, CGCondition, Nothing, 0, 0,
                                                 CurQWallArea, colDedectionsCheck, 0, Nothing, 0,
                                                 Nothing, 0, CurGirderArea)

                    ' Every area here is in mm² and is divided by 1000 twice only for display, in
                    ' metres.
                    calcResult.formula = StringPool.Table.Decode(13572) & CTDbl(radius / 1000) & StringPool.Table.Decode(28730) & CTDbl(elevatorAreaByHeight / 1000) & StringPool.Table.Decode(4064) & CTDbl(CGCondition / 1000) & StringPool.Table.Decode(28790) & CTDbl(CurJGWallArea / 1000 / 1000) & StringPool.Table.Decode(23168) & CTDbl(CurJCLArea / 1000 / 1000) & StringPool.Table.Decode(23188) & CTDbl(CurBoardArea / 1000 / 1000) & StringPool.Table.Decode(23208) & CTDbl(coverArea / 1000 / 1000) & StringPool.Table.Decode(23232) & CTDbl(CurMCDArea / 1000 / 1000) & StringPool.Table.Decode(28438) & CTDbl(coverSubArea / 1000 / 1000) & StringPool.Table.Decode(4870) & CTDbl(wallArea / 1000 / 1000) & StringPool.Table.Decode(28456) & CTDbl(qwallArea / 1000 / 1000) & StringPool.Table.Decode(5000) & CTDbl(girder1Area / 1000 / 1000) & StringPool.Table.Decode(27762) & CTDbl(qwallGirderArea / 1000 / 1000) & StringPool.Table.Decode(13736) & CTDbl(mcdGirderArea / 1000 / 1000) & StringPool.Table.Decode(4964) & CTDbl(girder2Area / 1000 / 1000) & StringPool.Table.Decode(13756) & CTDbl(girder3Area / 1000 / 1000) & StringPool.Table.Decode(4980) & CTDbl(CurGirderArea / 1000 / 1000) & StringPool.Table.Decode(28420) & CTDbl(CurQWallArea / 1000 / 1000)
                    ' All terms stay in mm² until one final division by 1e6. CurQWallArea is added
                    ' while the others are subtracted. Example: r 300, span 3000, threshold 1000
                    ' and wallArea 200000 give (3768000 − 200000)/1e6 = 3.568.
                    calcResult.result = (radius * 3.14 * 2 * (elevatorAreaByHeight - CGCondition) - CurJGWallArea - CurJCLArea - CurBoardArea - coverArea - CurMCDArea - coverSubArea - wallArea - qwallArea - girder1Area - mcdGirderArea - girder2Area - girder3Area + CurQWallArea - qwallGirderArea - CurGirderArea) / 1000 / 1000
                End If

                ' In this mode the whole formula is prefixed and suffixed with the floor count,
                ' and the result is scaled by it. With addfloor 2, 3.568 becomes 7.136.
                If CGSplitMethod.mode = StringPool.Table.Decode(7274) Then
                    calcResult.formula = StringPool.Table.Decode(8052) & calcResult.formula & StringPool.Table.Decode(11406) & addfloor
                    calcResult.result = calcResult.result * addfloor
                End If
            End If
        Else
            ' Used when the entry condition fails. It records the check content for the pole
            ' element rather than its faces, then leaves without any area result.
            GetDedectionsCheckContent(curEle, colDedectionsCheck, MemoryProperDataClass.CurType, countItem, calcResult)

            ' Returning here means the faces-based check at the end of the method runs only for
            ' the computed branches that did not return early.
            Return
        End If

        '获取识别无用的柱子构件元素
        GetDedectionsCheckContent(curFaceArr, colDedectionsCheck, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

#End Region

End Class
