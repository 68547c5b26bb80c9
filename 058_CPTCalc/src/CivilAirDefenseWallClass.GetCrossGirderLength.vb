' Measures how the girders that cross a girderinfo element meet its line and outline, and turns
' each overlap into either a length tally or an area and volume amount. GetCrossGirderLength walks
' the crossing girders and sets aside those that touch the element's line at an endpoint. It clips
' the rest against the element's line and outline and trims the clipped pieces by the pole
' outlines. IsHaveBiggerGirder searches the class's ColGirder for other main girders at the same
' joint point, and the result decides whether a piece feeds relater or bigger and how its length
' is shared. Accepted girders are wrapped by AddGirderParam into girderParam and listed in
' colGirderSolidElem, and their ids are recorded once in col3DCheckId.
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GraphicsMathLib
Imports CadLib
Imports CadLib.CADBaseDataType
Imports ElevationLib
Imports ProjectXmlAndImgeLib
Imports CptLib

Partial Public Class CivilAirDefenseWallClass
	Inherits BaseGraphy

    ''' <summary>
    ''' Sorts each crossing girder in colCrossGirder against the girderinfo line and outline. A
    ''' girder that meets the line at an endpoint goes to endGirder0 (begin point) or endGirder1
    ''' (end point). Each clipped piece of any other girder either adds its integer length to
    ''' relater or bigger, or adds outline area times iCenx to crossGirderVol and side length times
    ''' iCenx to crossGirderArea. endGirder0, endGirder1 and col3DCheckId are used without a Nothing
    ''' check, so the caller must supply them.
    ''' </summary>
    Private Sub GetCrossGirderLength(ByVal girderinfo As GirderCalcInfo, ByVal colCrossGirder As Collection, ByVal isAddBottom As Boolean,
    ByVal Poleobjs As GraphicsBlock(), ByRef bigger As Integer, ByRef relater As Integer, ByRef endGirder0 As ElementArray, ByRef endGirder1 As ElementArray,
    ByRef girderParam As Collection, ByRef crossGirderVol As Double, ByRef crossGirderArea As Double, ByRef colGirderSolidElem As Collection, ByRef col3DCheckId As Collection)

        ' The two tallies and crossGirderArea restart at zero on each call, while crossGirderVol
        ' is only ever added to, so it carries over whatever value the caller passed in.
        bigger = 0
        relater = 0
		crossGirderArea = 0
		' The output collections are created only when absent, so collections passed in keep their
		' contents and are appended to.
		If girderParam Is Nothing Then
			girderParam = New Collection
		End If
		If colGirderSolidElem Is Nothing Then
			colGirderSolidElem = New Collection
		End If
		' With no crossing girders the sub ends here, leaving the tallies at zero.
		If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count <> 0 Then

			Dim colTempCrossGirder As New Collection
			' The copy goes to ConstructExtensionGirderAreaObj below, so that call sees the whole
			' crossing set while colCrossGirder is being enumerated.
			Call CopyCollection(colCrossGirder, colTempCrossGirder)

			' The element's top (iBegX) and bottom (iBegY) are rounded to integers with CInt for
			' the integer height tests that follow.
			Dim iBegX As Integer = CInt(girderinfo.upHeight)
			Dim iBegY As Integer = CInt(girderinfo.downHeight)
			Dim lineObj As GraphicsBlock = girderinfo.lineObj
			Dim areaObj As GraphicsBlock = girderinfo.areaObj
			Dim begPoint As New PointDouble
			Dim endPoint As New PointDouble
			lineObj.GetBegEndPoint(begPoint, endPoint)
			' girderinfo.height is compared with each crossing girder's top from GetGriderHeight,
			' and that comparison chooses between the equal-height branch and the lower branch.
			Dim girderDownHeight As Double = girderinfo.height
			' len holds the rounded length of the current clipped piece and is overwritten for
			' every piece.
			Dim len As Integer = 0

			For Each tempGirder As Element In colCrossGirder
				Dim iUpX As Integer = 0
				Dim iUpY As Integer = 0
				' The first height out parameter lands in iUpY and the second in iUpX. The code
				' then treats iUpX as the girder's top and iUpY as its bottom, which is how
				' AddGirderParam stores them.
				Call MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, tempGirder, iUpY, iUpX)

				Dim iCenx As Double = 0
				' A girder is taken when IsCross returns True for the two height pairs, which also
				' fills iCenx, the height multiplier used below. It is also taken when the
				' element's bottom is at or below the girder's top. For example, iBegY = 2700 and
				' iUpX = 3000 qualifies even if IsCross returns False.
				If IsCross(iBegX, iBegY, iUpX, iUpY, iCenx) _
				OrElse iBegY <= iUpX Then	'是相交的量梁
					' A girder whose location graphic cannot be built is skipped.
					Dim girder As GraphicsBlock = ConstructGirderLocationGraphy(PubModule.m_doc, PubModule.m_app, tempGirder)
					If Not girder Is Nothing Then
						Dim tBeg As New PointDouble
						Dim tEnd As New PointDouble
						girder.GetBegEndPoint(tBeg, tEnd)
						' A girder that shares an endpoint with the element's line is treated as
						' an end girder and is not clipped or measured here. One that touches both
						' ends is appended to both arrays.
						If IsSamePoint(tBeg, begPoint) OrElse IsSamePoint(tEnd, begPoint) _
						OrElse IsSamePoint(tBeg, endPoint) OrElse IsSamePoint(tEnd, endPoint) Then	'端梁
							If IsSamePoint(begPoint, tBeg) OrElse IsSamePoint(begPoint, tEnd) Then
								endGirder0.Append(tempGirder)
							End If
							If IsSamePoint(endPoint, tBeg) OrElse IsSamePoint(endPoint, tEnd) Then
								endGirder1.Append(tempGirder)
							End If
						Else
							' isEqual allows a difference of up to 4 units between the two tops:
							' iBegX = 3000 with iUpX = 3004 stays equal, but 3005 does not. Only
							' equal-top pieces can feed the length tallies in the equal-height
							' branch.
							Dim isEqual As Boolean = True
							If Math.Abs(iBegX - iUpX) >= 5 Then
								isEqual = False
							End If
							Dim isAddBottomHeight As Boolean = False
							' True when the element's bottom lies within the girder's [iUpY, iUpX]
							' range, for example 2700 between 2400 and 3000. Only then, and only
							' with isAddBottom, is the piece's outline area also added to
							' crossGirderArea.
							If iBegY >= iUpY AndAlso iBegY <= iUpX Then
								isAddBottomHeight = True
							End If
							Dim tempGirderArea As GraphicsBlock = Nothing
							tempGirderArea = ConstructGirderAreaObj(tempGirder)
							' Girders lying under the element in either direction (tested with the
							' girderinfo width), and girders parallel to its line, are skipped, so
							' only crossing girders are clipped.
							If Not HaveGirderUnderWall(lineObj, CInt(girderinfo.width), girder) _
							AndAlso Not HaveGirderUnderWall(girder, CInt(girderinfo.width), lineObj) _
							AndAlso Not IsParallelObj(lineObj, girder) Then
								Dim overLine As GraphicsBlock() = Nothing
                                Dim overArea As GraphicsBlock() = Nothing
                                ' overLine receives the parts of the element's line inside the
                                ' girder outline, and overArea receives the overlaps of the two
                                ' outlines. If either comes back Nothing, the girder contributes
                                ' nothing.
                                GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineObj, tempGirderArea, overLine)
                                OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, areaObj, tempGirderArea, overArea)
                                If Not overLine Is Nothing AndAlso Not overArea Is Nothing Then
									Dim tColGirderOver As New Collection
									' Each line piece is paired with the first overlap area it
									' lies over. A piece with no such area is still kept, with
									' overArea and overSideLine left Nothing.
									For Each lineTempObj As GraphicsBlock In overLine
										Dim tGirderOverInfo As New GirderOverClass
										tGirderOverInfo.overLine = lineTempObj
										For Each areaTempObj As GraphicsBlock In overArea
											If IsLineOverAreaGraphy(lineTempObj, areaTempObj) Then
												tGirderOverInfo.overArea = areaTempObj
												' The overlap area is cast to UnionBlock to reach
												' its edges. The edges kept are those parallel to
												' the element's line that also lie on the element's
												' outline.
												For Each areaSideTempObj As GraphicsBlock In CType(areaTempObj, UnionBlock).data
													If IsParallelObj(areaSideTempObj, lineObj) AndAlso IsOnObjPath(areaObj, areaSideTempObj) Then
														If tGirderOverInfo.overSideLine Is Nothing Then
															ReDim tGirderOverInfo.overSideLine(0)
														Else
															' The array grows by one slot for each matching
															' edge, so overSideLine ends up exactly as long as
															' the number of kept edges.
															ReDim Preserve tGirderOverInfo.overSideLine(tGirderOverInfo.overSideLine.Length)
														End If
														tGirderOverInfo.overSideLine(tGirderOverInfo.overSideLine.Length - 1) = areaSideTempObj
													End If
                                                Next
                                                Exit For
                                            End If
                                        Next
                                        tColGirderOver.Add(tGirderOverInfo)
                                    Next
									If tColGirderOver.Count <> 0 Then
										For Each girderOverInfo As GirderOverClass In tColGirderOver

                                            Dim tOverLineObj As GraphicsBlock = girderOverInfo.overLine
                                            Dim tOverAreaObj As GraphicsBlock = girderOverInfo.overArea
                                            Dim lstSideLine As GraphicsBlock() = girderOverInfo.overSideLine

                                            '减细柱断开桥体
                                            Dim itr As Integer = 0
                                            Dim bConstructJudgeLine As Boolean = False
                                            Dim ObjectLen As Double = 0
                                            ' bConstructJudgeLine turns True when any pole
                                            ' overlaps this piece's overlap area. An accepted
                                            ' piece is then kept out of the length tallies and
                                            ' measured by area and volume instead.
                                            If Not Poleobjs Is Nothing Then
                                                Dim upper As Integer = Poleobjs.Length - 1
                                                itr = 0
                                                While itr <= upper
                                                    If OverlayClass.IsOverGraphy(Poleobjs(itr), tOverAreaObj) Then
                                                        bConstructJudgeLine = True
                                                        Exit While
                                                    End If
                                                    itr += 1
                                                End While
                                                ' ObjectLen adds up how much of the side edges the
                                                ' poles cover, so that length can be subtracted from
                                                ' the side length later.
                                                If Not lstSideLine Is Nothing AndAlso lstSideLine.Length > 0 Then
                                                    For Each sideLine As GraphicsBlock In lstSideLine
                                                        upper = Poleobjs.Length - 1
                                                        itr = 0
                                                        While itr <= upper
                                                            ' Poles are scanned in order. Each pole that cuts
                                                            ' the edge adds the length of its cut, and the first
                                                            ' pole that fully contains the edge stops the scan.
                                                            ' For example, cuts of 100 and 50 at poles 1 and 2,
                                                            ' followed by full containment at pole 3, give 150
                                                            ' plus the whole edge length.
                                                            If IsFullContain(Poleobjs(itr), sideLine) Then
                                                                Exit While
                                                            Else
                                                                Dim col As New Collection
                                                                ' col is read only when LineArea returns nonzero,
                                                                ' and its first four items go to CalcDistance to
                                                                ' give the cut length.
                                                                If LineArea(sideLine, Poleobjs(itr), col) <> 0 Then
                                                                    ObjectLen += CalcDistance(col(1), col(2), col(3), col(4))
                                                                End If
                                                            End If
                                                            itr += 1
                                                        End While
                                                        ' itr stays below Length only when the loop was left
                                                        ' through Exit While, that is, when a pole fully
                                                        ' contains the edge.
                                                        If itr < Poleobjs.Length Then
                                                            ObjectLen += sideLine.CalcLen
                                                        End If
                                                    Next
                                                End If
                                            End If

                                            ' The piece length is rounded to an integer here, and
                                            ' that integer is what relater and bigger accumulate.
                                            len = CInt(tOverLineObj.CalcLen)
											Dim girderBeginPoint As New PointDouble, girderEndPoint As PointDouble
											tOverLineObj.GetBegEndPoint(girderBeginPoint, girderEndPoint)
											Dim beginDownHeight As Integer = 0
											Dim beginUpHeight As Integer = 0
											Call MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, tempGirder, beginUpHeight, beginDownHeight, PubModule.m_app)
											' The seven items must stay in this order, because
											' IsHaveBiggerGirder reads them by position: element,
											' begin point, end point, the two absolute heights,
											' top height and outline.
											Dim girderParamTemp As New Collection
											girderParamTemp.Add(tempGirder)
											girderParamTemp.Add(tBeg)
											girderParamTemp.Add(tEnd)
											girderParamTemp.Add(iUpX)
											girderParamTemp.Add(iUpY)
											girderParamTemp.Add(beginUpHeight)
											girderParamTemp.Add(tempGirderArea)
											Dim forwardGirder As Element = Nothing
                                            Dim isbigger As Boolean = False
                                            Dim bforeWardStutas As Boolean = False
											' A girder whose top is within 1 unit of
											' girderinfo.height takes the equal-height path and
											' feeds relater. Otherwise a girder whose top is at or
											' above girderinfo.height takes the lower path and
											' feeds bigger, and any other girder is ignored.
											If Math.Abs(girderDownHeight - beginUpHeight) < 1 Then
												' In the equal-height case, a higher main girder at
												' the same joint point rules the piece out entirely.
												' The count argument is a literal, so its updated
												' value is discarded.
												If Not IsHaveBiggerGirder(girderParamTemp, areaObj, Nothing, forwardGirder, isbigger, 0) Then
													' The tests below depend on where the element's
													' endpoints fall against the girder outline (inside,
													' on its boundary, or neither) and where the
													' girder's endpoints fall against the element's
													' outline.
													If IsVisible(tempGirderArea, begPoint) OrElse IsVisible(tempGirderArea, endPoint) Then
														' When a girder endpoint is also inside the
														' element's outline, IsBigger has to agree;
														' otherwise the piece is accepted directly.
														If IsVisible(areaObj, tBeg) OrElse IsVisible(areaObj, tEnd) Then
                                                            If IsBigger(girderinfo, tempGirder, False) Then
                                                                ' An accepted piece either adds len to relater or,
                                                                ' when the tops differ or a pole covers it, sets
                                                                ' bforeWardStutas so it is measured by area further
                                                                ' down. In both cases the girder is listed and its
                                                                ' parameters are recorded.
                                                                If isEqual And (bConstructJudgeLine = False) Then
                                                                    relater += len
                                                                    If len > 1 Then
                                                                        ' Collection keys must be unique, so this Contains
                                                                        ' check avoids the ArgumentException that Add throws
                                                                        ' for a key already present. Pieces of length 0 or 1
                                                                        ' are not recorded at this point.
                                                                        If Not col3DCheckId.Contains(tempGirder.Id.IntegerValue.ToString) Then
                                                                            col3DCheckId.Add(tempGirder.Id.IntegerValue, tempGirder.Id.IntegerValue.ToString)
                                                                        End If
                                                                    End If
                                                                Else
                                                                    bforeWardStutas = True
                                                                End If
                                                                colGirderSolidElem.Add(tempGirder)
                                                                Call AddGirderParam(tempGirder, tempGirderArea, iUpX, iUpY, girderParam)
                                                            End If
                                                        Else
                                                            If isEqual And (bConstructJudgeLine = False) Then
                                                                relater += len
                                                                If len > 1 Then
                                                                    If Not col3DCheckId.Contains(tempGirder.Id.IntegerValue.ToString) Then
                                                                        col3DCheckId.Add(tempGirder.Id.IntegerValue, tempGirder.Id.IntegerValue.ToString)
                                                                    End If
                                                                End If
                                                            Else
                                                                bforeWardStutas = True
                                                            End If
                                                            colGirderSolidElem.Add(tempGirder)
                                                            Call AddGirderParam(tempGirder, tempGirderArea, iUpX, iUpY, girderParam)
                                                        End If
                                                    ElseIf IsOnObjPath(tempGirderArea, begPoint) OrElse IsOnObjPath(tempGirderArea, endPoint) Then
                                                        If Not IsVisible(areaObj, tBeg) AndAlso Not IsVisible(areaObj, tEnd) Then
                                                            If IsOnObjPath(areaObj, tBeg) OrElse IsOnObjPath(areaObj, tEnd) Then
                                                                If IsBigger(girderinfo, tempGirder, False) Then
                                                                    If isEqual And (bConstructJudgeLine = False) Then
                                                                        relater += len
                                                                        If len > 1 Then
                                                                            If Not col3DCheckId.Contains(tempGirder.Id.IntegerValue.ToString) Then
                                                                                col3DCheckId.Add(tempGirder.Id.IntegerValue, tempGirder.Id.IntegerValue.ToString)
                                                                            End If
                                                                        End If
                                                                    Else
                                                                        bforeWardStutas = True
                                                                    End If
                                                                    colGirderSolidElem.Add(tempGirder)
                                                                    Call AddGirderParam(tempGirder, tempGirderArea, iUpX, iUpY, girderParam)
                                                                End If
                                                            Else
                                                                If isEqual And (bConstructJudgeLine = False) Then
                                                                    relater += len
                                                                    If len > 1 Then
                                                                        If Not col3DCheckId.Contains(tempGirder.Id.IntegerValue.ToString) Then
                                                                            col3DCheckId.Add(tempGirder.Id.IntegerValue, tempGirder.Id.IntegerValue.ToString)
                                                                        End If
                                                                    End If
                                                                Else
                                                                    bforeWardStutas = True
                                                                End If
                                                                colGirderSolidElem.Add(tempGirder)
                                                                Call AddGirderParam(tempGirder, tempGirderArea, iUpX, iUpY, girderParam)
                                                            End If
                                                        End If
                                                    Else
                                                        ' With neither element endpoint inside or on the
                                                        ' girder outline, the girder's endpoints must also
                                                        ' stay clear of the element's outline, and IsBigger
                                                        ' must pass.
                                                        If Not IsVisible(areaObj, tBeg) AndAlso Not IsVisible(areaObj, tEnd) AndAlso _
                                                        Not IsOnObjPath(areaObj, tBeg) AndAlso Not IsOnObjPath(areaObj, tEnd) Then
                                                            If IsBigger(girderinfo, tempGirder, False) Then
                                                                If isEqual And (bConstructJudgeLine = False) Then
                                                                    relater += len
                                                                    If len > 1 Then
                                                                        If Not col3DCheckId.Contains(tempGirder.Id.IntegerValue.ToString) Then
                                                                            col3DCheckId.Add(tempGirder.Id.IntegerValue, tempGirder.Id.IntegerValue.ToString)
                                                                        End If
                                                                    End If
                                                                Else
                                                                    bforeWardStutas = True
                                                                End If
                                                                colGirderSolidElem.Add(tempGirder)
                                                                Call AddGirderParam(tempGirder, tempGirderArea, iUpX, iUpY, girderParam)
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            Else
												If girderDownHeight <= beginUpHeight Then	'比相交的梁矮不进行计算
													' tCountValue starts at 1 and is raised by
													' IsHaveBiggerGirder for each equal-height main
													' girder it meets at the same joint point, so the
													' piece length can be shared among them.
													Dim tCountValue As Double = 1
                                                    If IsHaveBiggerGirder(girderParamTemp, areaObj, Nothing, forwardGirder, isbigger, tCountValue) Then
                                                        ' isbigger is True only if at least one equal-height
                                                        ' girder was met before a higher girder ended the
                                                        ' search.
                                                        If isbigger Then
                                                            If (isEqual OrElse Math.Abs(girderDownHeight - iCenx) < PRECISION) And (bConstructJudgeLine = False) Then
																' The piece is split evenly: len = 3000 with two
																' equal girders gives tCountValue = 3 and adds 1000.
																' CInt rounds halves to the nearest even integer, so
																' bigger = 0, len = 1001 and tCountValue = 2 give
																' 500.
																bigger = CInt(bigger + len / tCountValue)
																If len > 1 Then
																	If Not col3DCheckId.Contains(tempGirder.Id.IntegerValue.ToString) Then
																		col3DCheckId.Add(tempGirder.Id.IntegerValue, tempGirder.Id.IntegerValue.ToString)
																	End If
																End If
                                                            Else
                                                                bforeWardStutas = True
                                                            End If
                                                            colGirderSolidElem.Add(tempGirder)
                                                            ' 通过悬挑连接件联系的梁，要判断梁总宽
															tempGirderArea = ConstructExtensionGirderAreaObj(tempGirder, girder, colTempCrossGirder, Poleobjs)
															Call AddGirderParam(tempGirder, tempGirderArea, iUpX, iUpY, girderParam)
														Else
															If tempGirder.Id = forwardGirder.Id Then
                                                                If (isEqual OrElse Math.Abs(girderDownHeight - iCenx) < PRECISION) And (bConstructJudgeLine = False) Then
																	bigger += len
																	If len > 1 Then
																		If Not col3DCheckId.Contains(tempGirder.Id.IntegerValue.ToString) Then
																			col3DCheckId.Add(tempGirder.Id.IntegerValue, tempGirder.Id.IntegerValue.ToString)
																		End If
																	End If
                                                                Else
                                                                    bforeWardStutas = True
                                                                End If
                                                                colGirderSolidElem.Add(tempGirder)
                                                                ' 通过悬挑连接件联系的梁，要判断梁总宽
																tempGirderArea = ConstructExtensionGirderAreaObj(tempGirder, girder, colTempCrossGirder, Poleobjs)
																Call AddGirderParam(tempGirder, tempGirderArea, iUpX, iUpY, girderParam)
															End If
														End If
                                                    Else
                                                        ' With no higher girder found, the whole of len goes
                                                        ' to bigger, however many equal-height girders were
                                                        ' counted.
                                                        If (isEqual OrElse Math.Abs(girderDownHeight - iCenx) < PRECISION) And (bConstructJudgeLine = False) Then
														    bigger += len
														    If len > 1 Then
															    If Not col3DCheckId.Contains(tempGirder.Id.IntegerValue.ToString) Then
																    col3DCheckId.Add(tempGirder.Id.IntegerValue, tempGirder.Id.IntegerValue.ToString)
															    End If
														    End If
                                                        Else
                                                            bforeWardStutas = True
                                                        End If
                                                        colGirderSolidElem.Add(tempGirder)
                                                        ' 通过悬挑连接件联系的梁，要判断梁总宽
													    tempGirderArea = ConstructExtensionGirderAreaObj(tempGirder, girder, colTempCrossGirder, Poleobjs)
													    Call AddGirderParam(tempGirder, tempGirderArea, iUpX, iUpY, girderParam)
                                                    End If
												End If
											End If

                                            ' A piece kept out of the length tallies is measured
                                            ' here instead. Its overlap area less the pole
                                            ' overlaps, and its side-edge length less ObjectLen,
                                            ' are each clamped at zero and multiplied by iCenx.
                                            ' For example, area 60000 less 10000 of poles, sides
                                            ' 300 + 300 less 200, and iCenx 500 add 25,000,000 to
                                            ' crossGirderVol and 200,000 to crossGirderArea.
                                            If bforeWardStutas = True Then
                                                Dim girderArea As Double = 0
                                                ' A piece without a matched overlap area starts from
                                                ' zero area.
                                                If Not tOverAreaObj Is Nothing Then
                                                    girderArea = tOverAreaObj.CalcArea
                                                End If

                                                Dim vertexObj As GraphicsBlock() = Nothing
                                                ' Each pole overlap found inside the piece's outline
                                                ' is subtracted from its area.
                                                Call GraphyMath.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, tOverAreaObj, Poleobjs, vertexObj)
                                                If Not vertexObj Is Nothing AndAlso vertexObj.Length > 0 Then
                                                    For Each vertTemp As GraphicsBlock In vertexObj
                                                        girderArea -= vertTemp.CalcArea
                                                    Next
                                                End If

                                                If girderArea < 0 Then girderArea = 0

                                                Dim lineLen As Double = 0
                                                If Not lstSideLine Is Nothing AndAlso lstSideLine.Length > 0 Then
                                                    For Each lineTemp As GraphicsBlock In lstSideLine
                                                        lineLen += lineTemp.CalcLen
                                                    Next
                                                End If
                                                lineLen -= ObjectLen
                                                If lineLen < 0 Then lineLen = 0

                                                crossGirderVol += girderArea * iCenx
                                                crossGirderArea += lineLen * iCenx
                                                ' The bottom face area is added only when the caller
                                                ' asks for it and the element's bottom lies within
                                                ' the girder's height range.
                                                If isAddBottom Then
                                                    If isAddBottomHeight Then
                                                        crossGirderArea += girderArea
                                                    End If
                                                End If

                                                ' Pieces measured by area are recorded in
                                                ' col3DCheckId whatever their length.
                                                If Not col3DCheckId.Contains(tempGirder.Id.IntegerValue.ToString) Then
                                                    col3DCheckId.Add(tempGirder.Id.IntegerValue, tempGirder.Id.IntegerValue.ToString)
                                                End If
                                            End If

                                        Next
									End If
								End If
							End If
						End If
					End If
				End If
			Next
		End If
	End Sub

    ''' <summary>
    ''' Searches the class's ColGirder for another main girder that crosses the given girder's
    ''' height range, has a top at least as high, overlaps its outline, and shares its joint point
    ''' lying inside curAreaGraphy. It returns True with bigger set at the first strictly higher
    ''' girder, while equal-height girders raise count and set IsEqual. The begin point is checked
    ''' when it lies inside curAreaGraphy, and the end point only otherwise.
    ''' </summary>
    Public Function IsHaveBiggerGirder(ByVal crossGirderParam As Collection, ByVal curAreaGraphy As GraphicsBlock, ByVal curGirder As Element, ByRef bigger As Element, ByRef IsEqual As Boolean, ByRef count As Double) As Boolean
        If crossGirderParam Is Nothing OrElse crossGirderParam.Count = 0 Then Return False
        ' Items are read by the positions GetCrossGirderLength uses. Items 4 and 5 reach IsCross
        ' in the same order the caller uses for its own girder, so the crossed local names do not
        ' change the test.
        Dim tempGirder As Element = crossGirderParam(1)
        Dim tGirderBeginPoint As PointDouble = CType(crossGirderParam(2), PointDouble)
        Dim tGirderEndPoint As PointDouble = CType(crossGirderParam(3), PointDouble)
        Dim tempGirderBeyondUpY As Integer = CInt(crossGirderParam(4))
        Dim tempGirderBeyondUpX As Integer = CInt(crossGirderParam(5))
        Dim beginUpHeight As Integer = CInt(crossGirderParam(6))

        Dim tempGirderArea As GraphicsBlock = CType(crossGirderParam(7), GraphicsBlock)

        ' With fewer than two girders in ColGirder there is nothing to compare, and count is left
        ' as the caller set it.
        If ColGirder Is Nothing OrElse ColGirder.Count = 0 OrElse ColGirder.Count = 1 Then
            Return False
        End If

        ' count restarts at 1 for the given girder itself, so two equal-height neighbours give 3.
        count = 1

        Dim judge As New Judgement

		For Each girderTemp As Element In ColGirder
            ' The caller's own girder, the given girder and girders that are not main girders are
            ' all skipped.
            If (curGirder IsNot Nothing AndAlso girderTemp.Id = curGirder.Id) OrElse _
            girderTemp.Id = tempGirder.Id OrElse Not judge.IsMainGirder(PubModule.m_doc, girderTemp) Then
                Continue For
            End If

            Dim upY As Integer = 0
            Dim upX As Integer = 0
            ' The out parameters come back as upX, upY and are passed to IsCross as upY, upX,
            ' matching the caller's order for the given girder.
            Call MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, girderTemp, upX, upY)
            Dim crossCenPoint As Double = 0

            ' crossCenPoint is wrapped in CInt, so IsCross writes into a temporary and that value
            ' is not kept.
            If IsCross(CInt(tempGirderBeyondUpY), CInt(tempGirderBeyondUpX), upY, upX, CInt(crossCenPoint)) Then
                Dim tUpHeight As Integer = 0
                Dim tDownHeight As Integer = 0
                Call MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, girderTemp, tUpHeight, tDownHeight, PubModule.m_app)
                ' Girders whose top is below the given girder's top are ignored, so every match is
                ' either equal (counted) or higher (returned).
                If tUpHeight >= beginUpHeight Then
                    If OverlayClass.IsOverGraphy(ConstructGirderAreaObj(girderTemp), tempGirderArea) Then
                        Dim tGirderLine As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, girderTemp)
                        ' A girder without a line graphic is skipped.
                        If tGirderLine Is Nothing Then Continue For
                        Dim tTmpBeg As New PointDouble
                        Dim tTmpEnd As New PointDouble
                        tGirderLine.GetBegEndPoint(tTmpBeg, tTmpEnd)
                        If LayerObjectClass.IsVisible(curAreaGraphy, tGirderBeginPoint) Then
                            If IsSamePoint(tTmpBeg, tGirderBeginPoint) OrElse IsSamePoint(tTmpEnd, tGirderBeginPoint) Then
                                If tUpHeight > beginUpHeight Then	'更高
                                    ' The first higher girder found ends the search, so
                                    ' equal-height girders later in ColGirder are not counted.
                                    bigger = girderTemp
                                    IsHaveBiggerGirder = True
                                    Exit Function
                                Else
                                    count += 1
                                    IsEqual = True
                                End If
                            End If
                        ElseIf LayerObjectClass.IsVisible(curAreaGraphy, tGirderEndPoint) Then
                            If IsSamePoint(tTmpBeg, tGirderEndPoint) OrElse IsSamePoint(tTmpEnd, tGirderEndPoint) Then
                                If tUpHeight > beginUpHeight Then	'更高
                                    bigger = girderTemp
                                    IsHaveBiggerGirder = True
                                    Exit Function
                                Else
                                    count += 1
                                    IsEqual = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
        ' Reached when no higher girder was found. count and IsEqual still reflect any
        ' equal-height matches, even though the result is False.
        Return False
    End Function

    ''' <summary>
    ''' Wraps a girder's outline, integer id and heights in an OverObjClass with priority 3 and
    ''' appends it to objParam, creating the collection if it is Nothing. Heights are rounded with
    ''' CInt, and GetCrossGirderLength passes iUpX as the top and iUpY as the bottom.
    ''' </summary>
    Private Sub AddGirderParam(ByVal girder As Element, ByVal girderAreaGraphy As GraphicsBlock, ByVal girderUpheight As Double, ByVal girderDownheight As Double, ByRef objParam As Collection)
		If objParam Is Nothing Then objParam = New Collection
		Dim newObjParam As New OverObjClass
		newObjParam.obj = girderAreaGraphy
		newObjParam.id = girder.Id.IntegerValue
		newObjParam.priority = 3
		newObjParam.upHeight = CInt(girderUpheight)
		newObjParam.downHeight = CInt(girderDownheight)
		objParam.Add(newObjParam)
	End Sub

End Class
