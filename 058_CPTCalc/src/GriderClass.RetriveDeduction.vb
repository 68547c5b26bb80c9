' Works out, for one crossing between two girders described by a GirderCrossData, how much of the
' current girder's length or area to deduct at the junction, and adds it to running totals the
' caller passes ByRef. The decision tree splits first on how curHeight compares with
' crossGirderHeight (together with isSomeType and isLL), then on crossHeight against curHeight and
' on the two down heights, and last on the corner, end, path and line-cross flags. A deduction
' takes one of three forms: the junction's CalcLen added to crossLen, a strip of CalcLen ×
' crossHeight added to crossArea, or a bottom share added to bottomArea or crossArea. A strip
' sometimes has boardArea taken off, and it is doubled where the crossing is not at an end. The
' longer overload walks the same tree against a column set: when isNotOverPole is False its
' branches only raise flags, and one block after the tree turns areaGraphy, sideLines and the
' column overlaps into area.
Imports CadLib
Imports Graphics2DLib
Imports GraphicsMathLib.LayerObjectClass
Imports GraphicsMathLib.BaseGraphClass
Imports GraphicsMathLib.GroupObjectsClass

Partial Public Class GriderClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Adds the junction deduction for one crossing to the running totals passed ByRef. Nothing is
    ''' reset here, so callers must initialise them. isExtend is only ever cleared, never set True.
    ''' Returns True when a branch applied a deduction; when it returns False, every total is
    ''' unchanged.
    ''' </summary>
    Private Function RetriveDeduction(ByVal gcd As GirderCrossData,
                                      ByRef crossArea As Double, ByRef crossLen As Double, _
                                      ByRef bottomArea As Double, ByRef additionalBottomArea As Double, _
                                      ByRef isExtend As Boolean) As Boolean
        ' q starts False and is set only inside a branch that applies a rule. Cases that match no
        ' inner branch return False: a corner without calcBottom, a corner in the equal-height
        ' branch without isBiggerAng, and curIsOnPath set while isLineCross is False.
        Dim q As Boolean

        q = False
        ' Heights are compared as exact Doubles, so values that differ only by rounding fall into
        ' the < or > branches.
        If gcd.curHeight = gcd.crossGirderHeight AndAlso gcd.isSomeType Then
            ' When the crossing height reaches the full depth of the current beam, the deduction
            ' is either a length added to crossLen or one strip of CalcLen × crossHeight.
            If gcd.crossHeight >= gcd.curHeight Then
                ' The corner test comes before every end and path test. A junction flagged as both
                ' corner and end therefore gets only the corner rule here, which touches
                ' bottomArea and never crossArea or crossLen.
                If gcd.isCorner Then
                    If gcd.calcBottom AndAlso gcd.isBiggerAng Then
                        ' The corner bottom deduction is the junction length times half the
                        ' current width, less boardArea. For example, 0.4 × (0.3 / 2) - 0.01 =
                        ' 0.05.
                        bottomArea += gcd.lineObj.CalcLen * (gcd.curWidth / 2) - gcd.boardArea
                        q = True
                    End If
                ElseIf Not gcd.isEnd AndAlso Not gcd.isOnPath AndAlso Not gcd.curIsEnd AndAlso Not gcd.curIsOnPath Then
                    ' With neither beam ending nor lying on the path, the full-depth junction is
                    ' recorded as a length in crossLen; this method does not turn it into area.
                    crossLen += gcd.lineObj.CalcLen
                    ' Throughout this overload isExtend is cleared exactly on the paths that add
                    ' to crossLen or add a doubled strip; single-strip and corner paths leave it
                    ' as the caller set it.
                    isExtend = False
                    ' Extra bottom areas are added only for the smaller angle. A Nothing
                    ' collection skips the loop, and an empty one adds zero.
                    If gcd.calcBottom AndAlso Not gcd.isBiggerAng AndAlso gcd.girderOverAreaGraphys IsNot Nothing Then
                        ' These pieces go to additionalBottomArea, kept apart from crossArea,
                        ' whereas the lower branches of this tree fold the same
                        ' girderOverAreaGraphys pieces straight into crossArea. For example,
                        ' pieces of 0.02 and 0.01 raise additionalBottomArea by 0.03.
                        For Each areaObj In gcd.girderOverAreaGraphys
                            additionalBottomArea += areaObj.CalcArea
                        Next
                    End If
                    q = True
                ElseIf gcd.curIsEnd AndAlso Not gcd.curIsOnPath Then
                    ' Here only the current beam ends, away from the path. The junction is taken
                    ' as a length whatever the crossing beam's isEnd and isOnPath flags say, and
                    ' no over-area pieces are added.
                    crossLen += gcd.lineObj.CalcLen
                    isExtend = False
                    q = True
                ElseIf gcd.curIsOnPath Then
                    ' When the current beam lies on the path but isLineCross is False, no branch
                    ' below matches, so nothing is deducted and the function returns False.
                    If gcd.isLineCross Then
                        If gcd.isOnPath Then
                            ' With both beams on the path, the bigger-angle side records a length
                            ' and the smaller-angle side records area. For example, CalcLen 0.4
                            ' and crossHeight 0.6 put 0.24 into crossArea instead of 0.4 into
                            ' crossLen.
                            If gcd.isBiggerAng Then
                                crossLen += gcd.lineObj.CalcLen
                                isExtend = False
                                q = True
                            Else
                                crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight)
                                q = True
                            End If
                        ElseIf gcd.isEnd Then
                            ' When the crossing beam ends here, one undoubled strip is deducted.
                            crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight)
                            q = True
                        Else
                            ' A line cross where the crossing beam neither ends nor lies on the
                            ' path is handled like the interior case, as a length.
                            crossLen += gcd.lineObj.CalcLen
                            isExtend = False
                            q = True
                        End If
                    End If
                ElseIf Not gcd.isLineCross Then
                    ' To get this far, curIsEnd and curIsOnPath are both False and the crossing
                    ' beam ends or lies on the path. So this case and the next both deduct a
                    ' single strip, whether or not isLineCross is set.
                    crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight)
                    q = True
                ElseIf gcd.isOnPath OrElse gcd.isEnd Then
                    crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight)
                    q = True
                End If
            ElseIf gcd.curDownHeight <= gcd.crossGirderDownHeight Then
                ' From here on crossHeight is below curHeight. When curDownHeight does not exceed
                ' crossGirderDownHeight, only strips are deducted and girderOverAreaGraphys is
                ' never read.
                If gcd.isEnd Then
                    crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight)
                    q = True
                Else
                    ' A crossing that is not at an end deducts the strip twice, an end only once.
                    ' For example, CalcLen 0.3 and crossHeight 0.5 give 0.15 at an end and 0.30
                    ' otherwise.
                    crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight * 2)
                    isExtend = False
                    q = True
                End If
            Else
                ' When curDownHeight exceeds crossGirderDownHeight, the same strips are taken.
                ' Under calcBottom, the over-area pieces are then added into crossArea itself
                ' rather than into additionalBottomArea.
                If gcd.isEnd Then
                    crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight)
                    If gcd.calcBottom AndAlso gcd.girderOverAreaGraphys IsNot Nothing Then
                        For Each areaObj In gcd.girderOverAreaGraphys
                            crossArea += areaObj.CalcArea
                        Next
                    End If
                    q = True
                Else
                    ' The strip is doubled but the pieces are added once. CalcLen 0.3, crossHeight
                    ' 0.5 and pieces summing 0.03 give 0.30 + 0.03 = 0.33.
                    crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight * 2)
                    isExtend = False
                    If gcd.calcBottom AndAlso gcd.girderOverAreaGraphys IsNot Nothing Then
                        For Each areaObj In gcd.girderOverAreaGraphys
                            crossArea += areaObj.CalcArea
                        Next
                    End If
                    q = True
                End If
            End If
        ElseIf gcd.curHeight < gcd.crossGirderHeight AndAlso gcd.isSomeType OrElse gcd.isLL Then
            If gcd.crossHeight >= gcd.curHeight Then
                ' Unlike the equal-height branch, the corner bottom share here goes into
                ' crossArea, not bottomArea, and no isBiggerAng test applies. For example, 0.4 ×
                ' (0.3 / 2) - 0.01 adds 0.05 to crossArea.
                If gcd.isCorner Then
                    If gcd.calcBottom Then
                        crossArea += gcd.lineObj.CalcLen * (gcd.curWidth / 2) - gcd.boardArea
                        q = True
                    End If
                ElseIf gcd.isEnd Then
                    ' At an end, isLineCross picks the form: a line cross records the length, and
                    ' otherwise one strip of area is deducted.
                    If gcd.isLineCross Then
                        crossLen += gcd.lineObj.CalcLen
                        isExtend = False
                        q = True
                    Else
                        crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight)
                        q = True
                    End If
                Else
                    ' A junction that is neither corner nor end is always taken as a length here,
                    ' without checking isLineCross or either beam's path flags.
                    crossLen += gcd.lineObj.CalcLen
                    isExtend = False
                    q = True
                End If
            ElseIf gcd.curDownHeight <= gcd.crossGirderDownHeight Then
                ' This case and the one after it repeat the equal-height branch's lower arithmetic
                ' step for step, including where isExtend is cleared and where over-area pieces
                ' enter crossArea.
                If gcd.isEnd Then
                    crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight)
                    q = True
                Else
                    crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight * 2)
                    isExtend = False
                    q = True
                End If
            Else
                If gcd.isEnd Then
                    crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight)
                    If gcd.calcBottom AndAlso gcd.girderOverAreaGraphys IsNot Nothing Then
                        For Each areaObj In gcd.girderOverAreaGraphys
                            crossArea += areaObj.CalcArea
                        Next
                    End If
                    q = True
                Else
                    crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight * 2)
                    isExtend = False
                    If gcd.calcBottom AndAlso gcd.girderOverAreaGraphys IsNot Nothing Then
                        For Each areaObj In gcd.girderOverAreaGraphys
                            crossArea += areaObj.CalcArea
                        Next
                    End If
                    q = True
                End If
            End If
        ElseIf gcd.curHeight > gcd.crossGirderHeight AndAlso gcd.isSomeType OrElse Not gcd.isLL Then
            ' Every strip in this branch has boardArea taken off before it is added, and nothing
            ' here writes crossLen or bottomArea. Corner and end give the same single strip, for
            ' example 0.3 × 0.5 - 0.02 = 0.13.
            If gcd.curDownHeight <= gcd.crossGirderDownHeight Then
                If gcd.isCorner Then
                    crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight - gcd.boardArea)
                    q = True
                ElseIf gcd.isEnd Then
                    crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight - gcd.boardArea)
                    q = True
                Else
                    ' boardArea is taken off each strip before doubling: (0.3 × 0.5 - 0.02) × 2 =
                    ' 0.26.
                    crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight - gcd.boardArea) * 2
                    isExtend = False
                    q = True
                End If
            ElseIf gcd.isCorner Then
                ' When curDownHeight exceeds crossGirderDownHeight, a corner still gets only the
                ' reduced strip. The end and interior cases below also add the over-area pieces
                ' under calcBottom.
                crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight - gcd.boardArea)
                q = True
            ElseIf gcd.isEnd Then
                crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight - gcd.boardArea)
                If gcd.calcBottom AndAlso gcd.girderOverAreaGraphys IsNot Nothing Then
                    For Each areaObj In gcd.girderOverAreaGraphys
                        crossArea += areaObj.CalcArea
                    Next
                End If
                q = True
            Else
                ' The over-area pieces are added after the doubled term, so they count once: (0.3
                ' × 0.5 - 0.02) × 2 + 0.03 = 0.29.
                crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight - gcd.boardArea) * 2
                isExtend = False
                If gcd.calcBottom AndAlso gcd.girderOverAreaGraphys IsNot Nothing Then
                    For Each areaObj In gcd.girderOverAreaGraphys
                        crossArea += areaObj.CalcArea
                    Next
                End If
                q = True
            End If
        Else
            If gcd.isCorner Then
                If gcd.calcBottom Then
                    crossArea += (gcd.lineObj.CalcLen * (gcd.curWidth / 2) - gcd.boardArea)
                    q = True
                End If
            ElseIf gcd.isEnd Then
                If gcd.calcBottom Then
                    ' The side strip and half the bottom are combined in one term: 0.3 × (0.5 +
                    ' 0.3 / 2) - 0.02 = 0.175.
                    crossArea += (gcd.lineObj.CalcLen * (gcd.crossHeight + gcd.curWidth / 2) - gcd.boardArea)
                    q = True
                Else
                    crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight - gcd.boardArea)
                    q = True
                End If

            Else
                crossLen += gcd.lineObj.CalcLen
                isExtend = False
                q = True
            End If
        End If

        ' Assigning to the function name sets the return value. Every path that writes a total or
        ' clears isExtend also sets q, so False guarantees nothing was touched.
        RetriveDeduction = q
    End Function

    ''' <summary>
    ''' Same decision tree as the shorter overload, except over a column. When isNotOverPole is
    ''' False, a branch only sets flags, and the area is worked out after the tree from the side
    ''' lines and the column overlaps. This overload also fills additionalTopArea. It returns True
    ''' even when the deduction went through the column path.
    ''' </summary>
    Private Function RetriveDeduction(ByVal gcd As GirderCrossData, _
                                          ByVal curGirderAreaObj As GraphicsBlock, _
                                          ByVal crossGirderAreaObj As GraphicsBlock, _
                                          ByVal girderSides() As GraphicsBlock, _
                                          ByVal poleObjs() As GraphicsBlock,
                                          ByVal objParam1 As Collection,
                                          ByVal objParam2 As Collection,
                                          ByRef crossArea As Double, ByRef crossLen As Double, _
                                          ByRef bottomArea As Double, ByRef additionalBottomArea As Double, _
                                          ByRef additionalTopArea As Double, ByRef isExtend As Boolean) As Boolean
        ' Each flag is a local reset on every call, and only the branch taken can raise one. The
        ' block after the tree reads them, so a flag set in one call never carries into the next.
        Dim q As Boolean
        ' isOverPole is raised exactly where the direct arm would have added to a total but
        ' isNotOverPole is False. It alone decides whether the column block runs.
        Dim isOverPole As Boolean
        ' isBottomOverPole lets the column block add sumSideArea. Branches that leave it False,
        ' such as every single-strip case where crossHeight reaches curHeight, get only the
        ' side-line strip.
        Dim isBottomOverPole As Boolean
        Dim isCalcBottomOverPole As Boolean
        Dim isCalcPath As Boolean


        q = False
        isOverPole = False
        isBottomOverPole = False
        isCalcBottomOverPole = False
        isCalcPath = False
        If gcd.curHeight = gcd.crossGirderHeight AndAlso gcd.isSomeType Then
            If gcd.crossHeight >= gcd.curHeight Then
                If gcd.isCorner Then
                    ' isBottomOverPole is raised on both arms, but only the column block reads it,
                    ' and that block runs only when isOverPole is True. On the direct arm it
                    ' therefore has no effect.
                    If gcd.calcBottom AndAlso gcd.isBiggerAng Then
                        ' Over a column nothing is added here; isOverPole passes the deduction to
                        ' the block after the tree.
                        If gcd.isNotOverPole Then
                            bottomArea += gcd.lineObj.CalcLen * (gcd.curWidth / 2) - gcd.boardArea
                        Else
                            isOverPole = True
                        End If
                        isBottomOverPole = True
                        q = True
                    End If
                ElseIf Not gcd.isEnd AndAlso Not gcd.isOnPath AndAlso Not gcd.curIsEnd AndAlso Not gcd.curIsOnPath Then
                    ' On the direct arm this matches the first overload's interior case. The extra
                    ' top-area loop below feeds additionalTopArea, the only place that total
                    ' changes.
                    If gcd.isNotOverPole Then
                        crossLen += gcd.lineObj.CalcLen
                        If gcd.calcBottom AndAlso Not gcd.isBiggerAng AndAlso gcd.girderOverAreaGraphys IsNot Nothing Then
                            For Each areaObj In gcd.girderOverAreaGraphys
                                additionalBottomArea += areaObj.CalcArea
                            Next

                            ' Top areas are added only inside the bottom condition. calcBottom,
                            ' the smaller angle and a non-Nothing girderOverAreaGraphys must all
                            ' hold first.
                            If gcd.girderTopAreaGraphys IsNot Nothing Then
                                For Each areaObj In gcd.girderTopAreaGraphys
                                    additionalTopArea += areaObj.CalcArea
                                Next
                            End If
                        End If
                    Else
                        ' Over a column, neither crossLen nor the additional totals change. The
                        ' column block's side-line strip, plus the bottom side area at the bigger
                        ' angle, take their place.
                        isOverPole = True
                    End If
                    ' Marks the interior crossing, so the column block adds the bottom side area
                    ' only at the bigger angle.
                    isCalcBottomOverPole = True
                    isBottomOverPole = True
                    ' isExtend is cleared whether or not the junction is over a column.
                    isExtend = False
                    q = True
                ElseIf gcd.curIsEnd AndAlso Not gcd.curIsOnPath Then
                    If gcd.isNotOverPole Then
                        ' When over a column, isBottomOverPole is set here and
                        ' isCalcBottomOverPole is not, so the column block adds the bottom side
                        ' area under calcBottom with no angle test.
                        crossLen += gcd.lineObj.CalcLen
                    Else
                        isOverPole = True
                    End If
                    isBottomOverPole = True
                    isExtend = False
                    q = True
                ElseIf gcd.curIsOnPath Then
                    ' As in the first overload, a current beam on the path without isLineCross
                    ' raises no flag and returns False, so the column block is skipped too.
                    If gcd.isLineCross Then
                        If gcd.isOnPath Then
                            If gcd.isBiggerAng Then
                                If gcd.isNotOverPole Then
                                    crossLen += gcd.lineObj.CalcLen
                                Else
                                    isOverPole = True
                                End If
                                isBottomOverPole = True
                                isExtend = False
                                q = True
                            Else
                                ' The smaller-angle side sets isCalcPath but not isBottomOverPole.
                                ' Over a column it therefore gets only the side-line strip, with
                                ' lines on the crossing beam's outline left out.
                                If gcd.isNotOverPole Then
                                    crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight)
                                Else
                                    isOverPole = True
                                End If
                                ' isCalcPath lets the column block skip side lines that lie on the
                                ' crossing beam's outline.
                                isCalcPath = True
                                q = True
                            End If
                        ElseIf gcd.isEnd Then
                            If gcd.isNotOverPole Then
                                crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight)
                            Else
                                isOverPole = True
                            End If
                            isCalcPath = True
                            q = True
                        Else
                            If gcd.isNotOverPole Then
                                crossLen += gcd.lineObj.CalcLen
                            Else
                                isOverPole = True
                            End If
                            isBottomOverPole = True
                            isExtend = False
                            q = True
                        End If
                    End If
                ElseIf Not gcd.isLineCross Then
                    ' The single-strip cases here and in the next two arms follow the same
                    ' pattern: a direct strip, or, over a column, isCalcPath with no bottom side
                    ' area.
                    If gcd.isNotOverPole Then
                        crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight)
                    Else
                        isOverPole = True
                    End If
                    isCalcPath = True
                    q = True
                ElseIf gcd.isOnPath OrElse gcd.isEnd Then
                    If gcd.isNotOverPole Then
                        crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight)
                    Else
                        isOverPole = True
                    End If
                    isCalcPath = True
                    q = True
                End If
            ElseIf gcd.curDownHeight <= gcd.crossGirderDownHeight Then
                If gcd.isEnd Then
                    If gcd.isNotOverPole Then
                        crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight)
                    Else
                        isOverPole = True
                    End If
                    isCalcPath = True
                    q = True
                Else
                    ' Over a column, this doubled case raises neither isCalcPath nor
                    ' isBottomOverPole, so every side line counts and no bottom side area is
                    ' added. The column block does not double anything.
                    If gcd.isNotOverPole Then
                        crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight * 2)
                        ' Only this branch takes its top areas from girderTopAreaGraphys under
                        ' calcTop; the other calcTop additions use girderOverAreaGraphys.
                        If gcd.calcTop AndAlso gcd.girderTopAreaGraphys IsNot Nothing Then
                            For Each areaObj In gcd.girderTopAreaGraphys
                                crossArea += areaObj.CalcArea
                            Next
                        End If
                    Else
                        isOverPole = True
                    End If

                    isExtend = False
                    q = True
                End If
            Else
                If gcd.isEnd Then
                    If gcd.isNotOverPole Then
                        crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight)
                        ' In this end case, calcBottom and calcTop are tested separately. The top
                        ' loop also needs curUpHeight to be no greater than crossGirderUpHeight.
                        If gcd.calcBottom AndAlso gcd.girderOverAreaGraphys IsNot Nothing Then
                            For Each areaObj In gcd.girderOverAreaGraphys
                                crossArea += areaObj.CalcArea
                            Next
                        End If

                        If gcd.calcTop AndAlso gcd.curUpHeight <= gcd.crossGirderUpHeight AndAlso gcd.girderOverAreaGraphys IsNot Nothing Then
                            For Each areaObj In gcd.girderOverAreaGraphys
                                crossArea += areaObj.CalcArea
                            Next
                        End If
                    Else
                        isOverPole = True
                    End If

                    ' isBottomOverPole and isCalcPath are set on both arms here. Over a column,
                    ' this end case therefore gets side lines filtered by the path test, plus the
                    ' bottom side area under calcBottom.
                    isBottomOverPole = True
                    isCalcPath = True
                    q = True
                Else
                    If gcd.isNotOverPole Then
                        crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight * 2)
                        If gcd.calcBottom AndAlso gcd.girderOverAreaGraphys IsNot Nothing Then
                            For Each areaObj In gcd.girderOverAreaGraphys
                                crossArea += areaObj.CalcArea
                            Next
                        End If

                        If gcd.calcTop AndAlso gcd.curUpHeight <= gcd.crossGirderUpHeight AndAlso gcd.girderOverAreaGraphys IsNot Nothing Then
                            For Each areaObj In gcd.girderOverAreaGraphys
                                crossArea += areaObj.CalcArea
                            Next
                        End If
                    Else
                        isOverPole = True
                    End If

                    isBottomOverPole = True
                    isExtend = False
                    q = True
                End If
            End If
        ElseIf gcd.curHeight < gcd.crossGirderHeight AndAlso gcd.isSomeType OrElse gcd.isLL Then
            ' Unlike the equal-height branch, this corner case never raises isBottomOverPole or
            ' isCalcPath. Over a column it gets only the unfiltered side-line strip, even though
            ' calcBottom was needed to enter it.
            If gcd.crossHeight >= gcd.curHeight Then
                If gcd.isCorner Then
                    If gcd.calcBottom Then
                        If gcd.isNotOverPole Then
                            crossArea += (gcd.lineObj.CalcLen * (gcd.curWidth / 2) - gcd.boardArea)
                        Else
                            isOverPole = True
                        End If
                        q = True
                    End If
                ElseIf gcd.isEnd Then
                    If gcd.isLineCross Then
                        If gcd.isNotOverPole Then
                            crossLen += gcd.lineObj.CalcLen
                        Else
                            isOverPole = True
                        End If
                        isBottomOverPole = True
                        isExtend = False
                        q = True
                    Else
                        If gcd.isNotOverPole Then
                            crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight)
                            ' The top pieces here depend only on calcTop and the up heights, not
                            ' on calcBottom, and they are added to crossArea.
                            If gcd.calcTop AndAlso gcd.curUpHeight <= gcd.crossGirderUpHeight AndAlso gcd.girderOverAreaGraphys IsNot Nothing Then
                                For Each areaObj In gcd.girderOverAreaGraphys
                                    crossArea += areaObj.CalcArea
                                Next
                            End If
                        Else
                            isOverPole = True
                        End If
                        isCalcPath = True
                        q = True
                    End If
                Else
                    ' The length goes to crossLen while any top pieces go to crossArea, so one
                    ' call can change both totals.
                    If gcd.isNotOverPole Then
                        crossLen += gcd.lineObj.CalcLen
                        If gcd.calcTop AndAlso gcd.curUpHeight <= gcd.crossGirderUpHeight AndAlso gcd.girderOverAreaGraphys IsNot Nothing Then
                            For Each areaObj In gcd.girderOverAreaGraphys
                                crossArea += areaObj.CalcArea
                            Next
                        End If
                    Else
                        isOverPole = True
                    End If
                    isBottomOverPole = True
                    isExtend = False
                    q = True
                End If
            ElseIf gcd.curDownHeight <= gcd.crossGirderDownHeight Then
                ' Unlike the equal-height branch, the lower cases here add girderOverAreaGraphys
                ' pieces under calcTop whenever curUpHeight is at most crossGirderUpHeight.
                If gcd.isEnd Then
                    If gcd.isNotOverPole Then
                        crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight)
                        If gcd.calcTop AndAlso gcd.curUpHeight <= gcd.crossGirderUpHeight AndAlso gcd.girderOverAreaGraphys IsNot Nothing Then
                            For Each areaObj In gcd.girderOverAreaGraphys
                                crossArea += areaObj.CalcArea
                            Next
                        End If
                    Else
                        isOverPole = True
                    End If
                    isCalcPath = True
                    q = True
                Else
                    If gcd.isNotOverPole Then
                        crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight * 2)
                        If gcd.calcTop AndAlso gcd.curUpHeight <= gcd.crossGirderUpHeight AndAlso gcd.girderOverAreaGraphys IsNot Nothing Then
                            For Each areaObj In gcd.girderOverAreaGraphys
                                crossArea += areaObj.CalcArea
                            Next
                        End If
                    Else
                        isOverPole = True
                    End If

                    isExtend = False
                    q = True
                End If
            Else
                If gcd.isEnd Then
                    If gcd.isNotOverPole Then
                        crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight)
                        If gcd.calcBottom AndAlso gcd.girderOverAreaGraphys IsNot Nothing Then
                            For Each areaObj In gcd.girderOverAreaGraphys
                                crossArea += areaObj.CalcArea
                            Next
                        End If

                        If gcd.calcTop AndAlso gcd.curUpHeight <= gcd.crossGirderUpHeight AndAlso gcd.girderOverAreaGraphys IsNot Nothing Then
                            For Each areaObj In gcd.girderOverAreaGraphys
                                crossArea += areaObj.CalcArea
                            Next
                        End If
                    Else
                        isOverPole = True
                    End If
                    isCalcPath = True
                    isBottomOverPole = True

                    q = True
                Else
                    If gcd.isNotOverPole Then
                        crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight * 2)
                        If gcd.calcBottom AndAlso gcd.girderOverAreaGraphys IsNot Nothing Then
                            For Each areaObj In gcd.girderOverAreaGraphys
                                crossArea += areaObj.CalcArea
                            Next
                        End If

                        If gcd.calcTop AndAlso gcd.curUpHeight <= gcd.crossGirderUpHeight AndAlso gcd.girderOverAreaGraphys IsNot Nothing Then
                            For Each areaObj In gcd.girderOverAreaGraphys
                                crossArea += areaObj.CalcArea
                            Next
                        End If
                    Else
                        isOverPole = True
                    End If
                    isBottomOverPole = True
                    isExtend = False
                    q = True
                End If
            End If
        ElseIf gcd.curHeight > gcd.crossGirderHeight AndAlso gcd.isSomeType OrElse Not gcd.isLL Then
            ' boardArea is subtracted only on the direct arms. The column block never reads it, so
            ' a deferred strip is the full net side-line length times crossHeight.
            If gcd.curDownHeight <= gcd.crossGirderDownHeight Then
                If gcd.isCorner Then
                    If gcd.isNotOverPole Then
                        crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight - gcd.boardArea)
                    Else
                        isOverPole = True
                    End If
                    isCalcPath = True
                    q = True
                ElseIf gcd.isEnd Then
                    If gcd.isNotOverPole Then
                        crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight - gcd.boardArea)
                    Else
                        isOverPole = True
                    End If
                    isCalcPath = True
                    q = True
                Else
                    ' Over a column, the interior doubled case raises no flag besides isOverPole.
                    ' The column block then deducts the side lines once, with no path filtering
                    ' and no bottom side area.
                    If gcd.isNotOverPole Then
                        crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight - gcd.boardArea) * 2
                    Else
                        isOverPole = True
                    End If
                    isExtend = False
                    q = True
                End If
            ElseIf gcd.isCorner Then
                If gcd.isNotOverPole Then
                    crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight - gcd.boardArea)
                Else
                    isOverPole = True
                End If
                isCalcPath = True
                q = True
            ElseIf gcd.isEnd Then
                If gcd.isNotOverPole Then
                    crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight - gcd.boardArea)
                Else
                    isOverPole = True
                End If
                isCalcPath = True
                isBottomOverPole = True
                q = True
            Else
                ' Here isBottomOverPole is set and isCalcBottomOverPole is not, so over a column
                ' the bottom side area is added under calcBottom without any angle test.
                If gcd.isNotOverPole Then
                    crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight - gcd.boardArea) * 2
                Else
                    isOverPole = True
                End If
                isBottomOverPole = True
                isExtend = False
                q = True
            End If
        Else
            If gcd.isCorner Then
                If gcd.calcBottom Then
                    If gcd.isNotOverPole Then
                        crossArea += (gcd.lineObj.CalcLen * (gcd.curWidth / 2) - gcd.boardArea)
                    Else
                        isOverPole = True
                    End If
                    isBottomOverPole = True
                    q = True
                End If
            ElseIf gcd.isEnd Then
                If gcd.calcBottom Then
                    If gcd.isNotOverPole Then
                        crossArea += (gcd.lineObj.CalcLen * (gcd.crossHeight + gcd.curWidth / 2) - gcd.boardArea)
                    Else
                        isOverPole = True
                    End If

                    isBottomOverPole = True
                    q = True
                Else
                    If gcd.isNotOverPole Then
                        crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight - gcd.boardArea)
                    Else
                        isOverPole = True
                    End If
                    q = True
                End If

            Else
                If gcd.isNotOverPole Then
                    crossLen += gcd.lineObj.CalcLen
                Else
                    isOverPole = True
                End If
                isBottomOverPole = True
                isExtend = False
                q = True
            End If
        End If

        ' This block runs after the tree because isCalcPath, isBottomOverPole and
        ' isCalcBottomOverPole are set by whichever branch was taken. It replaces the strip that
        ' the branch skipped because the junction lies over a column.
        If isOverPole Then
            ' sumSideArea is declared inside the block, so each call starts it fresh.
            Dim sumSideArea As Double

            ' If areaGraphy is Nothing, the side area stays at zero, so only the net side-line
            ' length is deducted.
            sumSideArea = 0
            If gcd.areaGraphy IsNot Nothing Then
                sumSideArea = gcd.areaGraphy.CalcArea
            End If
            Dim overAreObjs() As GraphicsBlock = Nothing
            ' overAreObjs receives the pieces of areaGraphy that overlap poleObjs. Each piece's
            ' area is taken off the side area, so face covered by a column is not deducted.
            GraphyMath.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, gcd.areaGraphy, poleObjs, overAreObjs)
            ' The guard covers both a Nothing result and an empty array, and in either case
            ' sumSideArea stays at the full side area. For example, a side area of 0.15 with
            ' overlaps of 0.04 and 0.03 leaves 0.08.
            If overAreObjs IsNot Nothing AndAlso overAreObjs.Count > 0 Then
                For Each areObj In overAreObjs
                    sumSideArea -= areObj.CalcArea
                Next
            End If
            ' The overlap pieces can add up to more than the side area. Without this clamp, a
            ' negative value would shrink crossArea.
            If sumSideArea < 0 Then
                sumSideArea = 0
            End If

            Dim sumOverPoleLen As Double
            Dim sumSideOverLen As Double

            sumOverPoleLen = 0
            sumSideOverLen = 0

            ' With sideLines Nothing or empty, both length totals stay at zero. The strip term is
            ' then zero, and only the bottom side area can be added.
            If (gcd.sideLines IsNot Nothing AndAlso gcd.sideLines.Length > 0) Then
                For Each lineObj As GraphicsBlock In gcd.sideLines
                    ' When isCalcPath is set, IsOverGraphy1 holds for the two beam outlines, and
                    ' IsOnObjPath puts the line on the crossing beam, that side line is left out
                    ' of both length totals.
                    If isCalcPath AndAlso
                        GraphicsMathLib.OverlayClass.IsOverGraphy1(curGirderAreaObj, crossGirderAreaObj) AndAlso
                    GraphicsMathLib.OverlayClass.IsOnObjPath(crossGirderAreaObj, lineObj) Then
                        Continue For
                    End If
                    ' A skipped line adds to neither total, so the covered-length subtraction
                    ' below matches the lines that were counted.
                    sumOverPoleLen += lineObj.CalcLen
                    ' A line that crosses girderSides(0) is measured against objParam1, any other
                    ' line against objParam2. This means girderSides must hold at least one
                    ' element whenever sideLines is not empty.
                    If GetCrossPartLen(lineObj, girderSides(0)) > 0 Then
                        ' objParam1 and objParam2 go to GetSideOverLen as they stand. Which one a
                        ' line is measured against depends only on whether GetCrossPartLen reports
                        ' a positive crossing length with girderSides(0).
                        sumSideOverLen += GetSideOverLen(lineObj, objParam1)
                    Else
                        sumSideOverLen += GetSideOverLen(lineObj, objParam2)
                    End If
                Next
            End If

            ' The net length is the side-line length minus the covered part. For example, 0.6 -
            ' 0.2 = 0.4, and at crossHeight 0.5 that deducts 0.2 of area. A negative result is
            ' clamped to zero below.
            sumOverPoleLen -= sumSideOverLen

            If sumOverPoleLen < 0 Then
                sumOverPoleLen = 0
            End If
            ' Only crossArea changes in this block; crossLen, bottomArea, additionalBottomArea,
            ' additionalTopArea and isExtend keep whatever the tree left them.
            crossArea += sumOverPoleLen * gcd.crossHeight
            If gcd.calcBottom Then
                If isBottomOverPole Then
                    ' For an interior crossing (isCalcBottomOverPole), the bottom side area counts
                    ' only at the bigger angle. Every other branch that set isBottomOverPole adds
                    ' it whenever calcBottom is set.
                    If Not isCalcBottomOverPole OrElse gcd.isBiggerAng Then
                        ' For example, a sumSideArea of 0.08 is added for an interior crossing at
                        ' the bigger angle and for any other case that raised isBottomOverPole. It
                        ' is not added at the smaller angle of an interior crossing.
                        crossArea += sumSideArea
                    End If
                End If
            End If
        End If

        ' q is True whenever a branch matched, on the direct arm or the column arm, so a True
        ' result does not show which totals changed.
        RetriveDeduction = q
    End Function
End Class
