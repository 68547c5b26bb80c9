' Gathers, for one element, the neighbouring components that overlap it both in height and in
' plan, and returns them as LevelAreaGraphy records. GetLevelAreaGraphy2 first fixes the element's
' absolute top and bottom heights and its own area graphic. It then walks the candidate groups in
' a fixed order: cross girders, strip boards, boards, side girders, the two end girders, crossing
' walls and precomputed pole/wall/girder areas. The girder-like groups share one height recipe,
' the BaseGraphy.IsCross height test, an isBottom/isTop filter and a planar overlap test. Walls
' and the precomputed areas leave out parts of that chain.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CadLib.CommonUtil
Imports CptLib
Imports CadLib
Imports ElevationLib

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Returns LevelAreaGraphy items, each holding an area graphic, its up and down heights in
    ''' millimetres and its source element. isBottom and isTop select which side's filter applies.
    ''' The areaGraphy argument is used only for the board overlap test. Any collection may be
    ''' Nothing or empty. The result is an empty collection when every group is empty or when the
    ''' current element's own area graphic cannot be built.
    ''' </summary>
    Private Function GetLevelAreaGraphy2(ByVal elem As Element, ByVal isBottom As Boolean, ByVal isTop As Boolean, ByVal areaGraphy As CadLib.GraphicsBlock, ByVal poleWallGirderAreaParam As Collection, ByVal colCrossGirder As Collection, ByVal colCrossCT As Collection, ByVal colCrossBoard As Collection, ByVal colCrossQWall As Collection, ByVal colEndGirder0 As Collection, ByVal colEndGirder1 As Collection, ByVal colSideGirder As Collection) As Collection
        Dim resultColl As New Collection
        ' The shortcut looks only at the eight candidate collections; areaGraphy plays no part in
        ' it.
        If (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) AndAlso _
            (colEndGirder0 Is Nothing OrElse colEndGirder0.Count = 0) AndAlso _
            (colEndGirder1 Is Nothing OrElse colEndGirder1.Count = 0) AndAlso _
            (colSideGirder Is Nothing OrElse colSideGirder.Count = 0) AndAlso _
            (poleWallGirderAreaParam Is Nothing OrElse poleWallGirderAreaParam.Count = 0) AndAlso _
            (colCrossCT Is Nothing OrElse colCrossCT.Count = 0) AndAlso _
            (colCrossBoard Is Nothing OrElse colCrossBoard.Count = 0) AndAlso _
            (colCrossQWall Is Nothing OrElse colCrossQWall.Count = 0) Then
            Return resultColl
        End If
        '计算顶标高
        Dim upHeight0 As Double = 0
        Dim downHeight0 As Double = 0
        ' This helper fills the bottom height first and the top second. upHeight0 and downHeight0
        ' become the reference range for every test below, and upHeight0 also anchors the girder
        ' height alignment.
        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elem, downHeight0, upHeight0)

        '计算Top和Bottom的高程信息
        Dim elemTopHeight As Integer = 0
        Dim elemBottomHeight As Integer = 0
        ' elemTopHeight is read again only when the end girders are compared; the bottom value is
        ' not used later.
        MemoryProperDataClass.GetGriderHeight(m_doc, elem, elemTopHeight, elemBottomHeight, m_app)

        ' areaGraphy0 is the reference shape for the girder overlap tests. If it cannot be built,
        ' nothing can be compared, so the method returns early.
        Dim areaGraphy0 = ConstructGirderAreaObj(elem)
        If areaGraphy0 Is Nothing Then Return resultColl

        '判断贯穿梁区域是否相交
        If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each crossElem As Element In colCrossGirder
                Dim tmpElemUpHeight = 0
                Dim tmpElemDownHeight = 0
                Dim componentLineGraphy = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, crossElem)
                If componentLineGraphy Is Nothing Then Continue For
                Dim lineWidth = GriderClass.GetGirderXS(componentLineGraphy, crossElem)
                ' A section factor within 0.0001 of 1 means the girder's absolute heights are
                ' taken directly. Otherwise they are rebuilt from its bounding box and beam
                ' height.
                If Math.Abs(lineWidth - 1) < 0.0001 Then
                    MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, crossElem, tmpElemDownHeight, tmpElemUpHeight)
                Else
                    ' The bounding box is taken in the element's owner view. Revit reports Z in
                    ' feet, so multiplying by 304.8 gives millimetres, matching the other heights.
                    Dim boundingBox = crossElem.BoundingBox(m_doc.GetElement(crossElem.OwnerViewId))
                    Dim elemHigh = boundingBox.Max.Z * 304.8
                    Dim elemLow = boundingBox.Min.Z * 304.8
                    Dim elemMidheight = (elemHigh + elemLow) / 2
                    Dim beamHeight = 0
                    MemoryProperDataClass.GetGriderHeight(m_doc, crossElem, beamHeight, 0, m_app)
                    tmpElemUpHeight = elemMidheight + beamHeight / 2
                    tmpElemDownHeight = elemMidheight - beamHeight / 2
                    ' Shifting both ends by upHeight0 minus the computed top moves the top onto
                    ' the current element's top and leaves the bottom one beam height below it, so
                    ' the box midpoint effectively cancels out. Example: upHeight0 3600 and
                    ' beamHeight 300 give 3600 and 3300.
                    Dim adjustment = upHeight0 - tmpElemUpHeight
                    tmpElemUpHeight += adjustment
                    tmpElemDownHeight += adjustment
                End If
                ' The reference heights are cast to Integer before the test. Only candidates that
                ' BaseGraphy.IsCross accepts against the current range go on.
                If BaseGraphy.IsCross(CInt(upHeight0), CInt(downHeight0), tmpElemUpHeight, tmpElemDownHeight, 0) Then
                    ' For a bottom level, a candidate is dropped when its bottom sits at least 1
                    ' mm above the current bottom. For a top level, it is dropped when its top
                    ' sits at least 1 mm below the current top. Example: with downHeight0 3000, a
                    ' bottom of 3000.5 is kept and 3002 is dropped.
                    If (isBottom AndAlso tmpElemDownHeight > downHeight0 AndAlso Math.Abs(tmpElemDownHeight - downHeight0) >= 1) OrElse (isTop AndAlso tmpElemUpHeight < upHeight0 AndAlso Math.Abs(tmpElemUpHeight - upHeight0) >= 1) Then
                        Continue For
                    End If
                    Dim otherAreaGrap = ConstructGirderAreaObj(crossElem)
                    ' A girder is recorded only when it passes the height checks and its own area
                    ' graphic overlaps areaGraphy0 in plan.
                    If otherAreaGrap IsNot Nothing AndAlso GraphicsMathLib.OverlayClass.IsOverGraphy(areaGraphy0, otherAreaGrap) Then
                        Dim tmpStruc As New LevelAreaGraphy
                        tmpStruc.areaGraphy = otherAreaGrap
                        tmpStruc.upheight = tmpElemUpHeight
                        tmpStruc.downheight = tmpElemDownHeight
                        tmpStruc.elem = crossElem
                        resultColl.Add(tmpStruc)
                    End If
                End If
            Next
        End If
        '条板
        If colCrossCT IsNot Nothing AndAlso colCrossCT.Count > 0 Then
            ' Strip boards reuse the girder height recipe and filters. When one runs parallel to
            ' the current graphic, only the element with the higher id keeps the comparison, so
            ' each parallel pair is examined from one side only.
            For Each crossElem1 As Element In colCrossCT
                Dim tmpElemUpHeight = 0
                Dim tmpElemDownHeight = 0
                Dim componentLineGraphy = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, crossElem1)
                If componentLineGraphy Is Nothing Then Continue For
                Dim lineWidth = GriderClass.GetGirderXS(componentLineGraphy, crossElem1)
                '与当前图元平行的楼板必须大于当前图元
                If GraphicsMathLib.LayerObjectClass.IsParallelObj(componentLineGraphy, Me.CurGraphy) AndAlso _
                   crossElem1.Id.IntegerValue < elem.Id.IntegerValue Then Continue For
                If Math.Abs(lineWidth - 1) < 0.0001 Then
                    MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, crossElem1, tmpElemDownHeight, tmpElemUpHeight)
                Else
                    Dim boundingBox = crossElem1.BoundingBox(m_doc.GetElement(crossElem1.OwnerViewId))
                    Dim elemHigh = boundingBox.Max.Z * 304.8
                    Dim elemLow = boundingBox.Min.Z * 304.8
                    Dim elemMidheight = (elemHigh + elemLow) / 2
                    Dim beamHeight = 0
                    MemoryProperDataClass.GetGriderHeight(m_doc, crossElem1, beamHeight, 0, m_app)
                    tmpElemUpHeight = elemMidheight + beamHeight / 2
                    tmpElemDownHeight = elemMidheight - beamHeight / 2
                    Dim adjustment = upHeight0 - tmpElemUpHeight
                    tmpElemUpHeight += adjustment
                    tmpElemDownHeight += adjustment
                End If
                If BaseGraphy.IsCross(CInt(upHeight0), CInt(downHeight0), tmpElemUpHeight, tmpElemDownHeight, 0) Then
                    If (isBottom AndAlso tmpElemDownHeight > downHeight0 AndAlso Math.Abs(tmpElemDownHeight - downHeight0) >= 1) OrElse (isTop AndAlso tmpElemUpHeight < upHeight0 AndAlso Math.Abs(tmpElemUpHeight - upHeight0) >= 1) Then
                        Continue For
                    End If
                    Dim otherAreaGrap = ConstructGirderAreaObj(crossElem1)
                    If otherAreaGrap IsNot Nothing AndAlso GraphicsMathLib.OverlayClass.IsOverGraphy(areaGraphy0, otherAreaGrap) Then
                        Dim tmpStruc As New LevelAreaGraphy
                        tmpStruc.areaGraphy = otherAreaGrap
                        tmpStruc.upheight = tmpElemUpHeight
                        tmpStruc.downheight = tmpElemDownHeight
                        tmpStruc.elem = crossElem1
                        resultColl.Add(tmpStruc)
                    End If
                End If
            Next
        End If
        '板
        If colCrossBoard IsNot Nothing AndAlso colCrossBoard.Count > 0 Then
            For Each crossElem1 As Element In colCrossBoard
                If TypeOf crossElem1 Is FamilyInstance Then
                Else
                    Dim isBoardXS As Boolean = False
                    BoardClass.GetBoardXS(crossElem1.Document, m_app, crossElem1, isBoardXS)
                End If
                Dim tmpElemUpHeight = 0
                Dim tmpElemDownHeight = 0
                ' Unlike the girder helper, this board helper takes the top height before the
                ' bottom.
                MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, crossElem1, tmpElemUpHeight, tmpElemDownHeight)
                If BaseGraphy.IsCross(CInt(upHeight0), CInt(downHeight0), tmpElemUpHeight, tmpElemDownHeight, 0) Then
                    If (isBottom AndAlso tmpElemDownHeight > downHeight0 AndAlso Math.Abs(tmpElemDownHeight - downHeight0) >= 1) OrElse (isTop AndAlso tmpElemUpHeight < upHeight0 AndAlso Math.Abs(tmpElemUpHeight - upHeight0) >= 1) Then
                        Continue For
                    End If
                    Dim areaGraphy1 = GetBoardBottomAreaObj(crossElem1)
                    ' Boards are tested with IsOverGraphy1, using their bottom face area against
                    ' the areaGraphy argument rather than against areaGraphy0.
                    If areaGraphy1 IsNot Nothing AndAlso GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, areaGraphy1) Then
                        Dim tmpStruc As New LevelAreaGraphy
                        tmpStruc.areaGraphy = areaGraphy1
                        tmpStruc.upheight = tmpElemUpHeight
                        tmpStruc.downheight = tmpElemDownHeight
                        tmpStruc.elem = crossElem1
                        resultColl.Add(tmpStruc)
                    End If
                End If
            Next
        End If
        '判断附加梁区域是否相交
        If colSideGirder IsNot Nothing AndAlso colSideGirder.Count > 0 Then
            For Each sideElem As Element In colSideGirder
                Dim sideUpHeight As Integer = 0
                Dim sideDownheight As Integer = 0
                Dim bFL = m_doc.GetElement(New ElementId(sideElem.Id.IntegerValue))
                Dim classid As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(bFL, m_doc, IDS_ATTRIBUTE_CLASS)
                '获取当前的类型ID
                Dim curelemid = m_doc.GetElement(New ElementId(elem.Id.IntegerValue))
                ' Class names come from the IDS_ATTRIBUTE_CLASS attribute. Side girders of a
                ' different class are compared whatever their id. One of the same class is
                ' compared only when its id is higher, so each such pair is handled once and the
                ' element never meets itself.
                Dim curggclassid = ElevationLib.MemoryProperDataClass.GetComponentClassName(curelemid, m_doc, IDS_ATTRIBUTE_CLASS)
                '同种梁只与编号不小于当前图元的其他梁比较
                If curggclassid = classid AndAlso (sideElem.Id = elem.Id OrElse sideElem.Id.IntegerValue < elem.Id.IntegerValue) Then
                    Continue For
                End If
                Dim componentLineGraphy = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, sideElem)
                If componentLineGraphy Is Nothing Then Continue For
                Dim lineWidth = GriderClass.GetGirderXS(componentLineGraphy, sideElem)
                If Math.Abs(lineWidth - 1) < 0.0001 Then
                    MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, sideElem, sideDownheight, sideUpHeight)
                Else
                    Dim boundingBox = sideElem.BoundingBox(m_doc.GetElement(sideElem.OwnerViewId))
                    Dim elemHigh = boundingBox.Max.Z * 304.8
                    Dim elemLow = boundingBox.Min.Z * 304.8
                    Dim elemMidheight = (elemHigh + elemLow) / 2
                    Dim beamHeight = 0
                    MemoryProperDataClass.GetGriderHeight(m_doc, sideElem, beamHeight, 0, m_app)
                    ' sideUpHeight and sideDownheight are declared Integer, so these millimetre
                    ' values are stored as whole numbers before the alignment shift.
                    sideUpHeight = elemMidheight + beamHeight / 2
                    sideDownheight = elemMidheight - beamHeight / 2
                    Dim adjustment = upHeight0 - sideUpHeight
                    sideUpHeight += adjustment
                    sideDownheight += adjustment
                End If
                If BaseGraphy.IsCross(CInt(upHeight0), CInt(downHeight0), sideUpHeight, sideDownheight, 0) Then
                    If (isBottom AndAlso sideDownheight > downHeight0 AndAlso Math.Abs(sideDownheight - downHeight0) >= 1) OrElse (isTop AndAlso sideUpHeight < upHeight0 AndAlso Math.Abs(sideUpHeight - upHeight0) >= 1) Then
                        Continue For
                    End If
                    Dim otherAreaGraphy = ConstructGirderAreaObj(sideElem)
                    If otherAreaGraphy IsNot Nothing AndAlso GraphicsMathLib.OverlayClass.IsOverGraphy(areaGraphy0, otherAreaGraphy) Then
                        Dim tmpStruc As New LevelAreaGraphy
                        tmpStruc.areaGraphy = otherAreaGraphy
                        tmpStruc.upheight = sideUpHeight
                        tmpStruc.downheight = sideDownheight
                        tmpStruc.elem = sideElem
                        resultColl.Add(tmpStruc)
                    End If
                End If
            Next
        End If
        ' Holds at most two end girders, one per end, that survive the parallel and top-height
        ' checks below.
        Dim endCollection As New Collection
        '判断端部梁(一端)是否相交
        If colEndGirder0 IsNot Nothing AndAlso colEndGirder0.Count > 0 AndAlso colEndGirder0.Count = 1 Then
            Dim endElem As Element = colEndGirder0.Item(1)
            ' A parallel end girder is ignored. A crossing one is kept only if its top from
            ' GetGriderHeight is strictly above the current element's top. Example: 3600 against
            ' 3500 is kept, while 3500 against 3500 is not.
            If GraphicsMathLib.LayerObjectClass.IsParallelObj(MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, endElem), Me.CurGraphy) Then
            Else
                Dim elemTopHeight1 = 0
                Dim elemBottomHeight1 = 0
                MemoryProperDataClass.GetGriderHeight(m_doc, endElem, elemTopHeight1, elemBottomHeight1, m_app)
                If elemTopHeight1 > elemTopHeight Then
                    endCollection.Add(endElem)
                End If
            End If
        End If
        '判断端部梁(另一端)是否相交
        If colEndGirder1 IsNot Nothing AndAlso colEndGirder1.Count > 0 AndAlso colEndGirder1.Count = 1 Then
            Dim endElem As Element = colEndGirder1.Item(1)
            If GraphicsMathLib.LayerObjectClass.IsParallelObj(MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, endElem), Me.CurGraphy) Then
            Else
                Dim elemTopHeight1 = 0
                Dim elemBottomHeight1 = 0
                MemoryProperDataClass.GetGriderHeight(m_doc, endElem, elemTopHeight1, elemBottomHeight1, m_app)
                If elemTopHeight1 > elemTopHeight Then
                    endCollection.Add(endElem)
                End If
            End If
        End If
        '端部梁区域
        If endCollection.Count > 0 Then
            For Each endElem As Element In endCollection
                ' Skips the current element in case it was passed in as its own end girder.
                If endElem.Id = elem.Id Then
                    Continue For
                End If
                Dim tmpElemUpHeight = 0
                Dim tmpElemDownHeight = 0
                Dim componentLineGraphy = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, endElem)
                If componentLineGraphy Is Nothing Then Continue For
                Dim lineWidth = GriderClass.GetGirderXS(componentLineGraphy, endElem)
                If Math.Abs(lineWidth - 1) < 0.0001 Then
                    MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, endElem, tmpElemDownHeight, tmpElemUpHeight)
                Else
                    Dim boundingBox = endElem.BoundingBox(m_doc.GetElement(endElem.OwnerViewId))
                    Dim elemHigh = boundingBox.Max.Z * 304.8
                    Dim elemLow = boundingBox.Min.Z * 304.8
                    Dim elemMidheight = (elemHigh + elemLow) / 2
                    Dim beamHeight = 0
                    MemoryProperDataClass.GetGriderHeight(m_doc, endElem, beamHeight, 0, m_app)
                    tmpElemUpHeight = elemMidheight + beamHeight / 2
                    tmpElemDownHeight = elemMidheight - beamHeight / 2
                    Dim adjustment = upHeight0 - tmpElemUpHeight
                    tmpElemUpHeight += adjustment
                    tmpElemDownHeight += adjustment
                End If
                If BaseGraphy.IsCross(CInt(upHeight0), CInt(downHeight0), tmpElemUpHeight, tmpElemDownHeight, 0) Then
                    If (isBottom AndAlso tmpElemDownHeight > downHeight0 AndAlso Math.Abs(tmpElemDownHeight - downHeight0) >= 1) OrElse (isTop AndAlso tmpElemUpHeight < upHeight0 AndAlso Math.Abs(tmpElemUpHeight - upHeight0) >= 1) Then
                        Continue For
                    End If
                    Dim otherAreaGraphy = ConstructGirderAreaObj(endElem)
                    ' End girders use IsOverGraphy1 against areaGraphy0, where cross and side
                    ' girders use IsOverGraphy.
                    If otherAreaGraphy IsNot Nothing AndAlso GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy0, otherAreaGraphy) Then
                        Dim tmpStruc As New LevelAreaGraphy
                        tmpStruc.areaGraphy = otherAreaGraphy
                        tmpStruc.upheight = tmpElemUpHeight
                        tmpStruc.downheight = tmpElemDownHeight
                        tmpStruc.elem = endElem
                        resultColl.Add(tmpStruc)
                    End If
                End If

            Next
        End If
        '获取与墙相交的区域
        If colCrossQWall IsNot Nothing AndAlso colCrossQWall.Count > 0 Then
            For Each crossElem4 As Element In colCrossQWall
                Dim upquneHeight1 As Double = 0.0
                Dim downqueHeight1 As Double = 0.0
                MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, crossElem4, upquneHeight1, downqueHeight1)
                ' AndAlso binds tighter than OrElse, so this is the same bottom/top filter as
                ' above. Here it runs before the height test.
                If isBottom AndAlso downqueHeight1 > downHeight0 AndAlso Math.Abs(downqueHeight1 - downHeight0) >= 1 OrElse (isTop AndAlso upquneHeight1 < upHeight0 AndAlso Math.Abs(upquneHeight1 - upHeight0) >= 1) Then
                    Continue For
                End If
                ' The wall height test uses the instance fields Me.upheight and Me.downHeight, not
                ' upHeight0 and downHeight0. No planar test follows, so any wall whose graphic can
                ' be built is recorded whole.
                If BaseGraphy.IsCross(Me.upheight, Me.downHeight, CInt(upquneHeight1), CInt(downqueHeight1), 0) Then
                    Dim graphy As GraphicsBlock = BaseGraphy.GetWallGraphy(crossElem4)
                    If Not graphy Is Nothing Then

                        Dim tmpStruc As New LevelAreaGraphy
                        tmpStruc.areaGraphy = graphy
                        tmpStruc.upheight = upquneHeight1
                        tmpStruc.downheight = downqueHeight1
                        tmpStruc.elem = crossElem4
                        resultColl.Add(tmpStruc)
                    End If
                End If
            Next
        End If
        '获取分区内的与墙相交的区域
        If poleWallGirderAreaParam IsNot Nothing AndAlso poleWallGirderAreaParam.Count > 0 Then
            ' Precomputed entries already carry their graphic and heights. They pass only the
            ' bottom/top filter, and their element is looked up from the stored id.
            For Each poleGirderParam As OverObjClass In poleWallGirderAreaParam
                '限定在一定范围内搜索柱转角，以获取一定的效率
                If isBottom AndAlso poleGirderParam.downHeight > downHeight0 AndAlso Math.Abs(poleGirderParam.downHeight - downHeight0) >= 1 OrElse (isTop AndAlso poleGirderParam.upHeight < upHeight0 AndAlso Math.Abs(poleGirderParam.upHeight - upHeight0) >= 1) Then
                    Continue For
                End If
                Dim tmpStruc As New LevelAreaGraphy
                tmpStruc.areaGraphy = poleGirderParam.obj
                tmpStruc.upheight = poleGirderParam.upHeight
                tmpStruc.downheight = poleGirderParam.downHeight
                tmpStruc.elem = m_doc.GetElement(New ElementId(poleGirderParam.id))
                resultColl.Add(tmpStruc)
            Next
        End If
        ' Items appear in group order: cross girders, strip boards, boards, side girders, end
        ' girders, walls, then precomputed areas.
        Return resultColl
    End Function

End Class
