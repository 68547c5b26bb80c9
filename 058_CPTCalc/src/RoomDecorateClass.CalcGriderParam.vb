' Sorts the beam pieces that cross the current room board into parameter lists and builds a text
' area formula for the board. CalcGriderParam keeps each crossing beam whose height range meets
' the board and whose plan band overlaps the room outline CurGraphy, clips it into pieces, and
' groups the pieces under the keys "全包梁" and "梁带板". Each group is then split against the walls
' beneath it through HaveWallUnder and the unshown HaveWallUnder2/HaveWallUnder3, and each result
' goes to one of eight ByRef lists. GetTPFormula reads roomAreaObj and CurGraphy to produce the
' formula string.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Imports System.Collections.ObjectModel

Imports CADLib
Imports CptLib
Imports GraphicsMathLib
Imports System.Collections.Generic
Imports BaseControlLib
Imports Autodesk.Windows
Imports ElevationLib
Imports System.Windows.Forms
Imports CommonLib
Imports System.Linq
Imports RevitGeometryLib

Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase

#Region "梁施工面积"

    ''' <summary>
    ''' Groups beam pieces into a new keyed Collection. A piece goes under "梁带板" when a later piece
    ''' has almost the same length and overlaps it; every other piece goes under "全包梁". If the input
    ''' is Nothing, CalCol is left exactly as the caller passed it.
    ''' </summary>
    Private Sub GetCalcGirderType1(Calgirders() As GraphicsBlock, ByRef CalCol As Collection)
        If Calgirders Is Nothing Then
            Return
        End If
        ' Replaces whatever collection the caller passed, so any earlier grouping is discarded. VB
        ' Collection keys are looked up with Contains and CalCol(key), and the result is added to
        ' late-bound.
        CalCol = New Collection
        ' A single piece has no partner, so it is always filed as "全包梁" without the pairing test.
        If Calgirders.Length = 1 Then
            Dim obj1Col As New Collection
            Dim key1 As String = cADLib.StringValUtil("全包梁")
            If Not CalCol.Contains(key1) Then
                CalCol.Add(obj1Col, key1)
            End If
            CalCol(key1).Add(Calgirders(0))
        Else
            For i = 0 To Calgirders.Length - 1
                If Calgirders(i) Is Nothing Then
                    Continue For
                End If
                ' j is declared outside the inner For so its value is still readable after the
                ' loop, when the test below uses it to tell a match from no match.
                Dim j As Integer = 0
                For j = i + 1 To Calgirders.Length - 1
                    If Calgirders(j) Is Nothing Then
                        Continue For
                    End If
                    Dim pt1 As PointDouble = New PointDouble
                    Calgirders(i).GetBegEndPoint(pt1, Nothing)
                    Dim sdRo As Double = GetTwoObjDist(Calgirders(i), Calgirders(j))
                    ' The second piece is moved using the distance between the two pieces and the
                    ' first piece's begin point, so the overlap test below compares the two pieces
                    ' as if they lay on top of each other.
                    Dim mvObj2 As GraphicsBlock = GraphicsMathLib.LayerObjectClass.GetMoveObj(Calgirders(j), sdRo, pt1)
                    ' Pairing needs lengths within 1 unit and an overlap longer than half the
                    ' first piece. For example, lengths 3000 and 3000.5 (difference 0.5) with an
                    ' overlap of 2000 (more than 1500) form a pair. A 2000 and 3000 pair never
                    ' matches.
                    If Math.Abs(Calgirders(i).CalcLen - Calgirders(j).CalcLen) < 1 AndAlso
                        GraphicsMathLib.LayerObjectClass.GetCrossPartLen(mvObj2, Calgirders(i)) > Calgirders(i).CalcLen / 2 Then
                        Dim obj1Col As New Collection
                        Dim key1 As String = cADLib.StringValUtil("梁带板")
                        If Not CalCol.Contains(key1) Then
                            CalCol.Add(obj1Col, key1)
                        End If
                        ' Only piece i of a pair is stored. Its partner is cleared to Nothing, so
                        ' it is skipped both as a later i and as a later j and appears in neither
                        ' group.
                        CalCol(key1).Add(Calgirders(i))
                        Calgirders(j) = Nothing
                        Exit For
                    End If
                Next
                ' When the inner loop runs to the end without Exit For, VB leaves j at Length. For
                ' the last i the inner loop never runs and j starts at i+1 = Length. Either way,
                ' the piece found no partner.
                If j >= Calgirders.Length Then
                    Dim obj1Col As New Collection
                    Dim key1 As String = cADLib.StringValUtil("全包梁")
                    If Not CalCol.Contains(key1) Then
                        CalCol.Add(obj1Col, key1)
                    End If
                    CalCol(key1).Add(Calgirders(i))
                End If
            Next
        End If
    End Sub

    Private Sub OrderGirderParam(ByRef girderParam As List(Of griderParam1))

    End Sub


    ''' <summary>
    ''' For each crossing beam, collects the beam's pieces over the room outline into eight ByRef
    ''' lists. "全包梁" pieces feed lists 3, 1, 5 and 7, and "梁带板" pieces feed lists 4, 2, 6 and 8. The
    ''' lists are added to, never cleared here, so callers must supply initialised lists.
    ''' </summary>
    Private Sub CalcGriderParam(colCrossWall As Collection, colCrossGirder As Collection, colCrossPole As Collection, boardElem As Element,
        ByRef griderParam1 As List(Of griderParam1),
     ByRef griderParam2 As List(Of griderParam1), ByRef griderParam3 As List(Of griderParam1), ByRef griderParam4 As List(Of griderParam1),
      ByRef griderParam5 As List(Of griderParam1),
     ByRef griderParam6 As List(Of griderParam1), ByRef griderParam7 As List(Of griderParam1), ByRef griderParam8 As List(Of griderParam1))
        Dim girderObj As GraphicsBlock = Nothing
        Dim girderLineObj As GraphicsBlock = Nothing
        If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then
            Return
        End If
        Dim boardAbsoHeight As Integer = 0
        Dim boardTopHeight As Integer = 0
        ' The board's lower and upper heights for curEle are read once and compared with every
        ' beam below.
        ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, curEle, boardAbsoHeight, boardTopHeight)
        For Each crossGirder As Element In colCrossGirder
            Dim wallTopHeight As Integer = 0
            Dim wallAbsoHeight As Integer = 0
            ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, crossGirder, wallTopHeight, wallAbsoHeight)

            ' A beam is used only if its height range crosses the board's range and its lower
            ' height is below the board top plus a tolerance of 2. For example, board top 3000
            ' with beam lower height 3001 passes, and 3002 does not.
            If IsCross(boardAbsoHeight, boardTopHeight, wallAbsoHeight, wallTopHeight) AndAlso
                 boardTopHeight + 2 > wallAbsoHeight Then
                girderLineObj = ElevationLib.MemoryProperDataClass.
                           GetComponentLineGraphy(m_doc, m_app, crossGirder)
                Dim girderWidth As Double = 0
                Dim girderHeight As Double = 0
                ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, crossGirder, girderHeight, girderWidth, m_app)
                If girderLineObj Is Nothing Then
                    Continue For
                End If
                girderObj = ConstructGirderAreaObj(crossGirder)
                ' Zero-length beams are dropped here, even though the area band was already built
                ' above.
                If girderLineObj.CalcLen <= PRECISION Then
                    Continue For
                End If

                ' The beam's plan band must overlap the room outline, or none of its area belongs
                ' to this room.
                If Not OverlayClass.IsOverGraphy(girderObj, CurGraphy) Then
                    Continue For
                End If
                Dim objGrders() As GraphicsBlock = Nothing
                ' Clips the beam against the room outline. objGrders receives the pieces to
                ' measure, or Nothing when nothing remains.
                GetCalccGirder(CurGraphy, girderObj, girderLineObj, objGrders)
                Dim calcGirsder3() As GraphicsBlock = Nothing
                ' Copies the piece references into a second array, which is passed only to the
                ' "梁带板" overload of GetGriderParam.
                If Not objGrders Is Nothing Then
                    For Each tmpGirder In objGrders
                        If calcGirsder3 Is Nothing Then
                            ReDim calcGirsder3(0)
                        Else
                            ReDim Preserve calcGirsder3(calcGirsder3.Length)
                        End If
                        calcGirsder3(calcGirsder3.Length - 1) = tmpGirder
                    Next
                End If
                If objGrders Is Nothing Then
                    Continue For
                End If
                Dim calcObjCol As Collection = Nothing
                ' The unshown GetCalcGirderType fills calcObjCol with the same two keys that are
                ' tested below. An empty result skips the beam.
                GetCalcGirderType(objGrders, calcObjCol)
                If calcObjCol Is Nothing OrElse calcObjCol.Count = 0 Then
                    Continue For
                End If
                ' Converting half the width to Integer rounds to even. For example, width 250
                ' gives 125, and width 245 gives 122.5, which becomes 122.
                Dim girderPly As Integer = girderWidth / 2

                Dim colCrossWall2 As Collection = Nothing
                Dim colCrossGirder2 As Collection = Nothing
                Dim colCrossPole2 As Collection = Nothing
                ' These are plain reference copies, so the same caller collections are passed on.
                colCrossPole2 = colCrossPole
                colCrossGirder2 = colCrossGirder
                colCrossWall2 = colCrossWall

                Dim areaObj As GraphicsBlock = Nothing
                Dim calcObjcol2 As Collection = Nothing
                If calcObjCol.Contains(cADLib.StringValUtil("全包梁")) Then
                    calcObjcol2 = calcObjCol(cADLib.StringValUtil("全包梁"))
                    Dim calcObj As GraphicsBlock = Nothing
                    Dim islastCalc As Boolean = True
                    ' hd is created fresh for each beam and passed to every GetGriderParam call
                    ' for that beam's "全包梁" pieces, together with islastCalc True.
                    Dim hd As Collection = Nothing
                    For jj As Integer = 1 To calcObjcol2.Count
                        calcObj = calcObjcol2(jj)
                        areaObj = GetAreaObj(calcObj, girderPly)
                        ' The whole piece is always recorded in list 3, before any wall splitting.
                        GetGriderParam(colCrossPole2, colCrossGirder2, boardElem,
                                       crossGirder, areaObj, calcObj, girderObj, griderParam3, hd, islastCalc)
                        Dim calcObjs3() As GraphicsBlock = Nothing
                        ' HaveWallUnder returns False with the parts not standing on a parallel
                        ' wall. Those parts go to list 1. A True result means every part is over a
                        ' wall, so nothing is added.
                        If Not HaveWallUnder(colCrossWall2, crossGirder, girderObj, calcObj, calcObj, girderPly, calcObjs3) Then
                            If Not calcObjs3 Is Nothing AndAlso calcObjs3.Length > 0 Then
                                For ii As Integer = 0 To calcObjs3.Length - 1
                                    If calcObjs3(ii) Is Nothing Then
                                        Continue For
                                    End If
                                    GetGriderParam(colCrossPole2, colCrossGirder2, boardElem,
                                                   crossGirder, areaObj, calcObjs3(ii), girderObj, griderParam1, hd, islastCalc)
                                Next
                            End If
                        End If
                        ' calcObjs3 is reset before each test so leftovers from the previous test
                        ' cannot be reused if the next call does not assign it.
                        calcObjs3 = Nothing
                        ' Parts left by the HaveWallUnder2 test go to list 5, using the beam's
                        ' full line instead of the piece.
                        If Not HaveWallUnder2(colCrossWall2, crossGirder, girderObj, girderLineObj, calcObj, girderPly, calcObjs3) Then
                            If Not calcObjs3 Is Nothing AndAlso calcObjs3.Length > 0 Then
                                For ii As Integer = 0 To calcObjs3.Length - 1
                                    If calcObjs3(ii) Is Nothing Then
                                        Continue For
                                    End If
                                    GetGriderParam(colCrossPole2, colCrossGirder2, boardElem,
                                                   crossGirder, areaObj, calcObjs3(ii), girderObj, griderParam5, hd, islastCalc)
                                Next
                            End If
                        End If
                        calcObjs3 = Nothing
                        ' Unlike the two tests above, this one adds its parts (to list 7) only
                        ' when HaveWallUnder3 returns True.
                        If HaveWallUnder3(colCrossWall2, crossGirder, girderObj, girderLineObj, calcObj, girderPly, calcObjs3) Then
                            If Not calcObjs3 Is Nothing AndAlso calcObjs3.Length > 0 Then
                                For ii As Integer = 0 To calcObjs3.Length - 1
                                    If calcObjs3(ii) Is Nothing Then
                                        Continue For
                                    End If
                                    GetGriderParam(colCrossPole2, colCrossGirder2, boardElem,
                                                   crossGirder, areaObj, calcObjs3(ii), girderObj, griderParam7, hd, islastCalc)
                                Next
                            End If
                        End If
                    Next
                End If
                ' Same three-step wall split as the "全包梁" group, but through the overload that
                ' also takes calcGirsder3. It passes False, uses tmpHC, and writes to lists 4, 2,
                ' 6 and 8.
                If calcObjCol.Contains(cADLib.StringValUtil("梁带板")) Then
                    calcObjcol2 = calcObjCol(cADLib.StringValUtil("梁带板"))
                    Dim calcObj As GraphicsBlock = Nothing
                    Dim tmpHC As Collection = Nothing
                    For jj As Integer = 1 To calcObjcol2.Count
                        calcObj = calcObjcol2(jj)
                        areaObj = GetAreaObj(calcObj, girderPly)
                        GetGriderParam(colCrossPole2, colCrossGirder2, boardElem,
                                           calcGirsder3, crossGirder, areaObj, calcObj, girderObj, griderParam4, tmpHC, False)
                        Dim calcObjs3() As GraphicsBlock = Nothing
                        If Not HaveWallUnder(colCrossWall2, crossGirder, girderObj, calcObj, calcObj, girderPly, calcObjs3) Then
                            If Not calcObjs3 Is Nothing AndAlso calcObjs3.Length > 0 Then
                                For ii As Integer = 0 To calcObjs3.Length - 1
                                    If calcObjs3(ii) Is Nothing Then
                                        Continue For
                                    End If
                                    GetGriderParam(colCrossPole2, colCrossGirder2, boardElem,
                                                   calcGirsder3, crossGirder, areaObj, calcObjs3(ii), girderObj, griderParam2, tmpHC, False)
                                Next
                            End If
                        End If
                        calcObjs3 = Nothing
                        If Not HaveWallUnder2(colCrossWall2, crossGirder, girderObj, girderLineObj, calcObj, girderPly, calcObjs3) Then
                            If Not calcObjs3 Is Nothing AndAlso calcObjs3.Length > 0 Then
                                For ii As Integer = 0 To calcObjs3.Length - 1
                                    If calcObjs3(ii) Is Nothing Then
                                        Continue For
                                    End If
                                    GetGriderParam(colCrossPole2, colCrossGirder2, boardElem,
                                                   calcGirsder3, crossGirder, areaObj, calcObjs3(ii), girderObj, griderParam6, tmpHC, False)
                                Next
                            End If
                        End If
                        calcObjs3 = Nothing
                        If HaveWallUnder3(colCrossWall2, crossGirder, girderObj, girderLineObj, calcObj, girderPly, calcObjs3) Then
                            If Not calcObjs3 Is Nothing AndAlso calcObjs3.Length > 0 Then
                                For ii As Integer = 0 To calcObjs3.Length - 1
                                    If calcObjs3(ii) Is Nothing Then
                                        Continue For
                                    End If
                                    GetGriderParam(colCrossPole2, colCrossGirder2, boardElem,
                                                   calcGirsder3, crossGirder, areaObj, calcObjs3(ii), girderObj, griderParam8, tmpHC, False)
                                Next
                            End If
                        End If
                    Next
                End If


            End If
        Next

    End Sub

    ''' <summary>
    ''' Builds a text formula that starts with the factor 0.02 and a room area in square metres,
    ''' followed by the CalcMinusValue text for the hole area converted from mm² to m². The "*tpXS"
    ''' factor is appended only when tpXS is not within PRECISION of 1.
    ''' </summary>
    Private Sub GetTPFormula(tpXS As Double, isDedHole As Boolean, holeArea As Double, ByRef area As Double, ByRef formula As String)
        formula = ""
        Dim ppp As Double = 0
        Dim lll As Double = 0
        ' Without openings in roomAreaObj, CalcArea is tried on the outline. On success the
        ' formula uses its two dimensions in metres; for example, 6000 and 4000 give "0.02*"
        ' followed by the CTDbl text of 6 and 4. On failure it falls back to area.
        If roomAreaObj.holeObjs Is Nothing OrElse roomAreaObj.holeObjs.Length = 0 Then
            If CalcArea(CurGraphy, ppp, lll, area) Then
                If Math.Abs(tpXS - 1) < PRECISION Then
                    formula = "0.02*" & CTDbl(ppp / 1000) & "*" & CTDbl(lll / 1000) & CalcMinusValue(holeArea / 1000 / 1000)
                Else
                    formula = "0.02*" & CTDbl(ppp / 1000) & "*" & CTDbl(lll / 1000) & CalcMinusValue(holeArea / 1000 / 1000) & "*" & CTDbl(tpXS)
                End If
            Else
                If Math.Abs(tpXS - 1) < PRECISION Then
                    formula = "0.02*" & CTDbl(area / 1000 / 1000) & CalcMinusValue(holeArea / 1000 / 1000)
                Else
                    formula = "0.02*" & CTDbl(area / 1000 / 1000) & CalcMinusValue(holeArea / 1000 / 1000) & "*" & CTDbl(tpXS)
                End If
            End If
        Else
            ' With openings present, area is not recomputed here. The formula uses whatever value
            ' the caller passed in area.
            If Math.Abs(tpXS - 1) < PRECISION Then
                formula = "0.02*" & CTDbl(area / 1000 / 1000) & CalcMinusValue(holeArea / 1000 / 1000)
            Else
                formula = "0.02*" & CTDbl(area / 1000 / 1000) & CalcMinusValue(holeArea / 1000 / 1000) & "*" & CTDbl(tpXS)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Subtracts, from one beam piece, the bands of parallel walls under the beam. It returns True
    ''' when nothing of the piece remains, including when the piece is Nothing, in which case
    ''' reCalcObjs is untouched. Otherwise it returns False, with reCalcObjs holding the uncovered
    ''' parts or the whole piece.
    ''' </summary>
    Private Function HaveWallUnder(colCrossWall As Collection, girderElem As Element, griderAreaObj As GraphicsBlock,
                                   griderLineObj As GraphicsBlock, griderCalcObj As GraphicsBlock,
                                   girderPly As Integer, ByRef reCalcObjs() As GraphicsBlock) As Boolean
        If griderCalcObj Is Nothing Then
            Return True
        End If
        Dim pt1 As PointDouble = New PointDouble()
        griderCalcObj.GetBegEndPoint(pt1, Nothing)
        Dim havewall As Boolean = False
        Dim reCalcSubWalls() As GraphicsBlock = Nothing
        ' With no walls at all, the whole piece is returned as uncovered.
        If colCrossWall Is Nothing OrElse colCrossWall.Count = 0 Then
            havewall = False
            reCalcObjs = New GraphicsBlock() {griderCalcObj}
            Return False

        End If
        Dim girderAbsoHeight As Integer = 0
        Dim girderTopHeight As Integer = 0
        ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, girderTopHeight, girderAbsoHeight)
        For Each wallElem As Element In colCrossWall
            Dim solids() As Solid = CalcGeometry3D.GetSolids(wallElem, False, ViewDetailLevel.Fine)
            Dim boundbox As BoundingBoxXYZ = Nothing
            boundbox = Intersect.GetUnionSolid(solids).GetBoundingBox
            ' Bounding-box heights in feet, plus the transform origin, are converted to whole
            ' millimetres. For example, Max.Z 10 with origin Z 0 gives 3048.
            Dim wallTopHeight As Integer = (boundbox.Max.Z + boundbox.Transform.Origin.Z) * 304.8
            Dim wallAbsoHeight As Integer = (boundbox.Min.Z + boundbox.Transform.Origin.Z) * 304.8
            ' A wall counts if its height range crosses the beam's, or if its top equals the
            ' beam's lower height. With Integer heights, the 0.00001 tolerance means exact
            ' equality.
            If BaseGraphy.IsCross(girderTopHeight, girderAbsoHeight, wallTopHeight, wallAbsoHeight) OrElse
                Math.Abs(girderAbsoHeight - wallTopHeight) < 0.00001 Then
            Else
                Continue For
            End If

            Dim wallLineObj As GraphicsBlock = BaseGraphy.GetWallMidlineObj(wallElem)
            If wallLineObj Is Nothing Then
                Continue For
            End If
            Dim wallPly As Double = 0
            ' Only Wall elements get a thickness from Width (feet to mm). For other elements the
            ' band is built with half-thickness 0.
            If TypeOf (wallElem) Is Autodesk.Revit.DB.Wall Then
                wallPly = CType(wallElem, Autodesk.Revit.DB.Wall).Width * 304.8
            End If

            ' Only walls parallel to the beam line, running in the same direction as the piece and
            ' whose band overlaps the beam band, are kept as supports.
            If Not LayerObjectClass.IsParallelObj(griderLineObj, wallLineObj) Then
                Continue For
            End If
            ' The wall line is extended using the other crossing walls before its band is built,
            ' so joined walls can cover a longer stretch.
            wallLineObj = GetExtendWallLocation(wallLineObj, wallElem, colCrossWall)
            Dim wallAreaObj As GraphicsBlock = BaseGraphy.GetAreaObj(wallLineObj, wallPly / 2)
            If Not ComponentMath.IsSameDirect(griderCalcObj, wallLineObj) Then
                Continue For
            End If
            If Not OverlayClass.IsOverGraphy(wallAreaObj, griderAreaObj) Then
                Continue For
            End If
            havewall = True
            If reCalcSubWalls Is Nothing Then
                ReDim reCalcSubWalls(0)
            Else
                ReDim Preserve reCalcSubWalls(reCalcSubWalls.Length)
            End If
            reCalcSubWalls(reCalcSubWalls.Length - 1) = wallAreaObj
        Next


        ' Each wall band is applied in turn to the current list of parts. A part that is fully
        ' contained, or for which IsOnObjPath holds, is dropped. Otherwise GetOverNotObj1Line's
        ' result replaces it, or the part is kept whole when that result is empty.
        If havewall Then
            If reCalcSubWalls Is Nothing Then
                Return True
            Else
                Dim calcs(0) As GraphicsBlock
                calcs(0) = griderCalcObj
                For Each jj As GraphicsBlock In reCalcSubWalls
                    Dim mList As GraphicsBlock() = Nothing
                    For Each item As GraphicsBlock In calcs
                        If LayerObjectClass.IsFullContain(item, jj) OrElse
             OverlayClass.IsOnObjPath(jj, item) Then
                        Else
                            Dim retLines() As GraphicsBlock = Nothing
                            OverlayClass.GetOverNotObj1Line(GraphicsMathLib.PubModule.CadObj, item, jj, retLines)
                            If retLines Is Nothing OrElse retLines.Length = 0 Then
                                If mList Is Nothing Then
                                    ReDim mList(0)
                                Else
                                    ReDim Preserve mList(mList.Length)
                                End If
                                mList(mList.Length - 1) = item
                            Else
                                For Each subItem In retLines
                                    If mList Is Nothing Then
                                        ReDim mList(0)
                                    Else
                                        ReDim Preserve mList(mList.Length)
                                    End If
                                    mList(mList.Length - 1) = subItem
                                Next
                            End If
                        End If
                    Next
                    ' If no part survives a wall, the loop stops and calcs becomes Nothing, which
                    ' the code below reports as True.
                    If mList Is Nothing Then
                        calcs = Nothing
                        Exit For
                    Else
                        calcs = mList
                    End If
                Next
                ' Any surviving parts are returned with False, so callers file them under the list
                ' for uncovered beam area.
                reCalcObjs = calcs
                If reCalcObjs Is Nothing Then
                    Return True
                End If
                Return False
            End If
        Else
            reCalcObjs = New GraphicsBlock() {griderCalcObj}
            Return False
        End If
    End Function

#End Region
End Class
