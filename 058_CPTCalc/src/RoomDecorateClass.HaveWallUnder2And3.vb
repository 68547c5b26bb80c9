' These RoomDecorateClass members work on a girder's 2D calculation strip, a line or an arc,
' against the walls standing beneath it, and then build the quantity record for one strip.
' HaveWallUnder2 and HaveWallUnder3 share a first phase. It keeps walls that overlap the girder in
' height or end flush with its top. It then keeps those walls that run parallel to the girder,
' point the same way and overlap its area, and shifts each one's midline onto the strip as a band
' as wide as the wall. HaveWallUnder2 then cuts those bands out of the strip and returns what is
' left, while HaveWallUnder3 returns the intervals of the strip that lie on the bands.
' GetGriderParam1 totals pole lengths, girder height and area deductions for one strip and appends
' a griderParam1 with a readable formula, reading m_doc, m_app, curEle and CurGraphy from the
' class.
Imports CPTCalc.RoomClass
Imports CPTCalc.ParameterFilterUtilities
Imports CPTCalc.RoomEditClass
Imports CPTCalc.RoomDbClass
Imports CPTCalc.RoomRecord
Imports CADLib
Imports CPTCalc.TestCode
Imports NPOI.POIFS.Properties
Imports NPOI.SS.Formula.Functions
Imports CPTCalc.CalcCammon
Imports NPOI.HSSF.Record.CF
Imports CPTCalc.ExcelClass
Imports System.Net.WebRequestMethods
Imports CPTCalc.SpaceCube
Imports CPTCalc.TCHDrawClass
Imports CPTCalc.FloorClass
Imports CPTCalc.WallBoardClass
Imports CPTCalc.AlreadyPaintClass
Imports CPTCalc.InsertPaintClass
Imports System.Math
Imports CPTCalc.ModelPolygonClass
Imports System.Windows.Controls
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.UI
Imports System.Collections.ObjectModel
Imports ElevationLib
Imports GraphicsMathLib

Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Returns True when nothing of the strip is left to calculate. Returns False with reCalcObjs
    ''' holding the remaining pieces, which is the whole strip when no wall qualifies.
    ''' </summary>
    Private Function HaveWallUnder2(ByVal colCrossWall As Collection,
                                   ByVal girderElem As Element,
                                   ByVal griderAreaObj As GraphicsBlock,
                                   ByVal griderLineObj As GraphicsBlock,
                                   ByVal griderCalcObj As GraphicsBlock,
                                   ByVal girderPly As Integer,
                                   ByRef reCalcObjs() As GraphicsBlock) As Boolean
        ' With no strip there is nothing to calculate, so it returns True and reCalcObjs is left
        ' as the caller passed it.
        If griderCalcObj Is Nothing Then Return True

        Dim pBeg As New PointDouble
        Dim pEnd As New PointDouble
        ' Only pBeg is used, as the side reference when a wall midline is shifted onto the strip.
        griderCalcObj.GetBegEndPoint(pBeg, pEnd)
        Dim blCross As Boolean = False
        '墙中线或轮廓线
        Dim wallMidObj As GraphicsBlock = Nothing
        Dim ExpWallMiObjs() As GraphicsBlock = Nothing '墙中线延长线
        ' An empty or missing collection skips the loop, so the method falls through to the branch
        ' that returns the whole strip.
        If colCrossWall Is Nothing OrElse colCrossWall.Count = 0 Then
            blCross = False
            If colCrossWall Is Nothing Then colCrossWall = New Collection
        End If
        Dim girderHeight As Integer = 0, girderTopGH As Integer = 0
        ' The fourth output, girderTopGH, is compared below with wall elevations in millimetres,
        ' and the fifth, girderHeight, is passed to IsCross.
        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, girderTopGH, girderHeight)
        For Each ele As Element In colCrossWall
            Dim soldis() As Solid = CalcGeometry3D.GetSolids(ele, False, ViewDetailLevel.Fine)
            If soldis Is Nothing OrElse soldis.Length = 0 Then Continue For
            ' The union's bounding box is read in its own coordinates, so the transform origin's Z
            ' is added to reach model elevation.
            Dim boxColl As BoundingBoxXYZ = Intersect.GetUnionSolid(soldis).GetBoundingBox
            ' Revit's internal feet are multiplied by 304.8 to give millimetres, and the Integer
            ' target rounds the result, so 9.8425 ft becomes 3000.
            Dim wallMaxH As Integer = (boxColl.Max.Z + boxColl.Transform.Origin.Z) * 304.8
            Dim wallMinH As Integer = (boxColl.Min.Z + boxColl.Transform.Origin.Z) * 304.8
            ' A wall passes if it overlaps the girder vertically or if its top equals the girder's
            ' top. Both values are integers here, so the tolerance test is exact equality.
            If IsCross(girderHeight, girderTopGH, wallMaxH, wallMinH, 0) OrElse Math.Abs(girderTopGH - wallMaxH) < 0.00001 Then
                wallMidObj = GetWallMidlineObj(ele)
                If wallMidObj Is Nothing Then Continue For
                Dim wallWid As Double = 0
                ' Elements that are not Wall keep width 0, so their band has no thickness.
                If TypeOf ele Is Wall Then
                    wallWid = CType(ele, Wall).Width * 304.8
                End If
                ' Only walls parallel to the girder line can run along the strip, and crossing
                ' walls are ignored here.
                If LayerObjectClass.IsParallelObj(griderLineObj, wallMidObj) Then
                    ' The midline is extended using the other collected walls before the overlap
                    ' test, so a wall that meets its neighbours covers the strip up to them.
                    wallMidObj = GetExtendWallLocation(wallMidObj, ele, colCrossWall)
                    Dim curExtWallArea As GraphicsBlock = GetAreaObj(wallMidObj, wallWid / 2)
                    '第一次判定，判断墙轮廓面包含条带中线，重叠判断必须在前面
                    If ComponentMath.IsSameDirect(griderCalcObj, wallMidObj) AndAlso OverlayClass.IsOverGraphy(curExtWallArea, griderAreaObj) Then
                        blCross = True
                        ' A distance of -1 ends the whole method with True, even if earlier walls
                        ' already produced bands.
                        Dim cpTwodist As Double = GetTowObjDist(griderCalcObj, wallMidObj)
                        If cpTwodist = -1 Then Return True
                        ' The midline is moved by the measured distance toward the strip's start
                        ' point so it lies on the strip's line. The band is then rebuilt around
                        ' the moved line with half the wall width on each side.
                        Dim moveobjA As GraphicsBlock = LayerObjectClass.GetMoveObj(wallMidObj, cpTwodist, pBeg)

                        If Not ExpWallMiObjs Is Nothing Then
                            ' The array grows by one slot each time, and ReDim Preserve keeps the
                            ' bands already collected.
                            ReDim Preserve ExpWallMiObjs(0 To ExpWallMiObjs.Length)
                        Else
                            ReDim ExpWallMiObjs(0 To 0)
                        End If

                        ExpWallMiObjs(UBound(ExpWallMiObjs)) = GetAreaObj(moveobjA, wallWid / 2)
                    End If
                End If
            End If
        Next
        If blCross Then
            If ExpWallMiObjs Is Nothing Then Return True
            ' The working set starts as the whole strip, and each wall band then replaces it with
            ' the pieces that survive that band.
            Dim tmpGriderCalcObjs() As GraphicsBlock = {griderCalcObj}
            For Each movObj As GraphicsBlock In ExpWallMiObjs
                Dim tmpNewObjs() As GraphicsBlock = Nothing
                For Each ori1LineObj As GraphicsBlock In tmpGriderCalcObjs
                    ' A piece fully inside the band or lying on its path is dropped, because it is
                    ' not carried into tmpNewObjs.
                    If LayerObjectClass.IsFullContain(ori1LineObj, movObj) OrElse OverlayClass.IsOnObjPath(movObj, ori1LineObj) Then Continue For
                    Dim overLineObjs() As GraphicsBlock = Nothing
                    ' GetOverNotObj1Line gives the pieces that replace ori1LineObj for this band,
                    ' and a piece that gets none is dropped.
                    OverlayClass.GetOverNotObj1Line(GraphicsMathLib.PubModule.CadObj, ori1LineObj, movObj, overLineObjs)
                    If overLineObjs Is Nothing OrElse overLineObjs.Length = 0 Then Continue For
                    For Each overLineObj As GraphicsBlock In overLineObjs
                        If tmpNewObjs Is Nothing Then
                            ReDim tmpNewObjs(0 To 0)
                        Else
                            ReDim Preserve tmpNewObjs(0 To tmpNewObjs.Length)
                        End If
                        tmpNewObjs(tmpNewObjs.Length - 1) = overLineObj
                    Next
                Next
                ' Once a band leaves no piece, later bands are not tried, and the method returns
                ' True because the strip is fully covered.
                If tmpNewObjs Is Nothing Then
                    tmpGriderCalcObjs = Nothing
                    Exit For
                Else
                    tmpGriderCalcObjs = tmpNewObjs
                End If
            Next
            If tmpGriderCalcObjs Is Nothing Then Return True
            ' reCalcObjs is replaced, not appended to, and is not Nothing at this point, so the
            ' method returns False.
            reCalcObjs = tmpGriderCalcObjs
            If reCalcObjs Is Nothing Then
                Return True
            Else
                Return False
            End If
        Else
            ' With no qualifying wall, the strip is returned whole as the only piece.
            ReDim reCalcObjs(0 To 0)
            reCalcObjs(0) = griderCalcObj
            Return False
        End If
    End Function
    '第三种情况
    Private Function HaveWallUnder3(ByVal colCrossWall As Collection,
                                   ByVal girderElem As Element,
                                   ByVal griderAreaObj As GraphicsBlock,
                                   ByVal griderLineObj As GraphicsBlock,
                                   ByVal griderCalcObj As GraphicsBlock,
                                   ByVal girderPly As Integer,
                                   ByRef reCalcObjs() As GraphicsBlock) As Boolean
        ' Same wall filtering as HaveWallUnder2, but this returns the parts of the strip that lie
        ' on wall bands. It gives True when at least one piece was added to reCalcObjs. New pieces
        ' are appended to whatever array the caller passes, so passing Nothing yields only this
        ' call's results.
        If griderCalcObj Is Nothing Then Return True
        Dim pBeg As New PointDouble
        Dim pEnd As New PointDouble
        griderCalcObj.GetBegEndPoint(pBeg, pEnd)
        Dim blCross As Boolean = False
        '墙中线或轮廓线
        Dim wallMidObj As GraphicsBlock = Nothing
        Dim ExpWallMiObjs() As GraphicsBlock = Nothing '墙中线延长线
        ' An empty collection leaves blCross False, so the method returns False without touching
        ' reCalcObjs.
        If colCrossWall Is Nothing OrElse colCrossWall.Count = 0 Then
            blCross = False
            If colCrossWall Is Nothing Then colCrossWall = New Collection
        End If
        Dim girderHeight As Integer = 0, girderTopGH As Integer = 0
        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, girderTopGH, girderHeight)
        For Each ele As Element In colCrossWall
            Dim soldis() As Solid = CalcGeometry3D.GetSolids(ele, False, ViewDetailLevel.Fine)
            If soldis Is Nothing OrElse soldis.Length = 0 Then Continue For
            Dim boxColl As BoundingBoxXYZ = Intersect.GetUnionSolid(soldis).GetBoundingBox
            Dim wallMaxH As Integer = (boxColl.Max.Z + boxColl.Transform.Origin.Z) * 304.8
            Dim wallMinH As Integer = (boxColl.Min.Z + boxColl.Transform.Origin.Z) * 304.8
            If IsCross(girderHeight, girderTopGH, wallMaxH, wallMinH, 0) OrElse Math.Abs(girderTopGH - wallMaxH) < 0.00001 Then
                wallMidObj = GetWallMidlineObj(ele)
                If wallMidObj Is Nothing Then Continue For
                Dim wallWid As Double = 0
                If TypeOf ele Is Wall Then
                    wallWid = CType(ele, Wall).Width * 304.8
                End If
                If LayerObjectClass.IsParallelObj(griderLineObj, wallMidObj) Then
                    wallMidObj = GetExtendWallLocation(wallMidObj, ele, colCrossWall)
                    Dim curExtWallArea As GraphicsBlock = GetAreaObj(wallMidObj, wallWid / 2)
                    '第一次判定，判断墙轮廓面包含条带中线，重叠判断必须在前面
                    If ComponentMath.IsSameDirect(griderCalcObj, wallMidObj) AndAlso OverlayClass.IsOverGraphy(curExtWallArea, griderAreaObj) Then
                        blCross = True
                        Dim cpTwodist As Double = GetTowObjDist(griderCalcObj, wallMidObj)
                        ' Here -1 returns True while reCalcObjs may still be empty, unlike the
                        ' normal path, which returns True only after adding pieces.
                        If cpTwodist = -1 Then Return True
                        Dim moveobjA As GraphicsBlock = LayerObjectClass.GetMoveObj(wallMidObj, cpTwodist, pBeg)

                        If Not ExpWallMiObjs Is Nothing Then
                            ReDim Preserve ExpWallMiObjs(0 To ExpWallMiObjs.Length)
                        Else
                            ReDim ExpWallMiObjs(0 To 0)
                        End If

                        ExpWallMiObjs(UBound(ExpWallMiObjs)) = GetAreaObj(moveobjA, wallWid / 2)
                    End If
                End If
            End If
        Next
        If blCross Then
            ' blCross is only set just before a band is added or the method returns, so this
            ' branch covers the case where no band was recorded.
            If ExpWallMiObjs Is Nothing Then
                Return False   '只考虑了有墙体的情况，没有考虑没有墙体的情况
            End If
            Dim stPts() As PointDouble = Nothing
            ' The strip's own endpoints open the point list, so the intervals below span the full
            ' strip.
            ReDim stPts(0 To 1)
            griderCalcObj.GetBegEndPoint(stPts(0), stPts(1))
            Dim curOverLObjs() As GraphicsBlock = Nothing
            For Each movObj As GraphicsBlock In ExpWallMiObjs
                Dim curOverLObjs1() As GraphicsBlock = Nothing
                ' GetOverObj1Graphy gives the portions of the strip that overlap this wall band.
                ' Their endpoints become cut points on the strip.
                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, griderCalcObj, movObj, curOverLObjs1)
                If curOverLObjs1 Is Nothing OrElse curOverLObjs1.Length = 0 Then Continue For
                For Each curOverObj As GraphicsBlock In curOverLObjs1
                    If curOverLObjs Is Nothing Then
                        ReDim curOverLObjs(0 To 0)
                    Else
                        ReDim Preserve curOverLObjs(0 To curOverLObjs.Length)
                    End If
                    curOverLObjs(curOverLObjs.Length - 1) = curOverObj
                    '将钉条与墙体中心线重叠的线段添加入点集，去掉原钉条与中墙线重叠的部分
                    Dim pt1 As PointDouble() = New PointDouble(1) {}
                    curOverObj.GetBegEndPoint(pt1(0), pt1(1))
                    ' stPts was allocated above, so this always takes the Preserve branch and adds
                    ' two slots for the overlap's endpoints.
                    If stPts Is Nothing Then
                        ReDim stPts(0 To 1)
                    Else
                        ReDim Preserve stPts(0 To stPts.Length + 1)
                    End If
                    stPts(stPts.Length - 2) = pt1(0)
                    stPts(stPts.Length - 1) = pt1(1)
                Next
            Next
            ' Without any overlap there is no piece of strip lying on a wall, so the result is
            ' False.
            If curOverLObjs Is Nothing Then Return False '没有重叠线段，则不能创建钉条
            ' The points are sorted along the strip. For a strip from 0 to 6000 with one overlap
            ' from 2000 to 3500, the list {0,6000,2000,3500} becomes {0,2000,3500,6000}.
            ComponentMath.OrderLineArc(stPts, griderCalcObj)
            For i As Integer = 0 To stPts.Length - 2
                ' Coincident neighbours, such as an overlap starting at the strip's start, would
                ' give a zero-length interval.
                If ComponentMath.IsSamePoint(stPts(i), stPts(i + 1)) Then Continue For
                Dim blnewInstantObj As Boolean = True
                ' An interval is kept when its start matches an overlap's start or lies inside an
                ' overlap. In the example, only 2000–3500 matches; 0–2000 matches nothing, and
                ' 3500–6000 starts at an overlap's end.
                For k As Integer = 0 To curOverLObjs.Length - 1
                    Dim pt() As PointDouble = New PointDouble(1) {}
                    curOverLObjs(k).GetBegEndPoint(pt(0), pt(1))
                    ' Each overlap's endpoints are ordered the same way as stPts, so pt(0) is its
                    ' start along the strip.
                    ComponentMath.OrderLineArc(pt, griderCalcObj)
                    If ComponentMath.IsSamePoint(stPts(i), pt(0)) Then
                        blnewInstantObj = False
                    ElseIf ComponentMath.IsSamePoint(stPts(i), pt(1)) Then
                        ' Starting at an overlap's end means the interval runs beyond that
                        ' overlap, so the next overlap is checked instead.
                        Continue For
                    ElseIf ComponentMath.IsBreakLine(pt(0), pt(1), stPts(i)) Then
                        blnewInstantObj = False
                    End If
                    If blnewInstantObj = False Then
                        ' A polyline strip yields a straight segment. Any other strip is treated
                        ' as an arc and rebuilt from the centre and radius of its bounding
                        ' rectangle, with the angles of the two cut points.
                        If TypeOf griderCalcObj Is PolyLineBlock Then
                            If reCalcObjs Is Nothing Then ReDim reCalcObjs(0 To 0) Else ReDim Preserve reCalcObjs(0 To reCalcObjs.Length)
                            reCalcObjs(reCalcObjs.Length - 1) = LayerObjectClass.ConstructGraphy(stPts(i), stPts(i + 1))
                        Else
                            If reCalcObjs Is Nothing Then ReDim reCalcObjs(0 To 0) Else ReDim Preserve reCalcObjs(0 To reCalcObjs.Length)
                            Dim bgPosAng As Double = 0.0, edPosAng As Double = 0.0
                            Dim orignPall As PointDouble = ComponentMath.GetOriginPtByMbr(griderCalcObj.DblMbr)
                            Dim rad As Double = ComponentMath.GetRadiusByMbr(griderCalcObj.DblMbr)
                            LayerObjectClass.GetBegEndPtAngle(stPts(i), stPts(i + 1), griderCalcObj, bgPosAng, edPosAng)
                            reCalcObjs(reCalcObjs.Length - 1) = LayerObjectClass.ConstructGraphy(orignPall, rad, bgPosAng, edPosAng)
                        End If
                        ' Only one piece is emitted per interval, even when several overlaps match
                        ' it.
                        Exit For
                    End If
                Next
            Next
            If reCalcObjs Is Nothing Then Return False
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds one griderParam1 for a girder strip and appends it to listGriderParam. No record is
    ''' added when poles cover the strip's whole length or the computed height is negative.
    ''' </summary>
    Private Sub GetGriderParam1(ByVal colCrossPole As Collection,
                                  ByVal colCrossGirder As Collection,
                                  ByVal boardElem As Element,
                                  ByVal girderElem As Element,
                                  ByVal calcAreaObj As GraphicsBlock,
                                  ByVal griderCalcObj As GraphicsBlock,
                                  ByVal toWallPLy As Double,
                                  ByRef listGriderParam As List(Of griderParam1))
        Dim WD As New griderParam1

        Dim dbPoleArea As Double = 0 '夹木料在计算起点处的面积

        Dim crossFacePoles() As GraphicsBlock = Nothing '垂直面夹木料--夹木料覆盖钉条的线段
        Dim girderCalc As GraphicsBlock = griderCalcObj
        Dim girderCalcExt As GraphicsBlock = Nothing '延长
        Dim poleLen As Integer = 0 '第一段夹木料的长度
        ' The extra pole pass needs exactly two side lines. Otherwise only the strip itself is
        ' checked for poles.
        Dim wallSides As Collection = GetWallSideObj(girderElem, False)
        If Not wallSides Is Nothing AndAlso wallSides.Count = 2 Then
            Dim maxDist As Double = 0
            Dim maxObj As GraphicsBlock = Nothing
            For Each obj As GraphicsBlock In wallSides
                ' The side farthest from the strip is chosen. If both distances are 0, maxObj
                ' stays Nothing and there is no extended copy.
                Dim tmpDist = Abs(GetTwoObjDist(griderCalcObj, obj))
                If tmpDist > maxDist Then

                    maxObj = obj
                    maxDist = tmpDist
                End If
            Next
            If Not maxObj Is Nothing Then
                Dim pBeg As New PointDouble, pEnd As PointDouble
                maxObj.GetBegEndPoint(pBeg, pEnd)
                ' A copy of the strip is shifted by that distance toward the far side's start
                ' point, so poles along the opposite face are also found.
                girderCalcExt = LayerObjectClass.GetMoveObj(griderCalcObj, maxDist, pBeg)
            End If
        End If
        Dim girderBottomArea As Double = 0

        ' This fills dbPoleArea and girderBottomArea for the strip at its start.
        CalcModulePoleArea(curEle, girderElem, girderCalc, Nothing, True, False, colCrossPole, dbPoleArea, girderBottomArea)

        If Not girderCalc Is Nothing Then
            '计算靠近墙体的夹木料面积
            poleLen += CalcPoleLen(colCrossPole, girderElem, girderCalc, calcAreaObj, crossFacePoles)
        End If
        ' The lengths from both faces add into one poleLen, and crossFacePoles is shared by both
        ' calls and CalcGriderSubParam.
        If Not girderCalcExt Is Nothing Then
            poleLen += CalcPoleLen(colCrossPole, girderElem, girderCalcExt, calcAreaObj, crossFacePoles)
        End If

        WD.poleArea = dbPoleArea
        WD.BottompoleArea = girderBottomArea

        Dim girHeight As Integer = 0, girTopGh As Integer = 0
        Dim girName As String = girderElem.Name.ToString
        girName = ReplaceName(girName)

        ' girHeight from GetGriderHeight is overwritten in both branches below.
        MemoryProperDataClass.GetGriderHeight(m_doc, girderElem, girHeight, girTopGh, Nothing)

        Dim griderCalcLen As Integer = griderCalcObj.CalcLen
        Dim girderXL As Double = 0
        Dim relaterLen As Integer = 0
        Dim otherGirderlen As Double = 0
        Dim otherGirderArea As Double = 0
        Dim otherGirderY As Double = 0
        ' This gives the related length and the length, offset and area of other girders crossing
        ' the strip, used in the deduction and the formula.
        CalcGriderSubParam(colCrossGirder, griderCalcObj, girderElem, girderXL, relaterLen, otherGirderlen, otherGirderY, otherGirderArea, crossFacePoles)
        Dim XS As Double = GriderClass.GetGirderXS(MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, girderElem),
                                                   girderElem)
        ' Both branches subtract the fourth output of GetQFAbsoluteUDHeight, the girder top in
        ' HaveWallUnder2's naming, from the board bottom elevation. Both also reset girderXL, so
        ' boardPly is always 0.
        If Math.Abs(XS - 1) < 0.00001 Then
            Dim boardBottomGH As Double = 0 '楼板都有条带形面
            Dim girderTopGH As Double = 0
            MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, girderTopGH, boardBottomGH)
            Dim boardTopGH As Double = 0
            Dim boardbottomGH1 As Double = 0
            MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, curEle, boardbottomGH1, boardTopGH)
            girHeight = boardbottomGH1 - girderTopGH
            girderXL = 0
        Else
            Dim boardBottomGH As Double = 0 '楼板都有条带形面
            Dim girderTopGH As Double = 0
            MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, boardBottomGH, girderTopGH)
            Dim boardTopGH As Double = 0
            Dim boardbottomGH1 As Double = 0
            MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, curEle, boardbottomGH1, boardTopGH)
            girHeight = boardbottomGH1 - boardBottomGH
            girderXL = 0
        End If

        ' A strip whose length matches its pole length within 0.1 mm is covered entirely by poles,
        ' so no record is made.
        If Math.Abs(griderCalcLen - poleLen) < 0.1 Then Return
        ' A negative height means the board bottom is below the girder top, and the record is
        ' skipped.
        If girHeight < 0 Then Return
        WD.len = griderCalcLen
        WD.poleLen = poleLen
        WD.bigger = 0
        WD.relater = relaterLen
        WD.height = girHeight
        WD.bottomArea = GetGirderBottomArea(girderElem, griderCalcObj, CurGraphy, colCrossPole, colCrossGirder, 0, WD.girderArea)
        ' The remaining length times the ply gives the area. For a 6000 strip, 1200 of poles, 300
        ' of other girders, an offset of 0 and a ply of 200, it is 4500 × 200 = 900000 mm².
        Dim otherDArea As Double = (griderCalcLen - poleLen - otherGirderlen - otherGirderY) * toWallPLy
        WD.Ply = toWallPLy
        WD.DArea = otherDArea
        WD.griderxs = XS
        WD.boardPly = girderXL
        WD.name = girName
        WD.crossArea = otherGirderArea


        Dim bestHStr As String = ""
        ' Terms are shown in metres (each value divided by 1000). Pole and other-girder terms
        ' appear only when positive, and the otherGirderY term is always shown. A negative poleLen
        ' or otherGirderlen matches no case and leaves the formula empty.
        If poleLen > 0 And otherGirderlen > 0 Then
            bestHStr = "Ω=" & CTDbl(griderCalcLen / 1000) & "-" & CTDbl(poleLen / 1000) & "-" & CTDbl(otherGirderY / 1000) & "-" & CTDbl(otherGirderlen / 1000) & "×" & CTDbl(toWallPLy / 1000)
        ElseIf poleLen > 0 And otherGirderlen = 0 Then
            bestHStr = "Ω=" & CTDbl(griderCalcLen / 1000) & "-" & CTDbl(poleLen / 1000) & "-" & CTDbl(otherGirderY / 1000) & "×" & CTDbl(toWallPLy / 1000)
        ElseIf poleLen = 0 And otherGirderlen > 0 Then
            bestHStr = "Ω=" & CTDbl(griderCalcLen / 1000) & "-" & CTDbl(otherGirderlen / 1000) & "-" & CTDbl(otherGirderY / 1000) & "×" & CTDbl(toWallPLy / 1000)
        ElseIf poleLen = 0 And otherGirderlen = 0 Then
            bestHStr = "Ω=" & CTDbl(griderCalcLen / 1000) & "-" & CTDbl(otherGirderY / 1000) & "×" & CTDbl(toWallPLy / 1000)
        End If
        WD.strFormula = bestHStr
        WD.griderCalcObj = griderCalcObj
        ' The element's integer id links the record back to its girder.
        WD.id = girderElem.Id.IntegerValue

        listGriderParam.Add(WD)
    End Sub


End Class
