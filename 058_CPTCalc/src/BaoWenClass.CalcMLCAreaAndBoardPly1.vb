' Computes two quantities for a wall decoration whose vertical band comes from the class fields
' lineDecoUpheight and lineDecoDownheight. CalcMLCArea projects crossing door, window, opening and
' wall outlines onto the decoration face in 2D, clips them to the face outline and sums the
' overlap areas. GetBoardPly1 clips the outlines of crossing boards, their holes and poles against
' a reference line, then turns them into a length-weighted value. Both methods test every
' candidate against the band with IsCross and record the ids they count in the collections of
' QM3DCheckIdClass. ReturnDoorFormula and GetHoleObj are helpers that turn geometry or parameter
' groups into formula text or graphics blocks.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Math
Imports CadLib.CadCore
Imports ElevationLib.MemoryProperDataClass
Imports GraphicsMathLib.OverlayClass
Imports GraphicsMathLib.PubModule
Imports Graphics2DLib

Partial Public Class BaoWenClass
    Inherits BaoWenDecorateBase

    '线装饰上边起始高度
    '线装饰下边起始高度


    '计算MLC实体面积
    Private Function CalcMLCArea(ByVal colCrossMCD As Collection,
                                 ByVal crossObj As CadLib.GraphicsBlock,
                                 ByVal decorate As Element,
                                 ByVal wall As Element,
                                 ByRef mlcAreaFormula As String,
                                 ByRef QM3DCheckIdClass As QM3DCheckIdClass) As Double
        ' Returns the summed overlap area of the qualifying crossing elements, and through
        ' mlcAreaFormula one scaled term for each contributing element, separated by semicolons.
        ' The formula is cleared first so a caller's old text never carries over, and an empty or
        ' Nothing colCrossMCD yields 0 with an empty formula.
        mlcAreaFormula = ""

        If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then
            Return 0
        End If

        Dim wallMlcArea As Double = 0.0#

        Dim decorateUpHeight As Integer = 0
        Dim decoratedownHeight As Integer = 0

        ' The band fields must be set before this call, because every crossing element is tested
        ' against them.
        decorateUpHeight = lineDecoUpheight
        decoratedownHeight = lineDecoDownheight

        ' The decoration's side face and its local frame (line1, line2, width, height, tempStr)
        ' are computed once. Every Transform3DTo2DGraphy call below reuses this frame, so the face
        ' outline and each element's loops fall in one 2D system.
        Dim wallFace As Autodesk.Revit.DB.Face = CalcGeometry3D.GetWallSideFace(decorate)
        Dim line1 As Line = Nothing
        Dim line2 As Line = Nothing
        Dim linewidth As Double = 0.0#
        Dim lineHeight As Double = 0.0#
        Dim tempStr As String = ""
        CalcGeometry3D.GetRelativeCoordinate(wallFace, line1, line2, linewidth, lineHeight, tempStr)

        Dim borderCrossObj As CadLib.GraphicsBlock
        ' borderCrossObj is the face outline in that 2D system. Each element's projected region is
        ' clipped against it, so only the part lying on the decorated face counts.
        borderCrossObj = CalcGeometry3D.Transform3DTo2DGraphy(wallFace, line1, line2, tempStr, lineHeight, linewidth)

        For p As Integer = 1 To colCrossMCD.Count
            Dim crossElem As Element = colCrossMCD(p)

            Dim crossElemHost As Element = Nothing
            ' Family instances and openings are measured only when they have a host. A wall is
            ' measured on its own, so any other element without a host is skipped.
            If TypeOf crossElem Is FamilyInstance Then
                crossElemHost = CType(crossElem, FamilyInstance).Host
            ElseIf TypeOf crossElem Is Opening Then
                crossElemHost = CType(crossElem, Opening).Host
            End If

            If crossElemHost Is Nothing AndAlso Not TypeOf crossElem Is Wall Then
                Continue For
            End If

            ' Only elements classed "MCD" contribute; any other class, including an empty one, is
            ' skipped.
            Dim componentClassName As String = GetComponentClassName(crossElem, m_doc, "MCD")
            If componentClassName <> "MCD" Then
                Continue For
            End If

            Dim upHeight As Integer = 0
            Dim downHeight As Integer = 0
            Dim check As Integer = 0

            ' Elements whose real up and down heights do not cross the decoration band add
            ' nothing.
            Call GetMCDRealUDHeight(m_doc, crossElem, upHeight, downHeight)
            If IsCross(decorateUpHeight, decoratedownHeight, upHeight, downHeight, check) = False Then
                Continue For
            End If

            If TypeOf crossElem Is Wall Then
                Call Graphics2D.GetLocationGraphy(m_doc, m_app, crossElem)
            ElseIf TypeOf (crossElem) Is Opening Then
                Call BaseGraphy.ConstructHoleLocation(m_doc, CType(crossElem, Opening))
            Else
                Call BaseGraphy.ConstructDoorWindowLocation(m_doc, crossElem)
            End If

            Dim collWinLine As Collection = Nothing
            ' An opening hosted in a real Wall gets its boundary from GetOpeningBoundary using
            ' that wall's thickness. Every other case reads the element's lines and arcs with
            ' GetAppointLineArc.
            If TypeOf crossElem Is Autodesk.Revit.DB.Opening Then
                If TypeOf wall Is Autodesk.Revit.DB.Wall Then
                    collWinLine = CalcGeometry3D.GetOpeningBoundary(crossElem, CType(wall, Autodesk.Revit.DB.Wall).Width)
                Else
                    collWinLine = CalcGeometry3D.GetAppointLineArc(m_app, crossElem, True)
                End If
            Else
                collWinLine = CalcGeometry3D.GetAppointLineArc(m_app, crossElem, True)
            End If

            '获得构件的能够闭合的曲线集合
            CalcGeometry3D.FilterLineArc(collWinLine, wall)
            ' The curves are first filtered against the wall, and only those that close into a
            ' loop are kept; they become a single CurveArray in array3DItem.
            Dim collWinLineCanCloseCurve As Collection = CalcGeometry3D.GetDoorWindowCloseCurve(collWinLine)
            Dim array3DItem As Autodesk.Revit.DB.CurveArrArray = New Autodesk.Revit.DB.CurveArrArray()
            ' When no curves remain, a curtain wall still contributes through its curtain cells,
            ' with each cell's loops becoming separate entries of array3DItem. Cells whose loops
            ' cannot be read are skipped silently, and other elements with no curves leave
            ' array3DItem empty.
            If collWinLine Is Nothing OrElse collWinLine.Count = 0 Then
                If TypeOf crossElem Is Wall AndAlso CType(m_doc.GetElement(crossElem.GetTypeId()), WallType).Kind = WallKind.Curtain Then
                    Dim cellList As List(Of CurtainCell) = CType(crossElem, Wall).CurtainGrid.GetCurtainCells()
                    If cellList IsNot Nothing AndAlso cellList.Count > 0 Then
                        For Each cell In cellList
                            Try
                                For Each curArr As CurveArray In cell.CurveLoops
                                    array3DItem.Append(curArr)
                                Next
                            Catch ex As Exception

                            End Try
                        Next
                    End If
                End If
            Else
                If collWinLineCanCloseCurve IsNot Nothing AndAlso collWinLineCanCloseCurve.Count > 0 Then
                    Dim curArr As CurveArray = New CurveArray()

                    For Each curve As Curve In collWinLineCanCloseCurve
                        curArr.Append(curve)
                    Next

                    array3DItem.Append(curArr)
                End If
            End If
            Dim cutRegionObj As CadLib.GraphicsBlock() = Nothing
            ' A decoration located on a straight line takes the per-loop path below and then moves
            ' to the next element. Any other decoration falls through to the bulk projection after
            ' this block.
            If TypeOf (decorate.Location) Is LocationCurve Then
                If TypeOf CType(decorate.Location, LocationCurve).Curve Is Line Then
                    Dim wallDecorateArea As Double = 0.0#   '墙装饰面积
                    For Each curArr As CurveArray In array3DItem
                        ' Each loop may lie off the face on either side. It is shifted by its
                        ' first point's distance along the face normal taken at (0.5, 0.5), in
                        ' both directions.
                        Dim offsetNormalLen As Double = CalcPointToFaceDistance(curArr(0).GetEndPoint(0), wallFace)
                        Dim offsetVector As XYZ = wallFace.ComputeNormal(New UV(0.5, 0.5)) * offsetNormalLen
                        Dim offsetVectorNegate As XYZ = offsetVector.Negate()
                        Dim trans As Transform = Transform.CreateTranslation(offsetVector)
                        Dim transNegate As Transform = Transform.CreateTranslation(offsetVectorNegate)
                        Dim array3DForward As CurveArray = New CurveArray()
                        Dim array3DNegate As CurveArray = New CurveArray()
                        For Each curve As Curve In curArr
                            array3DForward.Append(curve.CreateTransformed(trans))
                            array3DNegate.Append(curve.CreateTransformed(transNegate))
                        Next

                        Dim decorateCrossObject As CadLib.GraphicsBlock = Nothing
                        '判断洞口是否属于同一方向
                        If CalcPointToFaceDistance(array3DForward(0).GetEndPoint(0), wallFace) < PRECISION Then
                            decorateCrossObject = CalcGeometry3D.Transform3DTo2DGraphy(array3DForward, line1, line2, tempStr, lineHeight, linewidth)
                        Else
                            decorateCrossObject = CalcGeometry3D.Transform3DTo2DGraphy(array3DNegate, line1, line2, tempStr, lineHeight, linewidth)
                        End If

                        If decorateCrossObject IsNot Nothing Then
                            ' The projected loop is clipped by the face outline and every
                            ' resulting piece's area is added. cutRegionObj is declared once per
                            ' element and reused across its loops.
                            Call CadObj.GetOverGraphy(borderCrossObj, decorateCrossObject, cutRegionObj)

                            If cutRegionObj IsNot Nothing Then
                                For Each itemObj As CadLib.GraphicsBlock In cutRegionObj
                                    wallDecorateArea += itemObj.CalcArea
                                Next
                            End If
                        End If
                    Next
                    If wallDecorateArea > 0.0# Then
                        ' The formula term is the area divided by 1000 twice: an overlap of
                        ' 1,500,000 is written as CTDbl(1.5) followed by ";", while the unscaled
                        ' area goes into the total.
                        mlcAreaFormula += CTDbl(wallDecorateArea / 1000.0# / 1000.0#) + ";"
                        wallMlcArea += wallDecorateArea

                        ' The id is added to colMCD only once, keyed by its string form, so an
                        ' element that crosses again is not added a second time; Add with an
                        ' existing key would throw.
                        If Not QM3DCheckIdClass.colMCD.Contains(crossElem.Id.IntegerValue.ToString()) Then
                            QM3DCheckIdClass.colMCD.Add(crossElem.Id.IntegerValue, crossElem.Id.IntegerValue.ToString())
                        End If
                    End If

                    Continue For
                End If
            End If

            ' For decorations not located on a straight line, all loops are projected together
            ' into a list of 2D blocks. Each block is clipped against the face outline, and null
            ' blocks or empty clips are skipped.
            Dim MirrorbayuanCurArrList As List(Of CadLib.GraphicsBlock) = CalcGeometry3D.Transform3DTo2DGraphy(array3DItem, line1, line2, tempStr, lineHeight, linewidth)
            If MirrorbayuanCurArrList Is Nothing OrElse MirrorbayuanCurArrList.Count = 0 Then
                Continue For
            End If

            Dim area As Double = 0
            '为了求面积
            For Each item In MirrorbayuanCurArrList
                If item Is Nothing Then
                    Continue For
                End If
                Call CadObj.GetOverGraphy(borderCrossObj, item, cutRegionObj)
                If cutRegionObj Is Nothing Then
                    Continue For
                End If
                For Each itemObj In cutRegionObj
                    area += itemObj.CalcArea
                Next
            Next

            ' The result is recorded the same way as on the straight-line path: a scaled formula
            ' term, the raw area added to the total and a single colMCD entry.
            If area > 0.0# Then
                mlcAreaFormula += CTDbl(area / 1000.0# / 1000.0#) + ";"
                wallMlcArea += area

                If Not QM3DCheckIdClass.colMCD.Contains(crossElem.Id.IntegerValue.ToString()) Then
                    QM3DCheckIdClass.colMCD.Add(crossElem.Id.IntegerValue, crossElem.Id.IntegerValue.ToString())
                End If
            End If

        Next

        ' Drops the trailing separator, so "1.5;0.8;" becomes "1.5;0.8".
        If mlcAreaFormula.Length > 0 Then
            mlcAreaFormula = mlcAreaFormula.Substring(0, mlcAreaFormula.Length - 1)
        Else
            mlcAreaFormula = String.Empty
        End If

        Return wallMlcArea
    End Function

    '计算一道扣减后的面积
    Private Function GetBoardPly1(ByVal wall As Element,
                                 ByVal colCrossFloor As Collection,
                                 ByVal colCrossPole As Collection,
                                 ByVal isCalcEdgeOverlay As Boolean,
                                 ByVal decorateWallOverLineObj As CadLib.GraphicsBlock,
                                 ByRef QM3DCheckIdClass As QM3DCheckIdClass) As Double
        ' Computes the sum of crossing length × wall width × check for boards in the band, minus
        ' the same for their holes, divided by wallWidth × (reference length − pole length). Since
        ' wallWidth cancels, a 2000 overlap with check 300 on a 4000 line with no poles and width
        ' 200 gives 2000×200×300/(200×4000) = 150. No floors gives 0.
        If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
            Return 0
        End If

        ' Both collections hold flat groups of four entries per piece (graphic, up height, down
        ' height, element id), and the stepped loops below read them in that layout.
        Dim allLineObjCol As Collection = New Collection
        Dim colBoardCutFramePly11 As Collection = New Collection

        '墙中图形
        Dim wallecorateobj As CadLib.GraphicsBlock = Nothing
        '墙实体
        Dim wallShape As CadLib.GraphicsBlock = Nothing

        Dim decorateUpHeight As Integer = 0
        Dim decoratedownHeight As Integer = 0

        decorateUpHeight = lineDecoUpheight
        decoratedownHeight = lineDecoDownheight

        ' Revit widths are in feet, so multiplying by 304.8 gives millimetres, truncated to
        ' Integer. The wall argument must be an actual Wall, or CType throws.
        Dim wallWidth As Integer = CInt(CType(wall, Autodesk.Revit.DB.Wall).Width * 304.8)
        ' The wall midline is the default reference line; a supplied decorateWallOverLineObj
        ' replaces it for clipping and for the final length.
        wallecorateobj = GetWallMidlineObj(wall)

        wallShape = GetWallGraphy(wall)

        '处理与梁板相交的洞口
        For Each crossElem As Element In colCrossFloor
            Dim upHeight As Integer = 0
            Dim downHeight As Integer = 0
            Call GetBoardAbsoluteUDHeight(m_doc, crossElem, upHeight, downHeight)
            Dim check As Integer = 0

            ' Boards whose absolute heights miss the band are skipped. The check value is
            ' recomputed later from the stored heights.
            If Not IsCross(decorateUpHeight, decoratedownHeight, upHeight, downHeight, check) Then
                Continue For
            End If
            Dim crossobj As CadLib.GraphicsBlock = GetBoardBottomAreaObj(crossElem)
            If crossobj Is Nothing Then
                Continue For
            End If

            Dim overlayregionobj As CadLib.GraphicsBlock() = Nothing

            If decorateWallOverLineObj IsNot Nothing Then
                ' Overlapping the reference line with the board's bottom area gives the line
                ' pieces the board covers.
                Call CadObj.GetOverObj1Graphy(decorateWallOverLineObj, crossobj, overlayregionobj)
            Else
                Call CadObj.GetOverObj1Graphy(wallecorateobj, crossobj, overlayregionobj)
            End If

            If overlayregionobj Is Nothing Then
                Continue For
            End If

            ' Every overlap piece is stored, with one exception: during an edge-overlay
            ' calculation on a board that overlaps the wall shape, pieces lying on the board
            ' outline's path are left out.
            If wallShape Is Nothing Then
                For Each item As CadLib.GraphicsBlock In overlayregionobj
                    allLineObjCol.Add(item)
                    allLineObjCol.Add(upHeight)
                    allLineObjCol.Add(downHeight)
                    allLineObjCol.Add(crossElem.Id.IntegerValue)
                Next
            Else
                If IsOverGraphy1(wallShape, crossobj) = True Then  '如果梁板与墙相交
                    '如果是计算封边面积
                    If isCalcEdgeOverlay Then
                        For Each item As CadLib.GraphicsBlock In overlayregionobj
                            If IsOnObjPath(crossobj, item) Then  '如果梁板在墙面上,跳过
                                Continue For
                            End If
                            allLineObjCol.Add(item)
                            allLineObjCol.Add(upHeight)
                            allLineObjCol.Add(downHeight)
                            allLineObjCol.Add(crossElem.Id.IntegerValue)
                        Next
                    Else
                        For Each item As CadLib.GraphicsBlock In overlayregionobj
                            allLineObjCol.Add(item)
                            allLineObjCol.Add(upHeight)
                            allLineObjCol.Add(downHeight)
                            allLineObjCol.Add(crossElem.Id.IntegerValue)
                        Next
                    End If

                Else
                    For Each item As CadLib.GraphicsBlock In overlayregionobj
                        allLineObjCol.Add(item)
                        allLineObjCol.Add(upHeight)
                        allLineObjCol.Add(downHeight)
                        allLineObjCol.Add(crossElem.Id.IntegerValue)
                    Next
                End If
            End If


            '计算与梁板相交的墙身肌底面积的扣减值
            Dim LtmpObjSect As Collection = GetHoleObj(m_doc, m_app, crossElem)
            ' The board's hole outlines are clipped the same way into colBoardCutFramePly11. They
            ' are tagged with the board's own heights and id so their lengths can be subtracted
            ' later.
            If LtmpObjSect IsNot Nothing AndAlso LtmpObjSect.Count > 0 Then
                For Each itemObj As CadLib.GraphicsBlock In LtmpObjSect
                    Dim cutobjs As CadLib.GraphicsBlock() = Nothing
                    If decorateWallOverLineObj IsNot Nothing Then
                        Call CadObj.GetOverObj1Graphy(decorateWallOverLineObj, itemObj, cutobjs)
                    Else
                        Call CadObj.GetOverObj1Graphy(wallecorateobj, itemObj, cutobjs)
                    End If
                    If Not cutobjs Is Nothing Then
                        For Each cutobj In cutobjs
                            colBoardCutFramePly11.Add(cutobj)
                            colBoardCutFramePly11.Add(upHeight)
                            colBoardCutFramePly11.Add(downHeight)
                            colBoardCutFramePly11.Add(crossElem.Id.IntegerValue)
                        Next
                    End If
                Next
            End If
        Next

        '处理与梁板相交的立杆框
        Dim colPoleLenSum As Double = 0.0#
        If colCrossPole IsNot Nothing AndAlso colCrossPole.Count > 0 Then
            For Each crossElem As Element In colCrossPole
                Dim upHeight As Integer = 0
                Dim downHeight As Integer = 0
                Call GetPoleAbsoluteUDHeight(m_doc, crossElem, upHeight, downHeight)

                Dim check As Integer = 0

                ' A pole is kept only when it crosses the band and |up − down − check| < 10. For
                ' example, up 3000, down 0 and check 3000 gives 0 and is kept, while check 2500
                ' gives 500 and the pole is skipped.
                If IsCross(decorateUpHeight, decoratedownHeight, upHeight, downHeight, check) = False Then
                    Continue For
                ElseIf Math.Abs((upHeight - downHeight - check)) >= 10 Then
                    Continue For
                End If
                Dim crossGraphicsBlk As CadLib.GraphicsBlock = Nothing
                ' A pole also needs an area graphic with positive area before it is clipped.
                If GetComponentAreaGraphy(m_doc, m_app, crossElem, crossGraphicsBlk) = True Then
                    If crossGraphicsBlk Is Nothing OrElse crossGraphicsBlk.CalcArea <= 0.0# Then
                        Continue For
                    End If
                    Dim cutRegionObj As CadLib.GraphicsBlock() = Nothing
                    If decorateWallOverLineObj IsNot Nothing Then
                        Call CadObj.GetOverObj1Graphy(decorateWallOverLineObj, crossGraphicsBlk, cutRegionObj)
                    Else
                        Call CadObj.GetOverObj1Graphy(wallecorateobj, crossGraphicsBlk, cutRegionObj)
                    End If

                    If cutRegionObj IsNot Nothing Then
                        For Each itemObj As CadLib.GraphicsBlock In cutRegionObj
                            ' Each clipped pole piece's length is added to colPoleLenSum, which is
                            ' taken off the denominator, and the piece is also stored among the
                            ' board pieces.
                            colPoleLenSum += itemObj.CalcLen
                            allLineObjCol.Add(itemObj)
                            allLineObjCol.Add(CInt(upHeight))
                            allLineObjCol.Add(CInt(downHeight))
                            allLineObjCol.Add(CInt(crossElem.Id.IntegerValue))
                        Next
                    End If
                End If
            Next
        End If

        Dim orderColl As Collection = Nothing

        If decorateWallOverLineObj IsNot Nothing Then
            ' The groups are passed through GetOrderObjParam with the same reference line, and the
            ' resulting orderColl keeps the four-entry layout used by the sum below.
            GetOrderObjParam(decorateWallOverLineObj, allLineObjCol, orderColl)
        Else
            GetOrderObjParam(wallecorateobj, allLineObjCol, orderColl)
        End If

        '如果没有计算长度或者没有开洞信息，返回0
        If orderColl Is Nothing OrElse orderColl.Count = 0 Then
            ' When nothing is left to measure, the method returns 0 before any division.
            Return 0.0
        End If

        Dim tempSumArea As Double = 0.0#

        '开始计算第一道板的面积
        If Not (orderColl Is Nothing) AndAlso orderColl.Count > 0 Then
            For i As Integer = 1 To orderColl.Count Step 4
                ' Entries with id 0 are skipped, and elements classed DT, LJ, LZK, QK or with no
                ' class are not counted.
                If orderColl(i + 3) = 0 Then    '如果ID为0，跳过
                    Continue For
                End If
                Dim ComponentClassName As String = GetComponentClassName(m_doc.GetElement(New ElementId(CInt(orderColl(i + 3)))), m_doc, "MCD")
                If ComponentClassName = "DT" OrElse ComponentClassName = "LJ" OrElse ComponentClassName = "LZK" OrElse ComponentClassName = "QK" OrElse ComponentClassName = "" Then
                    Continue For
                End If

                Dim check As Integer = 0

                ' check is recomputed from each piece's stored heights and scales that piece's
                ' length × width.
                If IsCross(decorateUpHeight, decoratedownHeight, orderColl(i + 1), orderColl(i + 2), check) = False Then    '如果构件与设置的高度不相交,跳过
                    Continue For
                End If

                ' HBK ids go to colBoard and every other counted class goes to colgirder, each
                ' added once and keyed by its string.
                If ComponentClassName = "HBK" Then
                    If Not QM3DCheckIdClass.colBoard.Contains(orderColl(i + 3).ToString) Then
                        QM3DCheckIdClass.colBoard.Add(orderColl(i + 3), orderColl(i + 3).ToString)
                    End If
                Else
                    If Not QM3DCheckIdClass.colgirder.Contains(orderColl(i + 3).ToString) Then
                        QM3DCheckIdClass.colgirder.Add(orderColl(i + 3), orderColl(i + 3).ToString)
                    End If
                End If
                tempSumArea += CType(orderColl(i), CadLib.GraphicsBlock).CalcLen * wallWidth * check
            Next
        End If

        If Not (colBoardCutFramePly11 Is Nothing) AndAlso colBoardCutFramePly11.Count > 0 Then
            Dim Ly1Col As Collection = Nothing
            ' Hole pieces are ordered against the wall midline, whether or not a decoration line
            ' was supplied.
            GetOrderObjParam(wallecorateobj, colBoardCutFramePly11, Ly1Col)

            If Not (Ly1Col Is Nothing) AndAlso Ly1Col.Count > 0 Then    '如果有与梁板相交的墙肌底且不全在墙面上
                For i As Integer = 1 To Ly1Col.Count Step 4
                    Dim check As Integer = 0

                    If IsCross(decorateUpHeight, decoratedownHeight, Ly1Col(i + 1), Ly1Col(i + 2), check) = False Then    '如果构件与设置的高度不相交,跳过
                        Continue For
                    End If
                    ' Each hole piece that crosses the band removes its length × width × check
                    ' from the sum.
                    tempSumArea -= CType(Ly1Col(i), CadLib.GraphicsBlock).CalcLen * wallWidth * check
                Next

            End If
        End If

        Dim allLen As Double = 0.0#
        If decorateWallOverLineObj IsNot Nothing Then
            ' The denominator is the width times the reference line length, less the pole pieces'
            ' total length.
            allLen = wallWidth * (decorateWallOverLineObj.CalcLen - colPoleLenSum)
        Else
            allLen = wallWidth * (wallecorateobj.CalcLen - colPoleLenSum)
        End If

        ' A non-positive denominator, for example when the pole pieces are as long as the
        ' reference line, yields 0 instead of a division.
        If allLen > 0.0# Then
            Return tempSumArea / allLen
        Else
            Return 0.0#
        End If
    End Function


    ''' <summary>
    ''' Converts each board edge item from BoardClass.GetBoardEdgeColl into a graphics block and
    ''' drops items that yield none. It returns a new collection even when there are no edges, so
    ''' callers need only check Count.
    ''' </summary>
    Public Function GetHoleObj(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elem As Element) As Collection
        Dim LtmpObjSect As Collection = BoardClass.GetBoardEdgeColl(doc, app, elem)
        Dim colRes As Collection = New Collection()
        If LtmpObjSect IsNot Nothing Then
            For Each item In LtmpObjSect
                Dim graphyElem As CadLib.GraphicsBlock = Nothing
                Call Graphics2D.GetGraphyByObjCol(item, graphyElem)
                If graphyElem IsNot Nothing Then
                    colRes.Add(graphyElem)
                End If
            Next
        End If
        Return colRes
    End Function

    ''' <summary>
    ''' Builds a semicolon formula of door positions from doorParam, read in groups of four whose
    ''' second entry is an x value and fourth a y value. Entries within 1 of an earlier one in both
    ''' coordinates are merged and counted.
    ''' </summary>
    Private Function ReturnDoorFormula(ByVal doorParam As Collection) As String
        If doorParam Is Nothing Then
            Return ""
        End If
        Dim tempStr As String = ""
        If tempStr Is Nothing Then
            Return ""
        End If
        Dim tempXAry() As Double = Nothing
        Dim tempYAry() As Double = Nothing

        ' The loop reads doorParam(i + 3), so the collection is expected to hold whole groups of
        ' four. Both arrays grow by one slot per group and therefore keep the same length.
        For i As Integer = 1 To doorParam.Count Step 4
            If tempXAry Is Nothing Then
                ReDim tempXAry(0)
            Else
                ReDim Preserve tempXAry(UBound(tempXAry) + 1)
            End If
            tempXAry(UBound(tempXAry)) = doorParam(i + 1)
            If tempYAry Is Nothing Then
                ReDim tempYAry(0)
            Else
                ReDim Preserve tempYAry(UBound(tempYAry) + 1)
            End If
            tempYAry(UBound(tempYAry)) = doorParam(i + 3)
        Next

        If tempXAry Is Nothing Then
            Return ""
        End If
        Dim tempco As Integer = 1
        For i As Integer = 0 To UBound(tempXAry)
            Dim tempX As Double = 0.0#
            Dim tempY As Double = 0.0#
            tempX = tempXAry(i)
            tempY = tempYAry(i)
            For j As Integer = i + 1 To UBound(tempXAry)

                ' For an entry with nonzero x and y, later entries within 1 in both coordinates
                ' are counted in tempco and zeroed, so they are skipped when their own turn comes.
                If Not (tempXAry(i) = 0.0#) And Not (tempYAry(i) = 0.0#) Then
                    If Math.Abs(tempX - tempXAry(j)) < 1.0# And Math.Abs(tempY - tempYAry(j)) < 1.0# Then    '坐标相等
                        tempco += 1
                        tempXAry(j) = 0.0#
                        tempYAry(j) = 0.0#

                    End If
                End If

            Next
            ' A single entry gives ";x;y;" and a merged one gives ";x;y; ^n;", with values divided
            ' by 1000. For example, (1500, 2100) twice and then (900, 2100) give ";" & CTDbl(1.5)
            ' & ";" & CTDbl(2.1) & "; ^2;" followed by ";" & CTDbl(0.9) & ";" & CTDbl(2.1) & ";".
            If tempco = 1 Then
                If tempX <> 0 Then
                    tempStr += ";" & CTDbl(tempX / 1000.0#) & ";" & CTDbl(tempY / 1000.0#) & ";"
                End If
            Else
                If tempX <> 0 Then
                    tempStr += ";" & CTDbl(tempX / 1000.0#) & ";" & CTDbl(tempY / 1000.0#) & "; ^" & tempco & ";"
                End If
            End If
            ' The counter is reset so each remaining entry starts its own count at 1.
            tempco = 1

        Next
        Return tempStr
    End Function

End Class
