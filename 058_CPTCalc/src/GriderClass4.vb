' Adds to GriderClass the geometry used when a girder meets crossing girders and poles in plan.
' RetriveDeduction sorts one crossing, given as a GirderCrossData, by comparing the two girders'
' heights and flags, and adds deduction areas or lengths to the caller's ByRef totals. When the
' crossing runs over a pole, it falls back to the girder area minus the pole overlap.
' ConstructGirderSideObj offsets a centre line into two side lines. The two
' GetExtendGirderLocation overloads lengthen a girder's location line at each end by
' GetGirderExtendLen1 over the crossing girders, unless a crossing girder or pole blocks that end;
' the public overload caches its result per element id in
' MemoryProperDataClass.colGirderExtensionLineGraphy. Both overloads read the shared
' PubModule.m_doc and PubModule.m_app.
Imports CADLib
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Creation
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports GraphicsMathLib.ComponentMath
Imports ProjectXmlAndImge
Imports ComponentLib
Imports ElevationLib
Imports CPTLib
Imports RevitTranCxSolid.RevitTranCx
Imports GraphicsMathLib
Imports RevitCXConversionLib.RevitCXConversion
Imports CPTCalc.CompareGirderAreaClass
Imports System.Math
Imports RevitLib
Imports FuncModule
Imports GeoCompareLib
Partial Public Class GriderClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Sorts one crossing into a case and adds its deduction to the ByRef totals. crossArea,
    ''' crossLen, bottomArea and additionalBottomArea are only ever added to and never reset, so the
    ''' caller must start them at zero and can sum many crossings into them. isExtend is only ever
    ''' set to False, never back to True. The return value is True when some case handled the
    ''' crossing and False otherwise.
    ''' </summary>
    Private Function RetriveDeduction(ByVal gcd As GirderCrossData, ByVal curGirderAreaObj As GraphicsBlock, ByVal crossGirderAreaObj As GraphicsBlock, ByVal poleObjs() As GraphicsBlock,
                                      ByRef crossArea As Double, ByRef crossLen As Double, ByRef bottomArea As Double, ByRef additionalBottomArea As Double,
                                      ByRef isExtend As Boolean) As Boolean
        ' Stays False when no branch matches. Example: equal heights of the same type, crossHeight
        ' >= curHeight and isCorner, but not both calcBottom and isBiggerAng, leaves it False.
        Dim bReturn As Boolean
        ' bIsCheckOver lets the pole-reduced area be added to crossArea at the end.
        ' bIsOverGirderPole is raised wherever gcd.isNotOverPole is False, and it replaces the
        ' direct formula with the measured girder area minus the pole overlap.
        Dim bIsCheckOver As Boolean = False
        Dim bIsOverGirderPole As Boolean = False

        ' Set only in the same-height pass-through case. At the end it stops the pole-reduced area
        ' from being added unless gcd.isBiggerAng is also True.
        Dim isJustCalcBottom = False

        ' Both girders have the same height and gcd.isSomeType holds. Everything below first
        ' splits on the crossing girder's top against the current one, then on the bottom heights.
        If gcd.curHeight = gcd.crossGirderHeight AndAlso gcd.isSomeType Then
            If gcd.crossHeight >= gcd.curHeight Then '横梁顶高程大等于当前梁
                If gcd.isCorner Then
                    If gcd.calcBottom AndAlso gcd.isBiggerAng Then '算扣减梁底面积
                        If gcd.isNotOverPole Then
                            ' Half the girder width times the crossing line length, minus the
                            ' board area. Example: CalcLen 2.0, curWidth 0.4, boardArea 0.1 gives
                            ' 2.0*0.4/2-0.1 = 0.3. Unlike the other corner cases, this one adds to
                            ' bottomArea rather than crossArea.
                            bottomArea = bottomArea + (gcd.lineObj.CalcLen * gcd.curWidth / 2 - gcd.boardArea)
                        Else
                            '再获取重合面积
                            bIsOverGirderPole = True
                        End If
                        ' Raised whether or not a pole is involved, so a pole case in this corner
                        ' can still add its measured area at the end.
                        bIsCheckOver = True

                        bReturn = True
                    End If
                ElseIf Not gcd.isEnd AndAlso
                       Not gcd.isOnPath AndAlso
                           Not gcd.curIsEnd AndAlso
                           Not gcd.curIsOnPath Then
                    ' Neither girder ends at the crossing and neither lies on the other's path, so
                    ' the crossing runs straight through. The whole line length counts, and the
                    ' overlap pieces also go into additionalBottomArea when the angle is not the
                    ' bigger one.
                    If gcd.isNotOverPole Then
                        crossLen = crossLen + gcd.lineObj.CalcLen
                        If gcd.calcBottom AndAlso Not gcd.isBiggerAng AndAlso gcd.girderOverAreaGraphys IsNot Nothing Then '横梁没有超过柱子，需要算扣减梁底面积。
                            For Each ag In gcd.girderOverAreaGraphys
                                additionalBottomArea = additionalBottomArea + ag.CalcArea
                            Next
                        End If
                    Else
                        '再获取重合面积
                        bIsOverGirderPole = True
                    End If
                    ' Along with bIsCheckOver, this limits any later pole-reduced area to the
                    ' isBiggerAng case.
                    isJustCalcBottom = True
                    bIsCheckOver = True
                    isExtend = False

                    bReturn = True
                ElseIf gcd.curIsEnd AndAlso Not gcd.curIsOnPath Then
                    If gcd.isNotOverPole Then
                        crossLen = crossLen + gcd.lineObj.CalcLen
                    Else
                        '再获取重合面积
                        bIsOverGirderPole = True
                    End If
                    bIsCheckOver = True
                    isExtend = False

                    bReturn = True
                ElseIf gcd.curIsOnPath Then
                    ' The current girder lies on the crossing's path. Nothing is added unless
                    ' gcd.isLineCross is True, and with isLineCross False bReturn stays False.
                    If gcd.isLineCross Then
                        If gcd.isOnPath Then
                            ' Bigger angle: a pole case may add its measured area at the end, and
                            ' extension is turned off.
                            If gcd.isBiggerAng Then
                                If Not gcd.isNotOverPole Then
                                    '再获取重合面积
                                    bIsOverGirderPole = True
                                End If
                                bIsCheckOver = True
                                isExtend = False

                                bReturn = True
                            Else
                                ' Smaller angle: bIsCheckOver stays False, so a pole case raises
                                ' the flag but adds nothing, and isExtend keeps its incoming
                                ' value.
                                If Not gcd.isNotOverPole Then
                                    '再获取重合面积
                                    bIsOverGirderPole = True
                                End If


                                bReturn = True
                            End If
                        ElseIf gcd.isEnd Then
                            ' The crossing girder ends here: accepted with no totals changed and
                            ' isExtend untouched, and any pole overlap is computed but not added
                            ' because bIsCheckOver stays False.
                            If Not gcd.isNotOverPole Then
                                '再获取重合面积
                                bIsOverGirderPole = True
                            End If
                            bReturn = True
                        Else
                            ' The line crosses but the crossing girder is neither on the path nor
                            ' at an end, so it is handled as a pass-through and its line length
                            ' goes into crossLen.
                            If gcd.isNotOverPole Then
                                crossLen = crossLen + gcd.lineObj.CalcLen
                            Else
                                '再获取重合面积
                                bIsOverGirderPole = True
                            End If
                            bIsCheckOver = True
                            isExtend = False
                            bReturn = True
                        End If
                    End If
                Else
                    ' Remaining same-height cases, where the current girder is neither at an end
                    ' nor on the path. Only the pole flag can change here; with isLineCross True
                    ' and neither isOnPath nor isEnd, bReturn stays False.
                    If Not gcd.isLineCross Then
                        If Not gcd.isNotOverPole Then
                            '再获取重合面积
                            bIsOverGirderPole = True
                        End If
                        bReturn = True
                    Else
                        If gcd.isOnPath OrElse gcd.isEnd Then
                            If Not gcd.isNotOverPole Then
                                '再获取重合面积
                                bIsOverGirderPole = True
                            End If
                            bReturn = True
                        End If
                    End If
                End If
            ElseIf gcd.curDownHeight <= gcd.crossGirderDownHeight Then
                ' The crossing girder's top is below the current one and the current bottom is at
                ' or below the crossing bottom. No area or length is added; at an end isExtend is
                ' left alone, and elsewhere it is cleared.
                If gcd.isEnd Then
                    If Not gcd.isNotOverPole Then
                        '再获取重合面积
                        bIsOverGirderPole = True
                    End If
                    bReturn = True
                Else
                    If Not gcd.isNotOverPole Then
                        '再获取重合面积
                        bIsOverGirderPole = True
                    End If
                    isExtend = False
                    bReturn = True
                End If
            Else
                ' The crossing girder's top is below the current one and the current bottom is
                ' above the crossing bottom. Here the overlap pieces in gcd.girderOverAreaGraphys
                ' are summed into crossArea when calcBottom is True.
                If gcd.isEnd Then
                    If gcd.isNotOverPole Then
                        ' A Nothing list adds nothing. Example: pieces of 0.12 and 0.08 raise
                        ' crossArea by 0.20.
                        If gcd.calcBottom AndAlso gcd.girderOverAreaGraphys IsNot Nothing Then

                            For Each ag In gcd.girderOverAreaGraphys
                                crossArea = crossArea + ag.CalcArea
                            Next
                        End If
                    Else
                        '再获取重合面积
                        bIsOverGirderPole = True
                    End If
                    ' An end keeps isExtend, while a mid-span crossing in the Else below clears
                    ' it; apart from that the two branches match.
                    bIsCheckOver = True

                    bReturn = True
                Else
                    If gcd.isNotOverPole Then
                        If gcd.calcBottom AndAlso gcd.girderOverAreaGraphys IsNot Nothing Then
                            For Each ag In gcd.girderOverAreaGraphys
                                crossArea = crossArea + ag.CalcArea
                            Next
                        End If
                    Else
                        '再获取重合面积
                        bIsOverGirderPole = True
                    End If
                    bIsCheckOver = True
                    isExtend = False

                    bReturn = True
                End If
            End If
        ElseIf (gcd.curHeight < gcd.crossGirderHeight AndAlso gcd.isSomeType) OrElse gcd.isLL Then '低梁
            If gcd.crossHeight >= gcd.curHeight Then '横梁顶高程大等于当前梁
                If gcd.isCorner Then
                    If gcd.calcBottom Then '算扣减梁底面积
                        If gcd.isNotOverPole Then
                            ' Same half-width-minus-board formula as the corner case above, but
                            ' added to crossArea. bIsCheckOver is not set here, so a pole case
                            ' computes its measured area but never adds it.
                            crossArea = crossArea + (gcd.lineObj.CalcLen * gcd.curWidth / 2 - gcd.boardArea)
                        Else
                            '再获取重合面积
                            bIsOverGirderPole = True
                        End If
                        bReturn = True
                    End If
                ElseIf gcd.isEnd Then
                    ' The crossing girder ends here. With a line crossing its length goes into
                    ' crossLen and extension stops; without one, only the pole flag may change.
                    If gcd.isLineCross Then
                        If gcd.isNotOverPole Then
                            crossLen = crossLen + gcd.lineObj.CalcLen
                        Else
                            '再获取重合面积
                            bIsOverGirderPole = True
                        End If
                        bIsCheckOver = True
                        isExtend = False
                        bReturn = True
                    Else
                        If Not gcd.isNotOverPole Then
                            '再获取重合面积
                            bIsOverGirderPole = True
                        End If
                        bReturn = True
                    End If
                Else
                    ' Mid-span crossing of a lower girder: the full crossing line length counts
                    ' and extension is turned off.
                    If gcd.isNotOverPole Then
                        crossLen = crossLen + gcd.lineObj.CalcLen
                    Else
                        '再获取重合面积
                        bIsOverGirderPole = True
                    End If
                    bIsCheckOver = True
                    isExtend = False

                    bReturn = True
                End If
            ElseIf gcd.curDownHeight <= gcd.crossGirderDownHeight Then
                ' The current bottom is at or below the crossing bottom: no totals change. Only an
                ' end keeps isExtend.
                If gcd.isEnd Then
                    If Not gcd.isNotOverPole Then
                        '再获取重合面积
                        bIsOverGirderPole = True
                    End If
                    bReturn = True
                Else
                    If Not gcd.isNotOverPole Then
                        '再获取重合面积
                        bIsOverGirderPole = True
                    End If
                    isExtend = False
                    bReturn = True
                End If
            Else
                ' Same overlap-piece summing as the same-height branch, applied to the
                ' lower-girder case.
                If gcd.isEnd Then
                    If gcd.isNotOverPole Then
                        If gcd.calcBottom AndAlso gcd.girderOverAreaGraphys IsNot Nothing Then

                            For Each ag In gcd.girderOverAreaGraphys
                                crossArea = crossArea + ag.CalcArea
                            Next
                        End If
                    Else
                        '再获取重合面积
                        bIsOverGirderPole = True
                    End If
                    bIsCheckOver = True

                    bReturn = True
                Else
                    If gcd.isNotOverPole Then
                        If gcd.calcBottom AndAlso gcd.girderOverAreaGraphys IsNot Nothing Then
                            For Each ag In gcd.girderOverAreaGraphys
                                crossArea = crossArea + ag.CalcArea
                            Next
                        End If
                    Else
                        '再获取重合面积
                        bIsOverGirderPole = True
                    End If
                    bIsCheckOver = True
                    isExtend = False

                    bReturn = True
                End If
            End If
        ElseIf (gcd.curHeight > gcd.crossGirderHeight AndAlso gcd.isSomeType) OrElse Not gcd.isLL Then
            ' The current bottom is at or below the crossing bottom. Corner and end cases only
            ' flag poles; a mid-span crossing also clears isExtend.
            If gcd.curDownHeight <= gcd.crossGirderDownHeight Then
                If gcd.isCorner Then
                    If Not gcd.isNotOverPole Then
                        '再获取重合面积
                        bIsOverGirderPole = True
                    End If
                    bReturn = True
                ElseIf gcd.isEnd Then
                    If Not gcd.isNotOverPole Then
                        '再获取重合面积
                        bIsOverGirderPole = True
                    End If
                    bReturn = True
                Else
                    If Not gcd.isNotOverPole Then
                        '再获取重合面积
                        bIsOverGirderPole = True
                    End If
                    isExtend = False
                    bReturn = True
                End If
            Else
                ' The current bottom is higher. A corner only flags poles, while an end or a
                ' mid-span crossing sums the overlap pieces into crossArea.
                If gcd.isCorner Then
                    If Not gcd.isNotOverPole Then
                        '再获取重合面积
                        bIsOverGirderPole = True
                    End If
                    bReturn = True
                ElseIf gcd.isEnd Then
                    If gcd.isNotOverPole Then '还有一种情况相交的情况，难以区分其是半梁还是实心梁，这样的情况下不好区分算不算钢筋混凝土梁体积，决定不算
                        If gcd.calcBottom AndAlso gcd.girderOverAreaGraphys IsNot Nothing Then

                            For Each ag In gcd.girderOverAreaGraphys
                                crossArea = crossArea + ag.CalcArea
                            Next
                        End If
                    Else
                        '再获取重合面积
                        bIsOverGirderPole = True
                    End If

                    ' Lets a pole case at this end add its measured area when calcBottom is True.
                    bIsCheckOver = True

                    bReturn = True
                Else
                    If gcd.isNotOverPole Then '还有一种情况相交的情况，难以区分其是半梁还是实心梁，这样的情况下不好区分算不算钢筋混凝土梁体积，决定不算
                        If gcd.calcBottom AndAlso gcd.girderOverAreaGraphys IsNot Nothing Then
                            For Each ag In gcd.girderOverAreaGraphys
                                crossArea = crossArea + ag.CalcArea
                            Next
                        End If
                    Else
                        '再获取重合面积
                        bIsOverGirderPole = True
                    End If
                    bIsCheckOver = True
                    isExtend = False

                    bReturn = True
                End If
            End If
        Else
            ' Fallback for combinations not matched above. Corner and end use the half-width
            ' formula into crossArea, and a mid-span crossing adds its line length.
            If gcd.isCorner Then
                If gcd.calcBottom Then '算扣减梁底面积
                    If gcd.isNotOverPole Then
                        crossArea = crossArea + (gcd.lineObj.CalcLen * gcd.curWidth / 2 - gcd.boardArea)
                    Else
                        '再获取重合面积
                        bIsOverGirderPole = True
                    End If
                    bIsCheckOver = True

                    bReturn = True
                End If
            ElseIf gcd.isEnd Then
                ' Example: CalcLen 1.0, curWidth 0.3, boardArea 0.05 gives 1.0*0.3/2-0.05 = 0.10
                ' added to crossArea.
                If gcd.calcBottom Then '算扣减梁底面积
                    If gcd.isNotOverPole Then
                        crossArea = crossArea + (gcd.lineObj.CalcLen * gcd.curWidth / 2 - gcd.boardArea)
                    Else
                        '再获取重合面积
                        bIsOverGirderPole = True
                    End If
                    bIsCheckOver = True

                    bReturn = True
                Else
                    ' An end without calcBottom only flags poles and leaves bIsCheckOver False, so
                    ' nothing is added later.
                    If Not gcd.isNotOverPole Then
                        '再获取重合面积
                        bIsOverGirderPole = True
                    End If
                    bReturn = True
                End If
            Else
                If gcd.isNotOverPole Then
                    crossLen = crossLen + gcd.lineObj.CalcLen
                Else
                    '再获取重合面积
                    bIsOverGirderPole = True
                End If
                bIsCheckOver = True
                isExtend = False

                bReturn = True
            End If
        End If
        ' Pole case: measure the crossing area itself, take away every pole that
        ' GraphyMath.GetOverGraphy reports for it, and add the result only under the check-over
        ' rules below.
        If bIsOverGirderPole Then
            ' Starts from the full area of gcd.areaGraphy, or from 0 when it is Nothing.
            Dim curGirderArea = 0.0
            If gcd.areaGraphy IsNot Nothing Then
                curGirderArea = gcd.areaGraphy.CalcArea
            End If
            Dim overPoleObjs() As GraphicsBlock = Nothing
            ' overPoleObjs stays Nothing when no pole is reported, and the loop below then
            ' subtracts nothing.
            GraphyMath.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, gcd.areaGraphy, poleObjs, overPoleObjs)
            If overPoleObjs IsNot Nothing AndAlso overPoleObjs.Count > 0 Then
                For Each curPoleObj In overPoleObjs
                    ' Example: an area of 0.50 with poles of 0.20 and 0.10 leaves 0.20.
                    curGirderArea = curGirderArea - curPoleObj.CalcArea()
                Next
            End If
            ' Clamped so that poles bigger than the area cannot reduce crossArea. Example: 0.50
            ' minus poles of 0.30 and 0.40 gives -0.20, which becomes 0.
            If curGirderArea < 0 Then
                curGirderArea = 0
            End If

            If gcd.calcBottom Then '算扣减梁底面积
                If bIsCheckOver Then '判断重合
                    ' A same-height pass-through adds the pole-reduced area only at a bigger
                    ' angle; every other checked case always adds it.
                    If Not isJustCalcBottom OrElse gcd.isBiggerAng Then
                        crossArea = crossArea + curGirderArea
                    End If
                End If
            End If
        End If
        ' True when some case handled the crossing. The ByRef totals were already updated before
        ' this point.
        Return bReturn
    End Function
    ''' <summary>
    ''' Builds the two side lines of a girder by moving its location line half the width to each
    ''' side, perpendicular to the begin-to-end angle. Example: width 0.4 moves a copy 0.2 along
    ''' ang+90 and another 0.2 along ang-90. The +90 line is item 1 of the 1-based Collection and
    ''' the -90 line is item 2.
    ''' </summary>
    Private Function ConstructGirderSideObj(ByVal lineObj As GraphicsBlock, ByVal width As Double) As Collection
        Dim reCol As New Collection
        Dim begPt As New PointDouble
        Dim endPt As New PointDouble
        lineObj.GetBegEndPoint(begPt, endPt)
        Dim ang As Double = GetLineAngle(begPt, endPt)
        Dim betweenGraphy As GraphicsBlock = Nothing
        Dim betweenGraphy2 As GraphicsBlock = Nothing
        LayerObjectClass.GetMoveObj(lineObj, width / 2, ang + 90, betweenGraphy)
        LayerObjectClass.GetMoveObj(lineObj, width / 2, ang - 90, betweenGraphy2)
        reCol.Add(betweenGraphy)
        reCol.Add(betweenGraphy2)
        Return reCol
    End Function

    '本函数是根据交线对象延伸梁，因为本梁与交叉梁有重叠段，所以不延申梁，直接延申梁对应的交线对象
    Private Function GetExtendGirderLocation(ByVal curLocation As GraphicsBlock, ByVal curGirder As Element, ByVal poleObjs() As GraphicsBlock, ByVal colCrossGirder As Collection) As GraphicsBlock
        ' The location is returned unchanged when it is Nothing, when there are no crossing
        ' girders, or when the girder's area cannot be built.
        Dim reInterLineGraphy As GraphicsBlock = curLocation
        If curLocation Is Nothing Then Return reInterLineGraphy

        If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then Return curLocation

        Dim curGirderUHeight As Double = 0
        Dim curGirderDHeight As Double = 0
        ' Absolute bottom and top elevations of the current girder, used later in the integer
        ' IsCross test.
        MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, curGirder, curGirderDHeight, curGirderUHeight)
        Dim curGirderHeight As Double = 0
        Dim curGirderWidth As Double = 0
        ' Width and height of the current girder. The height decides which crossing girders block
        ' an extension.
        MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, curGirder, curGirderWidth, curGirderHeight)
        Dim curBegPt As New PointDouble, curEndPt As New PointDouble
        curLocation.GetBegEndPoint(curBegPt, curEndPt)

        Dim curGirderAreaObj As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(curGirder)
        If curGirderAreaObj Is Nothing Then Return curLocation
        '交叉梁对象延长一个最宽梁的一半
        Dim maxBeamLen As Double = 0.0
        ' maxBeamLen and bCheckCollideBeg belong to the begin point; maxBeamLen2 and
        ' bCheckCollideEnd belong to the end point. Once a flag turns False it never turns back,
        ' so a single blocking girder or pole cancels the extension at that end, whatever length
        ' was gathered.
        Dim bCheckCollideBeg As Boolean = True
        Dim maxBeamLen2 As Double = 0.0
        Dim bCheckCollideEnd As Boolean = True
        For Each crossItem In colCrossGirder
            Dim crossGirder As Element = crossItem
            Dim crossGirderUHeight As Double = 0
            Dim crossGirderDHeight As Double = 0
            MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, crossGirder, crossGirderDHeight, crossGirderUHeight)
            ' CInt rounds to the nearest integer, with halves going to even, so 2.5 becomes 2 and
            ' 3.5 becomes 4. Elevations that differ only in fractions can therefore compare as
            ' equal in IsCross.
            Dim curbottomHeight = CInt(curGirderDHeight)
            Dim curtopHeight = CInt(curGirderUHeight)
            Dim crossBottomHetght = CInt(crossGirderDHeight)
            Dim crossTopHeight = CInt(crossGirderUHeight)
            Dim crossType = 0
            ' Here IsCross is given bottom before top for each girder. Crossing girders that fail
            ' the test are skipped.
            If Not BaseGraphy.IsCross(curbottomHeight, curtopHeight, crossBottomHetght, crossTopHeight, crossType) Then Continue For
            Dim crossgirderAreaObj As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(crossGirder)
            Dim crossGirderLineObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, crossGirder)
            If crossgirderAreaObj Is Nothing OrElse crossGirderLineObj Is Nothing Then Continue For
            ' Only crossing girders whose plan areas overlap the current girder's area are looked
            ' at.
            If Not OverlayClass.IsOverGraphy(curGirderAreaObj, crossgirderAreaObj) Then Continue For
            Dim crossGirderHeight As Double = 0
            Dim crossGirderWidth As Double = 0
            MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, crossGirder, crossGirderWidth, crossGirderHeight)
            Dim begPt1 As New PointDouble, endPt1 As New PointDouble
            crossGirderLineObj.GetBegEndPoint(begPt1, endPt1)

            ' Parallel girders never change the extension. A non-parallel one counts only when the
            ' current location line overlaps its area.
            If Not IsParallel(curBegPt, curEndPt, begPt1, endPt1) Then
                '开始点
                If OverlayClass.IsLineOverAreaGraphy(curLocation, crossgirderAreaObj) Then
                    ' The begin point passes LayerObjectClass.IsVisible against the crossing area
                    ' and is not on that area's path. The test is made only while the begin end is
                    ' still open.
                    If LayerObjectClass.IsVisible(crossgirderAreaObj, curBegPt) AndAlso Not OverlayClass.IsOnObjPath(crossgirderAreaObj, curBegPt) AndAlso bCheckCollideBeg Then
                        ' A crossing girder at least as tall as the current one blocks the begin
                        ' end. A shorter one sets maxBeamLen from GetGirderExtendLen1, measured
                        ' from the begin point toward the end point.
                        If crossGirderHeight >= curGirderHeight Then
                            bCheckCollideBeg = False
                        ElseIf maxBeamLen < crossGirderWidth / 2 Then
                            maxBeamLen = crossGirderWidth / 2
                            maxBeamLen = GetGirderExtendLen1(curBegPt, curEndPt, crossGirder)
                        End If
                    ElseIf IsSamePoint(curBegPt, begPt1) OrElse IsSamePoint(curBegPt, endPt1) Then
                        ' The begin point coincides with one end of the crossing line. A taller
                        ' crossing girder blocks; at equal height IsBigger decides between
                        ' blocking and extending; a shorter one extends.
                        If bCheckCollideBeg Then
                            If crossGirderHeight > curGirderHeight Then
                                bCheckCollideBeg = False
                            ElseIf crossGirderHeight = curGirderHeight Then
                                If IsBigger(crossGirder, curGirder) Then
                                    If maxBeamLen < crossGirderWidth / 2 Then
                                        maxBeamLen = crossGirderWidth / 2
                                        maxBeamLen = GetGirderExtendLen1(curBegPt, curEndPt, crossGirder)
                                    End If
                                Else
                                    bCheckCollideBeg = False
                                End If
                            Else
                                If maxBeamLen < crossGirderWidth / 2 Then
                                    maxBeamLen = crossGirderWidth / 2
                                    maxBeamLen = GetGirderExtendLen1(curBegPt, curEndPt, crossGirder)
                                End If
                            End If
                        End If
                    End If
                    '结束点
                    If LayerObjectClass.IsVisible(crossgirderAreaObj, curEndPt) AndAlso Not OverlayClass.IsOnObjPath(crossgirderAreaObj, curEndPt) AndAlso bCheckCollideEnd Then
                        If crossGirderHeight >= curGirderHeight Then
                            bCheckCollideEnd = False
                        ElseIf maxBeamLen2 < crossGirderWidth / 2 Then
                            maxBeamLen2 = crossGirderWidth / 2
                            maxBeamLen2 = GetGirderExtendLen1(curEndPt, curBegPt, crossGirder)
                        End If
                    ElseIf IsSamePoint(curEndPt, begPt1) OrElse IsSamePoint(curEndPt, endPt1) Then
                        If bCheckCollideEnd Then
                            ' Same coincident-end rule as for the begin point: taller blocks,
                            ' equal height defers to IsBigger, shorter extends.
                            If crossGirderHeight > curGirderHeight Then
                                bCheckCollideEnd = False
                            ElseIf crossGirderHeight = curGirderHeight Then
                                If IsBigger(crossGirder, curGirder) Then
                                    If maxBeamLen2 < crossGirderWidth / 2 Then
                                        maxBeamLen2 = crossGirderWidth / 2
                                        maxBeamLen2 = GetGirderExtendLen1(curEndPt, curBegPt, crossGirder)
                                    End If
                                Else
                                    bCheckCollideEnd = False
                                End If
                            Else
                                If maxBeamLen2 < crossGirderWidth / 2 Then
                                    maxBeamLen2 = crossGirderWidth / 2
                                    maxBeamLen2 = GetGirderExtendLen1(curEndPt, curBegPt, crossGirder)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
        ' Any pole for which the end point passes IsVisible, or that has the end point on its
        ' path, blocks that end, whatever the crossing girders decided.
        If poleObjs IsNot Nothing Then
            For Each ob In poleObjs
                If (LayerObjectClass.IsVisible(ob, curBegPt) OrElse OverlayClass.IsOnObjPath(ob, curBegPt)) Then
                    bCheckCollideBeg = False
                End If
                If (LayerObjectClass.IsVisible(ob, curEndPt) OrElse OverlayClass.IsOnObjPath(ob, curEndPt)) Then
                    bCheckCollideEnd = False
                End If
            Next
        End If

        Dim extendBegPt As New PointDouble
        Dim extendEndPt As New PointDouble
        ' The unextended points are used when an end is blocked.
        extendBegPt = curBegPt
        extendEndPt = curEndPt
        If bCheckCollideBeg Then
            Dim ang As Double = GetLineAngle(curBegPt, curEndPt)
            ' The begin point is moved along the line's own begin-to-end angle by the length
            ' gathered for it.
            extendBegPt = GetExtendPt(curBegPt, ang, maxBeamLen)
        End If
        If bCheckCollideEnd Then
            Dim ang As Double = GetLineAngle(curEndPt, curBegPt)
            ' The end point uses the reverse angle and its own length, maxBeamLen2.
            extendEndPt = GetExtendPt(curEndPt, ang, maxBeamLen2)
        End If
        ' A polyline location becomes a new straight two-point line between the chosen points. Any
        ' shape other than an arc or a polyline is returned as it was.
        If TypeOf curLocation Is PolyLineBlock Then
            reInterLineGraphy = LayerObjectClass.ConstructGraphy(extendBegPt, extendEndPt)
        ElseIf TypeOf curLocation Is ArcBlock Then
            ' An arc is rebuilt from the centre and radius of its bounding rectangle with its
            ' angles mirrored. Example: StartAng 0 and EndAng 90 give startAng 270 and endAng 360.
            Dim r As Double = GetRadiusByMbr(curLocation.DblMbr)
            Dim origin As PointDouble = GetOriginPtByMbr(curLocation.DblMbr)
            Dim startAng As Double = 360 - CType(curLocation, ArcBlock).EndAng
            Dim endAng As Double = 360 - CType(curLocation, ArcBlock).StartAng
            reInterLineGraphy = LayerObjectClass.ConstructGraphy1(origin, r, startAng, endAng)
        Else
            reInterLineGraphy = curLocation
        End If

        Return reInterLineGraphy
    End Function

    ''' <summary>
    ''' Cached form of the extension. The first call for a girder computes the line and stores it
    ''' under the girder's element id, and later calls return the stored line whatever curLocation
    ''' or colCrossGirder they pass, apart from the early Nothing and empty returns.
    ''' </summary>
    Public Function GetExtendGirderLocation(ByVal curLocation As GraphicsBlock, ByVal curGirder As Element, ByVal colCrossGirder As Collection) As GraphicsBlock
        Dim reInterLineGraphy As GraphicsBlock = curLocation
        If curLocation Is Nothing Then Return reInterLineGraphy
        If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then Return curLocation
        ' The integer element id is turned into a String so that it can serve as the Collection
        ' key. Contains and Add below must use the same text form.
        Dim locationid As String = curGirder.Id.IntegerValue
        Dim tmpGraphy As GraphicsBlock = Nothing
        If MemoryProperDataClass.colGirderExtensionLineGraphy.Contains(locationid) Then
            tmpGraphy = CType(MemoryProperDataClass.colGirderExtensionLineGraphy(locationid), GraphicsBlock)
        Else
            Dim curGirderUHeight As Double = 0
            Dim curGirderDHeight As Double = 0
            MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, curGirder, curGirderDHeight, curGirderUHeight)
            Dim curGirderHeight As Double = 0
            Dim curGirderWidth As Double = 0
            ' Here the wider-than test uses the widths, not the heights. Blocking in this overload
            ' depends on curGirderWidth.
            MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, curGirder, curGirderWidth, curGirderHeight, Nothing)
            Dim curBegPt As New PointDouble, curEndPt As New PointDouble
            curLocation.GetBegEndPoint(curBegPt, curEndPt)

            Dim curGirderAreaObj As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(curGirder)
            ' Returning here skips caching, so a girder without an area object is worked out again
            ' on every call.
            If curGirderAreaObj Is Nothing Then Return curLocation
            Dim maxBeamLen As Double = 0.0
            Dim bCheckCollideBeg As Boolean = True
            Dim maxBeamLen2 As Double = 0.0
            Dim bCheckCollideEnd As Boolean = True
            For Each crossItem In colCrossGirder
                Dim crossGirder As Element = crossItem
                ' The girder itself may be in colCrossGirder, so it is skipped by comparing ids.
                If curGirder.Id.IntegerValue <> crossGirder.Id.IntegerValue Then
                    Dim crossGirderUHeight As Double = 0
                    Dim crossGirderDHeight As Double = 0
                    MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, crossGirder, crossGirderDHeight, crossGirderUHeight)
                    Dim curbottomHeight = CInt(curGirderDHeight)
                    Dim curtopHeight = CInt(curGirderUHeight)
                    Dim crossBottomHetght = CInt(crossGirderDHeight)
                    Dim crossTopHeight = CInt(crossGirderUHeight)
                    Dim crossType = 0
                    ' Unlike the private overload, IsCross is given top before bottom for each
                    ' girder.
                    If BaseGraphy.IsCross(curtopHeight, curbottomHeight, crossTopHeight, crossBottomHetght, crossType) Then
                        Dim crossgirderAreaObj As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(crossGirder)
                        Dim crossGirderLineObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, crossGirder)
                        If crossgirderAreaObj IsNot Nothing AndAlso crossGirderLineObj IsNot Nothing Then
                            If OverlayClass.IsOverGraphy(curGirderAreaObj, crossgirderAreaObj) Then
                                Dim crossGirderHeight As Double = 0
                                Dim crossGirderWidth As Double = 0
                                MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, crossGirder, crossGirderWidth, crossGirderHeight, Nothing)
                                Dim begPt1 As New PointDouble, endPt1 As New PointDouble
                                crossGirderLineObj.GetBegEndPoint(begPt1, endPt1)
                                ' Both conditions are joined here: a non-parallel crossing girder
                                ' whose area the location line overlaps.
                                If Not IsParallel(curBegPt, curEndPt, begPt1, endPt1) AndAlso OverlayClass.IsLineOverAreaGraphy(curLocation, crossgirderAreaObj) Then
                                    If LayerObjectClass.IsVisible(crossgirderAreaObj, curBegPt) AndAlso Not OverlayClass.IsOnObjPath(crossgirderAreaObj, curBegPt) Then
                                        If bCheckCollideBeg Then
                                            ' A crossing girder wider than the current one blocks
                                            ' the begin end. Otherwise the largest
                                            ' GetGirderExtendLen1 among all crossing girders is
                                            ' kept. Example: lengths of 0.15 and 0.25 leave
                                            ' maxBeamLen at 0.25.
                                            If crossGirderWidth > curGirderWidth Then
                                                bCheckCollideBeg = False
                                            Else
                                                Dim tmpLen = GetGirderExtendLen1(curBegPt, curEndPt, crossGirder)
                                                If maxBeamLen < tmpLen Then
                                                    maxBeamLen = tmpLen
                                                End If
                                            End If
                                        End If
                                    ElseIf IsSamePoint(curBegPt, begPt1) OrElse IsSamePoint(curBegPt, endPt1) Then
                                        ' A coincident begin point follows the same width rule:
                                        ' wider blocks, otherwise the largest length is kept.
                                        If bCheckCollideBeg Then
                                            If crossGirderWidth > curGirderWidth Then
                                                bCheckCollideBeg = False
                                            Else
                                                Dim tmpLen = GetGirderExtendLen1(curBegPt, curEndPt, crossGirder)
                                                If maxBeamLen < tmpLen Then
                                                    maxBeamLen = tmpLen
                                                End If
                                            End If
                                        End If
                                    End If
                                    ' The end point checks mirror the begin point checks, using
                                    ' maxBeamLen2 and the reversed point order.
                                    If LayerObjectClass.IsVisible(crossgirderAreaObj, curEndPt) AndAlso Not OverlayClass.IsOnObjPath(crossgirderAreaObj, curEndPt) Then
                                        If bCheckCollideEnd Then
                                            If crossGirderWidth > curGirderWidth Then
                                                bCheckCollideEnd = False
                                            Else
                                                Dim tmpLen = GetGirderExtendLen1(curEndPt, curBegPt, crossGirder)
                                                If maxBeamLen2 < tmpLen Then
                                                    maxBeamLen2 = tmpLen
                                                End If
                                            End If
                                        End If
                                    ElseIf IsSamePoint(curEndPt, begPt1) OrElse IsSamePoint(curEndPt, endPt1) Then
                                        ' A coincident end point uses the same width rule as the
                                        ' begin point.
                                        If bCheckCollideEnd Then
                                            If crossGirderWidth > curGirderWidth Then
                                                bCheckCollideEnd = False
                                            Else
                                                Dim tmpLen = GetGirderExtendLen1(curEndPt, curBegPt, crossGirder)
                                                If maxBeamLen2 < tmpLen Then
                                                    maxBeamLen2 = tmpLen
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            Dim extendBegPt As New PointDouble
            Dim extendEndPt As New PointDouble
            extendBegPt = curBegPt
            extendEndPt = curEndPt
            ' An end that stays open is extended by its largest gathered length; a blocked end
            ' keeps its original point.
            If bCheckCollideBeg Then
                Dim ang As Double = GetLineAngle(curBegPt, curEndPt)
                extendBegPt = GetExtendPt(curBegPt, ang, maxBeamLen)
            End If
            If bCheckCollideEnd Then
                Dim ang As Double = GetLineAngle(curEndPt, curBegPt)
                extendEndPt = GetExtendPt(curEndPt, ang, maxBeamLen2)
            End If
            ' Same rebuild as the private overload: a polyline gets a new two-point line, an arc
            ' is rebuilt with mirrored angles, and any other shape is kept.
            If TypeOf curLocation Is PolyLineBlock Then
                tmpGraphy = LayerObjectClass.ConstructGraphy(extendBegPt, extendEndPt)
            ElseIf TypeOf curLocation Is ArcBlock Then
                Dim r As Double = GetRadiusByMbr(curLocation.DblMbr)
                Dim origin As PointDouble = GetOriginPtByMbr(curLocation.DblMbr)
                Dim startAng As Double = 360 - CType(curLocation, ArcBlock).EndAng
                Dim endAng As Double = 360 - CType(curLocation, ArcBlock).StartAng
                tmpGraphy = LayerObjectClass.ConstructGraphy1(origin, r, startAng, endAng)
            Else
                tmpGraphy = curLocation
            End If
            ' Collection.Add raises an error for a key that already exists. The Contains check
            ' above means each id is added at most once.
            MemoryProperDataClass.colGirderExtensionLineGraphy.Add(tmpGraphy, CStr(curGirder.Id.IntegerValue))
        End If
        ' Returns either the cached line or the one just built and stored.
        Return tmpGraphy
    End Function
End Class
