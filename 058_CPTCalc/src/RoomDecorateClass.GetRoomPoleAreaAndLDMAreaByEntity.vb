' Computes area deductions for the element passed as ldm (or a room): holes cut through
' overlapping boards, and column footprints. Each deduction is returned as an area together with a
' text formula. Each method filters candidates (board holes or poles) by outline overlap, height
' range and an area threshold. It wraps the survivors as OverObjClass records that carry an
' outline, top and bottom heights and an element id, and merges them with caller-supplied hole
' collections through AddTwoCollection. GetOverObjWithoutRepeat then resolves the merged records
' against the outline and a layer collection, and each loop sums only the returned records whose
' element is of the wanted kind. The merged collections go back ByRef, so the hole result of
' GetLDMHoleAreaByEntity can be passed into either pole method as colLdmBoardHoleParam.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Math
Imports CptLib
Imports CadLib
Imports ElevationLib
Imports GraphicsMathLib
Imports GeometryLib
Imports System.Collections.ObjectModel
Imports dbg = System.Diagnostics
Imports DecorationCalc.Draralix.DecorationCalculation

Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase


    ''' <summary>
    ''' Returns the summed area of deduction records of class Comp.门 found under the ldm outline,
    ''' and builds holeFormula from them. On the early exits colLdmBoardHoleParam receives
    ''' colLdmHoleParam unchanged; otherwise it receives the merge of ldm, room and board holes.
    ''' </summary>
    Private Function GetLDMHoleAreaByEntity(ByVal ldm As Element, ByVal RoomCurEle As Element, ByVal ldmAreaGraphy As GraphicsWithHole, ByVal colLdmHoleParam As Collection, ByVal colRoomHoleParam As Collection, ByVal listBoard As List(Of Element), ByVal condition As Double, ByVal colJSJobj As Collection, ByRef holeFormula As String, ByRef RoomFormula As String, ByRef RoomArea As Double, ByRef colLdmBoardHoleParam As Collection) As Double

        holeFormula = ""


        Dim holeArea As Double = 0
        Dim bottomHeight As Double = 0
        Dim upheight As Double = 0
        ' Top and bottom heights come from ldm, not from each board, and are stamped on every
        ' board hole record below as well as on the ldm record.
        MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, ldm, upheight, bottomHeight)
        ' With no boards there is nothing to add, so the ldm holes pass through as the merged
        ' result and the deduction is zero; this exit happens before colRoomHoleParam is read.
        If listBoard Is Nothing OrElse listBoard.Count = 0 Then
            colLdmBoardHoleParam = colLdmHoleParam
            Return 0
        End If

        Dim colBoard As New Collection   '如果房间和板相交则要算板的洞
        ' col gathers the bottom-face outlines of every board except curEle; each candidate hole
        ' is later intersected with each of them.
        Dim col As New Collection
        For Each board As Element In listBoard
            If board.Id = curEle.Id Then Continue For
            Dim btmFace As Face = CalcGeometry3D.GetHostObjectBottomFace(board)
            ' Only planar bottom faces are converted; missing faces, other face types and failed
            ' conversions are skipped.
            If btmFace Is Nothing OrElse Not TypeOf btmFace Is PlanarFace Then Continue For
            Dim area As GraphicsWithHole = CalcTransform.TransformFaceToAreaGraphy(btmFace)
            If area Is Nothing Then Continue For
            col.Add(area.areaObj)
        Next

        ' Unlike the first loop, this one does not skip curEle, so its holes are also candidates.
        For Each ele As Element In listBoard
            Dim holeList As Collection = GetHoleObj(m_doc, m_app, ele, Nothing)
            If holeList Is Nothing OrElse holeList.Count <= 0 Then
                Continue For
            End If
            For Each hole As GraphicsBlock In holeList
                ' A board hole that overlaps any object in colJSJobj is skipped.
                If colJSJobj IsNot Nothing AndAlso colJSJobj.Count <> 0 Then
                    Dim bFlag As Boolean = False
                    For Each jsjHole As GraphicsBlock In colJSJobj
                        If OverlayClass.IsOverGraphy1(jsjHole, hole) Then
                            bFlag = True
                            Exit For
                        End If
                    Next
                    If bFlag Then
                        Continue For
                    End If
                End If
                ' Holes that do not overlap the ldm outline are ignored.
                If OverlayClass.IsOverGraphy1(ldmAreaGraphy.areaObj, hole) Then
                    Dim bFlag As Boolean = False
                    For Each bdHole As Object In col
                        Dim crossArea As GraphicsBlock() = Nothing
                        Dim crossHoleArea As Double = 0
                        ' GetOverGraphy fills crossArea with the intersection pieces of one board
                        ' bottom and the hole, and their areas are summed.
                        OverlayClass.GetOverGraphy(CadObj, bdHole, hole, crossArea)
                        If Not crossArea Is Nothing AndAlso crossArea.Count > 0 Then
                            For Each var In crossArea
                                crossHoleArea += var.CalcArea
                            Next
                            ' Once any board gives a non-empty intersection whose summed area does
                            ' not exceed the hole's own area, bFlag stays set and the hole is not
                            ' recorded.
                            If crossHoleArea - hole.CalcArea <= 0 Then
                                '如果板和墙相交洞将板的洞裁掉了
                                bFlag = True
                            End If
                        End If

                    Next
                    If bFlag = False Then
                        ' Holes at or below the condition area are dropped; e.g. with condition
                        ' 300000, a 500 by 500 hole (250000) is skipped.
                        If hole.CalcArea > condition Then
                            Dim overObj As New OverObjClass
                            overObj.obj = hole
                            overObj.upHeight = upheight
                            overObj.downHeight = bottomHeight
                            ' id is the owning board's id, so every hole of one board shares it.
                            overObj.id = ele.Id.IntegerValue
                            colBoard.Add(overObj)
                        End If
                    End If
                End If
            Next
        Next

        ' colRoomHoleParam must not be Nothing here. With no board holes and no room holes, the
        ' result is again the ldm holes alone.
        If colBoard.Count = 0 AndAlso colRoomHoleParam.Count = 0 Then
            colLdmBoardHoleParam = colLdmHoleParam
            Return 0
        End If

        ' The merged output is built in two steps: ldm plus room holes first, then the board hole
        ' records appended to the same colLdmBoardHoleParam.
        AddTwoCollection(colLdmHoleParam, colRoomHoleParam, colLdmBoardHoleParam)
        AddTwoCollection(colBoard, Nothing, colLdmBoardHoleParam)

        Dim ldmOverObj As New OverObjClass
        ldmOverObj.obj = ldmAreaGraphy.areaObj
        ldmOverObj.holes = ldmAreaGraphy.holeObjs
        ldmOverObj.upHeight = upheight
        ldmOverObj.downHeight = bottomHeight
        ldmOverObj.id = ldm.Id.IntegerValue

        Dim colDeduLayer As New Collection
        Dim colLayerParam As New Collection

        ' Keys equal the values; Collection.Add raises an error on a repeated key, so each layer
        ' name appears once.
        colLayerParam.Add(Layer.楼地面构造层.ToString, Layer.楼地面构造层.ToString)
        colLayerParam.Add(Layer.楼地面装饰层.ToString, Layer.楼地面装饰层.ToString)
        colLayerParam.Add(Layer.天地壁柱面层.ToString, Layer.天地壁柱面层.ToString)

        Dim colOverObjDedu As Collection = Nothing
        ' colDeduLayer is empty here and the layer names go in the following slot, whereas both
        ' pole methods pass their layer collection first and Nothing second.
        GetOverObjWithoutRepeat(ldmOverObj, colDeduLayer, colLayerParam, colLdmBoardHoleParam, colOverObjDedu)
        If colOverObjDedu IsNot Nothing AndAlso colOverObjDedu.Count > 0 Then
            ' Collection indexes start at 1.
            For i As Integer = 1 To colOverObjDedu.Count
                Dim holeOverObj As OverObjClass = colOverObjDedu(i)
                ' Records with no id, id 0 or the id of RoomCurEle are skipped; the element is
                ' then looked up, and only those whose component class name equals Comp.門.ToString
                ' count.
                If IsDBNull(holeOverObj.id) OrElse holeOverObj.id = 0 OrElse holeOverObj.id = RoomCurEle.Id.IntegerValue Then Continue For

                Dim objName As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(holeOverObj.id)), m_doc)
                If objName = "" OrElse objName <> Comp.门.ToString Then Continue For


                Dim width As Double = 0
                Dim height As Double = 0
                Dim area As Double = 0
                ' When CalcArea returns False, only its area output is used. Otherwise width times
                ' height is used and written as a product; e.g. width 900 and height 2100 add
                ' 900*2100/1000/1000 = 1.89 and append CTDbl(0.9) & "*" & CTDbl(2.1).
                If BaseGraphy.CalcArea(holeOverObj.obj, width, height, area) = False Then
                    holeArea += area / 1000 / 1000
                    ' Terms are joined with "+" only after the first one.
                    If holeFormula <> "" Then holeFormula &= "+"
                    holeFormula &= CTDbl(area / 1000 / 1000)
                    Continue For
                End If
                holeArea += width * height / 1000 / 1000
                If holeFormula <> "" Then holeFormula &= "+"
                holeFormula &= CTDbl(width / 1000) & "*" & CTDbl(height / 1000)

            Next
        End If

        ' Parentheses are added only when something was deducted, so an empty formula stays empty.
        If holeArea > 0 Then
            holeFormula = "(" & holeFormula & ")"
        End If

        '暂时不减柱子的面积
        Return holeArea
    End Function

    ''' <summary>
    ''' Sums pole footprints to deduct at the single level roomHeight over the room outline.
    ''' Candidates from colCrossPole are merged with colLdmBoardHoleParam into
    ''' colLdmBoardHoleAndPoleParam before deduction. col3DCheckId must already exist, and each
    ''' counted pole id is added to it once.
    ''' </summary>
    Public Function GetRoomPoleArea(ByVal room As Element, ByVal roomHeight As Double, ByVal ldmAreaGraphy As GraphicsWithHole, ByVal poleAreaCondition As Double, ByVal colCrossPole As Collection, ByVal colCrossWallLB As Collection, ByVal colLdmBoardHoleParam As Collection, ByRef formula As String, ByRef colLdmBoardHoleAndPoleParam As Collection, ByRef col3DCheckId As Collection) As Double
        formula = ""
        If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then Return 0

        Dim holeBoardArea As Double = 0
        '母板洞上的小洞
        Dim sngColArea As Double() = Nothing
        '跨板洞柱子面积
        Dim rArea() As Double = Nothing
        Dim hArea() As Double = Nothing
        Dim colPoleCrossWallLB As Collection = Nothing
        Dim colCrossPoleObj As New Collection
        For Each pole As Element In colCrossPole
            Dim listPar As List(Of Parameter) = pole.GetParameters(ParamClass.PoleTypeMark)
            ' Poles whose first PoleTypeMark parameter reads ParamClass.想上后延中 are never
            ' candidates.
            If listPar IsNot Nothing AndAlso listPar.Count > 0 AndAlso listPar(0).AsValueString = ParamClass.想上后延中 Then
                Continue For
            End If
            Dim upheight As Integer = 0
            Dim bottomHeight As Integer = 0
            Dim bTemp As Boolean = False
            MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, pole, upheight, bottomHeight)
            ' The room level is passed as both top and bottom, so a pole is kept when IsCross
            ' reports a crossing or when its top or bottom height equals roomHeight exactly.
            If IsCross(roomHeight, roomHeight, upheight, bottomHeight, 0) = False AndAlso roomHeight <> upheight AndAlso roomHeight <> bottomHeight Then
                Continue For
            End If

            Dim moutline As GraphicsBlock = Nothing
            MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, pole, moutline)
            If moutline Is Nothing Then
                Continue For
            End If
            ' In single or some-component mode the caller's colCrossWallLB is reused for every
            ' pole; otherwise GetLDMPoleCrossWallLB recomputes it per pole, and the result feeds
            ' IsDLPole.
            If IsSingleComponentCalc = True OrElse IsSomeComponentCalc = True Then
                colPoleCrossWallLB = colCrossWallLB
            Else
                GetLDMPoleCrossWallLB(pole, colPoleCrossWallLB)
            End If

            ' A pole that IsDLPole accepts is kept only when its outline area reaches
            ' poleAreaCondition.
            If IsDLPole(pole, True, colPoleCrossWallLB) = True AndAlso moutline.CalcArea < poleAreaCondition Then
                Continue For
            End If
            Dim overObj As New OverObjClass
            overObj.obj = moutline
            ' The record carries the pole's own heights here, whereas GetLDMPoleAreaByEntity
            ' stamps the ldm heights instead.
            overObj.upHeight = upheight
            overObj.downHeight = bottomHeight
            overObj.id = pole.Id.IntegerValue
            colCrossPoleObj.Add(overObj)
        Next


        ' With no surviving pole the deduction is zero and colLdmBoardHoleAndPoleParam is left as
        ' the caller passed it.
        If colCrossPoleObj.Count = 0 Then Return 0
        AddTwoCollection(colCrossPoleObj, colLdmBoardHoleParam, colLdmBoardHoleAndPoleParam)
        If colLdmBoardHoleAndPoleParam Is Nothing OrElse colLdmBoardHoleAndPoleParam.Count = 0 Then Return 0
        Dim colCrossWallLayer As New Collection
        colCrossWallLayer.Add(Layer.楼地面构造层.ToString, Layer.楼地面构造层.ToString)
        colCrossWallLayer.Add(Comp.门.ToString, Comp.门.ToString)
        colCrossWallLayer.Add(Layer.天地壁柱面层.ToString, Layer.天地壁柱面层.ToString)
        Dim ldmDeduOverObj As New OverObjClass
        ldmDeduOverObj.obj = ldmAreaGraphy.areaObj
        ldmDeduOverObj.holes = ldmAreaGraphy.holeObjs
        ' The room outline becomes a zero-thickness record at roomHeight.
        ldmDeduOverObj.upHeight = roomHeight
        ldmDeduOverObj.downHeight = roomHeight
        ldmDeduOverObj.id = room.Id.IntegerValue
        Dim colOverObjDedu As Collection = Nothing


        GetOverObjWithoutRepeat(ldmDeduOverObj, colCrossWallLayer, Nothing, colLdmBoardHoleAndPoleParam, colOverObjDedu)


        Dim judgeObj As New Judgement
        If colOverObjDedu IsNot Nothing AndAlso colOverObjDedu.Count > 0 Then
            For i As Integer = 1 To colOverObjDedu.Count
                Dim holeOverObj As OverObjClass = colOverObjDedu(i)
                If IsDBNull(holeOverObj.id) OrElse holeOverObj.id = 0 Then Continue For
                Dim curElem As Element = m_doc.GetElement(New ElementId(holeOverObj.id))
                ' Only records whose element Judgement.IsPole accepts are counted.
                If judgeObj.IsPole(m_doc, curElem) = False Then Continue For

                If IsSingleComponentCalc = True OrElse IsSomeComponentCalc = True Then
                    colPoleCrossWallLB = colCrossWallLB
                Else
                    GetLDMPoleCrossWallLB(curElem, colPoleCrossWallLB)
                End If

                Dim poleheight As Double = 0
                Dim poleWidth As Double = 0
                Dim poleArea As Double = 0
                ' When CalcArea returns True, width and height go into two parallel arrays for a
                ' product formula; otherwise only the area goes into sngColArea.
                If BaseGraphy.CalcArea(holeOverObj.obj, poleWidth, poleheight, poleArea) = True Then
                    '如果在风洞的底，无论柱大于等于或小于一平抹灰, 都不扣柱
                    If IsDLPole(curElem, True, colPoleCrossWallLB) = False AndAlso poleArea < poleAreaCondition Then
                        Continue For
                    End If

                    ' ReDim Preserve to the current Length grows the array by one slot, and Length
                    ' - 1 is that new slot; e.g. length 2 becomes 3 and index 2 is written.
                    If hArea Is Nothing Then
                        ReDim hArea(0)
                    Else
                        ReDim Preserve hArea(hArea.Length)
                    End If
                    ' hArea holds widths and rArea holds heights, and ReturnFormula receives hArea
                    ' first.
                    hArea(hArea.Length - 1) = poleWidth

                    If rArea Is Nothing Then
                        ReDim rArea(0)
                    Else
                        ReDim Preserve rArea(rArea.Length)
                    End If
                    rArea(rArea.Length - 1) = poleheight

                Else
                    '如果在风洞的底，无论柱大于等于或小于一平抹灰, 都不扣柱
                    If IsDLPole(curElem, True, colPoleCrossWallLB) = False AndAlso poleArea < poleAreaCondition Then
                        Continue For
                    End If
                    If sngColArea Is Nothing Then
                        ReDim sngColArea(0)
                    Else
                        ReDim Preserve sngColArea(sngColArea.Length)
                    End If
                    sngColArea(sngColArea.Length - 1) = poleArea
                End If
                ' The total always uses the poleArea output of CalcArea, even where the formula
                ' shows width and height.
                holeBoardArea += poleArea

                ' The Contains check guards Add, which would fail on a key already present.
                If col3DCheckId.Contains(holeOverObj.id.ToString) = False Then
                    col3DCheckId.Add(holeOverObj.id, holeOverObj.id.ToString)
                End If
            Next
        End If
        '序列化小洞的面积
        formula = ReturnSubPoleFormula(sngColArea)
        ' The formula text is the single-area terms followed by the width-height terms.
        formula &= ReturnFormula(hArea, rArea)
        If Not formula Is Nothing And formula.Length > 0 Then
            ' The last character of the combined text is removed before the parentheses are added.
            formula = "(" & formula.Substring(0, formula.Length - 1) & ")"
        End If
        Return holeBoardArea
    End Function


    ''' <summary>
    ''' Does the same deduction as GetRoomPoleArea, but over the height range of ldm. Poles are kept
    ''' when IsCross finds their range crossing the ldm's top and bottom, and both the pole records
    ''' and the ldm record use those ldm heights.
    ''' </summary>
    Public Function GetLDMPoleAreaByEntity(ByVal ldm As Element, ByVal ldmAreaGraphy As GraphicsWithHole, ByVal poleAreaCondition As Double, ByVal colCrossPole As Collection, ByVal colCrossWallLB As Collection, ByVal colLdmBoardHoleParam As Collection, ByRef formula As String, ByRef colLdmBoardHoleAndPoleParam As Collection, ByRef col3DCheckId As Collection) As Double
        formula = ""
        If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then Return 0

        Dim holeBoardArea As Double = 0
        '母板洞上的小洞
        Dim sngColArea As Double() = Nothing
        '跨板洞柱子面积
        Dim rArea() As Double = Nothing
        Dim hArea() As Double = Nothing
        Dim bttHt As Integer = 0
        Dim uppHt As Integer = 0
        MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, ldm, uppHt, bttHt)

        Dim colPoleCrossWallLB As Collection = Nothing
        Dim colCrossPoleObj As New Collection
        For Each pole As Element In colCrossPole
            Dim listPar As List(Of Parameter) = pole.GetParameters(ParamClass.PoleTypeMark)
            If listPar IsNot Nothing AndAlso listPar.Count > 0 AndAlso listPar(0).AsValueString = ParamClass.想上后延中 Then
                Continue For
            End If
            Dim upheight As Integer = 0
            Dim bottomHeight As Integer = 0
            Dim bTemp As Boolean = False
            MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, pole, upheight, bottomHeight)
            ' There is no extra equality test here, so only what IsCross accepts becomes a
            ' candidate.
            If IsCross(uppHt, bttHt, upheight, bottomHeight, 0) Then


                Dim moutline As GraphicsBlock = Nothing
                MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, pole, moutline)
                If moutline Is Nothing Then
                    Continue For
                End If

                If IsSingleComponentCalc = True OrElse IsSomeComponentCalc = True Then
                    colPoleCrossWallLB = colCrossWallLB
                Else
                    GetLDMPoleCrossWallLB(pole, colPoleCrossWallLB)
                End If

                ' Poles that IsDLPole accepts are dropped when under poleAreaCondition; other
                ' poles pass this stage regardless of size.
                If IsDLPole(pole, True, colPoleCrossWallLB) Then
                    If moutline.CalcArea < poleAreaCondition Then
                        Continue For
                    End If
                End If

                Dim overObj As New OverObjClass
                overObj.obj = moutline
                ' Pole records take the ldm's heights rather than the pole's own.
                overObj.upHeight = uppHt
                overObj.downHeight = bttHt
                overObj.id = pole.Id.IntegerValue
                colCrossPoleObj.Add(overObj)
            End If
        Next

        If colCrossPoleObj.Count = 0 Then Return 0
        AddTwoCollection(colCrossPoleObj, colLdmBoardHoleParam, colLdmBoardHoleAndPoleParam)
        If colLdmBoardHoleAndPoleParam Is Nothing OrElse colLdmBoardHoleAndPoleParam.Count = 0 Then Return 0
        Dim colCrossWallLayer As New Collection
        ' Four literal keys come before the layer and component names in the collection passed to
        ' GetOverObjWithoutRepeat.
        colCrossWallLayer.Add("DeductItem1", "DeductItem1")
        colCrossWallLayer.Add("DeductItem2", "DeductItem2")
        colCrossWallLayer.Add("DeductItem3", "DeductItem3")
        colCrossWallLayer.Add("DeductItem4", "DeductItem4")
        colCrossWallLayer.Add(Layer.楼地面构造层.ToString, Layer.楼地面构造层.ToString)
        colCrossWallLayer.Add(Comp.门.ToString, Comp.门.ToString)
        colCrossWallLayer.Add(Layer.天地壁柱面层.ToString, Layer.天地壁柱面层.ToString)
        Dim ldmDeduOverObj As New OverObjClass
        ldmDeduOverObj.obj = ldmAreaGraphy.areaObj
        ldmDeduOverObj.holes = ldmAreaGraphy.holeObjs
        ldmDeduOverObj.upHeight = uppHt
        ldmDeduOverObj.downHeight = bttHt
        ldmDeduOverObj.id = ldm.Id.IntegerValue
        Dim colOverObjDedu As Collection = Nothing


        GetOverObjWithoutRepeat(ldmDeduOverObj, colCrossWallLayer, Nothing, colLdmBoardHoleAndPoleParam, colOverObjDedu)


        Dim judgeObj As New Judgement
        If colOverObjDedu IsNot Nothing AndAlso colOverObjDedu.Count > 0 Then
            For i As Integer = 1 To colOverObjDedu.Count
                Dim holeOverObj As OverObjClass = colOverObjDedu(i)
                If IsDBNull(holeOverObj.id) OrElse holeOverObj.id = 0 Then Continue For
                Dim curElem As Element = m_doc.GetElement(New ElementId(holeOverObj.id))
                If judgeObj.IsPole(m_doc, curElem) = False Then Continue For

                If IsSingleComponentCalc = True OrElse IsSomeComponentCalc = True Then
                    colPoleCrossWallLB = colCrossWallLB
                Else
                    GetLDMPoleCrossWallLB(curElem, colPoleCrossWallLB)
                End If

                Dim poleheight As Double = 0
                Dim poleWidth As Double = 0
                Dim poleArea As Double = 0
                If BaseGraphy.CalcArea(holeOverObj.obj, poleWidth, poleheight, poleArea) = True Then

                    ' Every pole is size-filtered here: an area or a width-times-height product
                    ' below poleAreaCondition skips it.
                    If poleArea < poleAreaCondition OrElse poleWidth * poleheight < poleAreaCondition Then
                        Continue For
                    End If

                    If hArea Is Nothing Then
                        ReDim hArea(0)
                    Else
                        ReDim Preserve hArea(hArea.Length)
                    End If
                    ' In this method hArea holds heights and rArea holds widths, and ReturnFormula
                    ' gets rArea first, so both pole methods hand widths first.
                    hArea(hArea.Length - 1) = poleheight

                    If rArea Is Nothing Then
                        ReDim rArea(0)
                    Else
                        ReDim Preserve rArea(rArea.Length)
                    End If
                    rArea(rArea.Length - 1) = poleWidth

                Else

                    ' The single-area branch applies the same threshold.
                    If poleArea < poleAreaCondition Then
                        Continue For
                    End If

                    If sngColArea Is Nothing Then
                        ReDim sngColArea(0)
                    Else
                        ReDim Preserve sngColArea(sngColArea.Length)
                    End If
                    sngColArea(sngColArea.Length - 1) = poleArea
                End If
                ' Only areas at or above the threshold are added to the total and recorded in
                ' col3DCheckId.
                If poleArea >= poleAreaCondition Then
                    holeBoardArea += poleArea

                    If col3DCheckId.Contains(holeOverObj.id.ToString) = False Then
                        col3DCheckId.Add(holeOverObj.id, holeOverObj.id.ToString)
                    End If
                End If

            Next
        End If

        '序列化小洞的面积
        formula = ReturnSubPoleFormula(sngColArea)
        ' The width array is passed first, followed by the height array, after the single-area
        ' terms.
        formula &= ReturnFormula(rArea, hArea)
        ' The last character is removed and the rest is wrapped in parentheses when any text was
        ' produced.
        If Not formula Is Nothing And formula.Length > 0 Then
            formula = "(" & formula.Substring(0, formula.Length - 1) & ")"
        End If
        Return holeBoardArea
    End Function


End Class
