' Works out how doors, windows, openings and curtain-wall cells on a wall overlap a skirting
' element, and collects width, height, area-formula and parameter records for windows and doors in
' the wall finish. CalcTJXQQMLCLength projects the skirting location line and each crossing
' element's boundary loops onto the skirting's side face. It uses one shared 2D frame for both and
' sums their overlap. CalcTJXWindowParam and CalcDoorArea keep elements whose vertical range
' overlaps the finish band and whose plan location lies on the wall, clip that location against a
' given 2D block, and append to parallel arrays, a "+"-joined formula and a flat parameter
' collection. Both record counted element ids in QM3DCheckIdClass.colMCD, and CalcDoorArea skips
' any id already recorded there, whether by a window pass or an earlier call.
Imports Autodesk.Revit.DB
Imports RevitLib.RevitDBOClass
Imports ElevationLib.MemoryProperDataClass
Imports GraphicsMathLib.OverlayClass
Imports GraphicsMathLib.LayerObjectClass
Imports Graphics2DLib

Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' 通过面层标高，推算墙面的实际高，判断计算的垭口门窗是否与踢脚线有遮挡部分
	''' 返回遮挡部分面积
    ''' </summary>
    ''' <param name="curDecoUpheight"></param>
    ''' <param name="curDecoDownheight"></param>
    ''' <remarks></remarks>
    Private Function CalcTJXQQMLCLength(colCrossMCD As Collection, tjxQQ As Autodesk.Revit.DB.Element,
                                        wall As Autodesk.Revit.DB.Element, curDecoUpheight As Double, curDecoDownheight As Double) As Double

        ' Running total; what it holds depends on the skirting curve type (see the branch further
        ' down).
        Dim curArea = 0.0

        ' With nothing crossing the skirting, there is nothing to subtract, so 0 is returned
        ' before any geometry is built.
        If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then
            Return 0
        End If

        ' Elements whose "归属类别" property reads "地面踢脚线" contribute nothing. The property is read
        ' through curEle's document rather than tjxQQ's own.
        If GetProperValue(tjxQQ, curEle.Document, "归属类别") = "地面踢脚线" Then
            Return 0
        End If

        ' Despite its name, this face is taken from the skirting element itself; every later 2D
        ' projection and distance is measured against it.
        Dim wallBottomFace As Autodesk.Revit.DB.Face = CalcGeometry3D.GetWallSideFace(tjxQQ)

        ' A missing face, or one whose area is below this tiny threshold, gives no usable plane to
        ' project onto, so the overlap is 0.
        If wallBottomFace Is Nothing OrElse wallBottomFace.Area < 1.0763910416709721E-05 Then
            Return 0
        End If

        Dim vw As Autodesk.Revit.DB.Line = Nothing
        Dim vh As Autodesk.Revit.DB.Line = Nothing
        Dim rw As Double = 0
        Dim rh As Double = 0
        Dim direct As String = "A"
        ' Fills vw, vh, rh, rw and direct in place. These same outputs are passed to every
        ' Transform3DTo2DGraphy call below, so the skirting line and each opening end up in one
        ' comparable 2D coordinate system.
        CalcGeometry3D.GetRelativeCoordinate(wallBottomFace, vw, vh, rh, rw, direct)

        Dim tjxLocLine As Autodesk.Revit.DB.Curve = (CType(tjxQQ.Location, Autodesk.Revit.DB.LocationCurve)).Curve
        Dim curveArry As New Autodesk.Revit.DB.CurveArray
        curveArry.Append(tjxLocLine)
        ' Projection of the unshifted location line; it stays in use only when the location curve
        ' is not a straight Line.
        Dim tjxLocLineBlock As CadLib.GraphicsBlock = CalcGeometry3D.Transform3DTo2DGraphy(curveArry, vw, vh, direct, rw, rh)

        ' A straight location line usually sits off the face, at the element's depth, so it is
        ' first moved onto the face plane before projecting.
        If TypeOf tjxLocLine Is Autodesk.Revit.DB.Line Then

            Dim normalXYZ As Autodesk.Revit.DB.XYZ = wallBottomFace.ComputeNormal(New UV(0.5, 0.5))
            ' The start point's distance to the face gives the shift size; the line is assumed
            ' parallel to the face, so one shift moves every point.
            Dim tjxToFaceDist = CalcPointToFaceDistance(tjxLocLine.GetEndPoint(0), wallBottomFace)
            Dim distXYZByFace As Autodesk.Revit.DB.XYZ = wallBottomFace.ComputeNormal(New UV(0.5, 0.5)) * tjxToFaceDist
            Dim reverseXYZ As Autodesk.Revit.DB.XYZ = distXYZByFace.Negate()
            Dim greateTrans As Autodesk.Revit.DB.Transform = Autodesk.Revit.DB.Transform.CreateTranslation(distXYZByFace)
            Dim lessTrans As Autodesk.Revit.DB.Transform = Autodesk.Revit.DB.Transform.CreateTranslation(reverseXYZ)
            ' Two candidates are built, one moved along the face normal and one against it,
            ' because the side of the face the line lies on is not known.
            Dim greateLine As Autodesk.Revit.DB.Curve = tjxLocLine.CreateTransformed(greateTrans)
            Dim lessLine As Autodesk.Revit.DB.Curve = tjxLocLine.CreateTransformed(lessTrans)

            Dim greateToFaceDist = CalcPointToFaceDistance(greateLine.GetEndPoint(0), wallBottomFace)
            If greateToFaceDist < PRECISION Then
                curveArry.Clear()
                curveArry.Append(greateLine)
                tjxLocLineBlock = CalcGeometry3D.Transform3DTo2DGraphy(curveArry, vw, vh, direct, rw, rh)
            Else
                curveArry.Clear()
                curveArry.Append(lessLine)
                tjxLocLineBlock = CalcGeometry3D.Transform3DTo2DGraphy(curveArry, vw, vh, direct, rw, rh)
            End If
        End If

        ' Visual Basic Collection items are 1-based, hence 1 To Count.
        For mcdIndex As Integer = 1 To colCrossMCD.Count

            Dim mcd As Autodesk.Revit.DB.Element = Nothing
            ' Only family instances and openings are asked for a host; for them, a missing host
            ' means the element is skipped below.
            If TypeOf colCrossMCD.Item(mcdIndex) Is Autodesk.Revit.DB.FamilyInstance Then
                mcd = CType(colCrossMCD.Item(mcdIndex), Autodesk.Revit.DB.FamilyInstance).Host
            ElseIf TypeOf colCrossMCD.Item(mcdIndex) Is Autodesk.Revit.DB.Opening Then
                mcd = CType(colCrossMCD.Item(mcdIndex), Autodesk.Revit.DB.Opening).Host
            End If

            ' Walls pass even without a host, so curtain walls can reach the cell-loop fallback;
            ' any other hostless item is ignored.
            If mcd Is Nothing AndAlso Not TypeOf colCrossMCD.Item(mcdIndex) Is Autodesk.Revit.DB.Wall Then
                Continue For
            End If

            Dim mcdType As String = GetComponentClassName(colCrossMCD.Item(mcdIndex), m_doc, "归属类别")
            ' Only items classed as "门窗" are measured here; IsCross then keeps those whose
            ' vertical range overlaps the decoration band between curDecoDownheight and
            ' curDecoUpheight.
            If mcdType = "门窗" Then

                Dim mcdDownHei As Integer = 0
                Dim mcdUpHei As Integer = 0
                GetMCDRealUDHeight(m_doc, colCrossMCD.Item(mcdIndex), mcdDownHei, mcdUpHei)
                Dim interDownHei As Integer = 0
                If IsCross(CInt(curDecoUpheight), CInt(curDecoDownheight), mcdDownHei, mcdUpHei, interDownHei) = True Then
                    Dim mcdLocBlock As CadLib.GraphicsBlock = Nothing
                    If TypeOf colCrossMCD.Item(mcdIndex) Is Autodesk.Revit.DB.Wall Then
                        mcdLocBlock = Graphics2D.GetLocationGraphy(m_doc, m_app, colCrossMCD.Item(mcdIndex))
                    Else
                        Dim mcdObj = colCrossMCD.Item(mcdIndex)
                        If TypeOf mcdObj Is Opening Then
                            mcdLocBlock = ConstructHoleLocation(m_doc, mcdObj)
                        Else
                            mcdLocBlock = ConstructDoorWindowLocation(m_doc, mcdObj)
                        End If
                    End If

                    Dim colLine As Collection = Nothing
                    ' An Opening hosted on a real Wall gets its boundary from the wall thickness;
                    ' all other items use their own lines and arcs.
                    If TypeOf (colCrossMCD.Item(mcdIndex)) Is Autodesk.Revit.DB.Opening Then
                        If TypeOf (wall) Is Autodesk.Revit.DB.Wall Then
                            colLine = CalcGeometry3D.GetOpeningBoundary(colCrossMCD.Item(mcdIndex), CType(wall, Autodesk.Revit.DB.Wall).Width)
                        Else
                            colLine = CalcGeometry3D.GetAppointLineArc(m_app, colCrossMCD.Item(mcdIndex), True)
                        End If
                    Else
                        colLine = CalcGeometry3D.GetAppointLineArc(m_app, colCrossMCD.Item(mcdIndex), True)
                    End If

                    ' The lines are handed to FilterLineArc together with the wall before
                    ' GetDoorWindowCloseCurve assembles them into closed curves.
                    CalcGeometry3D.FilterLineArc(colLine, wall)
                    Dim colCurve = CalcGeometry3D.GetDoorWindowCloseCurve(colLine)
                    Dim curveArry3D As New Autodesk.Revit.DB.CurveArrArray
                    ' When no boundary lines survive, a curtain wall falls back to the loops of
                    ' its curtain cells. Cells whose CurveLoops throw are skipped by the empty
                    ' Catch, and the remaining cells are kept.
                    If colLine Is Nothing OrElse colLine.Count = 0 Then
                        If TypeOf colCrossMCD.Item(mcdIndex) Is Autodesk.Revit.DB.Wall Then
                            Dim mcd1 = colCrossMCD.Item(mcdIndex)
                            Dim type1 = m_doc.GetElement(mcd1.GetTypeId())

                            If CType(type1, WallType).Kind = WallKind.Curtain Then
                                Dim wallDim As Autodesk.Revit.DB.Wall = colCrossMCD.Item(mcdIndex)

                                Dim curtainCells As List(Of CurtainCell) = wallDim.CurtainGrid.GetCurtainCells
                                If curtainCells IsNot Nothing AndAlso curtainCells.Count > 0 Then

                                    For Each cj As CurtainCell In curtainCells
                                        Try
                                            For Each ci As CurveArray In cj.CurveLoops
                                                curveArry3D.Append(ci)
                                            Next

                                        Catch ex As Exception

                                        End Try

                                    Next

                                End If
                            End If
                        End If

                    ElseIf colCurve IsNot Nothing AndAlso colCurve.Count > 0 Then
                        ' A non-empty closed curve becomes a single loop in curveArry3D, so the
                        ' two sources end up in one structure for the overlap step.
                        Dim curveArr As New Autodesk.Revit.DB.CurveArray
                        For Each ci As Curve In colCurve
                            curveArr.Append(ci)
                        Next
                        curveArry3D.Append(curveArr)
                    End If

                    Dim crossDoorLocBlock() As CadLib.GraphicsBlock = Nothing

                    ' Repeats the skirting-line test: for a straight skirting, each loop is moved
                    ' onto the face in the same way and only overlap lengths are summed.
                    If TypeOf (CType(tjxQQ.Location, Autodesk.Revit.DB.LocationCurve)).Curve Is Autodesk.Revit.DB.Line Then
                        For Each curveArr2 As CurveArray In curveArry3D
                            ' The whole loop is shifted by the distance of its first curve's start
                            ' point, which treats the loop as parallel to the face.
                            Dim tempToFaceDist = CalcPointToFaceDistance(curveArr2(0).GetEndPoint(0), wallBottomFace)
                            Dim tempDistXYZByFace As Autodesk.Revit.DB.XYZ = wallBottomFace.ComputeNormal(New UV(0.5, 0.5)) * tempToFaceDist
                            Dim tempReverseXYZ As Autodesk.Revit.DB.XYZ = tempDistXYZByFace.Negate()
                            Dim tempGreateTrans As Autodesk.Revit.DB.Transform = Autodesk.Revit.DB.Transform.CreateTranslation(tempDistXYZByFace)
                            Dim tempLessTrans As Autodesk.Revit.DB.Transform = Autodesk.Revit.DB.Transform.CreateTranslation(tempReverseXYZ)
                            Dim tempGreateLineArr As New Autodesk.Revit.DB.CurveArray
                            Dim tempLessLineArr As New Autodesk.Revit.DB.CurveArray
                            For Each mcdCurve As Autodesk.Revit.DB.Curve In curveArr2
                                tempGreateLineArr.Append(mcdCurve.CreateTransformed(tempGreateTrans))
                                tempLessLineArr.Append(mcdCurve.CreateTransformed(tempLessTrans))
                            Next

                            Dim tempBlockTjxDoorGraphy As CadLib.GraphicsBlock = Nothing
                            ' Same side choice as for the skirting line: the shifted copy whose
                            ' first point measures under PRECISION from the face is projected,
                            ' otherwise the opposite copy is.
                            If CalcPointToFaceDistance(tempGreateLineArr(0).GetEndPoint(0), wallBottomFace) < PRECISION Then
                                tempBlockTjxDoorGraphy = CalcGeometry3D.Transform3DTo2DGraphy(tempGreateLineArr, vw, vh, direct, rw, rh)
                            Else
                                tempBlockTjxDoorGraphy = CalcGeometry3D.Transform3DTo2DGraphy(tempLessLineArr, vw, vh, direct, rw, rh)
                            End If

                            If Not tempBlockTjxDoorGraphy Is Nothing Then
                                ' GetOverObj1Graphy fills crossDoorLocBlock with the parts shared
                                ' by the projected skirting line and this loop; when it comes back
                                ' Nothing, the loop is skipped.
                                GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, tjxLocLineBlock, tempBlockTjxDoorGraphy, crossDoorLocBlock)
                                If crossDoorLocBlock Is Nothing Then
                                    Continue For
                                End If
                                For Each tempBlock In crossDoorLocBlock
                                    ' Lengths are added, so for a straight skirting the result is
                                    ' the covered length along the skirting line in the projected
                                    ' units.
                                    curArea += tempBlock.CalcLen
                                Next
                            End If
                        Next
                    Else
                        ' For a curved skirting, all loops are projected at once without shifting,
                        ' and each projected block is overlaid against the unshifted skirting
                        ' projection.
                        Dim tempBlockTjxDoorGraphy = CalcGeometry3D.Transform3DTo2DGraphy(curveArry3D, vw, vh, direct, rw, rh)
                        If tempBlockTjxDoorGraphy IsNot Nothing AndAlso tempBlockTjxDoorGraphy.Count <> 0 Then
                            For Each tempBlockCrossGraphy In tempBlockTjxDoorGraphy
                                If Not tempBlockCrossGraphy Is Nothing Then
                                    GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, tjxLocLineBlock, tempBlockCrossGraphy, crossDoorLocBlock)
                                    If crossDoorLocBlock Is Nothing Then
                                        Continue For
                                    End If
                                    For Each tempBlock In crossDoorLocBlock
                                        ' Here areas of the overlap blocks are added instead of
                                        ' lengths.
                                        curArea += tempBlock.CalcArea
                                    Next
                                End If
                            Next
                        End If
                    End If
                End If
            End If
        Next

        ' Sum over every qualifying item; it is 0 when nothing overlaps.
        Return curArea
    End Function

	''' <summary>
	''' Point-to-plane distance used to move curves onto a face. It takes the normal at the face's
	''' UV centre and the first triangulation vertex as the plane point. Example: normal (0,0,1),
	''' vertex (0,0,3), pt (5,5,1) gives difference (−5,−5,2), dot 2, length 1, so the distance is
	''' 2.
	''' </summary>
	Public Function CalcPointToFaceDistance(pt As Autodesk.Revit.DB.XYZ, f As Autodesk.Revit.DB.Face) As Double
        If pt Is Nothing OrElse f Is Nothing Then
            ' A null input returns Integer.MaxValue, which is never below PRECISION, so callers
            ' fall through to their "less" branch.
            Return Integer.MaxValue
        End If
        Dim normalXYZ As Autodesk.Revit.DB.XYZ = f.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5))
        Dim pointXYZ As Autodesk.Revit.DB.XYZ = f.Triangulate.Vertices(0)
        Dim distXYZ As New Autodesk.Revit.DB.XYZ(pointXYZ.X - pt.X, pointXYZ.Y - pt.Y, pointXYZ.Z - pt.Z)
        ' Dividing by the normal's length keeps the result correct even if the normal were not
        ' unit length; the sign is dropped, so the side of the face is not reported.
        Return Math.Abs(normalXYZ.DotProduct(distXYZ)) / Math.Sqrt(Math.Abs(normalXYZ.X * normalXYZ.X + normalXYZ.Y * normalXYZ.Y + normalXYZ.Z * normalXYZ.Z))
    End Function
    ''' <summary>
    ''' 计算墙上门窗的参数信息
    ''' </summary>
    ''' <param name="colCrossMCD"></param>
    ''' <param name="crossObj"></param>
    ''' <param name="wall"></param>
    ''' <param name="windowParam"></param>
    ''' <param name="windowAreaFormula"></param>
    ''' <param name="windowWidths"></param>
    ''' <param name="windowsHeights"></param>
    ''' <param name="QM3DCheckIdClass"></param>
    ''' <param name="curDecoUpheight"></param>
    ''' <param name="curDecoDownheight"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CalcTJXWindowParam(colCrossMCD As Collection, crossObj As CadLib.GraphicsBlock, ByRef doorWidth As Double,
                                        wall As Autodesk.Revit.DB.Element, ByRef windowParam As Collection,
                                        ByRef windowAreaFormula As String, ByRef windowWidths() As Double, ByRef windowsHeights() As Double, ByRef QM3DCheckIdClass As QM3DCheckIdClass,
                                        curDecoUpheight As Double, curDecoDownheight As Double) As Double

        ' The formula is reset on every call, while windowParam, the width and height arrays, and
        ' doorWidth keep and extend whatever the caller passes in.
        windowAreaFormula = ""

        Dim curWindoArea = 0
        If windowParam Is Nothing Then
            windowParam = New Collection
        End If

        ' An empty input still leaves windowParam created and the formula empty, so callers can
        ' read both safely after a 0 return.
        If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then
            Return 0
        End If

        ' The wall width is multiplied by 304.8 to convert Revit's internal feet to millimetres,
        ' the unit used for lengths below. For example, 0.8 ft gives 243.84 mm.
        Dim wallWidth = (CType(wall, Autodesk.Revit.DB.Wall)).Width * 304.8

        Dim doorLineBlock As CadLib.GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, wall)

        Dim windowLen = 0.0
        Dim windowHeight As Integer = 0
        ' The value 100 is overwritten on the next line, so every window record carries direction
        ' 0.
        Dim windowDirect As Integer = 100 '默认方向是立面方向
        windowDirect = 0 '标准的

        For mcdIndex As Integer = 1 To colCrossMCD.Count
            Dim mcd = CType(colCrossMCD.Item(mcdIndex), Autodesk.Revit.DB.Element)

            Dim mcdHost As Autodesk.Revit.DB.Element = Nothing
            If TypeOf mcd Is Autodesk.Revit.DB.FamilyInstance Then
                mcdHost = CType(mcd, Autodesk.Revit.DB.FamilyInstance).Host
            ElseIf TypeOf mcd Is Autodesk.Revit.DB.Opening Then
                mcdHost = CType(mcd, Autodesk.Revit.DB.Opening).Host
            End If

            If mcdHost Is Nothing AndAlso Not TypeOf mcd Is Autodesk.Revit.DB.Wall Then
                Continue For
            End If

            Dim mcdType As String = GetComponentClassName(mcd, m_doc, "归属类别")
            ' Both "窗" and "窗扇" items count as windows; doors are left to CalcDoorArea.
            If mcdType = "窗" OrElse mcdType = "窗扇" Then

                windowHeight = 0
                ' The nominal height comes from the type's "高度" parameter; a missing or
                ' non-numeric value leaves it 0, and it is only stored in windowParam, not used
                ' for area.
                Dim winHeightStr As String = GetProperValue(mcd.Document.GetElement(mcd.GetTypeId()), mcd.Document, "高度")
                If winHeightStr IsNot Nothing AndAlso IsNumeric(winHeightStr) Then
                    windowHeight = CInt(winHeightStr)
                End If

                Dim mcdDownHei As Integer = 0
                Dim mcdUpHei As Integer = 0
                GetMCDRealUDHeight(m_doc, mcd, mcdDownHei, mcdUpHei)

                Dim checkHeight As Integer = 0
                ' checkHeight receives the overlap height from IsCross, and that overlap height,
                ' not the nominal height, drives the area and formula.
                If IsCross(CInt(curDecoUpheight), CInt(curDecoDownheight), mcdDownHei, mcdUpHei, checkHeight) = True Then
                    Dim mcdLocBlock As CadLib.GraphicsBlock = Nothing
                    If TypeOf mcd Is Autodesk.Revit.DB.Wall Then
                        mcdLocBlock = Graphics2D.GetLocationGraphy(m_doc, m_app, mcd)
                    Else
                        Dim mcdObj = mcd
                        If TypeOf mcdObj Is Opening Then
                            mcdLocBlock = ConstructHoleLocation(m_doc, mcdObj)
                        Else
                            mcdLocBlock = ConstructDoorWindowLocation(m_doc, mcdObj)
                        End If
                    End If

                    If mcdLocBlock Is Nothing Then
                        Continue For
                    End If

                    ' Using the 243.84 mm wall above, a window whose location lies more than
                    ' 121.92 mm from the wall line is skipped.
                    If doorLineBlock IsNot Nothing AndAlso GetTowObjDist(mcdLocBlock, doorLineBlock) > wallWidth / 2 Then       '20160125 门窗中心线要在墙体上
                        Continue For
                    End If

                    Dim crossLineBlock As CadLib.GraphicsBlock = Nothing
                    ' Only the part of the window location that falls inside crossObj is counted,
                    ' so a window partly outside the finish region contributes just its covered
                    ' width.
                    crossLineBlock = GetCrossPartObj(mcdLocBlock, crossObj)
                    If crossLineBlock IsNot Nothing AndAlso crossLineBlock.CalcLen > 0.0 Then
                        ' doorWidth is ByRef and is also added to by CalcDoorArea, so it
                        ' accumulates covered door and window widths across both calls.
                        doorWidth = doorWidth + crossLineBlock.CalcLen
                        ' Example: 1500 covered by 900 overlap height adds 1,350,000 to the total,
                        ' in mm².
                        curWindoArea += crossLineBlock.CalcLen * checkHeight

                        If windowWidths Is Nothing Then
                            ' The width and height arrays grow by one slot together, so index i in
                            ' each always describes the same window.
                            ReDim windowWidths(0)
                            ReDim windowsHeights(0)
                        Else
                            ReDim Preserve windowWidths(windowWidths.Length)
                            ReDim Preserve windowsHeights(windowsHeights.Length)
                        End If

                        windowWidths(windowWidths.Length - 1) = crossLineBlock.CalcLen
                        windowsHeights(windowsHeights.Length - 1) = checkHeight
                        ' Each term is "width*height" with both values divided by 1000, and every
                        ' term ends with "+", which is trimmed after the loop.
                        windowAreaFormula &= CTDbl(crossLineBlock.CalcLen / 1000) & "*" & CTDbl(checkHeight / 1000) & "+"

						' Example: width 1500 and overlap 900 give 1500 + 2·900 = 3300.
						windowLen = crossLineBlock.CalcLen + checkHeight * 2
						' Each window appends exactly seven entries in this fixed order: wall
						' width, length, nominal height, direction, width, overlap height, id.
						' Readers must step through windowParam in groups of seven.
						windowParam.Add(wallWidth)		'墙厚
						windowParam.Add(windowLen)		'长度
						windowParam.Add(windowHeight)	'高度
						windowParam.Add(windowDirect)		'方向
						'20170527 改为 高*宽
						windowParam.Add(crossLineBlock.CalcLen)		'宽
                        windowParam.Add(checkHeight)	'高
                        windowParam.Add(mcd.Id.IntegerValue)		'ID

                        ' The id is recorded once, keyed by its string, so later door passes will
                        ' skip this element.
                        If Not QM3DCheckIdClass.colMCD.Contains(mcd.Id.IntegerValue.ToString()) Then
                            QM3DCheckIdClass.colMCD.Add(mcd.Id.IntegerValue, mcd.Id.IntegerValue.ToString())
                        End If
                    End If
                End If
            End If
        Next

        ' Drops the final "+" so the formula is a well-formed sum; with no windows it stays empty.
        If windowAreaFormula.Length > 0 Then
            windowAreaFormula = windowAreaFormula.Substring(0, windowAreaFormula.Length - 1)
        Else
            windowAreaFormula = String.Empty
        End If

        ' curWindoArea was declared from an integer literal, so the running total is held as an
        ' Integer.
        Return curWindoArea
    End Function

    '计算门的面积
    Private Function CalcDoorArea(colCrossMCD As Collection, crossObj As CadLib.GraphicsBlock, ByRef doorWidth As Double,
                                  wall As Autodesk.Revit.DB.Element, ByRef doorParam As Collection,
                                  ByRef doorAreaFormula As String, ByRef doorWidths() As Double, ByRef doorHeights() As Double, ByRef QM3DCheckIdClass As QM3DCheckIdClass,
                                  curDecoUpheight As Double, curDecoDownheight As Double, Optional isWQM As Boolean = False) As Double

        ' Same contract as the window method: the formula is reset, while doorParam, the arrays
        ' and doorWidth are extended.
        doorAreaFormula = ""

        Dim curDoorArea = 0
        If doorParam Is Nothing Then
            doorParam = New Collection
        End If

        If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then
            Return 0
        End If

        Dim wallWidth = (CType(wall, Autodesk.Revit.DB.Wall)).Width * 304.8

        Dim doorLineBlock As CadLib.GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, wall)

        Dim doorLen = 0.0

        Dim doorHeight As Integer = 0
        Dim doorDirect As Integer = 0
        doorDirect = 0

        For mcdIndex As Integer = 1 To colCrossMCD.Count
            Dim mcd = CType(colCrossMCD.Item(mcdIndex), Autodesk.Revit.DB.Element)

            ' Any element whose id is already in colMCD is skipped, so it is not counted a second
            ' time.
            If QM3DCheckIdClass.colMCD.Contains(mcd.Id.IntegerValue.ToString()) Then
                Continue For
            End If

            Dim mcdHost As Autodesk.Revit.DB.Element = Nothing
            If TypeOf mcd Is Autodesk.Revit.DB.FamilyInstance Then
                mcdHost = CType(mcd, Autodesk.Revit.DB.FamilyInstance).Host
            ElseIf TypeOf mcd Is Autodesk.Revit.DB.Opening Then
                mcdHost = CType(mcd, Autodesk.Revit.DB.Opening).Host
            End If

            If mcdHost Is Nothing AndAlso Not TypeOf mcd Is Autodesk.Revit.DB.Wall Then
                Continue For
            End If

            Dim mcdType As String = GetComponentClassName(mcd, m_doc, "归属类别")
            If mcdType = "门" Then

                Dim mcdDownHei As Integer = 0
                Dim mcdUpHei As Integer = 0
                GetMCDRealUDHeight(m_doc, mcd, mcdDownHei, mcdUpHei)
                Dim checkHeig As Integer = 0
                ' For outer wall faces (isWQM), a door must also overlap the wall's own absolute
                ' height range before the decoration-band test is applied.
                If isWQM = True Then   '外墙面太低,门洞口放在墙体内了
                    Dim wallDn As Integer = 0
                    Dim wallUp As Integer = 0
                    GetWallAbsoluteUDHeight(wall.Document, wall, wallDn, wallUp)
                    If IsCross(wallDn, wallUp, mcdDownHei, mcdUpHei, 0) = False Then
                        Continue For
                    End If
                End If

                ' checkHeig is the overlap height between the door and the decoration band, and it
                ' is used as the door height for area and formula.
                If IsCross(CInt(curDecoUpheight), CInt(curDecoDownheight), mcdDownHei, mcdUpHei, checkHeig) = True Then

                    doorHeight = 0
                    ' As with windows, a missing or non-numeric "高度" type value leaves the nominal
                    ' height at 0.
                    Dim doorHeightStr As String = GetProperValue(mcd.Document.GetElement(mcd.GetTypeId()), mcd.Document, "高度")
                    If doorHeightStr IsNot Nothing AndAlso IsNumeric(doorHeightStr) Then
                        doorHeight = CInt(doorHeightStr)
                    End If

                    Dim mcdLocBlock As CadLib.GraphicsBlock = Nothing
                    If TypeOf mcd Is Autodesk.Revit.DB.Wall Then
                        mcdLocBlock = Graphics2D.GetLocationGraphy(m_doc, m_app, mcd)
                    Else
                        Dim mcdObj = mcd
                        If TypeOf mcdObj Is Opening Then
                            mcdLocBlock = ConstructHoleLocation(m_doc, mcdObj)
                        Else
                            mcdLocBlock = ConstructDoorWindowLocation(m_doc, mcdObj)
                        End If
                    End If

                    If mcdLocBlock Is Nothing Then
                        Continue For
                    End If

                    ' Same on-wall test as for windows: the door location must lie within half the
                    ' wall thickness of the wall line.
                    If doorLineBlock IsNot Nothing AndAlso GetTowObjDist(mcdLocBlock, doorLineBlock) > wallWidth / 2 Then       '20160125 门窗中心线要在墙体上
                        Continue For
                    End If

                    Dim crossLineBlock As CadLib.GraphicsBlock = Nothing
                    crossLineBlock = GetCrossPartObj(mcdLocBlock, crossObj)
                    If crossLineBlock IsNot Nothing AndAlso crossLineBlock.CalcLen > 0.0 Then
                        Dim curDoorH As Double = 0.0
                        doorWidth = doorWidth + crossLineBlock.CalcLen

                        ' Covered width times overlap height, e.g. 900 × 2100 = 1,890,000.
                        curDoorArea += crossLineBlock.CalcLen * checkHeig

                        If doorWidths Is Nothing Then
                            ReDim doorWidths(0)
                            ReDim doorHeights(0)
                        Else
                            ReDim Preserve doorWidths(doorWidths.Length)
                            ReDim Preserve doorHeights(doorHeights.Length)
                        End If

                        doorWidths(doorWidths.Length - 1) = crossLineBlock.CalcLen
                        doorHeights(doorHeights.Length - 1) = checkHeig

                        doorAreaFormula &= CTDbl(crossLineBlock.CalcLen / 1000) & "*" & CTDbl(checkHeig / 1000) & "+"

                        ' Both door sides count when the door lies wholly inside crossObj; when
                        ' only part is covered (unequal lengths), one side counts. Example: 900
                        ' fully covered with height 2100 gives 900 + 4200 = 5100; 600 covered of
                        ' 900 gives 600 + 2100 = 2700. The comparison uses exact Double equality.
                        curDoorH = checkHeig * 2
                        If mcdLocBlock.CalcLen <> crossLineBlock.CalcLen Then
                            curDoorH = checkHeig
                        End If
                        doorLen = crossLineBlock.CalcLen + curDoorH
                        ' Each door appends seven entries in the same slot order as the window
                        ' records, so both collections can be read in groups of seven.
                        doorParam.Add(wallWidth)             '墙宽
                        doorParam.Add(doorLen)             '宽
                        doorParam.Add(doorHeight)           '高
                        doorParam.Add(doorDirect)              '方向
                        Dim crossDoorLen = crossLineBlock.CalcLen
                        ' This whole block runs only when mcdType is "门", so the fifth entry
                        ' written is always 0.
                        If mcdType = "门" Then
                            crossDoorLen = 0.0
                        End If
                        doorParam.Add(crossDoorLen)         '长
                        doorParam.Add(checkHeig)          '高

                        doorParam.Add(mcd.Id.IntegerValue)        'ID

                        ' Records the door id so repeated calls on the same colMCD do not count it
                        ' again.
                        If Not QM3DCheckIdClass.colMCD.Contains(mcd.Id.IntegerValue.ToString()) Then
                            QM3DCheckIdClass.colMCD.Add(mcd.Id.IntegerValue, mcd.Id.IntegerValue.ToString())
                        End If
                    End If
                End If
            End If
        Next

        ' Removes the trailing "+", leaving an empty formula when no door qualified.
        If doorAreaFormula.Length > 0 Then
            doorAreaFormula = doorAreaFormula.Substring(0, doorAreaFormula.Length - 1)
        Else
            doorAreaFormula = String.Empty
        End If

        ' Like the window total, curDoorArea is typed from an integer literal and holds the summed
        ' mm² as an Integer.
        Return curDoorArea
    End Function


End Class
