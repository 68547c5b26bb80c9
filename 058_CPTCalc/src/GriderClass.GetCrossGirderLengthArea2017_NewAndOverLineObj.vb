' Measures how each crossing girder overlaps one girder in plan and in height, and hands every
' overlap piece to RetriveDeduction, so the ByRef totals crossLen, crossArea, bottomArea and
' additionalBottomArea are adjusted there. GetCrossGirderLengthArea2017_New builds plan outlines
' for the current girder and for each crossing girder. It sets flags about corners, ends, depths
' and types, and collects overlap pieces through GetGirderOverLineObjWithoutPole. After the
' deductions it trims the crossing centreline where it runs inside the current girder and records
' the resulting outline and elevations in crossGirderParam. GetGirderOverLineObjWithPole is a
' variant that first tries shifted copies of a line toward the side lines.
Imports System.Math
Imports Autodesk.Revit.DB

Imports CADLib
Imports GraphicsMathLib
Imports GraphicsMathLib.ComponentMath
Imports ElevationLib
Imports CptLib
Imports CADLib.AuxiliaryFun
Imports CADLib.AxDwgTrueColorType

Partial Public Class GriderClass
    Inherits BaseGraphy

    Private Sub GetCrossGirderLengthArea2017_New(ByVal curGirder As Element, ByVal poleObjs As GraphicsBlock(), ByVal colCrossGirder As Collection,
                               ByRef crossLen As Double, ByRef crossArea As Double, ByRef bottomArea As Double, ByRef crossGirderParam As Collection,
                               ByRef additionalBottomArea As Double, ByRef col3DCheckId As Collection)
        ' An empty or Nothing colCrossGirder returns with every ByRef argument untouched,
        ' including crossGirderParam, which is only created further down.
        If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then
            Exit Sub
        End If

        Dim cUpHeight As Double = 0#
        Dim cDownHeight As Double = 0#
        ' Absolute bottom and top elevations of the current girder; the down value is the first
        ' output argument and the up value the second.
        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, curGirder, cDownHeight, cUpHeight)
        Dim cWidth As Double = 0#
        Dim curHeight As Double = 0#
        ' curHeight is the section depth and cWidth the plan width; half of cWidth is the offset
        ' for the outline built below.
        MemoryProperDataClass.GetGriderHeight(m_doc, curGirder, curHeight, cWidth)
        Dim curGirderLocation As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, curGirder)
        Dim cBPt As New PointDouble
        Dim cEpt As New PointDouble
        ' Created here so a caller may pass Nothing and still receive a filled collection back.
        If crossGirderParam Is Nothing Then crossGirderParam = New Collection()

        ' Plan geometry for the rest of the method comes from the class's CurGraphy, and its end
        ' points cBPt and cEpt feed the corner and end tests.
        curGirderLocation = CurGraphy
        If Not curGirderLocation Is Nothing Then
            curGirderLocation.GetBegEndPoint(cBPt, cEpt)

            Dim curGirderAreaObj As GraphicsBlock = ConstructGirderAreaObj(curGirder)
            ' The current outline is built from the centreline with half the width as offset;
            ' without it no overlap can be measured, so the method stops.
            curGirderAreaObj = GetAreaObj(curGirderLocation, cWidth / 2)
            If curGirderAreaObj Is Nothing Then
                Exit Sub
            End If
            ' Side lines of the current girder, used when the centreline itself does not reach
            ' into a crossing girder's outline.
            Dim colGirderSideObj As Collection = ConstructGirderSideObj(curGirderLocation, cWidth)
            Dim judge As New Judgement()
            ' IsLL is evaluated on the class member curEle, and each crossing girder's result is
            ' compared with it to set isSomeType.
            Dim curIsLL As Boolean = judge.IsLL(m_doc, curEle)
            For Each crossG As Element In colCrossGirder
                ' Girders without a curve location have no centreline to intersect, so they are
                ' skipped.
                If crossG.Location Is Nothing OrElse Not TypeOf (crossG.Location) Is LocationCurve Then
                    Continue For
                End If

                Dim crossUpHeight As Double = 0#
                Dim crossDownHeight As Double = 0#
                MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, crossG, crossDownHeight, crossUpHeight)
                Dim crossHeight As Double = 0#
                ' A crossing girder qualifies when IsCross reports overlapping height ranges and
                ' returns crossHeight, or when its top is at or above the current bottom. For
                ' example, a current bottom of 3.0 and a crossing top of 3.2 qualify even if
                ' IsCross fails.
                If IsCross(cUpHeight, cDownHeight, crossUpHeight, crossDownHeight, crossHeight) OrElse cDownHeight <= crossUpHeight Then
                    Dim crossGWidth As Double = 0#
                    Dim crossGHeight As Double = 0#
                    MemoryProperDataClass.GetGriderHeight(m_doc, crossG, crossGHeight, crossGWidth)
                    ' crossHeight is clamped only when it exceeds both depths. With crossHeight
                    ' 0.8, crossGHeight 0.6 and curHeight 0.7 it becomes 0.6; if it exceeds only
                    ' one depth, it is kept.
                    If crossHeight > crossGHeight AndAlso crossHeight > curHeight Then
                        crossHeight = Min(crossGHeight, curHeight)
                    End If
                    Dim crossGirderLocation As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, crossG)
                    ' GetExtendGirderLocation adjusts the crossing centreline using the poles and
                    ' curEle; a Nothing result drops this girder.
                    crossGirderLocation = GetExtendGirderLocation(crossGirderLocation, crossG, poleObjs, curEle)
                    If crossGirderLocation Is Nothing Then
                        Continue For
                    End If

                    Dim crossGirderAreaObj As GraphicsBlock = ConstructGirderAreaObj(crossG)
                    ' Same half-width offset as for the current girder, using the unrounded width.
                    crossGirderAreaObj = GetAreaObj(crossGirderLocation, crossGWidth / 2)
                    If crossGirderAreaObj Is Nothing Then
                        Continue For
                    End If

                    Dim crossIsLL As Boolean = judge.IsLL(m_doc, crossG)
                    Dim isSomeType As Boolean
                    ' isSomeType is True when both girders give the same IsLL result, whether both
                    ' are True or both are False.
                    If curIsLL Xor crossIsLL Then
                        isSomeType = False
                    Else
                        isSomeType = True
                    End If
                    Dim crossBPt As New PointDouble
                    Dim crossEPt As New PointDouble
                    crossGirderLocation.GetBegEndPoint(crossBPt, crossEPt)

                    Dim isCorner As Boolean = False
                    ' A shared end point marks a corner joint. At a corner where the crossing
                    ' girder is deeper than the current one, the pair gives no deduction and no
                    ' parameter entry.
                    If IsSamePoint(cBPt, crossBPt) OrElse IsSamePoint(cBPt, crossEPt) OrElse
                        IsSamePoint(cEpt, crossBPt) OrElse IsSamePoint(cEpt, crossEPt) Then
                        isCorner = True
                        If curHeight < crossGHeight Then Continue For
                    End If

                    Dim isBiggerAng As Boolean = IsBigger(curGirder, crossG)

                    Dim isEnd As Boolean = False
                    Dim isOnPath As Boolean = False
                    ' isEnd means a crossing end point passes IsVisible or IsOnObjPath against the
                    ' current outline, and isOnPath narrows that to the IsOnObjPath case. curIsEnd
                    ' and curIsOnPath below are the mirror tests of the current end points against
                    ' the crossing outline.
                    If LayerObjectClass.IsVisible(curGirderAreaObj, crossBPt) OrElse LayerObjectClass.IsVisible(curGirderAreaObj, crossEPt) OrElse
                        OverlayClass.IsOnObjPath(curGirderAreaObj, crossBPt) OrElse OverlayClass.IsOnObjPath(curGirderAreaObj, crossEPt) Then
                        isEnd = True
                        If OverlayClass.IsOnObjPath(curGirderAreaObj, crossBPt) OrElse OverlayClass.IsOnObjPath(curGirderAreaObj, crossEPt) Then
                            isOnPath = True
                        End If
                    End If
                    Dim curIsEnd As Boolean = False
                    If LayerObjectClass.IsVisible(crossGirderAreaObj, cBPt) OrElse LayerObjectClass.IsVisible(crossGirderAreaObj, cEpt) Then
                        curIsEnd = True
                    End If
                    Dim curIsOnPath As Boolean = False
                    If OverlayClass.IsOnObjPath(crossGirderAreaObj, cBPt) OrElse OverlayClass.IsOnObjPath(crossGirderAreaObj, cEpt) Then
                        curIsOnPath = True
                    End If

                    ' Only non-parallel pairs are handled; a parallel crossing girder gets no
                    ' deduction and is not added to crossGirderParam.
                    If LayerObjectClass.IsParallelObj(curGirderLocation, crossGirderLocation) = False Then
                        ' These are pieces of the current centreline, or failing that of a side
                        ' line, lying inside the crossing outline; with none there is nothing to
                        ' deduct.
                        Dim girderOverLineObj As GraphicsBlock() = GetGirderOverLineObjWithoutPole(colGirderSideObj, curGirderLocation, curGirderAreaObj, crossGirderAreaObj, crossBPt, crossEPt)
                        Dim girderOverAreaGraphys As GraphicsBlock() = Nothing
                        OverlayClass.GetOverGraphy(CadObj, curGirderAreaObj, crossGirderAreaObj, girderOverAreaGraphys)
                        If girderOverLineObj Is Nothing Then
                            Continue For
                        End If
                        Dim colGirderOverClass As New Collection()
                        ' Without an area overlap, each piece becomes its own single side line and
                        ' overArea stays unset.
                        If girderOverAreaGraphys Is Nothing Then
                            For Each singlegirderOverLineObj As GraphicsBlock In girderOverLineObj
                                Dim singlegirderOverClass As New GirderOverClass()
                                singlegirderOverClass.overLine = singlegirderOverLineObj
                                singlegirderOverClass.overSideLine = New GraphicsBlock(0) {}
                                singlegirderOverClass.overSideLine(singlegirderOverClass.overSideLine.Length - 1) = singlegirderOverLineObj
                                colGirderOverClass.Add(singlegirderOverClass)
                            Next
                        Else
                            For Each singlegirderOverLineObj As GraphicsBlock In girderOverLineObj
                                Dim singlegirderOverClass As New GirderOverClass()
                                singlegirderOverClass.overLine = singlegirderOverLineObj
                                ' Each piece takes the first overlap area it passes over, and that
                                ' area must be a UnionBlock. Its members that are parallel to the
                                ' current centreline and lie on the current outline's path are
                                ' appended to overSideLine, growing the array by one each time. A
                                ' piece matching no area keeps overSideLine and overArea unset.
                                For Each singleAreaGraphy As GraphicsBlock In girderOverAreaGraphys
                                    If OverlayClass.IsLineOverAreaGraphy(singlegirderOverLineObj, singleAreaGraphy) Then
                                        singlegirderOverClass.overArea = singleAreaGraphy
                                        For Each singleGraphy As GraphicsBlock In CType(singleAreaGraphy, UnionBlock).data
                                            If LayerObjectClass.IsParallelObj(singleGraphy, curGirderLocation) Then
                                                If OverlayClass.IsOnObjPath(curGirderAreaObj, singleGraphy) Then
                                                    If singlegirderOverClass.overSideLine Is Nothing Then
                                                        singlegirderOverClass.overSideLine = New GraphicsBlock(0) {}
                                                    Else
                                                        ReDim Preserve singlegirderOverClass.overSideLine(singlegirderOverClass.overSideLine.Length)
                                                    End If
                                                    singlegirderOverClass.overSideLine(singlegirderOverClass.overSideLine.Length - 1) = singleGraphy
                                                End If
                                            End If
                                        Next
                                        Exit For
                                    End If
                                Next
                                colGirderOverClass.Add(singlegirderOverClass)
                            Next
                        End If

                        ' GirderCrossData is filled field by field without New, so it must be a
                        ' value type. The fields set here are shared by every overlap piece; the
                        ' loop below only overwrites the per-piece fields.
                        Dim crossData As GirderCrossData
                        crossData.crossGirder = crossG
                        crossData.crossHeight = crossHeight
                        crossData.curHeight = curHeight
                        crossData.curDownHeight = cDownHeight
                        crossData.curUpHeight = cUpHeight
                        crossData.crossGirderHeight = crossGHeight
                        crossData.crossGirderDownHeight = crossDownHeight
                        crossData.crossGirderUpHeight = crossUpHeight
                        crossData.calcBottom = True
                        crossData.isBiggerAng = isBiggerAng
                        crossData.isEnd = isEnd
                        crossData.isOnPath = isOnPath
                        crossData.curIsEnd = curIsEnd
                        crossData.curIsOnPath = curIsOnPath
                        crossData.isCorner = isCorner
                        crossData.curWidth = cWidth
                        crossData.isSomeType = isSomeType
                        crossData.isLL = crossIsLL

                        Dim girderOverAreaGraphys2 As GraphicsBlock() = Nothing
                        ' calcBottom is True at this point, so the overlap area of the two
                        ' outlines is stored for the bottom calculation.
                        If crossData.calcBottom Then
                            OverlayClass.GetOverGraphy(CadObj, curGirderAreaObj, crossGirderAreaObj, girderOverAreaGraphys2)
                        End If
                        crossData.girderOverAreaGraphys = girderOverAreaGraphys2
                        ' isLineCross records whether the current centreline itself passes over
                        ' the crossing outline.
                        If OverlayClass.IsLineOverAreaGraphy(curGirderLocation, crossGirderAreaObj) Then
                            crossData.isLineCross = True
                        Else
                            crossData.isLineCross = False
                        End If

                        ' CanDee starts True and is passed to RetriveDeduction; it gates the
                        ' trimming of the crossing centreline below.
                        Dim CanDee As Boolean = True
                        For Each overClass As GirderOverClass In colGirderOverClass
                            ' Per-piece fields are reset on each pass, so values from the previous
                            ' piece do not carry into the next RetriveDeduction call.
                            Dim boardArea As Double = 0.0#
                            crossData.boardArea = boardArea
                            crossData.lineObj = overClass.overLine
                            crossData.sideLines = overClass.overSideLine
                            crossData.areaGraphy = overClass.overArea
                            crossData.isNotOverPole = True
                            ' isNotOverPole does not depend on the piece. It turns False if any
                            ' pole overlaps the crossing outline, and stays True when poleObjs is
                            ' Nothing.
                            If poleObjs IsNot Nothing Then
                                For i As Integer = 0 To poleObjs.Length - 1
                                    If OverlayClass.IsOverGraphy(poleObjs(i), crossGirderAreaObj) Then
                                        crossData.isNotOverPole = False
                                        Exit For
                                    End If
                                Next
                            End If
                            ' This method never writes crossArea, crossLen, bottomArea or
                            ' additionalBottomArea itself; any change to them comes through this
                            ' call, made once per overlap piece.
                            If RetriveDeduction(crossData, curGirderAreaObj, crossGirderAreaObj, poleObjs, crossArea, crossLen, bottomArea,
                                                additionalBottomArea, CanDee) Then
                                ' Ids are keyed by their string form, and the Contains check keeps
                                ' Collection.Add from throwing on a duplicate key when several
                                ' pieces of the same girder succeed. col3DCheckId must not be
                                ' Nothing once a deduction succeeds.
                                If Not col3DCheckId.Contains(crossG.Id.IntegerValue.ToString()) Then
                                    col3DCheckId.Add(crossG.Id.IntegerValue, crossG.Id.IntegerValue.ToString())
                                End If
                            End If
                        Next

                        Dim isBeyondBegPt As Boolean = False
                        Dim isBeyondEndPt As Boolean = False
                        Dim beyondGirderLen As Double = 0.0#

                        If CanDee Then
                            Dim cornerObjs As GraphicsBlock()
                            ' The begin point is handled when it lies on or inside the current
                            ' outline and the crossing centreline passes over that outline. Then
                            ' the lengths of the centreline pieces inside the current outline are
                            ' summed, so pieces of 0.2 and 0.1 give 0.3. This is skipped when
                            ' every part of the negated condition holds, with equal depths
                            ' requiring equal bottoms.
                            If OverlayClass.IsOnObjPath(curGirderAreaObj, crossBPt) OrElse LayerObjectClass.IsVisible(curGirderAreaObj, crossBPt) Then
                                If OverlayClass.IsLineOverAreaGraphy(crossGirderLocation, curGirderAreaObj) Then
                                    If Not ((curIsEnd OrElse curIsOnPath) AndAlso OverlayClass.IsLineOverAreaGraphy(curGirderLocation, crossGirderAreaObj) AndAlso
                                            curHeight <= crossGHeight AndAlso cDownHeight <= crossDownHeight AndAlso isBiggerAng AndAlso
                                            (curHeight <> crossGHeight OrElse cDownHeight = crossDownHeight) AndAlso (isSomeType OrElse Not crossIsLL)) Then
                                        cornerObjs = Nothing
                                        OverlayClass.GetOverObj1Graphy(CadObj, crossGirderLocation, curGirderAreaObj, cornerObjs)
                                        If cornerObjs IsNot Nothing Then
                                            isBeyondBegPt = True
                                            For Each g As GraphicsBlock In cornerObjs
                                                beyondGirderLen += g.CalcLen()
                                            Next
                                        End If
                                    End If
                                End If
                            End If

                            ' The end point is tested only when the begin point gave no length, so
                            ' at most one end is trimmed and beyondGirderLen belongs to that end.
                            If Not isBeyondBegPt Then
                                If OverlayClass.IsOnObjPath(curGirderAreaObj, crossEPt) OrElse LayerObjectClass.IsVisible(curGirderAreaObj, crossEPt) Then
                                    If OverlayClass.IsLineOverAreaGraphy(crossGirderLocation, curGirderAreaObj) Then
                                        If Not ((curIsEnd OrElse curIsOnPath) AndAlso OverlayClass.IsLineOverAreaGraphy(curGirderLocation, crossGirderAreaObj) AndAlso
                                                curHeight <= crossGHeight AndAlso cDownHeight <= crossDownHeight AndAlso isBiggerAng AndAlso
                                                (curHeight <> crossGHeight OrElse cDownHeight = crossDownHeight) AndAlso (isSomeType OrElse Not crossIsLL)) Then
                                            cornerObjs = Nothing
                                            OverlayClass.GetOverObj1Graphy(CadObj, crossGirderLocation, curGirderAreaObj, cornerObjs)
                                            If cornerObjs IsNot Nothing Then
                                                isBeyondEndPt = True
                                                For Each g As GraphicsBlock In cornerObjs
                                                    beyondGirderLen += g.CalcLen()
                                                Next
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If

                        Dim realBPt As PointDouble = crossBPt
                        Dim realEPt As PointDouble = crossEPt
                        ' The trimmed end is moved by beyondGirderLen along the crossing
                        ' centreline, using the angle from that end toward the other end and a
                        ' negative distance.
                        If isBeyondBegPt Then
                            Dim crossAngle As Double = GetLineAngle(crossBPt, crossEPt)
                            realBPt = GetExtendPt(crossBPt, crossAngle, -beyondGirderLen)
                        End If
                        If isBeyondEndPt Then
                            Dim crossAngle As Double = GetLineAngle(crossEPt, crossBPt)
                            realEPt = GetExtendPt(crossEPt, crossAngle, -beyondGirderLen)
                        End If
                        Dim sideGraphy As GraphicsBlock = Nothing
                        ' A polyline is rebuilt from the adjusted end points. An arc is rebuilt
                        ' from GetRadiusByMbr and GetOriginPtByMbr with its original angles, so
                        ' the adjusted points do not affect arcs, and any other type leaves
                        ' sideGraphy as Nothing.
                        If TypeOf (crossGirderLocation) Is PolyLineBlock Then
                            sideGraphy = LayerObjectClass.ConstructGraphy(realBPt, realEPt)
                        ElseIf TypeOf (crossGirderLocation) Is ArcBlock Then
                            Dim radius As Double = ComponentMath.GetRadiusByMbr(crossGirderLocation.DblMbr)
                            Dim originPt As PointDouble = ComponentMath.GetOriginPtByMbr(crossGirderLocation.DblMbr)
                            ' Angles are mirrored and swapped: an arc from 30 to 90 degrees is
                            ' rebuilt from 270 to 330.
                            Dim startAng As Double = 360# - CType(crossGirderLocation, ArcBlock).EndAng
                            Dim endAng As Double = 360# - CType(crossGirderLocation, ArcBlock).StartAng
                            sideGraphy = LayerObjectClass.ConstructGraphy1(originPt, radius, startAng, endAng)
                        End If
                        ' Here CInt rounds the width before halving, so a width of 250.4 gives an
                        ' offset of 125. When no outline results, the earlier crossing outline is
                        ' kept.
                        Dim areaGraphy As GraphicsBlock = GetAreaObj(sideGraphy, CInt(crossGWidth) / 2)
                        If Not areaGraphy Is Nothing Then
                            crossGirderAreaObj = areaGraphy
                        End If

                        Dim girderParam As New OverObjClass
                        girderParam.obj = crossGirderAreaObj
                        girderParam.upHeight = crossUpHeight
                        girderParam.downHeight = crossDownHeight
                        girderParam.id = crossG.Id.IntegerValue
                        ' The same outline and elevations go into crossGirderParam here and are
                        ' passed again, with the collection, to AddGirderParam.
                        crossGirderParam.Add(girderParam)
                        Me.AddGirderParam(crossG, crossGirderAreaObj, crossUpHeight, crossDownHeight, crossGirderParam, poleObjs)
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing when neither the centreline nor any side line overlaps the crossing outline.
    ''' It is declared without a return type, so the array comes back as Object and is converted by
    ''' the caller.
    ''' </summary>
    Private Function GetGirderOverLineObjWithoutPole(ByVal colGirderSideObj As Collection, ByVal curGirderLocation As GraphicsBlock,
            ByVal curGirderAreaObj As GraphicsBlock, ByVal crossGirderAreaObj As GraphicsBlock, ByVal crossBpt As PointDouble,
            ByVal crossEpt As PointDouble)
        Dim retObj As GraphicsBlock()
        retObj = Nothing
        ' The current centreline clipped to the crossing outline is tried first.
        OverlayClass.GetOverObj1Graphy(CadObj, curGirderLocation, crossGirderAreaObj, retObj)
        If retObj Is Nothing Then
            If colGirderSideObj Is Nothing OrElse colGirderSideObj.Count = 0 Then Exit Function
            ' Side lines are tried in collection order, and the first one with a result wins.
            For Each girderSideObj As GraphicsBlock In colGirderSideObj
                OverlayClass.GetOverObj1Graphy(CadObj, girderSideObj, crossGirderAreaObj, retObj)
                If Not retObj Is Nothing Then
                    Exit For
                End If
            Next
        End If
        Return retObj
    End Function

    ''' <summary>
    ''' Unlike the variant without poles, side lines come first here: shifted parts of
    ''' notCrossLineObj are tried, and the plain line is the fallback.
    ''' </summary>
    Private Function GetGirderOverLineObjWithPole(ByVal colGirderSideObj As Collection, ByVal notCrossLineObj As GraphicsBlock,
            ByVal crossGirderAreaObj As GraphicsBlock, ByVal curGirderAreaObj As GraphicsBlock, ByVal crossBpt As PointDouble,
            ByVal crossEpt As PointDouble)
        Dim retObj As GraphicsBlock() = Nothing

        Dim IsOnPath As Boolean = False
        Dim IsVisible As Boolean = False
        ' Side lines are tried only when a crossing end point lies on or inside the current
        ' outline.
        If OverlayClass.IsOnObjPath(curGirderAreaObj, crossBpt) OrElse OverlayClass.IsOnObjPath(curGirderAreaObj, crossEpt) Then
            IsOnPath = True
        End If
        If LayerObjectClass.IsVisible(curGirderAreaObj, crossBpt) OrElse LayerObjectClass.IsVisible(curGirderAreaObj, crossEpt) Then
            IsVisible = True
        End If
        ' With no side lines this goes straight to the fallback to notCrossLineObj below.
        If (IsOnPath OrElse IsVisible) AndAlso colGirderSideObj IsNot Nothing AndAlso colGirderSideObj.Count > 0 Then
            Dim notCrossBpt As New PointDouble
            Dim notCrossEpt As New PointDouble
            notCrossLineObj.GetBegEndPoint(notCrossBpt, notCrossEpt)

            For Each girderSideObj As GraphicsBlock In colGirderSideObj
                ' Side lines at zero or negative distance are skipped. For the rest, GetMoveObj is
                ' given that distance and the side line's begin point, and only the part of the
                ' moved line that crosses the side line is kept.
                Dim dist As Double = GetTowObjDist(notCrossLineObj, girderSideObj)
                If dist <= 0 Then Continue For
                Dim sidegBpt As New PointDouble
                girderSideObj.GetBegEndPoint(sidegBpt, New PointDouble)
                Dim moveObj As GraphicsBlock = LayerObjectClass.GetMoveObj(notCrossLineObj, dist, sidegBpt)
                If moveObj Is Nothing Then Continue For
                Dim crossPartObj As GraphicsBlock = LayerObjectClass.GetCrossPartObj(moveObj, girderSideObj)
                If crossPartObj Is Nothing Then Continue For
                ' The first side line whose moved part lies in the crossing outline decides the
                ' result.
                OverlayClass.GetOverObj1Graphy(CadObj, crossPartObj, crossGirderAreaObj, retObj)
                If Not retObj Is Nothing Then
                    Exit For
                End If
            Next
        End If
        ' The fallback clips notCrossLineObj itself by the crossing outline, and also covers the
        ' case where no moved part was found.
        If retObj Is Nothing Then
            OverlayClass.GetOverObj1Graphy(CadObj, notCrossLineObj, crossGirderAreaObj, retObj)
        End If
        Return retObj
    End Function

End Class
