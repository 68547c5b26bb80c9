' Measures how the girders around one girder meet or cross it. Girders whose line ends touch the
' current line's ends are only sorted into two end lists. Girders that cross it are cut in plan
' against its line and area, and each overlap is classed by bottom level, top height, where the
' ends lie, relative size and pole overlap. The overlap length then goes to relater or bigger, or
' its side faces go to crossGirderArea. GetSideOverLen deducts side length already covered by
' registered obstacles. AddGirderParam then registers each processed cross girder, so later
' overlaps in the same loop take account of it.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports CadLib
Imports GraphicsMathLib
Imports CptLib
Imports GraphyMath
Imports ElevationLib

Partial Public Class LBQHJDClass
    Inherits BaseGraphy

    ''' <summary>
    ''' 计算与横梁左右端相连梁的长度
    ''' </summary>
    ''' <param name="girderSides">横梁的左右2条边</param>
    ''' <param name="colCrossGirder">环绕在横梁上所有梁集合</param>
    ''' <param name="isAddBottom">横梁有高优化掉一小部分梁是否要加上两梁节点包含的部分</param>
    ''' <param name="objParam1">考虑底标高横梁之间不同高 梁包含用到的参数 集合中:OverObjClass 排序好的集合</param>
    ''' <param name="objParam2">环绕在横梁上所有梁的包含集合</param>
    ''' <param name="bigger">横梁一侧所在梁宽大或相同的梁度及以包含面积</param>
    ''' <param name="relater">横梁一侧所在的梁长</param>
    ''' <param name="endGirder0">横梁左端相关联梁</param>
    ''' <param name="endGirder1">横梁右端相关联梁</param>
    ''' <param name="girderParam">用于记录需要扣除的柱、砼墙面积，横梁本身大于梁宽的面积 objParam2,3</param>
    ''' <param name="crossGirderArea">与横梁相连的所有梁面积包含面积(不是与横梁相关的当前边的所有梁)</param>
    Private Sub GetCrossGirderLength(ByVal girderElem As DB.Element, ByVal girderSides() As GraphicsBlock,
                               ByVal curGirderLineGraphy As GraphicsBlock, ByVal curGirderAreaGraphy As GraphicsBlock,
                                 ByVal colCrossGirder As Collection, ByVal isAddBottom As Boolean,
                               ByVal objParam1 As Collection, objParam2 As Collection, ByVal Poleobjs() As GraphicsBlock, _
                               ByRef bigger As Double, ByRef relater As Double, ByRef endGirder0 As ElementArray, _
                               ByRef endGirder1 As ElementArray, ByRef girderParam As Collection, _
                               ByRef crossGirderArea As Double, ByRef col3DCheckId As Collection)
        ' girderParam is ByRef, so creating it here hands a collection back to the caller even
        ' when nothing is added below.
        If girderParam Is Nothing Then girderParam = New Collection
        ' With no surrounding girders nothing is measured, and every other ByRef output keeps the
        ' value it came in with.
        If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then Exit Sub
        Dim girderUpheight As Integer = 0
        Dim girderDownheight As Integer = 0
        ' Absolute bottom and top heights of the current girder, held as integers. They are
        ' compared with each neighbour's heights for vertical overlap, the same-top test and
        ' bottom containment.
        ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(
      m_doc, m_app, girderElem, girderDownheight, girderUpheight)

        Dim curGirderBeg As New PointDouble
        Dim curGirderEnd As New PointDouble
        ' These two points drive the end-connection test and all the inside-area and on-outline
        ' tests below.
        curGirderLineGraphy.GetBegEndPoint(curGirderBeg, curGirderEnd)

        '模板横梁之前底标高
        Dim girderLevel As Double = 0
        ' girderLevel decides the branch for each neighbour: a level difference under 1 goes to
        ' the same-level cases, and anything else goes to the different-level cases.
        ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, girderElem, girderLevel, 0, m_app)

        Dim girderCls As New GriderClass
        For Each crossGirderElem As DB.Element In colCrossGirder
            ' Comparing integer ids keeps the current girder out if it appears in its own
            ' surrounding collection; otherwise it would overlap itself along its whole length.
            if(crossGirderElem.Id.IntegerValue = girderElem.Id.IntegerValue) then continue for '杜绝横梁本身被处理

            Dim tmpUpheight As Integer = 0
            Dim tmpDownheight As Integer = 0
            ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(
          m_doc, m_app, crossGirderElem, tmpDownheight, tmpUpheight)
            Dim crossHeight As Double = 0
            ' A neighbour is kept if IsCross reports vertical overlap (it also fills crossHeight)
            ' or if the current bottom is not above the neighbour's top. E.g. current bottom 3000
            ' against neighbour top 2800 is dropped unless IsCross holds.
            If Not (IsCross(girderUpheight, girderDownheight, tmpUpheight, tmpDownheight, crossHeight) OrElse girderDownheight <= tmpUpheight) Then Continue For

            Dim crossGirderLineGraphy As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(
              m_doc, m_app, crossGirderElem)
            ' A neighbour without a plan line cannot be intersected, so it is skipped and not
            ' registered.
            If crossGirderLineGraphy Is Nothing Then Continue For

            Dim crossBeg As New PointDouble
            Dim crossEnd As New PointDouble
            crossGirderLineGraphy.GetBegEndPoint(crossBeg, crossEnd)

            ' An end of the neighbour within 3 of either end of the current line makes it an
            ' end-connected girder. Such girders are only listed here and never measured for
            ' overlap.
            If ComponentMath.CalcDistance(crossBeg, curGirderBeg) < 3 OrElse
                ComponentMath.CalcDistance(crossEnd, curGirderBeg) < 3 OrElse
                ComponentMath.CalcDistance(crossBeg, curGirderEnd) < 3 OrElse
                ComponentMath.CalcDistance(crossEnd, curGirderEnd) < 3 Then
                ' endGirder0 and endGirder1 are appended to directly, so the caller must supply
                ' both. A short girder touching both ends of the current line goes into both
                ' lists.
                If ComponentMath.CalcDistance(curGirderBeg, crossBeg) < 3 OrElse ComponentMath.CalcDistance(curGirderBeg, crossEnd) < 3 Then
                    endGirder0.Append(crossGirderElem)
                End If
                If ComponentMath.CalcDistance(curGirderEnd, crossBeg) < 3 OrElse ComponentMath.CalcDistance(curGirderEnd, crossEnd) < 3 Then
                    endGirder1.Append(crossGirderElem)
                End If
            Else
                Dim isSameTop As Boolean = True
                ' Tops count as the same when they differ by less than 5: 3000 and 2996 match,
                ' 3000 and 2995 do not.
                If Math.Abs(girderUpheight - tmpUpheight) >= 5 Then isSameTop = False
                Dim isBottomIn As Boolean = False
                ' True when the current bottom lies within the neighbour's bottom-to-top range,
                ' ends included. Only then is the plan overlap area added as bottom area.
                If girderDownheight >= tmpDownheight AndAlso girderDownheight <= tmpUpheight Then isBottomIn = True
                Dim crossGirderAreaGraphy As GraphicsBlock = Nothing
                ' Plain outline of the neighbour. The different-level cases replace it with an
                ' extended outline before it is registered.
                crossGirderAreaGraphy = ConstructGirderAreaObj(crossGirderElem)
                ' A parallel neighbour gives no crossing overlap and is skipped entirely,
                ' including registration.
                If Not LayerObjectClass.IsParallelObj(curGirderLineGraphy, crossGirderLineGraphy) Then
                    Dim overLines() As GraphicsBlock = Nothing
                    Dim overAreas() As GraphicsBlock = Nothing
                    ' overLines are the pieces of the current line inside the neighbour area, and
                    ' overAreas are the shared plan areas. If either comes back Nothing, the
                    ' neighbour is ignored.
                    OverlayClass.GetOverObj1Graphy(CadObj, curGirderLineGraphy, crossGirderAreaGraphy, overLines)
                    OverlayClass.GetOverGraphy(CadObj, curGirderAreaGraphy, crossGirderAreaGraphy, overAreas)
                    If overLines IsNot Nothing AndAlso overAreas IsNot Nothing Then
                        Dim colOver As New Collection
                        ' Each overlap line is paired with the first overlap area it lies over. An
                        ' unmatched line still goes into colOver, with no area and no side lines.
                        For Each overLine As GraphicsBlock In overLines
                            Dim girderOver As New GirderOverClass
                            girderOver.overLine = overLine
                            For Each overArea As GraphicsBlock In overAreas
                                If OverlayClass.IsLineOverAreaGraphy(overLine, overArea) Then
                                    girderOver.overArea = overArea
                                    ' The overlap area's outline edges are scanned. Edges parallel
                                    ' to the current girder and lying on its area outline are the
                                    ' parts of the current girder's side faces that the neighbour
                                    ' occupies.
                                    For Each sideLine As GraphicsBlock In CType(overArea, UnionBlock).data
                                        If LayerObjectClass.IsParallelObj(sideLine, curGirderLineGraphy) AndAlso OverlayClass.IsOnObjPath(curGirderAreaGraphy, sideLine) Then
                                            If girderOver.overSideLine Is Nothing Then
                                                ' The array grows by one slot per match: the first
                                                ' ReDim gives length 1, and each ReDim Preserve to
                                                ' Length adds a slot that is filled at Length - 1.
                                                ReDim girderOver.overSideLine(0)
                                            Else
                                                ReDim Preserve girderOver.overSideLine(girderOver.overSideLine.Length)
                                            End If
                                            girderOver.overSideLine(girderOver.overSideLine.Length - 1) = sideLine
                                        End If
                                    Next
                                    Exit For
                                End If
                            Next
                            colOver.Add(girderOver)
                        Next
                        If colOver.Count <> 0 Then
                            For Each curOver As GirderOverClass In colOver
                                Dim overLine As GraphicsBlock = curOver.overLine
                                Dim overArea As GraphicsBlock = curOver.overArea
                                Dim overSideLines() As GraphicsBlock = curOver.overSideLine
                                Dim i As Integer = 0
                                Dim isOverPole As Boolean = False
                                Dim sideOverLen As Double = 0
                                ' AddGirderParam appends each processed neighbour's outline to
                                ' Poleobjs, so an overlap touching an earlier neighbour also
                                ' counts as over a pole here.
                                If Poleobjs IsNot Nothing Then
                                    For i = 0 To Poleobjs.Length - 1
                                        If OverlayClass.IsOverGraphy(Poleobjs(i), overArea) Then
                                            isOverPole = True
                                            Exit For
                                        End If
                                    Next
                                End If
                                ' overLen is the part of the current line inside the neighbour,
                                ' the amount that may be added to relater or bigger.
                                Dim overLen As Double = overLine.CalcLen()
                                Dim overBeg As New PointDouble
                                Dim overEnd As PointDouble
                                overLine.GetBegEndPoint(overBeg, overEnd)
                                Dim crossGirderLevel As Integer = 0
                                Dim crossGirderLevel2 As Integer = 0
                                ' The neighbour's level is compared with girderLevel to choose the
                                ' branch below.
                                ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, crossGirderElem, crossGirderLevel, crossGirderLevel2, m_app)
                                ' Packs the neighbour's element, end points, heights, level and
                                ' outline in a fixed order for IsHaveBiggerGirder.
                                Dim crossInfo As New Collection
                                crossInfo.Add(crossGirderElem)
                                crossInfo.Add(crossBeg)
                                crossInfo.Add(crossEnd)
                                crossInfo.Add(tmpUpheight)
                                crossInfo.Add(tmpDownheight)
                                crossInfo.Add(crossGirderLevel)
                                crossInfo.Add(crossGirderAreaGraphy)
                                Dim biggerGirder As DB.Element = Nothing
                                Dim isBiggerWidth As Boolean = False
                                ' isCalcArea is set when a counted overlap cannot be taken as
                                ' plain length because the tops differ or a pole is involved. The
                                ' side-face area below is then used instead.
                                Dim isCalcArea As Boolean = False

                                If Math.Abs(girderLevel - crossGirderLevel) < 1 Then
                                    ' A bigger girder at this spot drops the overlap. Continue For
                                    ' moves on to the next entry of colOver, so AddGirderParam is
                                    ' not run for it.
                                    If IsHaveBiggerGirder(crossInfo, curGirderAreaGraphy, curEle, biggerGirder, isBiggerWidth, 0) Then Continue For
                                    ' A current end lies strictly inside the neighbour area, not
                                    ' on its outline.
                                    If (LayerObjectClass.IsVisible(crossGirderAreaGraphy, curGirderBeg) OrElse LayerObjectClass.IsVisible(crossGirderAreaGraphy, curGirderEnd)) AndAlso
                                        Not OverlayClass.IsOnObjPath(crossGirderAreaGraphy, curGirderBeg) AndAlso Not OverlayClass.IsOnObjPath(crossGirderAreaGraphy, curGirderEnd) Then
                                        ' The two girders poke into each other, so the overlap is
                                        ' counted only when IsBigger holds for the current girder
                                        ' against the neighbour.
                                        If (LayerObjectClass.IsVisible(curGirderAreaGraphy, crossBeg) OrElse LayerObjectClass.IsVisible(curGirderAreaGraphy, crossEnd)) AndAlso
                                            Not OverlayClass.IsOnObjPath(curGirderAreaGraphy, crossBeg) AndAlso Not OverlayClass.IsOnObjPath(curGirderAreaGraphy, crossEnd) Then
                                            If IsBigger(girderElem, crossGirderElem, False) Then
                                                If isSameTop And Not isOverPole Then
                                                    ' With the same top and no pole, the overlap length
                                                    ' adds to relater. Overlaps longer than 1 also
                                                    ' record the neighbour's id in col3DCheckId, keyed
                                                    ' by the id string; Contains keeps one entry per id.
                                                    relater = relater + overLen
                                                    If overLen > 1 Then
                                                        If Not col3DCheckId.Contains(crossGirderElem.Id.IntegerValue.ToString) Then
                                                            col3DCheckId.Add(crossGirderElem.Id.IntegerValue, crossGirderElem.Id.IntegerValue.ToString)
                                                        End If
                                                    End If
                                                Else
                                                    isCalcArea = True
                                                End If
                                            End If
                                        Else
                                            ' The neighbour does not end strictly inside the
                                            ' current girder, so the overlap counts without any
                                            ' size comparison.
                                            If isSameTop And Not isOverPole Then
                                                relater = relater + overLen
                                                If overLen > 1 Then
                                                    If Not col3DCheckId.Contains(crossGirderElem.Id.IntegerValue.ToString) Then
                                                        col3DCheckId.Add(crossGirderElem.Id.IntegerValue, crossGirderElem.Id.IntegerValue.ToString)
                                                    End If
                                                End If
                                            Else
                                                isCalcArea = True
                                            End If
                                        End If
                                    ElseIf (OverlayClass.IsOnObjPath(crossGirderAreaGraphy, curGirderBeg) OrElse OverlayClass.IsOnObjPath(crossGirderAreaGraphy, curGirderEnd)) AndAlso
                                        (OverlayClass.IsOnObjPath(curGirderAreaGraphy, crossBeg) OrElse OverlayClass.IsOnObjPath(curGirderAreaGraphy, crossEnd)) Then
                                        ' Each girder has an end on the other's outline, so the
                                        ' overlap is counted only when IsBigger holds.
                                        If IsBigger(girderElem, crossGirderElem, False) Then
                                            If isSameTop And Not isOverPole Then
                                                relater = relater + overLen
                                                If overLen > 1 Then
                                                    If Not col3DCheckId.Contains(crossGirderElem.Id.IntegerValue.ToString) Then
                                                        col3DCheckId.Add(crossGirderElem.Id.IntegerValue, crossGirderElem.Id.IntegerValue.ToString)
                                                    End If
                                                End If
                                            Else
                                                isCalcArea = True
                                            End If
                                        End If
                                    ElseIf OverlayClass.IsOnObjPath(crossGirderAreaGraphy, curGirderBeg) OrElse OverlayClass.IsOnObjPath(crossGirderAreaGraphy, curGirderEnd) Then
                                        ' Reached when a current end is on the neighbour outline
                                        ' but no neighbour end is on the current outline. The
                                        ' overlap counts only if neither neighbour end is inside
                                        ' the current area.
                                        If Not LayerObjectClass.IsVisible(curGirderAreaGraphy, crossBeg) AndAlso Not LayerObjectClass.IsVisible(curGirderAreaGraphy, crossEnd) Then
                                            If OverlayClass.IsOnObjPath(curGirderAreaGraphy, crossBeg) OrElse OverlayClass.IsOnObjPath(curGirderAreaGraphy, crossEnd) Then
                                                If IsBigger(girderElem, crossGirderElem, False) Then
                                                    If isSameTop And Not isOverPole Then
                                                        relater = relater + overLen
                                                        If overLen > 1 Then
                                                            If Not col3DCheckId.Contains(crossGirderElem.Id.IntegerValue.ToString) Then
                                                                col3DCheckId.Add(crossGirderElem.Id.IntegerValue, crossGirderElem.Id.IntegerValue.ToString)
                                                            End If
                                                        End If
                                                    Else
                                                        isCalcArea = True
                                                    End If
                                                End If
                                            Else
                                                If isSameTop And Not isOverPole Then
                                                    relater = relater + overLen
                                                    If overLen > 1 Then
                                                        If Not col3DCheckId.Contains(crossGirderElem.Id.IntegerValue.ToString) Then
                                                            col3DCheckId.Add(crossGirderElem.Id.IntegerValue, crossGirderElem.Id.IntegerValue.ToString)
                                                        End If
                                                    End If
                                                Else
                                                    isCalcArea = True
                                                End If
                                            End If
                                        End If
                                    ElseIf Not LayerObjectClass.IsVisible(curGirderAreaGraphy, crossBeg) AndAlso Not LayerObjectClass.IsVisible(curGirderAreaGraphy, crossEnd) AndAlso
                                        Not OverlayClass.IsOnObjPath(curGirderAreaGraphy, crossBeg) AndAlso Not OverlayClass.IsOnObjPath(curGirderAreaGraphy, crossEnd) Then
                                        ' Neither neighbour end is inside or on the current area,
                                        ' so the neighbour runs across the current girder. The
                                        ' overlap is counted only when IsBigger holds.
                                        If IsBigger(girderElem, crossGirderElem, False) Then
                                            If isSameTop And Not isOverPole Then
                                                relater = relater + overLen
                                                If overLen > 1 Then
                                                    If Not col3DCheckId.Contains(crossGirderElem.Id.IntegerValue.ToString) Then
                                                        col3DCheckId.Add(crossGirderElem.Id.IntegerValue, crossGirderElem.Id.IntegerValue.ToString)
                                                    End If
                                                End If
                                            Else
                                                isCalcArea = True
                                            End If
                                        End If
                                    End If
                                Else
                                    ' A neighbour lower than the current girder is dropped before
                                    ' registration. Since levels within 1 were handled above, only
                                    ' higher neighbours continue.
                                    If girderLevel > crossGirderLevel Then Continue For
                                    ' Starts at 1, so the overlap is added at full length unless
                                    ' IsHaveBiggerGirder changes the rate.
                                    Dim widthRate As Double = 1
                                    If IsHaveBiggerGirder(crossInfo, curGirderAreaGraphy, girderElem, biggerGirder, isBiggerWidth, widthRate) Then
                                        If isBiggerWidth Then
                                            ' Differing tops are still counted when the current
                                            ' level equals crossHeight within PRECISION.
                                            If (isSameTop OrElse Math.Abs(girderLevel - crossHeight) < PRECISION) And Not isOverPole Then
                                                ' The overlap is scaled by the width rate: with
                                                ' widthRate 2, an overLen of 600 adds 300 to bigger.
                                                bigger = bigger + overLen / widthRate
                                                If overLen > 1 Then
                                                    If Not col3DCheckId.Contains(crossGirderElem.Id.IntegerValue.ToString) Then
                                                        col3DCheckId.Add(crossGirderElem.Id.IntegerValue, crossGirderElem.Id.IntegerValue.ToString)
                                                    End If
                                                End If
                                            Else
                                                isCalcArea = True
                                            End If
                                            ' The extended outline, built from colGirder and
                                            ' Poleobjs, is what AddGirderParam registers for this
                                            ' neighbour.
                                            crossGirderAreaGraphy = ConstructExtensionGirderAreaObj(crossGirderElem, crossGirderLineGraphy, colGirder, Poleobjs)
                                        Else
                                            ' A bigger girder exists but is not wider, so only
                                            ' that bigger girder's own overlap is counted. Other
                                            ' neighbours are skipped before registration.
                                            If crossGirderElem.Id <> biggerGirder.Id Then Continue For
                                            If (isSameTop OrElse Math.Abs(girderLevel - crossHeight) < PRECISION) And Not isOverPole Then
                                                bigger = bigger + overLen
                                                If overLen > 1 Then
                                                    If Not col3DCheckId.Contains(crossGirderElem.Id.IntegerValue.ToString) Then
                                                        col3DCheckId.Add(crossGirderElem.Id.IntegerValue, crossGirderElem.Id.IntegerValue.ToString)
                                                    End If
                                                End If
                                            Else
                                                isCalcArea = True
                                            End If
                                            crossGirderAreaGraphy = ConstructExtensionGirderAreaObj(crossGirderElem, crossGirderLineGraphy, colGirder, Poleobjs)
                                        End If
                                    Else
                                        ' No bigger girder was found, so the full overlap length
                                        ' goes to bigger.
                                        If (isSameTop OrElse Math.Abs(girderLevel - crossHeight) < PRECISION) And Not isOverPole Then
                                            bigger = bigger + overLen
                                            If overLen > 1 Then
                                                If Not col3DCheckId.Contains(crossGirderElem.Id.IntegerValue.ToString) Then
                                                    col3DCheckId.Add(crossGirderElem.Id.IntegerValue, crossGirderElem.Id.IntegerValue.ToString)
                                                End If
                                            End If
                                        Else
                                            isCalcArea = True
                                        End If
                                        crossGirderAreaGraphy = ConstructExtensionGirderAreaObj(crossGirderElem, crossGirderLineGraphy, colGirder, Poleobjs)
                                    End If
                                End If

                                If isCalcArea Then
                                    Dim overAreaValue As Double = 0
                                    If overArea IsNot Nothing Then
                                        ' overArea is Nothing when the overlap line matched no
                                        ' area, and the bottom value then stays 0.
                                        overAreaValue = overArea.CalcArea()
                                    End If
                                    Dim poleOverObjs() As GraphicsBlock = Nothing
                                    ' Pole pieces are subtracted from the overlap area. The result
                                    ' is clamped at 0, since several pole pieces together can
                                    ' exceed the area.
                                    GraphyMath.GetOverGraphy(CadObj, overArea, Poleobjs, poleOverObjs)
                                    Dim sideLen As Double
                                    If poleOverObjs IsNot Nothing AndAlso poleOverObjs.Length > 0 Then
                                        For Each poleOver As GraphicsBlock In poleOverObjs
                                            overAreaValue -= poleOver.CalcArea()
                                        Next
                                    End If
                                    If overAreaValue < 0 Then
                                        overAreaValue = 0
                                    End If
                                    sideLen = 0
                                    ' sideOverLen is declared inside the overlap loop, so the
                                    ' covered length starts at 0 for each overlap.
                                    If overSideLines IsNot Nothing AndAlso overSideLines.Length > 0 Then
                                        For Each sideLine As GraphicsBlock In overSideLines
                                            sideLen += sideLine.CalcLen()
                                            ' A side line crossing girderSides(0) is checked
                                            ' against objParam1, and any other side line against
                                            ' objParam2, so each side of the girder has its own
                                            ' obstacle set.
                                            If LayerObjectClass.GetCrossPartLen(sideLine, girderSides(0)) > 0 Then
                                                sideOverLen += GetSideOverLen(sideLine, objParam1)
                                            Else
                                                sideOverLen += GetSideOverLen(sideLine, objParam2)
                                            End If
                                        Next
                                    End If
                                    ' E.g. side lines of 400 and 400 give 800. With 300 covered,
                                    ' 500 is left, and a crossHeight of 200 adds 100000 to
                                    ' crossGirderArea.
                                    sideLen -= sideOverLen
                                    If sideLen < 0 Then
                                        sideLen = 0
                                    End If
                                    crossGirderArea = crossGirderArea + sideLen * crossHeight
                                    ' The plan overlap counts as bottom area only when isAddBottom
                                    ' is set and the current bottom lies within the neighbour's
                                    ' height range.
                                    If isAddBottom Then
                                        If isBottomIn Then
                                            crossGirderArea = crossGirderArea + overAreaValue
                                        End If
                                    End If
                                    ' On this path the id is recorded whatever the overlap length,
                                    ' unlike the length paths, which require more than 1.
                                    If Not col3DCheckId.Contains(crossGirderElem.Id.IntegerValue.ToString) Then
                                        col3DCheckId.Add(crossGirderElem.Id.IntegerValue, crossGirderElem.Id.IntegerValue.ToString)
                                    End If
                                End If
                                ' Registers the neighbour into girderParam, objParam1 and
                                ' objParam2 and grows Poleobjs, once per overlap that reaches
                                ' here. Later GetSideOverLen calls in this loop therefore deduct
                                ' it too. Poleobjs, objParam1 and objParam2 are ByVal, so a
                                ' replaced array or new collection stays local to this call.
                                AddGirderParam(crossGirderElem, crossGirderAreaGraphy, tmpUpheight, tmpDownheight, girderParam, objParam1, objParam2, Poleobjs)
                            Next
                        End If
                    End If
                End If
            End If

        Next
    End Sub


    ''' <summary>
    ''' Returns how much of a side line is covered by the obstacles in the given collection. The
    ''' caller subtracts this from the side length.
    ''' </summary>
    Private Function GetSideOverLen(ByVal lineGraphy As GraphicsBlock, ByVal poleWallGirderAreaParam As Collection) As Double
        Dim overObjsParam As New Collection
        If poleWallGirderAreaParam IsNot Nothing AndAlso poleWallGirderAreaParam.Count > 0 Then
            Dim overObjs() As GraphicsBlock = Nothing
            For Each poleWall As OverObjClass In poleWallGirderAreaParam
                ' Entries with no outline, or with an id that is DBNull or 0, are skipped. Zero-id
                ' pieces would also be left out of the sum below.
                If poleWall.obj Is Nothing OrElse IsDBNull(poleWall.id) OrElse poleWall.id = 0 Then Continue For
                ' Gets the pieces of the side line that lie inside this obstacle's outline.
                OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, poleWall.obj, overObjs)
                If overObjs IsNot Nothing Then
                    For Each overObj As GraphicsBlock In overObjs
                        ' Each piece keeps its obstacle's heights and id, and every piece gets
                        ' priority 0.
                        Dim param As New OverObjClass
                        param.obj = overObj
                        param.upHeight = poleWall.upHeight
                        param.downHeight = poleWall.downHeight
                        param.id = poleWall.id
                        param.priority = 0
                        overObjsParam.Add(param)
                    Next
                End If
            Next
        End If
        Dim lineLen As Double = 0
        Dim sortedOverParam As Collection = Nothing
        ' The pieces go through GetOrderObjParamWithoutRepeat, and only its output is summed.
        GetOrderObjParamWithoutRepeat(lineGraphy, overObjsParam, sortedOverParam)

        If sortedOverParam IsNot Nothing AndAlso sortedOverParam.Count > 0 Then
            For Each overParam As OverObjClass In sortedOverParam
                ' The numeric id is tested as a Boolean, so any non-zero id counts: pieces of 150
                ' and 200 give 350.
                If overParam.id Then
                    lineLen += overParam.obj.CalcLen()
                End If
            Next
        End If
        ' With a Nothing or empty collection, or no pieces on the line, the result is 0.
        Return lineLen
    End Function


    ''' <summary>
    ''' Records a processed girder's outline and heights as an obstacle entry in three collections
    ''' and adds the outline to the pole array.
    ''' </summary>
    Private Sub AddGirderParam(ByVal girder As DB.Element, ByVal girderAreaGraphy As GraphicsBlock, _
                        ByVal girderUpheight As Double, ByVal girderDownheight As Double, _
                        ByRef objParam1 As Collection, ByRef objParam2 As Collection, ByRef objParam3 As Collection, ByRef poleObjs() As GraphicsBlock)
        ' These are ByRef, so a Nothing collection is created and handed back to the caller.
        If objParam1 Is Nothing Then objParam1 = New Collection
        If objParam2 Is Nothing Then objParam2 = New Collection
        If objParam3 Is Nothing Then objParam3 = New Collection

        ' One entry carries the girder's outline, integer id and heights, and is added to all
        ' three collections.
        Dim param As New OverObjClass
        param.obj = girderAreaGraphy

        param.id = girder.Id.IntegerValue
        ' CInt rounds halves to even: 2999.5 becomes 3000, and 3000.5 also becomes 3000.
        param.upHeight = CInt(girderUpheight)
        param.downHeight = CInt(girderDownheight)

        objParam1.Add(param)
        objParam2.Add(param)
        objParam3.Add(param)

        ' The array grows by one slot as with overSideLine: the first ReDim gives length 1, and
        ' each ReDim Preserve adds one slot at the end.
        If poleObjs Is Nothing Then
            ReDim poleObjs(0)
        Else
            ReDim Preserve poleObjs(poleObjs.Length)
        End If
        poleObjs(poleObjs.Length - 1) = girderAreaGraphy
    End Sub
End Class
