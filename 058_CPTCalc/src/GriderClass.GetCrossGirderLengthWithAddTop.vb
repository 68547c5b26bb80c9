' Works out how the current girder (curEle) is crossed by each girder in colCrossGirder. Crossing
' lengths are summed into bigger or relater. Crossings that are not counted as length add overlap
' area times a height to crossGirderVol, and side-line length times that height (plus overlap
' area, if asked for) to crossGirderArea. Each cross girder is first screened by elevation through
' IsCross. Girders whose ends meet the current girder's ends are sorted into
' endGirder0/endGirder1, and the rest are cut against the current midline and outline, then
' classified by bottom elevation, IsLL, IsHaveBiggerGirder and endpoint positions. The class state
' curEle, GriderMidLine, width, CadObj, m_doc and m_app must already describe the current girder.
Imports CadLib
Imports GraphicsMathLib
Imports GraphicsMathLib.ComponentMath
Imports GraphicsMathLib.OverlayClass
Imports GraphicsMathLib.LayerObjectClass
Imports Autodesk.Revit.DB
Imports System.Math

Partial Public Class GriderClass
    Inherits BaseGraphy

    ''' <summary>
    ''' 揭连续梁跨越线长度(最长者，及与最长者有重叠部分者)----计算与原来不同的是，仅计算最长者及与其有重叠部分的跨越梁体，与其他者有重叠的不再考慮，待梁体过多时，相加会使得误差加大)
    ''' </summary>
    ''' <param name="endGirder0">起始点梁体</param>
    ''' <param name="endGirder1">终点梁体</param>
    Private Sub GetCrossGirderLength(colCrossGirder As Collection,
                                      isAddBottom As Boolean,
                                      isAddTop As Boolean,
                                      Poleobjs As GraphicsBlock(),
                                    ByRef bigger As Double, ByRef relater As Double, ByRef endGirder0 As ElementArray,
                                   ByRef endGirder1 As ElementArray,
                                   ByRef girderParam As Collection,
                                   ByRef crossGirderVol As Double,
                                   ByRef crossGirderArea As Double,
                                   ByRef colGirderSolidElem As Collection,
                                   ByRef col3DCheckId As Collection)
        ' bigger, relater and crossGirderArea restart from zero on each call, but crossGirderVol
        ' is only ever added to, so it keeps whatever value the caller passed in.
        bigger = 0 : relater = 0
        crossGirderArea = 0
        ' These collections are created before the early exit, so the caller gets non-Nothing
        ' girderParam and colGirderSolidElem even when there are no cross girders.
        If girderParam Is Nothing Then girderParam = New Collection
        If colGirderSolidElem Is Nothing Then colGirderSolidElem = New Collection
        ' With no cross girders the totals stay zero and endGirder0/endGirder1 are left as passed.
        If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then Exit Sub
        Dim colAllGirder As New Collection
        ' colAllGirder holds the cross girders followed by curEle; it is used only by
        ' ConstructExtensionGirderAreaObj in the lower-bottom branches.
        CopyCollection(colCrossGirder, colAllGirder)
        colAllGirder.Add(curEle)
        Dim startEndElevation As Integer = 0
        Dim endElevation As Integer = 0
        ' The first output goes to endElevation and the second to startEndElevation; each cross
        ' girder's values are read the same way into csEd and csBg, and the four feed IsCross,
        ' haveGirder and haveCrossGirder.
        ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, curEle, endElevation, startEndElevation)

        Dim objCurGirder As GraphicsBlock = GriderMidLine
        Dim objCurGirderArea As GraphicsBlock = ConstructGirderAreaObj(curEle)
        Dim curGirderBegP, curGirderEndP As PointDouble
        curGirderBegP = New PointDouble
        curGirderEndP = New PointDouble
        ' These midline endpoints drive both the 3-unit end-contact test and the
        ' IsVisible/IsOnObjPath tests against the cross girder's area.
        objCurGirder.GetBegEndPoint(curGirderBegP, curGirderEndP)

        Dim curGirderBottomElevation As Double = 0
        ' This bottom elevation is compared with each cross girder's csBrEr to choose one of the
        ' three branches further down.
        ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, curEle, curGirderBottomElevation, Nothing, m_app)

        Dim crossGirderLen As Integer = 0
        Dim mid As New Judgement
        ' hasLL decides below whether non-IsLL cross girders are skipped or whether IsLL cross
        ' girders are treated as over beams.
        Dim hasLL As Boolean = mid.IsLL(m_doc, curEle)
        For Each curGirder As Element In colCrossGirder
            Dim csBg As Integer = 0 : Dim csEd As Integer = 0
            ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, curGirder, csEd, csBg)
            Dim temp As Double = 0
            ' A girder is dropped only when IsCross fails and endElevation is above csBg; when
            ' IsCross fails but endElevation <= csBg it is still processed. The temp that IsCross
            ' writes is reused later as a height and compared with the bottom elevation.
            If Not IsCross(startEndElevation, endElevation, csBg, csEd, temp) AndAlso endElevation > csBg Then
                Continue For
            End If
            Dim objGirder As GraphicsBlock = GirderBase.ConstructGirderLocationGraphy(m_doc, m_app, curGirder)
            ' A girder with no location graphic cannot be measured and is skipped.
            If objGirder Is Nothing Then Continue For
            Dim objGirderBegP As New PointDouble
            Dim objGirderEndP As New PointDouble
            objGirder.GetBegEndPoint(objGirderBegP, objGirderEndP)


            ' End-to-end contact: any of the four endpoint pairs closer than 3 units. Such girders
            ' are only sorted by end and never measured as crossings.
            If CalcDistance(objGirderBegP, curGirderBegP) < 3 OrElse CalcDistance(objGirderEndP, curGirderBegP) < 3 OrElse
                CalcDistance(objGirderBegP, curGirderEndP) < 3 OrElse CalcDistance(objGirderEndP, curGirderEndP) < 3 Then
                ' A girder close to both ends of the current girder is appended to both endGirder0
                ' and endGirder1.
                If CalcDistance(curGirderBegP, objGirderBegP) < 3 OrElse CalcDistance(curGirderBegP, objGirderEndP) < 3 Then
                    endGirder0.Append(curGirder)
                End If
                If CalcDistance(curGirderEndP, objGirderBegP) < 3 OrElse CalcDistance(curGirderEndP, objGirderEndP) < 3 Then
                    endGirder1.Append(curGirder)
                End If
            Else
                Dim isCurGirderLL As Boolean = mid.IsLL(m_doc, curGirder)
                Dim isOverBeam As Boolean = False
                ' If the current girder is IsLL, only IsLL cross girders go on; otherwise an IsLL
                ' cross girder sets isOverBeam, which selects the over-beam rules in both
                ' bottom-elevation branches.
                If hasLL Then
                    If Not isCurGirderLL Then Continue For
                Else
                    If isCurGirderLL Then isOverBeam = True
                End If
                Dim haveGirder As Boolean = True
                ' haveGirder holds when csBg is within 5 of startEndElevation, e.g. 3000 against
                ' 2996 gives True and against 2990 gives False.
                If Abs(startEndElevation - csBg) >= 5 Then haveGirder = False

                Dim haveCrossGirder As Boolean = False
                ' Inclusive range test; haveCrossGirder only gates adding the overlap area for
                ' isAddBottom/isAddTop.
                If endElevation >= csEd AndAlso endElevation <= csBg Then haveCrossGirder = True

                Dim objOverGirder As GraphicsBlock = Nothing
                objOverGirder = ConstructGirderAreaObj(curGirder)
                ' A girder lying under the other (either way round, using the class width) or
                ' parallel to it gives no crossing piece and is skipped.
                If HaveGirderUnderWall(objCurGirder, width, objGirder) OrElse HaveGirderUnderWall(objGirder, width, objCurGirder) OrElse IsParallelObj(objCurGirder, objGirder) Then
                    Continue For
                End If
                Dim overLine0() As GraphicsBlock = Nothing
                Dim overAreaAry() As GraphicsBlock = Nothing
                ' overLine0 receives the pieces of the current midline over the cross girder's
                ' area; overAreaAry receives the overlap regions of the two areas. Both are needed
                ' below.
                GetOverObj1Graphy(CadObj, objCurGirder, objOverGirder, overLine0)
                GetOverGraphy(CadObj, objCurGirderArea, objOverGirder, overAreaAry)

                If overLine0 Is Nothing OrElse overAreaAry Is Nothing Then Continue For

                Dim colOverInfo As New Collection
                ' Each midline piece is paired with the first overlap region it lies on. If none
                ' matches, overArea and overSideLine stay Nothing, but the record is still added.
                For Each curOverLine As GraphicsBlock In overLine0
                    Dim girderOverInfo As New GirderOverClass
                    girderOverInfo.overLine = curOverLine
                    For Each curOverAreaLine As GraphicsBlock In overAreaAry
                        If IsLineOverAreaGraphy(curOverLine, curOverAreaLine) Then
                            girderOverInfo.overArea = curOverAreaLine
                            ' The region is cast to UnionBlock. Its edges that are parallel to the
                            ' current girder and lie on the current girder's outline are collected
                            ' as side lines.
                            For Each parLine As GraphicsBlock In CType(curOverAreaLine, UnionBlock).data
                                If IsParallelObj(parLine, objCurGirder) AndAlso IsOnObjPath(objCurGirderArea, parLine) Then
                                    If girderOverInfo.overSideLine Is Nothing Then
                                        ' The side-line array grows by one slot per matching edge,
                                        ' starting from a single slot when it is still Nothing.
                                        ReDim girderOverInfo.overSideLine(0)
                                    Else
                                        ReDim Preserve girderOverInfo.overSideLine(girderOverInfo.overSideLine.Length)
                                    End If
                                    girderOverInfo.overSideLine(girderOverInfo.overSideLine.Length - 1) = parLine
                                End If
                            Next
                            Exit For
                        End If
                    Next
                    colOverInfo.Add(girderOverInfo)
                Next

                ' Empty only when overLine0 has no elements.
                If colOverInfo.Count = 0 Then Continue For
                For Each girderOverInfo As GirderOverClass In colOverInfo
                    Dim curOverLine As GraphicsBlock = girderOverInfo.overLine
                    Dim curOverAreaLine As GraphicsBlock = girderOverInfo.overArea
                    Dim curSideLine() As GraphicsBlock = girderOverInfo.overSideLine

                    Dim ll = 0
                    Dim isHavePole As Boolean = False

                    Dim doubleExtension As Double = 0
                    ' Pole checks run only when Poleobjs is given; otherwise isHavePole stays
                    ' False and doubleExtension stays 0.
                    If Not Poleobjs Is Nothing Then
                        For ll = 0 To Poleobjs.Length - 1
                            ' Any pole overlapping the region sets isHavePole, which stops the
                            ' length from being counted and sends the piece to the area/volume
                            ' path instead.
                            If IsOverGraphy(Poleobjs(ll), curOverAreaLine) Then
                                isHavePole = True
                                Exit For
                            End If
                        Next
                        If Not curSideLine Is Nothing AndAlso curSideLine.Length > 0 Then
                            For Each curSideOverLine As GraphicsBlock In curSideLine
                                ' doubleExtension collects the side-line length covered by poles.
                                ' For example, a side line of length 4, cut by pole A over 1 and
                                ' then fully inside pole B, adds 1 and then 4, giving 5.
                                For ll = 0 To Poleobjs.Length - 1
                                    If IsFullContain(Poleobjs(ll), curSideOverLine) Then
                                        Exit For
                                    End If
                                    Dim col As New Collection
                                    If LineArea(curSideOverLine, Poleobjs(ll), col) Then
                                        ' LineArea returns the shared segment's coordinates in col
                                        ' items 1–4, and their distance is added.
                                        doubleExtension += CadLib.MathClass.CalcDistance(col(1), col(2), col(3), col(4))
                                    End If
                                Next
                                ' ll is below Poleobjs.Length only after the Exit For on full
                                ' containment, because a For loop that completes leaves ll at
                                ' Length.
                                If ll < Poleobjs.Length Then doubleExtension += curSideOverLine.CalcLen
                            Next
                        End If
                    End If

                    ' crossGirderLen is declared Integer, so the overlap length is held as a whole
                    ' number.
                    crossGirderLen = curOverLine.CalcLen

                    Dim begP1 As New PointDouble, endP1 As PointDouble
                    curOverLine.GetBegEndPoint(begP1, endP1)


                    Dim csBrEr As Integer = 0 : Dim csBmRgdl As Integer = 0
                    ' csBrEr takes the same output that curGirderBottomElevation took at the
                    ' start, so the two bottom values are comparable.
                    ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, curGirder, csBrEr, csBmRgdl, m_app)
                    ' colInfo is positional: girder, begin point, end point, csBg, csEd, csBrEr,
                    ' area. IsHaveBiggerGirder receives it in this order.
                    Dim colInfo As New Collection
                    colInfo.Add(curGirder)
                    colInfo.Add(objGirderBegP)
                    colInfo.Add(objGirderEndP)
                    colInfo.Add(csBg)
                    colInfo.Add(csEd)
                    colInfo.Add(csBrEr)
                    colInfo.Add(objOverGirder)
                    Dim curHighGirder As Element = Nothing
                    Dim canOverDir As Boolean = False
                    Dim canCreateParam As Boolean = False
                    ' Three branches: bottoms within 1 of each other; current bottom higher than
                    ' the cross girder's; current bottom lower by at least 1.
                    If Abs(curGirderBottomElevation - csBrEr) < 1 Then
                        ' With a scale of 0, any bigger girder found makes this piece be skipped
                        ' entirely.
                        If IsHaveBiggerGirder(colInfo, objCurGirderArea, curEle, curHighGirder, canOverDir, 0) Then
                            Continue For
                        End If
                        ' Over beams are counted into relater when haveGirder holds and no pole
                        ' overlaps; otherwise they go to the area/volume path. Either way the
                        ' girder is listed as a solid and passed to AddGirderParam.
                        If isOverBeam Then
                            If haveGirder And isHavePole = False Then
                                relater += crossGirderLen
                                If crossGirderLen > 1 Then
                                    ' The Id string is the key, and Contains guards against a
                                    ' duplicate-key error from Collection.Add. Pieces of length 1
                                    ' or less are not recorded here.
                                    If Not col3DCheckId.Contains(curGirder.Id.IntegerValue.ToString) Then
                                        col3DCheckId.Add(curGirder.Id.IntegerValue, curGirder.Id.IntegerValue.ToString)
                                    End If
                                End If
                            Else
                                canCreateParam = True
                            End If
                            colGirderSolidElem.Add(curGirder)
                            AddGirderParam(curGirder, objOverGirder, csBg, csEd, girderParam, Nothing, Poleobjs)
                        Else

                            ' Case where IsVisible holds for a current endpoint against the cross
                            ' area while neither current endpoint lies on that area's outline.
                            If (IsVisible(objOverGirder, curGirderBegP) OrElse IsVisible(objOverGirder, curGirderEndP)) AndAlso
                                Not IsOnObjPath(objOverGirder, curGirderBegP) AndAlso Not IsOnObjPath(objOverGirder, curGirderEndP) Then
                                ' Likewise for the cross girder's endpoints against the current
                                ' area. In that case counting also needs startEndElevation below
                                ' csBg; in the Else case the piece is counted without the
                                ' elevation test.
                                If (IsVisible(objCurGirderArea, objGirderBegP) OrElse IsVisible(objCurGirderArea, objGirderEndP)) AndAlso
                                    Not IsOnObjPath(objCurGirderArea, objGirderBegP) AndAlso Not IsOnObjPath(objCurGirderArea, objGirderEndP) Then
                                    If startEndElevation < csBg Then
                                        If haveGirder And isHavePole = False Then
                                            relater += crossGirderLen
                                            If crossGirderLen > 1 Then
                                                If Not col3DCheckId.Contains(curGirder.Id.IntegerValue.ToString) Then
                                                    col3DCheckId.Add(curGirder.Id.IntegerValue, curGirder.Id.IntegerValue.ToString)
                                                End If
                                            End If
                                        Else
                                            canCreateParam = True
                                        End If
                                        colGirderSolidElem.Add(curGirder)
                                        AddGirderParam(curGirder, objOverGirder, csBg, csEd, girderParam, Nothing, Poleobjs)
                                    End If
                                Else
                                    If haveGirder And isHavePole = False Then
                                        relater += crossGirderLen
                                        If crossGirderLen > 1 Then
                                            If Not col3DCheckId.Contains(curGirder.Id.IntegerValue.ToString) Then
                                                col3DCheckId.Add(curGirder.Id.IntegerValue, curGirder.Id.IntegerValue.ToString)
                                            End If
                                        End If
                                    Else
                                        canCreateParam = True
                                    End If
                                    colGirderSolidElem.Add(curGirder)
                                    AddGirderParam(curGirder, objOverGirder, csBg, csEd, girderParam, Nothing, Poleobjs)
                                End If

                            ElseIf (IsOnObjPath(objOverGirder, curGirderBegP) OrElse IsOnObjPath(objOverGirder, curGirderEndP)) AndAlso
                                (IsOnObjPath(objCurGirderArea, objGirderBegP) OrElse IsOnObjPath(objCurGirderArea, objGirderEndP)) Then
                                If startEndElevation < csBg Then
                                    If haveGirder And isHavePole = False Then
                                        relater += crossGirderLen
                                        If crossGirderLen > 1 Then
                                            If Not col3DCheckId.Contains(curGirder.Id.IntegerValue.ToString) Then
                                                col3DCheckId.Add(curGirder.Id.IntegerValue, curGirder.Id.IntegerValue.ToString)
                                            End If
                                        End If
                                    Else
                                        canCreateParam = True
                                    End If
                                    colGirderSolidElem.Add(curGirder)
                                    AddGirderParam(curGirder, objOverGirder, csBg, csEd, girderParam, Nothing, Poleobjs)
                                End If

                            ElseIf IsOnObjPath(objOverGirder, curGirderBegP) OrElse IsOnObjPath(objOverGirder, curGirderEndP) Then
                                ' Current endpoint on the cross outline, with IsVisible false for
                                ' both cross endpoints. A cross endpoint on the current outline
                                ' needs startEndElevation < csBg, otherwise the piece is counted
                                ' directly.
                                If Not (IsVisible(objCurGirderArea, objGirderBegP) OrElse IsVisible(objCurGirderArea, objGirderEndP)) Then
                                    If IsOnObjPath(objCurGirderArea, objGirderBegP) OrElse IsOnObjPath(objCurGirderArea, objGirderEndP) Then
                                        If startEndElevation < csBg Then
                                            If haveGirder And isHavePole = False Then
                                                relater += crossGirderLen
                                                If crossGirderLen > 1 Then
                                                    If Not col3DCheckId.Contains(curGirder.Id.IntegerValue.ToString) Then
                                                        col3DCheckId.Add(curGirder.Id.IntegerValue, curGirder.Id.IntegerValue.ToString)
                                                    End If
                                                End If
                                            Else
                                                canCreateParam = True
                                            End If
                                            colGirderSolidElem.Add(curGirder)
                                            AddGirderParam(curGirder, objOverGirder, csBg, csEd, girderParam, Nothing, Poleobjs)
                                        End If
                                    Else
                                        If haveGirder And isHavePole = False Then
                                            relater += crossGirderLen
                                            If crossGirderLen > 1 Then
                                                If Not col3DCheckId.Contains(curGirder.Id.IntegerValue.ToString) Then
                                                    col3DCheckId.Add(curGirder.Id.IntegerValue, curGirder.Id.IntegerValue.ToString)
                                                End If
                                            End If
                                        Else
                                            canCreateParam = True
                                        End If
                                        colGirderSolidElem.Add(curGirder)
                                        AddGirderParam(curGirder, objOverGirder, csBg, csEd, girderParam, Nothing, Poleobjs)
                                    End If
                                End If

                            ElseIf Not IsVisible(objCurGirderArea, objGirderBegP) AndAlso Not IsVisible(objCurGirderArea, objGirderEndP) AndAlso
                                Not IsOnObjPath(objCurGirderArea, objGirderBegP) AndAlso Not IsOnObjPath(objCurGirderArea, objGirderEndP) AndAlso
                                startEndElevation < csBg Then
                                ' Last case: the cross girder's ends are neither visible from nor
                                ' on the current outline, and startEndElevation is below csBg.
                                ' Pieces matching none of the four cases are dropped.
                                If haveGirder And isHavePole = False Then
                                    relater += crossGirderLen
                                    If crossGirderLen > 1 Then
                                        If Not col3DCheckId.Contains(curGirder.Id.IntegerValue.ToString) Then
                                            col3DCheckId.Add(curGirder.Id.IntegerValue, curGirder.Id.IntegerValue.ToString)
                                        End If
                                    End If
                                Else
                                    canCreateParam = True
                                End If
                                colGirderSolidElem.Add(curGirder)
                                AddGirderParam(curGirder, objOverGirder, csBg, csEd, girderParam, Nothing, Poleobjs)
                            End If
                        End If
                    ElseIf curGirderBottomElevation > csBrEr Then
                        ' When the current bottom is higher, only over beams are handled; other
                        ' girders are dropped with nothing recorded.
                        If isOverBeam Then
                            ' Here the length counts only when the current bottom matches temp
                            ' within PRECISION and no pole overlaps.
                            If Abs(curGirderBottomElevation - temp) < PRECISION And isHavePole = False Then
                                relater += crossGirderLen
                                If crossGirderLen > 1 Then
                                    If Not col3DCheckId.Contains(curGirder.Id.IntegerValue.ToString) Then
                                        col3DCheckId.Add(curGirder.Id.IntegerValue, curGirder.Id.IntegerValue.ToString)
                                    End If
                                End If
                            Else
                                canCreateParam = True
                            End If
                            colGirderSolidElem.Add(curGirder)

                            ' Unlike the equal-bottom branch, the area passed to AddGirderParam is
                            ' replaced by the extension area built from colAllGirder and the
                            ' poles.
                            objOverGirder = ConstructExtensionGirderAreaObj(curGirder, objGirder, colAllGirder, Poleobjs)

                            AddGirderParam(curGirder, objOverGirder, csBg, csEd, girderParam, Nothing, Poleobjs)
                        End If
                    Else
                        Dim scale As Double = 1
                        ' scale starts at 1 and is passed to IsHaveBiggerGirder, which receives it
                        ' with a bigger girder found. With canOverDir the length is divided by it,
                        ' e.g. 600 with scale 2 adds 300 to bigger.
                        If IsHaveBiggerGirder(colInfo, objCurGirderArea, curEle, curHighGirder, canOverDir, scale) Then
                            If canOverDir Then
                                If (haveGirder OrElse Abs(curGirderBottomElevation - temp) < PRECISION) And isHavePole = False Then
                                    bigger += crossGirderLen / scale
                                    If crossGirderLen > 1 Then
                                        If Not col3DCheckId.Contains(curGirder.Id.IntegerValue.ToString) Then
                                            col3DCheckId.Add(curGirder.Id.IntegerValue, curGirder.Id.IntegerValue.ToString)
                                        End If
                                    End If
                                Else
                                    canCreateParam = True
                                End If
                                colGirderSolidElem.Add(curGirder)

                                objOverGirder = ConstructExtensionGirderAreaObj(curGirder, objGirder, colAllGirder, Poleobjs)

                                AddGirderParam(curGirder, objOverGirder, csBg, csEd, girderParam, Nothing, Poleobjs)
                            Else
                                ' Without canOverDir, only the girder that IsHaveBiggerGirder
                                ' returned as curHighGirder is counted; other girders are skipped.
                                If curGirder.Id = curHighGirder.Id Then
                                    If (haveGirder OrElse Abs(curGirderBottomElevation - temp) < PRECISION) And isHavePole = False Then
                                        bigger += crossGirderLen
                                        If crossGirderLen > 1 Then
                                            If Not col3DCheckId.Contains(curGirder.Id.IntegerValue.ToString) Then
                                                col3DCheckId.Add(curGirder.Id.IntegerValue, curGirder.Id.IntegerValue.ToString)
                                            End If
                                        End If
                                    Else
                                        canCreateParam = True
                                    End If
                                    colGirderSolidElem.Add(curGirder)

                                    objOverGirder = ConstructExtensionGirderAreaObj(curGirder, objGirder, colAllGirder, Poleobjs)

                                    AddGirderParam(curGirder, objOverGirder, csBg, csEd, girderParam, Nothing, Poleobjs)
                                Else
                                    Continue For
                                End If
                            End If
                        Else
                            ' With no bigger girder, the full overlap length is added to bigger
                            ' under the same haveGirder/temp and pole condition.
                            If (haveGirder OrElse Abs(curGirderBottomElevation - temp) < PRECISION) And isHavePole = False Then
                                bigger += crossGirderLen
                                If crossGirderLen > 1 Then
                                    If Not col3DCheckId.Contains(curGirder.Id.IntegerValue.ToString) Then
                                        col3DCheckId.Add(curGirder.Id.IntegerValue, curGirder.Id.IntegerValue.ToString)
                                    End If
                                End If
                            Else
                                canCreateParam = True
                            End If
                            colGirderSolidElem.Add(curGirder)

                            objOverGirder = ConstructExtensionGirderAreaObj(curGirder, objGirder, colAllGirder, Poleobjs)

                            AddGirderParam(curGirder, objOverGirder, csBg, csEd, girderParam, Nothing, Poleobjs)
                        End If
                    End If

                    ' Example: a region of area 2.0 with 0.5 covered by poles leaves 1.5. Side
                    ' lines of 3 + 3 less a doubleExtension of 1 leave 5. With temp 0.4 this adds
                    ' 0.6 to crossGirderVol and 2.0 to crossGirderArea.
                    If canCreateParam Then
                        Dim crossGirderTempArear As Double = 0
                        If Not curOverAreaLine Is Nothing Then
                            crossGirderTempArear = curOverAreaLine.CalcArea
                        End If
                        Dim crossObjAry As GraphicsBlock() = Nothing
                        ' Pole overlaps of the region are subtracted so pole-covered parts are not
                        ' counted as girder area.
                        GraphyMath.GetOverGraphy(CadObj, curOverAreaLine, Poleobjs, crossObjAry)
                        If Not crossObjAry Is Nothing AndAlso crossObjAry.Count > 0 Then
                            For Each o In crossObjAry
                                crossGirderTempArear -= o.CalcArea
                            Next
                        End If
                        ' Clamped so overlapping poles that add up to more than the region cannot
                        ' give a negative area.
                        If crossGirderTempArear < 0 Then crossGirderTempArear = 0
                        Dim sideVol As Double = 0
                        If Not curSideLine Is Nothing AndAlso curSideLine.Length > 0 Then
                            For Each sideLine As GraphicsBlock In curSideLine
                                sideVol += sideLine.CalcLen
                            Next
                        End If
                        sideVol -= doubleExtension
                        ' Clamped for the same reason when pole-covered side length exceeds the
                        ' total side length.
                        If sideVol < 0 Then sideVol = 0
                        crossGirderVol += crossGirderTempArear * temp
                        crossGirderArea += sideVol * temp

                        ' With haveCrossGirder, the bottom and top flags each add the region area
                        ' once, so both together add it twice; e.g. 1.5 becomes an extra 3.0.
                        If isAddBottom Then
                            If haveCrossGirder Then
                                crossGirderArea += crossGirderTempArear
                            End If
                        End If

                        If isAddTop Then
                            If haveCrossGirder Then
                                crossGirderArea += crossGirderTempArear
                            End If
                        End If

                        ' On this path the girder is recorded whatever its crossing length, unlike
                        ' the length-counting branches.
                        If Not col3DCheckId.Contains(curGirder.Id.IntegerValue.ToString) Then
                            col3DCheckId.Add(curGirder.Id.IntegerValue, curGirder.Id.IntegerValue.ToString)
                        End If
                    End If
                Next

            End If
        Next
    End Sub
End Class
