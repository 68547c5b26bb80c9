' Works out where walls, poles, girders, boards and stairs touch a pole's calculation region and
' adds up the contact areas. GetLevelLineGraphyWithWallPole overlays one line graphic with each
' crossing wall and pole whose height range meets the pole's. It returns LevelLineGraphy records
' and appends pieces to a flat list in groups of four: graphic, upper height, lower height,
' element id. GetPoleModuleOverGirderAndBoardArea splits the region outline into lines and orders
' the pieces found on each line by elevation. It adds length times overlapping height to the
' matching ByRef totals, then subtracts board pieces from a second ordered set. Heights are
' compared as rounded integers through IsCross.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports ElevationLib.MemoryProperDataClass
Imports CPTCalc.PubModule
Imports CptLib
Imports ComponentLib
Imports CadLib
Imports System.Windows.Forms
Imports CommonLib.CommonClass
Imports ComponentProper
Imports btFy13pd5uf4WC4h18
Imports GraphicsMathLib
Imports Graphics2DLib

Partial Public Class CivilAirDefenseWallClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Builds the level-line pieces for one line graphic: parts of lineGraphy overlaid by crossing
    ''' walls and poles, plus records already held in poleWallGirderLineParam. twallPoleLineParam is
    ''' created when Nothing, so the caller gets a usable collection even when the early exits
    ''' return an empty result. Pieces from ComponentName5.砖墙 and ComponentName5.填充墙 walls, and from
    ''' every kept pole piece, are appended to it four values at a time: graphic, upper height,
    ''' lower height, element id.
    ''' </summary>
    Private Function GetLevelLineGraphyWithWallPole(ByVal poleinfo As PoleCalcInfo, ByVal xs As Double, ByVal lineGraphy As GraphicsBlock,
                                                    ByVal poleWallGirderLineParam As Collection, ByVal colCrossWall As Collection, ByVal colCrossPole As Collection,
                                                    ByVal isCalcEdgeOverlay As Boolean, ByRef twallPoleLineParam As Collection) As Collection
        Dim ret As New Collection
        If twallPoleLineParam Is Nothing Then
            twallPoleLineParam = New Collection
        End If
        ' The early exit needs both crossing lists to be empty; the poleWallGirderLineParam
        ' records are then not copied either.
        If (colCrossWall Is Nothing OrElse colCrossWall.Count = 0) AndAlso (colCrossPole Is Nothing OrElse colCrossPole.Count = 0) Then
            Return ret
        End If

        Dim areaObj = poleinfo.areaObj
        If areaObj Is Nothing Then
            Return ret
        End If
        Dim upHeight As Double = poleinfo.upHeight
        Dim downHeight As Double = poleinfo.downHeight

        Dim compName As String = ""
        Dim ele As Element
        If Not colCrossWall Is Nothing AndAlso colCrossWall.Count <> 0 Then
            For Each ele In colCrossWall
                If TypeOf ele Is Wall Then
                    Dim curV As Double = 1
                    ' Since curV is set to 1 just above, this skips every wall whenever xs is not
                    ' 1. Walls are therefore only processed for an xs of 1, within 0.0001.
                    If Math.Abs(xs - 1) > 0.0001 AndAlso Math.Abs(curV - 1) < 0.0001 Then
                        ' 只进行普通墙部分的布尔，不进行遮罩大样
                        Continue For
                    End If

                    Dim upRes As Integer = 0
                    Dim downRes As Integer = 0
                    Dim wallObj As GraphicsBlock
                    If Math.Abs(curV - 1) < 0.0001 Then
                        Dim xuheight As Double = upRes
                        Dim xdownheight As Double = downRes

                        ' The wall's absolute top and bottom heights are filled through ByRef
                        ' arguments and then rounded to integers with CInt.
                        Call GetWallAbsoluteUDHeight(ele.Document, ele, xuheight, xdownheight)
                        downRes = CInt(xdownheight)
                        upRes = CInt(xuheight)
                    Else
                        Dim wbox = ele.BoundingBox(PubModule.m_doc.GetElement(ele.OwnerViewId))
                        Dim dbltmp = wbox.Max.Z * 304.8
                        Dim dbltmp1 = wbox.Min.Z * 304.8
                        upRes = CInt(dbltmp)
                        downRes = CInt(dbltmp1)
                    End If

                    Dim crossHeight As Integer = 0
                    ' The wall counts only when its height range intersects the pole's
                    ' upHeight..downHeight range; both ranges are rounded to integers first.
                    If IsCross(CInt(upHeight), CInt(downHeight), upRes, downRes, crossHeight) Then
                        compName = ElevationLib.MemoryProperDataClass.GetComponentClassName(ele, PubModule.m_doc, kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))
                        wallObj = GetWallGraphy(ele)
                        If wallObj IsNot Nothing Then
                            Dim tmp() As GraphicsBlock = Nothing
                            ' tmp receives the pieces of lineGraphy overlaid by the wall outline.
                            ' If it stays Nothing, the wall adds nothing.
                            Call GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, wallObj, tmp)

                            If Not tmp Is Nothing Then

                                ' When the pole region overlaps the wall, pieces lying on the
                                ' wall's outline are dropped. With isCalcEdgeOverlay set, such
                                ' pieces are dropped only for ComponentName5.构造柱 and
                                ' ComponentName5.门窗洞口 components; otherwise they are dropped for
                                ' any component. When the region does not overlap the wall, every
                                ' piece is kept.
                                If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaObj, wallObj) Then

                                    For Each blk As GraphicsBlock In tmp
                                        If isCalcEdgeOverlay Then
                                            If (compName = ComponentName5.构造柱 OrElse
                                                compName = ComponentName5.门窗洞口) AndAlso GraphicsMathLib.OverlayClass.IsOnObjPath(wallObj, blk) Then
                                                Continue For
                                            End If
                                        Else
                                            If GraphicsMathLib.OverlayClass.IsOnObjPath(wallObj, blk) Then
                                                Continue For
                                            End If
                                        End If

                                        Dim linedata As New LevelLineGraphy()
                                        linedata.lineGraphy = blk
                                        linedata.upheight = upRes
                                        linedata.downheight = downRes
                                        linedata.elem = ele
                                        ret.Add(linedata)

                                        ' Only brick and infill walls go into the four-value list;
                                        ' other wall types appear in the returned records alone.
                                        If compName = ComponentName5.砖墙 OrElse compName = ComponentName5.填充墙 Then
                                            twallPoleLineParam.Add(blk)
                                            twallPoleLineParam.Add(upRes)
                                            twallPoleLineParam.Add(downRes)
                                            twallPoleLineParam.Add(ele.Id.IntegerValue)
                                        End If
                                    Next
                                Else
                                    For Each blk As GraphicsBlock In tmp

                                        Dim linedata As New LevelLineGraphy()
                                        linedata.lineGraphy = blk
                                        linedata.upheight = upRes
                                        linedata.downheight = downRes
                                        linedata.elem = ele
                                        ret.Add(linedata)

                                        If compName = ComponentName5.砖墙 OrElse compName = ComponentName5.填充墙 Then
                                            twallPoleLineParam.Add(blk)
                                            twallPoleLineParam.Add(upRes)
                                            twallPoleLineParam.Add(downRes)
                                            twallPoleLineParam.Add(ele.Id.IntegerValue)
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If

        If Not colCrossPole Is Nothing AndAlso colCrossPole.Count <> 0 Then
            ' Poles need no name or overlap-region test. Each crossing pole's area graphic from
            ' GetComponentAreaGraphy is overlaid with the line, and every piece is both returned
            ' and appended to twallPoleLineParam.
            For Each ele In colCrossPole
                Dim idownheight As Integer = 0
                Dim iupheight As Integer = 0
                Dim dtmp As Double = idownheight
                Dim dtmp1 As Double = iupheight
                Call GetPoleAbsoluteUDHeight(m_doc, ele, dtmp, dtmp1)
                iupheight = CInt(dtmp1)
                idownheight = CInt(dtmp)

                Dim crossHeight As Integer = 0
                ' The heights are passed to IsCross and stored in the opposite order from the wall
                ' branch, following the ByRef order of GetPoleAbsoluteUDHeight.
                If IsCross(CInt(upHeight), CInt(downHeight), idownheight, iupheight, crossHeight) Then
                    Dim cGraphy As GraphicsBlock = Nothing
                    ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, ele, cGraphy)
                    If cGraphy IsNot Nothing Then
                        Dim tmp() As GraphicsBlock = Nothing
                        Call GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, cGraphy, tmp)

                        If Not tmp Is Nothing Then
                            For Each blk As GraphicsBlock In tmp
                                Dim linedata As New LevelLineGraphy()
                                linedata.lineGraphy = blk
                                linedata.upheight = idownheight
                                linedata.downheight = iupheight
                                linedata.elem = ele
                                ret.Add(linedata)
                                twallPoleLineParam.Add(blk)
                                twallPoleLineParam.Add(idownheight)
                                twallPoleLineParam.Add(iupheight)
                                twallPoleLineParam.Add(ele.Id.IntegerValue)
                            Next
                        End If
                    End If
                End If
            Next
        End If

        ' Reads poleWallGirderLineParam in the same four-value layout that twallPoleLineParam is
        ' written in. Its count must be a multiple of four, or i + 3 runs past the end. For
        ' example, a count of 8 gives i = 1 and i = 5.
        If Not poleWallGirderLineParam Is Nothing AndAlso poleWallGirderLineParam.Count > 0 Then
            Dim i As Integer, n As Integer = poleWallGirderLineParam.Count
            For i = 1 To n Step 4
                ' A group is skipped when its graphic is Nothing or its id is DBNull or 0, because
                ' the id is needed to look the element up below.
                If poleWallGirderLineParam(i) IsNot Nothing AndAlso Not IsDBNull(poleWallGirderLineParam(i + 3)) AndAlso poleWallGirderLineParam(i + 3) <> 0 Then
                    Dim linedata As New LevelLineGraphy()
                    linedata.lineGraphy = poleWallGirderLineParam(i)
                    linedata.upheight = CDbl(poleWallGirderLineParam(i + 1))
                    linedata.downheight = CDbl(poleWallGirderLineParam(i + 2))
                    linedata.elem = m_doc.GetElement(New ElementId(CInt(poleWallGirderLineParam(i + 3))))
                    ret.Add(linedata)
                End If
            Next
        End If


        Return ret
    End Function

    ''' <summary>
    ''' Accumulates contact areas between the pole region and girders, boards, stairs and the items
    ''' in colLJYParam. It works one outline line at a time and adds overlap length times
    ''' overlapping height to the ByRef totals, which are added to rather than reset. Ids of counted
    ''' elements go into col3DCheckId, which must already exist because it is never created here.
    ''' </summary>
    Private Sub GetPoleModuleOverGirderAndBoardArea(ByVal poleinfo As PoleCalcInfo, ByVal mbGirderCondition As Double, ByVal colCrossFloor As Collection,
                                                    ByVal colCrossGirder As Collection, ByVal colCrossRFQGirder As Collection, ByVal colCrossStairs As Collection,
                                                    ByVal isCalcBoardEdgeOverlay As Boolean, ByVal isCalcGirderEdgeOverlay As Boolean, ByVal isUltra As Boolean,
                                                    ByVal ultraCondition As Double, ByVal wallLineParam As Collection, ByVal colLJYParam As Collection,
                                                    ByRef wallGirderBoardLineParam As Collection, ByRef boardArea As Double, ByRef girderArea As Double,
                                                    ByRef stairsArea As Double, ByRef jclArea As Double, ByRef ljyArea As Double, ByRef col3DCheckId As Collection)
        ' Returns without touching any output when every candidate list is empty or Nothing.
        If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) AndAlso
           (colCrossStairs Is Nothing OrElse colCrossStairs.Count = 0) AndAlso (colLJYParam Is Nothing OrElse colLJYParam.Count = 0) AndAlso
           (colCrossRFQGirder Is Nothing OrElse colCrossRFQGirder.Count = 0) Then
            Exit Sub
        End If

        Dim upHeight As Integer = CInt(poleinfo.upHeight)
        Dim downHeight As Integer = CInt(poleinfo.downHeight)
        ' In ultra mode only the part of the pole above downHeight + ultraCondition is measured.
        ' For example, upHeight 3000, downHeight 0 and ultraCondition 2000 give a measured band of
        ' 2000..3000. An ultraCondition of 3600 leaves no band, so the method returns.
        If isUltra Then
            If upHeight <= downHeight + ultraCondition Then
                Exit Sub
            End If
            downHeight = CInt(downHeight + ultraCondition)
        End If

        If wallGirderBoardLineParam Is Nothing Then
            wallGirderBoardLineParam = New Collection
        End If

        Dim areaObj As GraphicsBlock = poleinfo.areaObj
        If areaObj Is Nothing Then
            Exit Sub
        End If

        ' Outline lines are handled independently, so a piece is measured once for each outline
        ' line it lies on.
        Dim colLines As Collection = TransAreaobjToLineObj(areaObj)
        If colLines Is Nothing OrElse colLines.Count = 0 Then
            Exit Sub
        End If

        ' The collections are keyed by their own values, so adding the same name twice would
        ' throw. They tell GetOrderObjParamWithoutRepeat which names to treat as walls and as
        ' other components in the board pass.
        Dim wallNames As New Collection
        wallNames.Add(ComponentName5.砖墙, ComponentName5.砖墙)
        wallNames.Add(ComponentName5.填充墙, ComponentName5.填充墙)

        Dim otherNames As New Collection
        otherNames.Add(kgbOBx7BanbFa22Hp9.ol99ukmDA(3206), kgbOBx7BanbFa22Hp9.ol99ukmDA(3206))
        otherNames.Add(kgbOBx7BanbFa22Hp9.ol99ukmDA(6780), kgbOBx7BanbFa22Hp9.ol99ukmDA(6780))
        otherNames.Add(kgbOBx7BanbFa22Hp9.ol99ukmDA(6788), kgbOBx7BanbFa22Hp9.ol99ukmDA(6788))
        otherNames.Add(kgbOBx7BanbFa22Hp9.ol99ukmDA(6798), kgbOBx7BanbFa22Hp9.ol99ukmDA(6798))
        otherNames.Add(kgbOBx7BanbFa22Hp9.ol99ukmDA(6806), kgbOBx7BanbFa22Hp9.ol99ukmDA(6806))

        Dim ignoreNames As New Collection
        ignoreNames.Add(kgbOBx7BanbFa22Hp9.ol99ukmDA(3796))

        Dim lineIndex As Integer = 0
        For Each lineObj As GraphicsBlock In colLines
            lineIndex += 1
            Dim colBoardLines As Collection = Nothing
            ' colBoardLines starts as Nothing and is read after this call to drive the board
            ' subtraction below. wallGirderBoardLineParam is passed on so the callee can use or
            ' extend it.
            Dim colLevelLines As Collection = GetLevelLineGraphyWithGirderAndBoard(poleinfo, 1, mbGirderCondition, lineObj, wallLineParam, Nothing, colLJYParam,
                                                                                  colCrossFloor, colCrossGirder, colCrossRFQGirder, colCrossStairs,
                                                                                  isCalcBoardEdgeOverlay, isCalcGirderEdgeOverlay, wallGirderBoardLineParam, colBoardLines)
            ' Pieces are grouped by elevation, and each group is reduced to non-repeating
            ' OverObjClass entries along lineObj before it is measured.
            Dim colOrdered As Collection = OrderAreaGraphysByElevation1(colLevelLines)
            Dim colBoardOrdered As Collection
            If colOrdered IsNot Nothing Then
                For Each colLevel As Collection In colOrdered
                    If colLevel.Count <> 0 Then
                        Dim colParam As Collection = Nothing
                        GetOrderObjParamWithoutRepeat(lineObj, colLevel, colParam)
                        If colParam IsNot Nothing AndAlso colParam.Count > 0 Then
                            For j As Integer = 1 To colParam.Count
                                Dim overObj As CptLib.OverObjClass = CType(colParam(j), CptLib.OverObjClass)
                                If overObj.id <> 0 Then
                                    Dim crossHeight As Integer = 0
                                    If IsCross(upHeight, downHeight, overObj.upHeight, overObj.downHeight, crossHeight) Then
                                        ' priority picks the total: 2 adds to boardArea, 3 to
                                        ' girderArea, 5 to ljyArea and 4 to stairsArea. Any other
                                        ' priority adds to no total, but its id is still recorded.
                                        ' For example, a 600-long piece with a 300 overlap adds
                                        ' 180000.
                                        If overObj.priority = 2 Then
                                            boardArea = boardArea + overObj.obj.CalcLen() * crossHeight
                                        ElseIf overObj.priority = 3 Then
                                            girderArea = girderArea + overObj.obj.CalcLen() * crossHeight
                                        ElseIf overObj.priority = 5 Then
                                            ljyArea = ljyArea + overObj.obj.CalcLen() * crossHeight
                                        ElseIf overObj.priority = 4 Then
                                            stairsArea = stairsArea + overObj.obj.CalcLen() * crossHeight
                                        End If
                                        ' The VB Collection is keyed by the id text, and a
                                        ' duplicate key would throw, so each element id is stored
                                        ' once.
                                        If Not col3DCheckId.Contains(overObj.id.ToString()) Then
                                            col3DCheckId.Add(overObj.id, overObj.id.ToString())
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
            End If

            ' This second pass only subtracts: entries with priority 2 that cross the measured
            ' band have their length times height removed from boardArea.
            colBoardOrdered = OrderAreaGraphysByElevation1(colBoardLines)
            If colBoardOrdered IsNot Nothing AndAlso colBoardOrdered.Count > 0 Then
                For Each colLevel As Collection In colBoardOrdered
                    If colLevel.Count <> 0 Then
                        Dim colParam As Collection = Nothing
                        GetOrderObjParamWithoutRepeat(lineObj, wallNames, otherNames, colLevel, colParam)
                        If colParam IsNot Nothing AndAlso colParam.Count > 0 Then
                            For k As Integer = 1 To colParam.Count
                                Dim overObj As CptLib.OverObjClass = CType(colParam(k), CptLib.OverObjClass)
                                If overObj.id <> 0 AndAlso overObj.priority = 2 Then
                                    Dim crossHeight As Integer = 0
                                    If IsCross(upHeight, downHeight, overObj.upHeight, overObj.downHeight, crossHeight) Then
                                        ' A board piece spanning more than 1000 vertically uses
                                        ' the board's thickness from GetBoardPlyByType instead of
                                        ' the overlap. For example, a piece from 2800 to 4000
                                        ' spans 1200, so its thickness is used.
                                        If Math.Abs(overObj.upHeight - overObj.downHeight) > 1000 Then
                                            crossHeight = CInt(GetBoardPlyByType(PubModule.m_doc, PubModule.m_doc.GetElement(New ElementId(overObj.id))))
                                        End If
                                        boardArea = boardArea - overObj.obj.CalcLen() * crossHeight
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
            End If
        Next
    End Sub
End Class
