' Computes one pole element's volume in cubic metres and writes the value, a readable formula,
' remark and characteristic text into calcResult. Rule strings in arrRule pick which neighbouring
' element collections go into a PoleVolInterElem. GetGZZWallVolume and then GetPoleBoardAverPly
' turn those collections into overlap volumes and a height reduction; they must run in that order
' because the second call receives the arrOverObjClass and colOpeningInfo passed to the first. One
' of three paths then builds the result: a height-minus-reduction formula chosen by calculation
' rule name, a hand-off to CalcGZZSplitCGVol, or a whole-volume path. Lengths are millimetres,
' area is square millimetres and volumes are cubic millimetres until divided by 1000 three times.
Imports System.Collections.Generic
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports CadLib
Imports CptLib
Imports Ops = RevitLib.RevitVersionClass
Imports CTMath.GeometryMath
Imports CTMath.GraphyMathLib

Partial Public Class PoleClass
    Inherits BaseGraphy


#Region "各类型计算体积的局部变量定义"

#End Region

    ''' <summary>
    ''' Nothing is written to calcResult when CGVolMethod.mode equals the string from
    ''' ol99ukmDA(11608), because the whole body sits inside that test. The pole is read from the
    ''' field curEle rather than from elem; elem and cursolid are only handed on to the split path,
    ''' and cursolid is also cut in the whole-volume path.
    ''' </summary>
    Private Sub CalcGZZPolyCGVol(ByVal elem As Element, ByVal cursolid As Solid, ByVal area As Double, ByVal zcHeight As Double, _
                             ByVal arrRule As ArrayList, ByVal CGVolMethod As CalcMethod, _
                             ByVal CGAddFloorMethod As CalcMethod, ByVal CGSplitMethod As CalcMethod, _
                             ByVal curXGAreaObj As GraphicsBlock, ByVal thickestBoardPly As Double, _
                             ByRef calcResult As CalcResult, ByVal countItem As String, ByVal characteristic As String)

        '判断用量计算类型开始
        If CGVolMethod.mode <> btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11608) Then
            ' Default net height is upheight minus zcDownHeight, both class fields in millimetres;
            ' for example 4000 - 1000 gives 3000.
            Dim tempHeight As Integer = upheight - zcDownHeight

            ' When IsHaveCTDownPiller reports a lower pillar, the net height is replaced by values
            ' from the absolute up/down height lookup below.
            If IsHaveCTDownPiller(m_doc, m_app, curEle) Then
                Dim polehh As Integer = 0
                Dim zcDnH As Integer = 0
                ' polehh and zcDnH start at 0 and are read straight after this call, so tempHeight
                ' is whatever difference GetPoleAbsoluteUDHeight leaves in them (0 - 0 if it sets
                ' neither).
                ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, curEle, polehh, zcDnH)

                ' tempHeight is an Integer, so any fractional millimetres from the lookup are
                ' rounded on assignment.
                tempHeight = polehh - zcDnH
            End If

            Dim AddFloorVolume As Double = 0
            Dim arrInterElem As New PoleVolInterElem
            Dim isHaveInterElement As Boolean = False
            Dim isHaveInterElementUp As Boolean = False
            ' colOpeningInfo collects opening data from the volume helpers and is finally handed
            ' to GetDedectionsCheckContent for the deduction check text.
            Dim colOpeningInfo As New Collection
            ' curCondition is the construction-joint height subtracted from tempHeight in the
            ' whole-volume path; ishave tells GetGZZWallVolume and GetPoleBoardAverPly whether
            ' that joint applies.
            Dim curCondition As Double = 0 '当前  施工缝高度
            Dim ishave As Boolean = False

            ' For the mode string from ol99ukmDA(7304) the joint is ignored (height 0, ishave
            ' False); every other mode takes the current CGCondition field value.
            If CGVolMethod.mode = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7304) Then
                curCondition = 0
                ishave = False
            Else
                curCondition = CGCondition
                ishave = True
            End If
            ' With arrRule Nothing or empty, arrInterElem keeps whatever its constructor gives and
            ' isHaveInterElement stays False, so the whole-volume path then uses the overlap
            ' formula unless isGenericModel is set.
            If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then

                '求取相交的柱帽（与)
                If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10960))) Then
                    ' FilterIntersectElement narrows the class collection to members that
                    ' intersect curEle; only a non-empty filtered result sets isHaveInterElement,
                    ' which later switches the whole-volume path to solid-based deductions.
                    arrInterElem.colInterZM = FilterIntersectElement(curEle, Me.colZM, True)
                    ' The same non-empty test follows each filtered category below, so any one
                    ' category with hits is enough to set the flag.
                    If Not arrInterElem.colInterZM Is Nothing AndAlso arrInterElem.colInterZM.Count > 0 Then isHaveInterElement = True
                End If

                '求取相交的柱墩（与）
                If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7636))) Then
                    arrInterElem.colInterZD = FilterIntersectElement(curEle, Me.colZD, True)
                    If Not arrInterElem.colInterZD Is Nothing AndAlso arrInterElem.colInterZD.Count > 0 Then isHaveInterElement = True
                End If

                '获取与马头键相交的柱子-百分比扣减体积计算
                If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7518))) Then
                    arrInterElem.colInterMTJ = FilterIntersectElement(curEle, Me.colMtj, True)
                    If Not arrInterElem.colInterMTJ Is Nothing AndAlso arrInterElem.colInterMTJ.Count > 0 Then isHaveInterElement = True
                End If

                '获取与吊篮基础相交的柱子-百分比扣减体积计算
                If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7532)) OrElse arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7556))) Then

                    ' Either of two rule strings (7532 or 7556) enables this category; the
                    ' filtered list is stored once either way.
                    arrInterElem.colInterDLJC = FilterIntersectElement(curEle, Me.colDLJC, True)
                    If Not arrInterElem.colInterDLJC Is Nothing AndAlso arrInterElem.colInterDLJC.Count > 0 Then isHaveInterElement = True

                End If

                If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7614))) Then
                    arrInterElem.colInterJCL = FilterIntersectElement(curEle, Me.colJCL, True)
                    If Not arrInterElem.colInterJCL Is Nothing AndAlso arrInterElem.colInterJCL.Count > 0 Then isHaveInterElement = True
                End If

                '获取与集水井相交的柱子-百分比扣减体积计算
                If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7602))) Then
                    arrInterElem.colInterJSJ = FilterIntersectElement(curEle, Me.colJsj, True)
                    If Not arrInterElem.colInterJSJ Is Nothing AndAlso arrInterElem.colInterJSJ.Count > 0 Then isHaveInterElement = True
                End If

                '获取与地沟相交的柱子-百分比扣减体积计算
                If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7480)) OrElse arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7504))) Then

                    ' As with the category above, the two rule strings 7480 and 7504 are
                    ' alternatives for the same filtered collection.
                    arrInterElem.colInterTXJC = FilterIntersectElement(curEle, Me.colTxjc, True)
                    If Not arrInterElem.colInterTXJC Is Nothing AndAlso arrInterElem.colInterTXJC.Count > 0 Then isHaveInterElement = True

                End If

                '获取与设备基础相交的柱子-百分比扣减体积计算
                If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10946))) Then
                    arrInterElem.colInterSBJC = FilterIntersectElement(curEle, Me.colSbjc, True)
                    If Not arrInterElem.colInterSBJC Is Nothing AndAlso arrInterElem.colInterSBJC.Count > 0 Then isHaveInterElement = True
                End If

                '求取相交的围墙 --处理
                If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4660))) Then
                    ' From here on most categories receive the whole class collection without
                    ' filtering and do not touch isHaveInterElement; the helpers that consume them
                    ' decide what really overlaps.
                    arrInterElem.colInterTWall = Me.colTwall
                End If

                '求取相交的梁 --处理
                If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4702))) Then
                    ' A girder rule fills two collections at once, the plain girders and
                    ' colRFQGirder, which GetPoleBoardAverPly and GetPoleSubVol read as separate
                    ' inputs.
                    arrInterElem.colInterGirder = colGirder
                    arrInterElem.listInterRFQGirder = Me.colRFQGirder
                End If

                '求取相交的板 --处理
                If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4678))) Then
                    arrInterElem.colInterBoard = Me.colFloor
                End If

                '求取相交的栏杆底座
                If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4690))) Then
                    arrInterElem.colInterMCD = Me.colMCD
                End If

                '求取相交的预制柱 --处理
                If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11030))) Then
                    arrInterElem.colInterYZZ = Me.colYZZ
                End If

                '求取相交的预制梁 --处理
                If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11042))) Then
                    arrInterElem.colInterYZL = colYZL
                End If

                '求取相交的预制梁墙(弧形)
                If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11054))) Then
                    ' Both wall rules (11054 here, 11066 next) copy into the same colInterYZQ, so
                    ' when both rules are present the collection holds members from both colYZQ
                    ' and colYZNEQ.
                    CopyCollection(Me.colYZQ, arrInterElem.colInterYZQ)
                End If

                '求取相交的预制梁墙（不规则）
                If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11066))) Then
                    CopyCollection(Me.colYZNEQ, arrInterElem.colInterYZQ)
                End If

                '求取相交的预制板
                If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11082))) Then
                    arrInterElem.colInterYZB = colYZB
                End If

                '求取相交的预制圆弧梯板
                If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11094))) Then
                    arrInterElem.colInterYZYTB = Me.colYZYTB
                    ' Unlike the unfiltered categories above, these three stair-slab collections
                    ' set isHaveInterElement whenever the unfiltered class collection is
                    ' non-empty, even if none of its members meets the pole.
                    If Not arrInterElem.colInterYZYTB Is Nothing AndAlso arrInterElem.colInterYZYTB.Count > 0 Then isHaveInterElement = True
                End If

                '求取相交的预制矩形梯板
                If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11110))) Then
                    arrInterElem.colInterYZKTB = Me.colYZKTB
                    If Not arrInterElem.colInterYZKTB Is Nothing AndAlso arrInterElem.colInterYZKTB.Count > 0 Then isHaveInterElement = True
                End If

                '求取相交的预制L型梯板
                If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11126))) Then
                    arrInterElem.colInterYZLT = Me.colYZLT
                    If Not arrInterElem.colInterYZLT Is Nothing AndAlso arrInterElem.colInterYZLT.Count > 0 Then isHaveInterElement = True
                End If

                '求取相交的墙柱
                If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(28246)) AndAlso arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(28266))) Then


                    ' This collection is set only when both rule strings 28246 and 28266 are
                    ' present; one alone leaves colInterQL at its default.
                    arrInterElem.colInterQL = Me.colQl


                End If

            End If

            ' GetGZZWallVolume, called next, receives these accumulators and is followed by reads
            ' of them, so the wall overlap volumes in cubic millimetres come out of that call;
            ' they start at 0, so any it leaves untouched subtract nothing.
            Dim arrOverObjClass As List(Of OverObjClass) = Nothing
            Dim curWallTotalOverVol As Double = 0
            Dim curWallInOverVol As Double = 0
            Dim curWallOutOverVol As Double = 0
            Dim curWallSuperposeOverVol As Double = 0
            Dim curWallThroughOverVol As Double = 0
            Dim curWallPassageVol As Double = 0
            '获取柱子被闭合截面轮廓切割后的体积
            GetGZZWallVolume(curEle, CurGraphy, arrInterElem.colInterYZZ, arrInterElem.colInterYZL, _
                arrInterElem.colInterYZQ, arrInterElem.colInterTWall, ishave, CGCondition, arrOverObjClass, curWallTotalOverVol, _
                    curWallInOverVol, curWallOutOverVol, curWallPassageVol, colOpeningInfo, _
                    curWallSuperposeOverVol, arrInterElem.colInterYZB, curWallThroughOverVol)

            Dim curOpeningHeight As Double = 0 '单个预留孔高度的体积
            Dim isNeedAddOpeningInfo As Boolean = False
            Dim AddColFloorVolume As Double = 0
            Dim AddGirderColVolume As Double = 0
            Dim AddListRFQGirderColVolume As Double = 0

            Dim pipeSectionsVol As Double = 0
            Dim steelPlateScalpingsVol As Double = 0
            ' The returned AddFloorVolume is used as a length, not a volume: it is subtracted from
            ' tempHeight and shown divided by 1000 as metres. The same call supplies the girder,
            ' pipe-section and steel-plate deductions and isNeedAddOpeningInfo.
            AddFloorVolume = GetPoleBoardAverPly(curEle, CurGraphy, arrInterElem.colInterBoard, _
                                                 arrInterElem.colInterGirder, arrInterElem.listInterRFQGirder, arrOverObjClass, _
                                                 ishave, CGCondition, curOpeningHeight, AddColFloorVolume, AddGirderColVolume, _
                                                 AddListRFQGirderColVolume, isNeedAddOpeningInfo, colOpeningInfo, arrInterElem.colInterQL, _
                                                 pipeSectionsVol, arrInterElem.colInterMCD, steelPlateScalpingsVol)
            '==========添加支架============
            GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, zcHeight, CGCondition, ZJCCondition)
            ' GetJLCGZJCCondition runs before this; curCondition and ishave were captured from
            ' CGCondition earlier, while the tests below read CGCondition and ZJCCondition afresh.
            ' curSecNum stays 0 unless GetAddfloor sets it.
            Dim curSecNum As Integer = 0
            ' The path for calculation rules whose name contains the string from ol99ukmDA(27938)
            ' ignores curCondition and uses only the overlap-based deductions.
            If curCalcRuleName.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(27938)) Then
                ' Section text is added only when the pole is taller than the joint height and
                ' ZJCCondition is positive; GetAddfloor supplies the remark text and sets
                ' curSecNum used in the characteristic and the split multiplier.
                If zcHeight > CGCondition AndAlso ZJCCondition > 0 Then
                    calcResult.remark &= GetAddfloor(zcHeight, CGCondition, ZJCCondition, CGAddFloorMethod.mode, curSecNum) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                    calcResult.characteristic = characteristic & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11392) & curSecNum & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4646)
                End If
                ' The formula is display text only; each term is converted to metres or cubic
                ' metres separately, so a term added to the result below must also be added here
                ' to keep the two matching.
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8356) & CTDbl(area / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13616) & CTDbl(tempHeight / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4064) _
                & CTDbl(AddFloorVolume / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23004) _
                & CTDbl(curWallTotalOverVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23026) _
                & CTDbl(curWallInOverVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23046) _
                & CTDbl(curWallOutOverVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23066) _
                & CTDbl(curWallThroughOverVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23090) _
                & CTDbl(curWallSuperposeOverVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14182) _
                & CTDbl(curWallPassageVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(27762) _
                & CTDbl(AddGirderColVolume / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(28318) _
                & CTDbl(pipeSectionsVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(28336) _
                & CTDbl(steelPlateScalpingsVol / 1000 / 1000 / 1000)
                ' Worked example: area 160000 (400 x 400), tempHeight 3000, AddFloorVolume 120 and
                ' no overlaps give 160000 x 2880 = 460800000 mm³, divided by 1000 three times =
                ' 0.4608 m³.
                calcResult.result = (area * (tempHeight - AddFloorVolume) - curWallTotalOverVol - curWallThroughOverVol _
                                - curWallInOverVol - curWallSuperposeOverVol - curWallOutOverVol - curWallPassageVol _
                                - AddGirderColVolume - pipeSectionsVol _
                                - steelPlateScalpingsVol) _
                               / 1000 / 1000 / 1000
                ' With the split mode string from ol99ukmDA(7274) the formula is wrapped and the
                ' volume multiplied by curSecNum; if GetAddfloor was not called above, curSecNum
                ' is still 0 and the result becomes 0.
                If CGSplitMethod.mode = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7274) Then
                    calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8052) & calcResult.formula & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11406) & curSecNum
                    calcResult.result = calcResult.result * curSecNum
                End If

                '计算扣减量核查内容开始
                GetDedectionsCheckContent(curEle, colOpeningInfo, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
                ' Returning here keeps the whole-volume code below from overwriting this result;
                ' the deduction check above has already run.
                Return
            ElseIf CGVolMethod.mode = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15552) Then
                '分段计算柱子体积，此时需要截取闭合轮廓的自定义体积
                CalcGZZSplitCGVol(elem, cursolid, zcHeight, isHaveInterElement, isHaveInterElementUp, arrInterElem, _
                                               CGVolMethod, CGAddFloorMethod, CGSplitMethod, calcResult, countItem, characteristic)
                ' The split path does all of its own result and check work, so this branch ends
                ' without calling GetDedectionsCheckContent here.
                Return
            Else '整体计算柱子体积
                '分析施工缝高度，分区间计算柱子，然后汇总求和
                If zcHeight > CGCondition Then
                    ' When zcHeight does not exceed CGCondition, formula and result are left as
                    ' they were, yet the deduction check after this block still runs.
                    If ZJCCondition > 0 Then
                        calcResult.remark &= GetAddfloor(zcHeight, CGCondition, ZJCCondition, CGAddFloorMethod.mode, curSecNum) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                        calcResult.characteristic = characteristic & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11392) & curSecNum & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4646)
                    End If
                    '体积减去相交的体积
                    If isHaveInterElement OrElse isGenericModel Then
                        ' Intersection volumes are measured on a solid: the pole's own solid, or
                        ' the part of it above the joint when the volume mode matches.
                        Dim tempSolid As Solid = cursolid
                        ' The same ol99ukmDA(7274) string that selects the split multiplier is
                        ' tested here against CGVolMethod instead.
                        If CGVolMethod.mode = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7274) Then
                            ' Joint elevation in feet, Revit's internal length unit: millimetres
                            ' divided by 304.8. Example: zcDownHeight 1000 plus CGCondition 500
                            ' gives 1500 / 304.8 ≈ 4.921 ft.
                            Dim curH As Double = (Me.zcDownHeight + CGCondition) / 304.8
                            Dim pla As Plane = Ops.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, curH))
                            ' CutWithHalfSpace keeps the part of the solid on the side the plane
                            ' normal points to, so with normal +Z only the portion above the joint
                            ' remains for GetPoleSubVol.
                            tempSolid = BooleanOperationsUtils.CutWithHalfSpace(cursolid, pla)
                        End If

                        ' isHaveInterElementUp is never set in this method, so it is always passed
                        ' as False.
                        Dim volInfo As PoleVolInfo = GetPoleSubVol(tempSolid, isHaveInterElementUp, arrInterElem, colOpeningInfo, countItem)
                        ' Display formula only: it lists every intersection volume in cubic
                        ' metres; the sum in the next statement is computed independently, so both
                        ' must change together.
                        calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8356) & CTDbl(area / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13616) _
                                            & CTDbl(tempHeight / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4064) & CTDbl(curCondition / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(27744) _
                                            & CTDbl(volInfo.InterYZZVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11186) & CTDbl(volInfo.InterYZLVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11202) _
                                            & CTDbl(volInfo.InterYZQVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11218) & CTDbl(volInfo.InterYZNEQVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11256) _
                                            & CTDbl(volInfo.InterYZBVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11272) & CTDbl(volInfo.InterYZYTBVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11292) _
                                            & CTDbl(volInfo.InterYZKTBVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11312) & CTDbl(volInfo.InterYZLTVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11330) _
                                            & CTDbl(volInfo.InterXGVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7728) _
                                            & CTDbl(volInfo.InterZDVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11344) & CTDbl(volInfo.InterZMVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7692) _
                                            & CTDbl(volInfo.InterMTJVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7710) & CTDbl(volInfo.InterDLJCVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7754) _
                                            & CTDbl(volInfo.InterJSJVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7770) & CTDbl(volInfo.InterJCLVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7786) _
                                            & CTDbl(volInfo.InterTXJCVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11238) & CTDbl(volInfo.InterSBJCVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5534) _
                                            & CTDbl(volInfo.InterTWallVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7834) & CTDbl(volInfo.InterGirderVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(27762) _
                                            & CTDbl(volInfo.InterRFQGirderVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7860) & CTDbl(volInfo.InterBoardVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13524) _
                                            & CTDbl(volInfo.InterMCDVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13540) & CTDbl(volInfo.InterQLVol / 1000 / 1000 / 1000)

                        ' Gross volume uses the net height minus the joint, then subtracts all 23
                        ' intersection volumes. Example: 160000 x (3000 - 500) = 400000000 mm³ =
                        ' 0.4 m³ before deductions.
                        calcResult.result = area * (tempHeight - curCondition) / 1000 / 1000 / 1000 - (volInfo.InterYZZVol + volInfo.InterYZLVol + volInfo.InterYZQVol + volInfo.InterYZNEQVol + volInfo.InterYZBVol + volInfo.InterYZYTBVol _
                            + volInfo.InterYZKTBVol + volInfo.InterYZLTVol + volInfo.InterXGVol _
                            + volInfo.InterZDVol + volInfo.InterZMVol + volInfo.InterTWallVol _
                            + volInfo.InterGirderVol + volInfo.InterRFQGirderVol + volInfo.InterBoardVol + volInfo.InterMCDVol _
                            + volInfo.InterQLVol + volInfo.InterSBJCVol + volInfo.InterMTJVol + volInfo.InterDLJCVol + volInfo.InterJSJVol + volInfo.InterJCLVol + volInfo.InterTXJCVol) / 1000 / 1000 / 1000

                    Else
                        ' The two formula variants differ only in the separator text placed before
                        ' AddFloorVolume (ol99ukmDA(14972) versus ol99ukmDA(5504)); the numbers
                        ' shown are the same.
                        If isNeedAddOpeningInfo Then
                            calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8356) & CTDbl(area / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13616) _
                                            & CTDbl(tempHeight / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14972) & CTDbl(AddFloorVolume / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4064) & CTDbl(curCondition / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23004) _
                                            & CTDbl(curWallTotalOverVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23026) & CTDbl(curWallInOverVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23046) _
                                            & CTDbl(curWallOutOverVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23066) & CTDbl(curWallThroughOverVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23090) _
                                            & CTDbl(curWallSuperposeOverVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14182) _
                                            & CTDbl(curWallPassageVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(27762) _
                                            & CTDbl(AddGirderColVolume / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(28318) _
                                            & CTDbl(pipeSectionsVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(28336) _
                                            & CTDbl(steelPlateScalpingsVol / 1000 / 1000 / 1000)
                        Else
                            ' Same terms as the branch above, so the resulting volume does not
                            ' depend on isNeedAddOpeningInfo.
                            calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8356) & CTDbl(area / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13616) _
                                            & CTDbl(tempHeight / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5504) & CTDbl(AddFloorVolume / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4064) & CTDbl(curCondition / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23004) _
                                            & CTDbl(curWallTotalOverVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23026) & CTDbl(curWallInOverVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23046) _
                                            & CTDbl(curWallOutOverVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23066) & CTDbl(curWallThroughOverVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23090) _
                                            & CTDbl(curWallSuperposeOverVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14182) _
                                            & CTDbl(curWallPassageVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(27762) _
                                            & CTDbl(AddGirderColVolume / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(28318) _
                                            & CTDbl(pipeSectionsVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(28336) _
                                            & CTDbl(steelPlateScalpingsVol / 1000 / 1000 / 1000)
                        End If

                        ' Both the height reduction and the joint come off the height before
                        ' multiplying. Example: 160000 x (3000 - 120 - 500) = 380800000 mm³ =
                        ' 0.3808 m³ before overlap deductions.
                        calcResult.result = (area * (tempHeight - AddFloorVolume - curCondition) - curWallTotalOverVol - curWallThroughOverVol _
                                        - curWallInOverVol - curWallSuperposeOverVol - curWallOutOverVol - curWallPassageVol _
                                        - AddGirderColVolume - pipeSectionsVol _
                                        - steelPlateScalpingsVol) _
                                       / 1000 / 1000 / 1000
                    End If
                    ' Applies to either deduction style above; as in the rule-name path, curSecNum
                    ' is 0 when ZJCCondition was not positive, which zeroes the result.
                    If CGSplitMethod.mode = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7274) Then
                        calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8052) & calcResult.formula & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11406) & curSecNum
                        calcResult.result = calcResult.result * curSecNum
                    End If
                End If
                '计算扣减量核查内容开始
                GetDedectionsCheckContent(curEle, colOpeningInfo, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
            End If
        End If

    End Sub
End Class
