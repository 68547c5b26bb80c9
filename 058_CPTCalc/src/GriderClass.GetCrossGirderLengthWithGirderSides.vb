' Walks each cross girder of the current element curEle, sorts out how it meets the current
' girder, and accumulates lengths into bigger or relater or, for pieces marked issole, volume and
' area from their overlap with the current girder. Cross girders whose line ends within 3 units of
' an end of the current line go only into endGirder0 or endGirder1. For the others, overlap pieces
' are built from the current line and the current girder area against the cross girder's area.
' Each piece is then sorted by relative heights, IsLL flags, pole overlap and visibility and path
' tests, and every piece not skipped ends in AddGirderParam.
Imports Autodesk.Revit.DB
Imports CadLib
Imports ElevationLib
Imports GraphicsMathLib

Partial Public Class GriderClass
    Inherits BaseGraphy
    ''' <summary>
    ''' endGirder0, endGirder1 and col3DCheckId are appended to without a Nothing check, so the
    ''' caller must supply them. crossGirderVol is only ever added to, so it keeps and grows
    ''' whatever value the caller passes in.
    ''' </summary>
    Private Sub GetCrossGirderLength(ByVal colCrossGirder As Collection,
                                     ByVal girderSides As GraphicsBlock(),
                                     ByVal isAddBottom As Boolean,
                                     ByVal objParam1 As Collection,
                                     ByVal objParam2 As Collection,
                                     ByVal Poleobjs As GraphicsBlock(),
                                     ByRef bigger As Double, ByRef relater As Double,
                                     ByRef endGirder0 As ElementArray, ByRef endGirder1 As ElementArray,
                                     ByRef girderParam As Collection,
                                     ByRef crossGirderVol As Double, ByRef crossGirderArea As Double,
                                     ByRef colGirderSolidElem As Collection, ByRef col3DCheckId As Collection)
        ' These three outputs restart from zero on every call, unlike crossGirderVol.
        bigger = 0
        relater = 0
        crossGirderArea = 0

        ' The collections are created before the empty-input exit, so the caller gets non-Nothing
        ' collections even when there are no cross girders.
        If girderParam Is Nothing Then
            girderParam = New Collection
        End If
        If colGirderSolidElem Is Nothing Then
            colGirderSolidElem = New Collection
        End If
        If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then
            Exit Sub
        End If

        ' colAll holds the cross girders plus curEle itself. It is passed to
        ' ConstructExtensionGirderAreaObj each time an extension area is built.
        Dim colAll As New Collection
        CopyCollection(colCrossGirder, colAll)
        colAll.Add(curEle)

        Dim ltopH As Integer = 0
        Dim lBottomH As Integer = 0
        ' The bottom height lands in lBottomH and the top in ltopH. The same argument slots later
        ' fill bB and bH for each cross girder, so ltopH is compared with bH and lBottomH with bB.
        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, curEle, lBottomH, ltopH)
        Dim curLineGraphy As GraphicsBlock = CurGraphy
        ' girderArea is the current girder's area. It is overlapped with each cross area and used
        ' in the visibility and path tests on the cross girder's endpoints.
        Dim girderArea As GraphicsBlock = ConstructGirderAreaObj(curEle)
        Dim curP1 As New PointDouble
        Dim curP2 As New PointDouble
        ' curP1 and curP2 decide between endGirder0 and endGirder1. They are also tested against
        ' each cross girder's area in the same-level branch.
        curLineGraphy.GetBegEndPoint(curP1, curP2)

        Dim bA As Double = 0
        ' bA fills the same argument slot that later gives bBottomH for each cross girder, so the
        ' three-way split below compares values of the same kind.
        MemoryProperDataClass.GetGriderHeight(m_doc, curEle, bA, 0, m_app)
        Dim lIndex As Integer = 0
        Dim judge As New Judgement
        ' The current element's IsLL result decides which cross girders are kept and whether
        ' is3dLL is set.
        Dim IsLL As Boolean = judge.IsLL(m_doc, curEle)
        ' Array.Clone gives a new array that holds the same GraphicsBlock objects. The ?. operator
        ' yields Nothing when Poleobjs is Nothing, and the pole loops below check for that.
        Dim tempPoleobjs() As GraphicsBlock = CType(Poleobjs?.Clone, GraphicsBlock())
        For Each ce As Element In colCrossGirder
            Dim bH As Integer = 0
            Dim bB As Integer = 0
            MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, ce, bB, bH)
            ' nDis starts at 0 and is handed to IsCross. Whatever it holds afterwards is compared
            ' with bA and multiplies the overlap area and side length in the issole block.
            Dim nDis As Double = 0

            '3d
            If IsCross(ltopH, lBottomH, bH, bB, nDis) OrElse lBottomH <= bH Then
                Dim crossGraphy As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, ce)
                ' The cross girder's line may be swapped for an extended location. A Nothing
                ' result drops this cross girder.
                crossGraphy = GetExtendGirderLocation(crossGraphy, ce, Poleobjs, curEle)
                If crossGraphy IsNot Nothing Then
                    Dim ptCross1 As New PointDouble
                    Dim ptCross2 As New PointDouble
                    crossGraphy.GetBegEndPoint(ptCross1, ptCross2)
                    ' An endpoint of the cross girder within 3 units of either end of the current
                    ' line counts as an end connection. Such a girder is only recorded in the end
                    ' lists and adds no length, volume or area.
                    If GraphicsMathLib.ComponentMath.CalcDistance(ptCross1, curP1) < 3 OrElse GraphicsMathLib.ComponentMath.CalcDistance(ptCross2, curP1) < 3 OrElse
GraphicsMathLib.ComponentMath.CalcDistance(ptCross1, curP2) < 3 OrElse GraphicsMathLib.ComponentMath.CalcDistance(ptCross2, curP2) < 3 Then
                        ' A cross girder with an endpoint 2 units from curP1 goes into endGirder0.
                        ' A short girder that touches both ends goes into both lists.
                        If GraphicsMathLib.ComponentMath.CalcDistance(curP1, ptCross1) < 3 OrElse GraphicsMathLib.ComponentMath.CalcDistance(curP1, ptCross2) < 3 Then
                            endGirder0.Append(ce)
                        End If
                        If GraphicsMathLib.ComponentMath.CalcDistance(curP2, ptCross1) < 3 OrElse GraphicsMathLib.ComponentMath.CalcDistance(curP2, ptCross2) < 3 Then
                            endGirder1.Append(ce)
                        End If
                    Else
                        ' When the current girder is IsLL, cross girders that are not IsLL are
                        ' dropped, and this Continue For moves on to the next cross girder. When
                        ' only the cross girder is IsLL, is3dLL is set, which picks the 3D paths
                        ' below.
                        Dim crosselement_isLL As Boolean = judge.IsLL(m_doc, ce)
                        Dim is3dLL As Boolean = False
                        If IsLL Then
                            If Not crosselement_isLL Then
                                Continue For
                            End If
                        Else
                            If crosselement_isLL Then
                                is3dLL = True
                            End If
                        End If
                        Dim isequal As Boolean = True
                        ' Top heights within 4 count as equal. For example, ltopH 3000 with bH
                        ' 2996 gives 4, which is True, while bH 2995 gives 5, which is False.
                        If Math.Abs(ltopH - bH) >= 5 Then
                            isequal = False
                        End If
                        Dim istoppoint As Boolean = False
                        ' Both bounds are inclusive. The flag is only used to add the overlap area
                        ' as bottom area when isAddBottom is set.
                        If lBottomH >= bB AndAlso lBottomH <= bH Then
                            istoppoint = True
                        End If
                        Dim crossGirderArea1 As GraphicsBlock = Nothing
                        ' crossGirderArea1 starts as the plain area of the cross girder. A branch
                        ' below may replace it with an extension area, and the value it holds at
                        ' the end of the piece is what AddGirderParam receives.
                        crossGirderArea1 = ConstructGirderAreaObj(ce)
                        'end 3d
                        If Not GraphicsMathLib.LayerObjectClass.HaveGirderUnderWall(curLineGraphy, width, crossGraphy) AndAlso
                            Not GraphicsMathLib.LayerObjectClass.HaveGirderUnderWall(crossGraphy, width, curLineGraphy) AndAlso
                            Not GraphicsMathLib.LayerObjectClass.IsParallelObj(curLineGraphy, crossGraphy) Then

                            Dim overGraphyAry1 As GraphicsBlock() = Nothing
                            Dim overGraphyAry2 As GraphicsBlock() = Nothing
                            ' Two overlap queries are made against the cross girder's area: one
                            ' with the current line, giving line pieces, and one with the current
                            ' girder area, giving area pieces.
                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, curLineGraphy, crossGirderArea1, overGraphyAry1)
                            GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, girderArea, crossGirderArea1, overGraphyAry2)
                            ' Only Nothing is checked here. Empty arrays simply produce no pieces.
                            If overGraphyAry1 IsNot Nothing AndAlso overGraphyAry2 IsNot Nothing Then

                                ' Each line piece becomes one GirderOverClass, paired with at most
                                ' one area piece and that area piece's qualifying edges.
                                Dim ovList As New Collection
                                For Each tempGraphy In overGraphyAry1
                                    Dim girderover As New GirderOverClass
                                    girderover.overLine = tempGraphy
                                    For Each tempGraphy2 In overGraphyAry2

                                        ' The first area piece the line piece lies over wins,
                                        ' because of the Exit For below. A line piece with no
                                        ' match is still added, with overArea left as Nothing.
                                        If GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(tempGraphy, tempGraphy2) Then
                                            girderover.overArea = tempGraphy2

                                            ' The area piece is cast to UnionBlock, and any other
                                            ' type throws InvalidCastException. Its edges that are
                                            ' parallel to the current line and lie on the current
                                            ' girder area's path become side lines.
                                            For Each tempGraphy5 As GraphicsBlock In DirectCast(tempGraphy2, UnionBlock).data
                                                If GraphicsMathLib.LayerObjectClass.IsParallelObj(tempGraphy5, curLineGraphy) Then
                                                    If GraphicsMathLib.OverlayClass.IsOnObjPath(girderArea, tempGraphy5) Then
                                                        If girderover.overSideLine Is Nothing Then
                                                            ' The array grows by one slot per edge. With Length
                                                            ' n, ReDim Preserve to upper bound n gives n + 1
                                                            ' slots, and the new edge goes into index n.
                                                            ReDim girderover.overSideLine(0)
                                                        Else
                                                            ReDim Preserve girderover.overSideLine(girderover.overSideLine.Length)
                                                        End If
                                                        girderover.overSideLine(girderover.overSideLine.Length - 1) = tempGraphy5
                                                    End If
                                                End If
                                            Next
                                            Exit For
                                        End If
                                    Next
                                    ovList.Add(girderover)
                                Next

                                If ovList.Count <> 0 Then
                                    ' A Continue For inside this loop skips only the current
                                    ' overlap piece, including its AddGirderParam call.
                                    For Each tempGoverClass As GirderOverClass In ovList
                                        Dim crossGraphyOver As GraphicsBlock = tempGoverClass.overLine
                                        Dim crossGraphyOverArea As GraphicsBlock = tempGoverClass.overArea
                                        Dim crossGraphyOverSide As GraphicsBlock() = tempGoverClass.overSideLine

                                        Dim bLen As Integer = 0
                                        Dim is3DOver As Boolean = False
                                        ' is3DOver turns True when any pole graphic overlaps this
                                        ' piece's area. That blocks adding length and sends the
                                        ' piece to the issole path instead.
                                        If Not tempPoleobjs Is Nothing Then
                                            For index As Integer = 0 To tempPoleobjs.Length - 1
                                                If GraphicsMathLib.OverlayClass.IsOverGraphy(tempPoleobjs(index), crossGraphyOverArea) Then
                                                    is3DOver = True
                                                    Exit For
                                                End If
                                            Next
                                        End If

                                        ' bLen is an Integer, so the Double from CalcLen is
                                        ' rounded on assignment: 0.4 becomes 0 and 1.5 becomes 2.
                                        ' A piece therefore needs a rounded length of at least 2
                                        ' to pass the bLen > 1 tests.
                                        bLen = crossGraphyOver.CalcLen()
                                        Dim crossPt1 As New PointDouble
                                        Dim crossPt2 As PointDouble
                                        crossGraphyOver.GetBegEndPoint(crossPt1, crossPt2)

                                        Dim bBottomH As Integer = 0
                                        Dim bTopH As Integer = 0
                                        MemoryProperDataClass.GetGriderHeight(m_doc, ce, bBottomH, bTopH, m_app)
                                        ' girderParam1 packs, in this order, the element, both
                                        ' cross endpoints, bH, bB, bBottomH and the cross area,
                                        ' and is handed to IsHaveBiggerGirder.
                                        Dim girderParam1 As New Collection
                                        girderParam1.Add(ce)
                                        girderParam1.Add(ptCross1)
                                        girderParam1.Add(ptCross2)
                                        girderParam1.Add(bH)
                                        girderParam1.Add(bB)
                                        girderParam1.Add(bBottomH)
                                        girderParam1.Add(crossGirderArea1)

                                        'begin 3d
                                        Dim beforeice As Element = Nothing
                                        Dim is2ud As Boolean = False
                                        Dim issole As Boolean = False
                                        'Netbar 14,15,17,18
                                        If Math.Abs(bA - bBottomH) < 1 Then 'solve 4-30 netbar 14,18
                                            ' Here longer is 0, and a True result drops this piece
                                            ' entirely, with no AddGirderParam call.
                                            If IsHaveBiggerGirder(girderParam1, girderArea, curEle, beforeice, is2ud, 0) Then Continue For
                                            'tset netbar 23,24
                                            If is3dLL Then
                                                'Add Before
                                                If isequal And Not is3DOver Then
                                                    ' In this branch length goes to relater. The id is
                                                    ' recorded only when the rounded length exceeds 1.
                                                    ' The Contains check on the id string key avoids the
                                                    ' duplicate-key exception that Collection.Add would
                                                    ' throw.
                                                    relater += bLen
                                                    If bLen > 1 Then
                                                        If Not col3DCheckId.Contains(ce.Id.IntegerValue.ToString) Then col3DCheckId.Add(ce.Id.IntegerValue, ce.Id.IntegerValue.ToString)
                                                    End If
                                                Else
                                                    ' issole sends the piece to the volume and area
                                                    ' block below instead of counting its length.
                                                    issole = True
                                                End If
                                                ' The element is added without a key, so a cross
                                                ' girder with several qualifying pieces appears once
                                                ' per piece.
                                                colGirderSolidElem.Add(ce)
                                                crossGirderArea1 = ConstructExtensionGirderAreaObj(ce, crossGraphy, colAll, tempPoleobjs)
                                            Else '同一平面
                                                ' In this ElseIf chain the first matching test wins.
                                                ' This first test needs a current endpoint for which
                                                ' IsVisible is True in the cross area, with neither
                                                ' current endpoint on that area's path.
                                                If (GraphicsMathLib.LayerObjectClass.IsVisible(crossGirderArea1, curP1) OrElse
                                                    GraphicsMathLib.LayerObjectClass.IsVisible(crossGirderArea1, curP2)) AndAlso
                                                    (Not GraphicsMathLib.OverlayClass.IsOnObjPath(crossGirderArea1, curP1) AndAlso
                                                    Not GraphicsMathLib.OverlayClass.IsOnObjPath(crossGirderArea1, curP2)) Then

                                                    ' When a cross endpoint passes the same test against
                                                    ' the current area, the piece counts only if
                                                    ' IsBigger(curEle, ce, False) is True. Otherwise it
                                                    ' counts with no IsBigger check.
                                                    If (GraphicsMathLib.LayerObjectClass.IsVisible(girderArea, ptCross1) OrElse
                                                        GraphicsMathLib.LayerObjectClass.IsVisible(girderArea, ptCross2)) AndAlso
                                                        (Not GraphicsMathLib.OverlayClass.IsOnObjPath(girderArea, ptCross1) AndAlso
                                                        Not GraphicsMathLib.OverlayClass.IsOnObjPath(girderArea, ptCross2)) Then

                                                        If IsBigger(curEle, ce, False) Then 'solve 4-30 netbar 15
                                                            'test netbar 23,24
                                                            'Add After
                                                            If isequal And Not is3DOver Then
                                                                relater += bLen
                                                                If bLen > 1 Then
                                                                    If Not col3DCheckId.Contains(ce.Id.IntegerValue.ToString) Then col3DCheckId.Add(ce.Id.IntegerValue, ce.Id.IntegerValue.ToString)
                                                                End If
                                                            Else
                                                                issole = True
                                                            End If
                                                            colGirderSolidElem.Add(ce)
                                                            crossGirderArea1 = ConstructExtensionGirderAreaObj(ce, crossGraphy, colAll, tempPoleobjs)
                                                        End If
                                                    Else
                                                        ' This is the one-sided case: it counts without an
                                                        ' IsBigger check, under the same isequal and pole
                                                        ' test.
                                                        If isequal And Not is3DOver Then
                                                            relater += bLen
                                                            If bLen > 1 Then
                                                                If Not col3DCheckId.Contains(ce.Id.IntegerValue.ToString) Then col3DCheckId.Add(ce.Id.IntegerValue, ce.Id.IntegerValue.ToString)
                                                            End If
                                                        Else
                                                            issole = True
                                                        End If
                                                        colGirderSolidElem.Add(ce)
                                                        crossGirderArea1 = ConstructExtensionGirderAreaObj(ce, crossGraphy, colAll, tempPoleobjs)
                                                    End If
                                                ElseIf (GraphicsMathLib.OverlayClass.IsOnObjPath(crossGirderArea1, curP1) OrElse GraphicsMathLib.OverlayClass.IsOnObjPath(crossGirderArea1, curP2)) AndAlso
                                                    (GraphicsMathLib.OverlayClass.IsOnObjPath(girderArea, ptCross1) OrElse GraphicsMathLib.OverlayClass.IsOnObjPath(girderArea, ptCross2)) Then

                                                    ' Here each girder has an endpoint on the other's
                                                    ' area path, and IsBigger alone decides whether the
                                                    ' piece counts.
                                                    If IsBigger(curEle, ce, False) Then
                                                        'Add After
                                                        If isequal And Not is3DOver Then
                                                            relater += bLen
                                                            If bLen > 1 Then
                                                                If Not col3DCheckId.Contains(ce.Id.IntegerValue.ToString) Then col3DCheckId.Add(ce.Id.IntegerValue, ce.Id.IntegerValue.ToString)
                                                            End If
                                                        Else
                                                            issole = True
                                                        End If
                                                        colGirderSolidElem.Add(ce)
                                                        crossGirderArea1 = ConstructExtensionGirderAreaObj(ce, crossGraphy, colAll, tempPoleobjs)
                                                    End If
                                                ElseIf GraphicsMathLib.OverlayClass.IsOnObjPath(crossGirderArea1, curP1) OrElse GraphicsMathLib.OverlayClass.IsOnObjPath(crossGirderArea1, curP2) Then
                                                    ' A current endpoint lies on the cross area's path.
                                                    ' If a cross endpoint is visible in the current
                                                    ' area, this piece adds nothing.
                                                    If Not GraphicsMathLib.LayerObjectClass.IsVisible(girderArea, ptCross1) AndAlso
                                                    Not GraphicsMathLib.LayerObjectClass.IsVisible(girderArea, ptCross2) Then
                                                        ' A cross endpoint on the current area's path needs
                                                        ' IsBigger to count. Without one, the piece counts
                                                        ' unconditionally.
                                                        If GraphicsMathLib.OverlayClass.IsOnObjPath(girderArea, ptCross1) OrElse GraphicsMathLib.OverlayClass.IsOnObjPath(girderArea, ptCross2) Then

                                                            If IsBigger(curEle, ce, False) Then
                                                                If isequal And Not is3DOver Then
                                                                    relater += bLen
                                                                    If bLen > 1 Then
                                                                        If Not col3DCheckId.Contains(ce.Id.IntegerValue.ToString) Then col3DCheckId.Add(ce.Id.IntegerValue, ce.Id.IntegerValue.ToString)
                                                                    End If
                                                                Else
                                                                    issole = True
                                                                End If
                                                                colGirderSolidElem.Add(ce)
                                                                crossGirderArea1 = ConstructExtensionGirderAreaObj(ce, crossGraphy, colAll, tempPoleobjs)
                                                            End If
                                                        Else
                                                            'Add Before
                                                            If isequal And Not is3DOver Then
                                                                relater += bLen
                                                                If bLen > 1 Then
                                                                    If Not col3DCheckId.Contains(ce.Id.IntegerValue.ToString) Then col3DCheckId.Add(ce.Id.IntegerValue, ce.Id.IntegerValue.ToString)
                                                                End If
                                                            Else
                                                                issole = True
                                                            End If
                                                            colGirderSolidElem.Add(ce)
                                                            crossGirderArea1 = ConstructExtensionGirderAreaObj(ce, crossGraphy, colAll, tempPoleobjs)
                                                        End If
                                                    End If
                                                ElseIf Not GraphicsMathLib.LayerObjectClass.IsVisible(girderArea, ptCross1) AndAlso
                                                    Not GraphicsMathLib.LayerObjectClass.IsVisible(girderArea, ptCross2) AndAlso
                                                    Not GraphicsMathLib.OverlayClass.IsOnObjPath(girderArea, ptCross1) AndAlso
                                                    Not GraphicsMathLib.OverlayClass.IsOnObjPath(girderArea, ptCross2) Then

                                                    ' Here the cross endpoints are neither visible in
                                                    ' nor on the path of the current area, and IsBigger
                                                    ' decides. A piece that matches no test in the chain
                                                    ' adds nothing but still reaches AddGirderParam.
                                                    If IsBigger(curEle, ce, False) Then
                                                        'Add After  1 to 2
                                                        If isequal And Not is3DOver Then
                                                            relater += bLen
                                                            If bLen > 1 Then
                                                                If Not col3DCheckId.Contains(ce.Id.IntegerValue.ToString) Then col3DCheckId.Add(ce.Id.IntegerValue, ce.Id.IntegerValue.ToString)
                                                            End If
                                                        Else
                                                            issole = True
                                                        End If
                                                        colGirderSolidElem.Add(ce)
                                                        crossGirderArea1 = ConstructExtensionGirderAreaObj(ce, crossGraphy, colAll, tempPoleobjs)
                                                    End If
                                                End If
                                            End If
                                        ElseIf bA > bBottomH Then
                                            ' Only is3dLL cross girders contribute in this branch.
                                            ' Other pieces just reach AddGirderParam.
                                            If is3dLL Then
                                                'Add after 5 to 6-32

                                                '3d
                                                If Math.Abs(bA - nDis) < PRECISION And Not is3DOver Then
                                                    ' Length counts only when nDis equals bA within
                                                    ' PRECISION and no pole overlaps. The top-height
                                                    ' isequal test plays no part here.
                                                    relater += bLen
                                                    If bLen > 1 Then
                                                        If Not col3DCheckId.Contains(ce.Id.IntegerValue.ToString) Then col3DCheckId.Add(ce.Id.IntegerValue, ce.Id.IntegerValue.ToString)
                                                    End If
                                                Else
                                                    issole = True
                                                End If
                                                colGirderSolidElem.Add(ce)
                                                crossGirderArea1 = ConstructExtensionGirderAreaObj(ce, crossGraphy, colAll, tempPoleobjs)
                                            End If

                                        Else
                                            ' longer starts at 1 and is passed to
                                            ' IsHaveBiggerGirder. Whatever it holds after the call
                                            ' divides bLen on the is2ud path: bLen 4 with longer 2
                                            ' adds 2, and an unchanged longer adds the full 4.
                                            Dim longer As Double = 1
                                            If IsHaveBiggerGirder(girderParam1, girderArea, curEle, beforeice, is2ud, longer) Then
                                                If is2ud Then
                                                    'Add before 1-16 ,1-18(diff with 114-1-16)
                                                    If (isequal OrElse Math.Abs(bA - nDis) < PRECISION) And Not is3DOver Then
                                                        ' In this branch length goes to bigger. The piece
                                                        ' counts when either the tops match (isequal) or
                                                        ' nDis matches bA, and no pole overlaps.
                                                        bigger += bLen / longer
                                                        If bLen > 1 Then
                                                            If Not col3DCheckId.Contains(ce.Id.IntegerValue.ToString) Then col3DCheckId.Add(ce.Id.IntegerValue, ce.Id.IntegerValue.ToString)
                                                        End If
                                                    Else
                                                        issole = True
                                                    End If
                                                    colGirderSolidElem.Add(ce)
                                                    crossGirderArea1 = ConstructExtensionGirderAreaObj(ce, crossGraphy, colAll, tempPoleobjs)
                                                Else
                                                    ' Without is2ud, a piece counts only when this cross
                                                    ' girder is the element returned in beforeice. Every
                                                    ' other piece is skipped entirely.
                                                    If ce.Id <> beforeice.Id Then Continue For

                                                    If (isequal OrElse Math.Abs(bA - nDis) < PRECISION) And Not is3DOver Then
                                                        bigger += bLen
                                                        If bLen > 1 Then
                                                            If Not col3DCheckId.Contains(ce.Id.IntegerValue.ToString) Then col3DCheckId.Add(ce.Id.IntegerValue, ce.Id.IntegerValue.ToString)
                                                        End If
                                                    Else
                                                        issole = True
                                                    End If
                                                    colGirderSolidElem.Add(ce)
                                                    crossGirderArea1 = ConstructExtensionGirderAreaObj(ce, crossGraphy, colAll, tempPoleobjs)
                                                End If
                                            Else
                                                ' When IsHaveBiggerGirder is False, the piece goes
                                                ' to bigger under the same isequal-or-nDis test.
                                                If (isequal OrElse Math.Abs(bA - nDis) < PRECISION) And Not is3DOver Then
                                                    bigger += bLen
                                                    If bLen > 1 Then
                                                        If Not col3DCheckId.Contains(ce.Id.IntegerValue.ToString) Then col3DCheckId.Add(ce.Id.IntegerValue, ce.Id.IntegerValue.ToString)
                                                    End If
                                                Else
                                                    issole = True
                                                End If
                                                colGirderSolidElem.Add(ce)
                                                crossGirderArea1 = ConstructExtensionGirderAreaObj(ce, crossGraphy, colAll, tempPoleobjs)
                                            End If
                                        End If
                                        'end 3d

                                        If issole Then
                                            ' The net overlap area is the piece area minus every
                                            ' pole overlap, clamped at 0. For example, 0.5 minus a
                                            ' 0.2 pole overlap leaves 0.3. The piece area is 0
                                            ' when the line piece matched no area piece.
                                            Dim overArea As Double = 0
                                            If Not crossGraphyOverArea Is Nothing Then
                                                overArea = crossGraphyOverArea.CalcArea
                                            End If
                                            Dim tempOverPole() As GraphicsBlock = Nothing
                                            GraphyMath.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, crossGraphyOverArea, tempPoleobjs, tempOverPole)
                                            If tempOverPole IsNot Nothing AndAlso tempOverPole.Count > 0 Then
                                                For Each tempGraphy In tempOverPole
                                                    overArea = overArea - tempGraphy.CalcArea
                                                Next
                                            End If

                                            If overArea < 0 Then overArea = 0

                                            Dim sidLen As Double = 0
                                            Dim northLen As Double = 0
                                            ' Side lines that cross girderSides(0) are measured
                                            ' against objParam1, and all others against objParam2.
                                            ' girderSides therefore needs at least one element
                                            ' whenever side lines exist.
                                            If Not crossGraphyOverSide Is Nothing AndAlso crossGraphyOverSide.Length > 0 Then
                                                For Each tempGraphy1 In crossGraphyOverSide
                                                    northLen += tempGraphy1.CalcLen
                                                    If GraphicsMathLib.LayerObjectClass.GetCrossPartLen(tempGraphy1, girderSides(0)) > 0 Then
                                                        sidLen += GetSideOverLen(tempGraphy1, objParam1)
                                                    Else
                                                        sidLen += GetSideOverLen(tempGraphy1, objParam2)
                                                    End If
                                                Next
                                            End If
                                            ' The remaining length is the total side length minus
                                            ' the side overlaps. For example, edges of 2.0 and 1.5
                                            ' give 3.5; overlaps of 1.0 and 0.5 give 1.5; the
                                            ' result is 2.0.
                                            northLen = northLen - sidLen

                                            If northLen < 0 Then northLen = 0

                                            ' Both values are scaled by nDis. With overArea 0.3
                                            ' and nDis 0.5, the volume grows by 0.15; with
                                            ' northLen 2.0, the area grows by 1.0.
                                            crossGirderVol += overArea * nDis
                                            crossGirderArea += northLen * nDis
                                            ' The net overlap area is also added as area only when
                                            ' both isAddBottom and istoppoint are True.
                                            If isAddBottom Then
                                                '3d
                                                If istoppoint Then
                                                    crossGirderArea += overArea 'toppoint netbar 17
                                                End If
                                            End If
                                            ' In the issole case the id is recorded whatever bLen
                                            ' is.
                                            If Not col3DCheckId.Contains(ce.Id.IntegerValue.ToString) Then col3DCheckId.Add(ce.Id.IntegerValue, ce.Id.IntegerValue.ToString)
                                        End If
                                        ' Every piece not skipped by a Continue For reaches this
                                        ' call. It receives the extension area if a branch built
                                        ' one, and the plain cross area otherwise.
                                        AddGirderParam(ce, crossGirderArea1, bH, bB, girderParam, objParam1, objParam2, tempPoleobjs)
                                    Next
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next

    End Sub

End Class
