' Computes five height-weighted overlap totals for one element crossing the current wall and
' stores them as a new last entry in each of five ByRef arrays. The element's footprint on the
' wall is found either by sliding its line onto the wall midline (parallel case) or by
' intersecting its area with the wall area, and its height range is clipped to the wall's
' upheight/downHeight fields. Overlapping elements are gathered from four input sources into
' LevelAreaGraphy records, grouped by OrderAreaGraphysByElevation, and each group is passed to
' GetOverObjWithoutRepeat with five class-name priority collections. Each returned piece adds its
' plan area times its height overlap to one total chosen by its class name. The method reads the
' shared m_doc, m_app and curEle fields, so they must be set before it is called.
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CADLib
Imports CPTCalc.ExcelUtility
Imports CPTCalc.ProgressWindow
Imports Func
Imports BaseControlLib

Imports GraphicsMathLib.OverlayClass
Imports CptLib
Imports CptLib.CptInterface

Imports Category = Autodesk.Revit.DB.Category


Partial Public Class WallClass
    Inherits BaoWenDecorateBase


    '计算墙面面层体积
    Private Sub SubQFGirderVolumn1(colCrossQFG As Collection _
                                               , colCrossGrider As Collection _
                                               , colGZZMYCParam As Collection _
                                               , ByVal curQFGirder As Element _
                                               , ByVal wallAreaObj As GraphicsBlock _
                                               , ByVal qfgAreaObj As GraphicsBlock _
                                               , ByRef qlCrossVol() As Double _
                                               , ByRef flCrossVol() As Double _
                                               , ByRef glCrossVol() As Double _
                                               , ByRef griderCrossVol() As Double _
                                               , ByRef mycCrossVol() As Double _
                                               , ByVal colCrossQFGPoleWall As Collection _
                                               , ByVal isParalle As Boolean)
        ' The wall's vertical range comes from class fields, not from the parameters, and is used
        ' to clip the element's own height range below.
        Dim wUpPt As Double = upheight
        Dim wDownPt As Double = downHeight
        Dim crossQLAreaVolumn As Double = 0
        Dim crossFLAreaVolumn As Double = 0
        Dim crossGLAreaVolumn As Double = 0
        Dim crossGirderAreaVolumn As Double = 0
        Dim crossMYCAreaVolumn As Double = 0

        ' Each array grows by one slot on every call. Nothing becomes length 1, and a length-n
        ' array becomes length n+1 through ReDim Preserve arr(n), so index Length - 1 is always
        ' the new slot. For example, length 3 grows to indexes 0..3 and the total goes to index 3.
        ' The new slot holds 0 until it is written.
        If qlCrossVol Is Nothing Then
            ReDim qlCrossVol(0)
        Else
            ReDim Preserve qlCrossVol(qlCrossVol.Length)

        End If

        If flCrossVol Is Nothing Then
            ReDim flCrossVol(0)
        Else
            ReDim Preserve flCrossVol(flCrossVol.Length)
        End If

        If glCrossVol Is Nothing Then
            ReDim glCrossVol(0)
        Else
            ReDim Preserve glCrossVol(glCrossVol.Length)
        End If

        If griderCrossVol Is Nothing Then
            ReDim griderCrossVol(0)
        Else
            ReDim Preserve griderCrossVol(griderCrossVol.Length)
        End If

        If mycCrossVol Is Nothing Then
            ReDim mycCrossVol(0)
        Else
            ReDim Preserve mycCrossVol(mycCrossVol.Length)
        End If


        ' The early exit happens only when every source is empty. colCrossQFG may still hold one
        ' item, because the loop below skips the current element itself. In that case every new
        ' slot is written as zero.
        If colCrossQFG Is Nothing OrElse colCrossQFG.Count <= 1 Then

            If colCrossGrider Is Nothing OrElse colCrossGrider.Count = 0 Then
                If colGZZMYCParam Is Nothing OrElse colGZZMYCParam.Count = 0 Then
                    If colCrossQFGPoleWall Is Nothing OrElse colCrossQFGPoleWall.Count = 0 Then
                        qlCrossVol(qlCrossVol.Length - 1) = crossQLAreaVolumn
                        flCrossVol(flCrossVol.Length - 1) = crossFLAreaVolumn
                        glCrossVol(glCrossVol.Length - 1) = crossGLAreaVolumn
                        griderCrossVol(griderCrossVol.Length - 1) = crossGirderAreaVolumn
                        mycCrossVol(mycCrossVol.Length - 1) = crossMYCAreaVolumn
                        Return
                    End If
                End If
            End If
        End If

        Dim b As New PointDouble
        Dim e As New PointDouble
        Dim qfgLine As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, curQFGirder)
        qfgLine.GetBegEndPoint(b, e)
        Dim areaObj As GraphicsBlock = Nothing

        ' Parallel case: the element line is moved by its distance to the wall midline so that the
        ' two lines coincide. Their common segment is then turned into an area using half of the
        ' wall thickness dPly.
        If isParalle Then
            Dim midlineObj As GraphicsBlock = GetWallMidlineObj(curEle)
            Dim dPly As Double = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, curEle)
            Dim P1 As New PointDouble
            Dim P2 As New PointDouble

            midlineObj.GetBegEndPoint(P1, P2)

            Dim dist As Double = GetTowObjDist(qfgLine, midlineObj)
            Dim movedObj As GraphicsBlock = GraphicsMathLib.LayerObjectClass.GetMoveObj(qfgLine, dist, P1)
            Dim crossPart As GraphicsBlock = GraphicsMathLib.LayerObjectClass.GetCrossPartObj(midlineObj, movedObj)
            areaObj = GetAreaObj(crossPart, dPly / 2)
        Else
            ' Non-parallel case: only the first piece of the overlap between the element area and
            ' the wall area is used. If there is no overlap, areaObj stays Nothing and the new
            ' slots keep their zero default.
            Dim tmpObj() As GraphicsBlock = Nothing
            GraphicsMathLib.PubModule.CadObj.GetOverGraphy(qfgAreaObj, wallAreaObj, tmpObj)

            If tmpObj IsNot Nothing AndAlso tmpObj.Length > 0 Then
                areaObj = tmpObj(0)
            End If
        End If


        ' With no overlap area, nothing below runs and the slots grown above remain 0.
        If areaObj IsNot Nothing Then
            Dim barUpHeight As Integer = 0
            Dim barDownHeight As Integer = 0

            ' The element's absolute heights are clipped to the wall range. For example, with a
            ' wall at 0..3000 and an element at 2500..3200, the clipped range is 2500..3000. Every
            ' later IsCross test compares against this clipped range.
            ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, curQFGirder, barDownHeight, barUpHeight)

            If barDownHeight < wDownPt Then
                barDownHeight = CInt(wDownPt)
            End If

            If barUpHeight > wUpPt Then
                barUpHeight = CInt(wUpPt)
            End If

            ' These girder heights only drive the height comparison against other line-based
            ' elements in the next loop.
            Dim barGriderUpHeight As Integer = 0
            Dim barGriderDownHeight As Integer = 0
            ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, curQFGirder, barGriderDownHeight, barGriderUpHeight, m_app)
            Dim colAreaGraphy As New Collection
            Dim judge As New Judgement


            If colCrossQFG IsNot Nothing AndAlso colCrossQFG.Count > 1 Then


                '求得该区域内的全部墙面

                For Each elem As Element In colCrossQFG
                    ' The current element is excluded by comparing integer ids.
                    If Not curQFGirder.Id.IntegerValue = elem.Id.IntegerValue Then
                        ' Only line-located elements that are not walls, and whose class name is
                        ' one of three values, are considered. The same three names form the
                        ' order5 priority group further down.
                        If Not elem.Location Is Nothing AndAlso TypeOf elem.Location Is LocationCurve Then
                            If Not TypeOf elem Is Wall Then


                                Dim className As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(elem,
                                                                                                      m_doc,
                                                                                                      EncryptedStrings.Decrypt(4326))

                                If className = EncryptedStrings.Decrypt(3178) OrElse
                                        className = EncryptedStrings.Decrypt(13868) OrElse
                                        className = EncryptedStrings.Decrypt(13876) Then

                                    Dim eleLine As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc,
                                                                                      m_app,
                                                                                      elem)
                                    Dim eleB As New PointDouble
                                    Dim eleE As New PointDouble
                                    eleLine.GetBegEndPoint(eleB, eleE)

                                    Dim eleUpHeight As Integer = 0
                                    ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc,
                                                elem,
                                                eleUpHeight,
                                                0,
                                                m_app)

                                    ' An element is kept when the current girder's lower value
                                    ' does not exceed the element's value. On a tie, only the
                                    ' element with the smaller id is kept. For example, with equal
                                    ' values for ids 10 and 12, processing 12 includes 10, but
                                    ' processing 10 excludes 12, so a pair is not counted from
                                    ' both sides.
                                    If Not barGriderDownHeight > eleUpHeight Then
                                        If Not barGriderDownHeight = eleUpHeight OrElse
                                        curQFGirder.Id.IntegerValue > elem.Id.IntegerValue Then


                                            Dim barUpHeight1 As Integer = 0
                                            Dim bardownheight1 As Integer = 0
                                            Dim curGirderDownHeight As Integer = 0

                                            ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elem, bardownheight1, barUpHeight1)
                                            ' The element must overlap the clipped height range of
                                            ' the current element.
                                            If IsCross(barUpHeight,
                                   barDownHeight,
                                   barUpHeight1,
                                   bardownheight1,
                                   curGirderDownHeight) Then
                                                If judge.IsSlantCurve(elem) Then
                                                    curGirderDownHeight = barGriderDownHeight
                                                End If
                                                Dim elemAreaObj As GraphicsBlock = ConstructGirderAreaObj(
                                              elem)
                                                ' Unlike the main-girder loop below, these elements
                                                ' must also overlap the footprint area in plan.
                                                If IsOverGraphy1(areaObj, elemAreaObj) = True Then
                                                    Dim curLevelAreaGraphy As New LevelAreaGraphy
                                                    curLevelAreaGraphy.areaGraphy = elemAreaObj
                                                    curLevelAreaGraphy.upheight = barUpHeight1
                                                    curLevelAreaGraphy.downheight = bardownheight1
                                                    curLevelAreaGraphy.elem = elem
                                                    colAreaGraphy.Add(curLevelAreaGraphy)
                                                End If
                                            End If

                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If

            ' Main girders need only a height overlap. No plan-overlap test is made before they
            ' are added.
            If colCrossGrider IsNot Nothing AndAlso colCrossGrider.Count <> 0 Then
                For Each elem As Element In colCrossGrider
                    If judge.IsMainGirder(m_doc, elem) Then
                        Dim barUpHeight1 As Integer = 0
                        Dim bardownheight1 As Integer = 0
                        Dim curGirderDownHeight As Integer = 0

                        ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elem, bardownheight1, barUpHeight1)
                        If IsCross(barUpHeight,
                           barDownHeight,
                           barUpHeight1,
                           bardownheight1,
                           curGirderDownHeight) Then


                            Dim elemAreaObj As GraphicsBlock = ConstructGirderAreaObj(
                                              elem)

                            Dim curLevelAreaGraphy As New LevelAreaGraphy
                            curLevelAreaGraphy.areaGraphy = elemAreaObj
                            curLevelAreaGraphy.upheight = barUpHeight1
                            curLevelAreaGraphy.downheight = bardownheight1
                            curLevelAreaGraphy.elem = elem
                            colAreaGraphy.Add(curLevelAreaGraphy)

                        End If
                    End If
                Next
            End If

            '暗柱，窗间墙
            If colGZZMYCParam IsNot Nothing AndAlso colGZZMYCParam.Count > 0 Then
                ' These incoming records are copied into new LevelAreaGraphy objects when their
                ' height range crosses the clipped range.
                For Each paramAreaGraphy As LevelAreaGraphy In colGZZMYCParam

                    Dim curCross As Integer = 0
                    If IsCross(barUpHeight, barDownHeight,
                       paramAreaGraphy.upheight, paramAreaGraphy.downheight, curCross) = True Then


                        Dim curLevelAreaGraphy As New LevelAreaGraphy
                        curLevelAreaGraphy.areaGraphy = paramAreaGraphy.areaGraphy
                        curLevelAreaGraphy.upheight = paramAreaGraphy.upheight
                        curLevelAreaGraphy.downheight = paramAreaGraphy.downheight
                        curLevelAreaGraphy.elem = paramAreaGraphy.elem
                        colAreaGraphy.Add(curLevelAreaGraphy)

                    End If
                Next
            End If

            ' These objects are added without any height or plan test. Each element is looked up
            ' again by its stored integer id.
            If colCrossQFGPoleWall IsNot Nothing AndAlso colCrossQFGPoleWall.Count > 0 Then
                For Each overObj As OverObjClass In colCrossQFGPoleWall
                    Dim curLevelAreaGraphy As New LevelAreaGraphy
                    curLevelAreaGraphy.areaGraphy = overObj.obj
                    curLevelAreaGraphy.upheight = overObj.upHeight
                    curLevelAreaGraphy.downheight = overObj.downHeight
                    curLevelAreaGraphy.elem = m_doc.GetElement(New ElementId(overObj.id))
                    colAreaGraphy.Add(curLevelAreaGraphy)
                Next
            End If

            ' The result is iterated as a collection of collections, one per elevation group.
            Dim order As Collection = OrderAreaGraphysByElevation(
                colAreaGraphy)


            If order IsNot Nothing AndAlso order.Count > 0 Then
                ' Five class-name collections are built, each keyed by its own name, and passed
                ' unchanged to GetOverObjWithoutRepeat for every group. Some names here appear in
                ' none of the accumulation branches below, so pieces with those names add to no
                ' total.
                Dim order1 As Collection = New Collection
                order1.Add(EncryptedStrings.Decrypt(6850), EncryptedStrings.Decrypt(6850), Nothing, Nothing)
                order1.Add(EncryptedStrings.Decrypt(6860), EncryptedStrings.Decrypt(6860), Nothing, Nothing)
                order1.Add(EncryptedStrings.Decrypt(6868), EncryptedStrings.Decrypt(6868), Nothing, Nothing)
                Dim order2 As Collection = New Collection
                order2.Add(EncryptedStrings.Decrypt(4468), EncryptedStrings.Decrypt(4468), Nothing, Nothing)
                order2.Add(EncryptedStrings.Decrypt(4478), EncryptedStrings.Decrypt(4478), Nothing, Nothing)
                order2.Add(EncryptedStrings.Decrypt(4488), EncryptedStrings.Decrypt(4488), Nothing, Nothing)
                order2.Add(EncryptedStrings.Decrypt(4500), EncryptedStrings.Decrypt(4500), Nothing, Nothing)
                Dim order3 As Collection = New Collection
                order3.Add(EncryptedStrings.Decrypt(3206), EncryptedStrings.Decrypt(3206), Nothing, Nothing)
                order3.Add(EncryptedStrings.Decrypt(6780), EncryptedStrings.Decrypt(6780), Nothing, Nothing)
                order3.Add(EncryptedStrings.Decrypt(6788), EncryptedStrings.Decrypt(6788), Nothing, Nothing)
                order3.Add(EncryptedStrings.Decrypt(6798), EncryptedStrings.Decrypt(6798), Nothing, Nothing)
                order3.Add(EncryptedStrings.Decrypt(6806), EncryptedStrings.Decrypt(6806), Nothing, Nothing)
                Dim order4 As Collection = New Collection
                order4.Add(EncryptedStrings.Decrypt(3334), EncryptedStrings.Decrypt(3334), Nothing, Nothing)
                Dim order5 As Collection = New Collection
                order5.Add(EncryptedStrings.Decrypt(3178), EncryptedStrings.Decrypt(3178), Nothing, Nothing)
                order5.Add(EncryptedStrings.Decrypt(13868), EncryptedStrings.Decrypt(13868), Nothing, Nothing)
                order5.Add(EncryptedStrings.Decrypt(13876), EncryptedStrings.Decrypt(13876), Nothing, Nothing)


                ' The current element is represented by its overlap area, its clipped heights and
                ' its id. This is the reference object against which each group is resolved.
                Dim tmpOverObj As OverObjClass = New OverObjClass
                tmpOverObj.obj = areaObj
                tmpOverObj.upHeight = barUpHeight
                tmpOverObj.downHeight = barDownHeight
                tmpOverObj.id = curQFGirder.Id.IntegerValue
                For Each curOrder As Collection In order

                    ' Empty groups are skipped, so GetOverObjWithoutRepeat is called only with at
                    ' least one candidate.
                    If Not curOrder.Count = 0 Then
                        Dim curOverObjs As New Collection

                        ' Heights are converted to Integer to fit OverObjClass.
                        For Each orderAreaGraphy As LevelAreaGraphy In curOrder
                            Dim overObj As OverObjClass = New OverObjClass
                            overObj.obj = orderAreaGraphy.areaGraphy
                            overObj.upHeight = CInt(orderAreaGraphy.upheight)
                            overObj.downHeight = CInt(orderAreaGraphy.downheight)

                            overObj.id = orderAreaGraphy.elem.Id.IntegerValue
                            curOverObjs.Add(overObj)
                        Next

                        Dim tmpCol As Collection = Nothing
                        ' tmpCol is filled through its ByRef argument and may come back Nothing or
                        ' empty, in which case the group adds nothing.
                        GetOverObjWithoutRepeat(tmpOverObj,
                                    order1,
                                    order2,
                                    order3,
                                    order4,
                                    order5,
                                    curOverObjs,
                                    tmpCol)


                        If tmpCol IsNot Nothing AndAlso tmpCol.Count > 0 Then

                            ' Collection indexes start at 1 in Visual Basic, hence the loop
                            ' bounds.
                            For k = 1 To tmpCol.Count

                                Dim curOverObj As OverObjClass = tmpCol(k)
                                If Not IsDBNull(curOverObj.id) Then
                                    Dim cross As Integer = 0


                                    ' The cross value returned by IsCross is the height overlap
                                    ' used as the multiplier. For example, a piece with area 2.0
                                    ' and a cross of 500 adds 1000 to its total. Pieces with no
                                    ' height overlap add nothing.
                                    If IsCross(barUpHeight,
                               barDownHeight,
                               curOverObj.upHeight,
                               curOverObj.downHeight,
                               cross) Then
                                        Dim curElem As Element = m_doc.GetElement(New ElementId(curOverObj.id))
                                        Dim className As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(curElem, m_doc, EncryptedStrings.Decrypt(4326))
                                        ' An empty class name or a name outside all five branches
                                        ' leaves every total unchanged. The element is resolved
                                        ' again from its id, because each piece carries only the
                                        ' id.
                                        If Not className = "" Then
                                            If className = EncryptedStrings.Decrypt(3178) Then
                                                crossQLAreaVolumn = crossQLAreaVolumn + curOverObj.obj.CalcArea * cross
                                            ElseIf className = EncryptedStrings.Decrypt(13868) Then
                                                crossFLAreaVolumn = crossFLAreaVolumn + curOverObj.obj.CalcArea * cross
                                            ElseIf className = EncryptedStrings.Decrypt(13876) Then
                                                crossGLAreaVolumn = crossGLAreaVolumn + curOverObj.obj.CalcArea * cross
                                            ElseIf className = EncryptedStrings.Decrypt(6798) OrElse
                                                    className = EncryptedStrings.Decrypt(3206) OrElse
                                                    className = EncryptedStrings.Decrypt(6780) OrElse
                                                    className = EncryptedStrings.Decrypt(6788) Then
                                                crossGirderAreaVolumn = crossGirderAreaVolumn + curOverObj.obj.CalcArea * cross
                                            ElseIf className = EncryptedStrings.Decrypt(3334) OrElse
                                                    className = EncryptedStrings.Decrypt(6850) OrElse
                                                    className = EncryptedStrings.Decrypt(6860) Then
                                                crossMYCAreaVolumn = crossMYCAreaVolumn + curOverObj.obj.CalcArea * cross
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next

            End If

            ' Totals are written into the slot added at the start of this call, so each call
            ' leaves exactly one new entry per array.
            qlCrossVol(qlCrossVol.Length - 1) = crossQLAreaVolumn
            flCrossVol(flCrossVol.Length - 1) = crossFLAreaVolumn
            glCrossVol(glCrossVol.Length - 1) = crossGLAreaVolumn
            griderCrossVol(griderCrossVol.Length - 1) = crossGirderAreaVolumn
            mycCrossVol(mycCrossVol.Length - 1) = crossMYCAreaVolumn


        End If


    End Sub


End Class
