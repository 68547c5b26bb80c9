' Draws a column's rebar as 2D line work in the active view and labels it with text notes,
' handling one numbered rebar group at a time. DrawRebarLine builds two unbound reference axes
' from the host's view bounding box, then sends each group to VerticalRebar, or to LoopRebar when
' the class name is "箍筋" or "拉筋". Both routines read the UpLine and RightLine fields, so
' DrawRebarLine must set them first, and RebarDataDic must already be filled by GetRabarType. The
' counter Num counts groups: VerticalRebar turns it into a rightward offset, and LoopRebar
' advances it by reference.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Func
Imports RebarDraw.Command
Imports DBB = Autodesk.Revit.DB
Imports rvtApp = Autodesk.Revit.ApplicationServices
Imports rvtDb = Autodesk.Revit.DB
Imports rvtUi = Autodesk.Revit.UI
Public Class ColumnClass
	Inherits HostRebarDataClass
	Public Overrides Sub DrawRebarLine()
		Dim hostele = doc.GetElement(hostId)
		Dim Num = 0
		' ZJNum trails Num by one and only grows on vertical groups, so LoopRebar receives the
		' index of the last vertical group drawn (-1 if none yet).
		Dim ZJNum = -1
		Dim Hostboundingbox = doc.GetElement(hostId).BoundingBox(doc.ActiveView)
		' UpLine runs along the view's up direction through the box's Max corner. RightLine runs
		' along the right direction through its Min corner. Once unbound, each acts as an infinite
		' axis that later projections snap onto.
		UpLine = Line.CreateBound(Hostboundingbox.Max, Hostboundingbox.Max - doc.ActiveView.UpDirection * heightValue)
		RightLine = Line.CreateBound(Hostboundingbox.Min, Hostboundingbox.Min - doc.ActiveView.RightDirection)
		RightLine.MakeUnbound()
		UpLine.MakeUnbound()
		For Each rebarListItem In GetReabrNumberDic()
			Dim CurveList As List(Of Curve) = RevitLib.RevitVersionClass.GetCenterlineCurves(doc.GetElement(rebarListItem.Value(0)), False, False, False, MultiplanarOption.IncludeAllMultiplanarCurves, 0)
			' The first rebar of each group decides its class, so every bar in a group is assumed
			' to share one ClassName.
			If RebarDataDic(rebarListItem.Value(0)).ClassName <> "箍筋" And RebarDataDic(rebarListItem.Value(0)).ClassName <> "拉筋" Then
				VerticalRebar(CurveList, RebarDataDic(rebarListItem.Value(0)).ClassName, Num, rebarListItem)
				Num += 1
				ZJNum += 1
			Else
				LoopRebar(rebarListItem.Value, RebarDataDic(rebarListItem.Value(0)).ClassName, Num, ZJNum, rebarListItem)
			End If
		Next
	End Sub
	Public heightValue As Double = 1000
	''' <summary>
	''' UpLine and RightLine stay Nothing until DrawRebarLine assigns them; the drawing routines
	''' dereference them without checks.
	''' </summary>
	Public UpLine As Line = Nothing
	Public RightLine As Line = Nothing
	Public Overrides Sub GetRabarType()
		' DrawRebarLine indexes RebarDataDic by rebar id, so this must run before drawing or those
		' lookups fail.
		RebarDataDic = BeamRebarClass.GetRebarDataClassList(doc, HostRebarList, "柱")
	End Sub
	Sub New(ByVal m_doc As Document, ByVal hostId As ElementId, ByVal HostRebarList As List(Of Rebar), RebarTagStyleClass As RebarTagStyleClass, ByVal TagTypeId As ElementId)
		init(m_doc, hostId, HostRebarList)
		Me.RebarTagStyleClass = RebarTagStyleClass
		Me.TagTypeId = TagTypeId
		' Red projection lines are set only by this overload. The other constructor does not
		' assign RebarTagStyleClass, which VerticalRebar reads when placing text.
		OverRideColor.SetProjectionLineColor(New Color(255, 0, 0))
	End Sub
	Sub New(ByVal m_doc As Document, ByVal hostId As ElementId, ByVal HostRebarList As List(Of Rebar))
		init(m_doc, hostId, HostRebarList)
	End Sub
	''' <summary>
	''' 标注竖向钢筋
	''' </summary>
	''' <param name="CurveList"></param>
	''' <param name="RebarType"></param>
	''' <param name="Num"></param>
	''' <param name="RebarData"></param>
	Private Sub VerticalRebar(ByVal CurveList As List(Of Curve), ByVal RebarType As String, ByVal Num As Integer, ByVal RebarData As KeyValuePair(Of String, List(Of ElementId)))

		' Flattens the rebar centerline into the view's right/up plane before the drawn elements
		' are created from it.
		Dim NewCurveList = ConvertCurvesToTargetView(CurveList, doc.ActiveView.RightDirection, doc.ActiveView.UpDirection)
		Dim newelist = DrawRebarLineStyle(NewCurveList, RebarType)

		' Rotates the drawn set 90° about an axis along ViewDirection through the centre of their
		' combined view bounding box. On failure the stack trace is shown and only this rotation
		' is rolled back.
		Dim L As Transaction = New Transaction(doc, "Eventhing")
		Try
			L.Start()
			Dim collisns As List(Of ElementId) = New List(Of ElementId)
			Dim maxX As Double = Double.MinValue
			Dim maxY As Double = Double.MinValue
			Dim maxZ As Double = Double.MinValue

			Dim minX As Double = Double.MaxValue
			Dim minY As Double = Double.MaxValue
			Dim minZ As Double = Double.MaxValue

			For Each col As Element In newelist
				Dim colCurve As Curve = DirectCast(col.Location, LocationCurve).Curve
				Dim boundingBox As BoundingBoxXYZ = col.BoundingBox(doc.ActiveView)

				If boundingBox.Max.X > maxX Then
					maxX = boundingBox.Max.X
				End If
				If boundingBox.Max.Y > maxY Then
					maxY = boundingBox.Max.Y
				End If
				If boundingBox.Max.Z > maxZ Then
					maxZ = boundingBox.Max.Z
				End If

				If boundingBox.Min.X < minX Then
					minX = boundingBox.Min.X
				End If
				If boundingBox.Min.Y < minY Then
					minY = boundingBox.Min.Y
				End If
				If boundingBox.Min.Z < minZ Then
					minZ = boundingBox.Min.Z
				End If

				collisns.Add(col.Id)
			Next
			Dim maxPoint As XYZ = New XYZ((maxX + minX) / 2, (maxY + minY) / 2, (maxZ + minZ) / 2)

			ElementTransformUtils.RotateElements(doc, collisns, Line.CreateBound(maxPoint, maxPoint + doc.ActiveView.ViewDirection * 2), Math.PI / 2)
			L.Commit()
		Catch ex As Exception
			MsgBox(ex.StackTrace, , "提示")
			L.RollBack()
		End Try

		Dim ElementIdList = newelist.Select(Function(e) e.Id).ToList
		Dim lenghList As New List(Of Double)

		' L1 is the longest drawn segment. The loop below picks the first segment whose length
		' matches it to three decimals; that segment anchors both the placement and the summary
		' tag.
		Dim L1 = newelist.Max(Function(e) DirectCast(e.Location, LocationCurve).Curve.Length)
		' lenghList is read at the same index as newelist, so it is expected to hold one length
		' per drawn element in the same order.
		BasePublicClass.GetRebarLength(doc.GetElement(RebarData.Value(0)), "四舍五入", "1毫米", "毫米单位", "0", lenghList)

		Dim Ele As Element = Nothing
		For index = 0 To newelist.Count - 1
			Dim newcurris = DirectCast(newelist(index).Location, LocationCurve).Curve
			Dim LarL = Math.Round(newcurris.Length, 3)
			Dim SmallL = Math.Round(L1, 3)
			If LarL = SmallL Then
				Ele = newelist(index)
				Exit For
			End If
		Next
		If Ele Is Nothing Then Return
		Dim EleLine = DirectCast(DirectCast(Ele.Location, LocationCurve).Curve, DBB.Line)

		Dim Point0 = EleLine.GetEndPoint(0)
		Dim Point1 = EleLine.GetEndPoint(1)
		Dim meddilePoint = EleLine.Evaluate(0.5, True)

		' vector1 carries the longest segment's midpoint onto the vertical UpLine axis.
		Dim IntersectionPoint = UpLine.Project(meddilePoint).XYZPoint
		Dim vector1 = IntersectionPoint.Subtract(meddilePoint).Normalize() * IntersectionPoint.DistanceTo(meddilePoint)

		' Millimetres to feet, 800 mm per group after a 500 mm start: Num = 0 gives 500 mm (about
		' 1.64 ft), Num = 2 gives 2100 mm (about 6.89 ft).
		Dim TagOffSet = doc.ActiveView.RightDirection * (800 * Num + 500) / 304.8

		Dim pointEnd As XYZ = Nothing
		' linetest is a horizontal line heightValue below RightLine. The endpoint nearer to it is
		' the lower end, and that end is snapped onto RightLine's level. On a tie Point1 is used.
		Dim linetest = DBB.Line.CreateBound(RightLine.Origin - doc.ActiveView.UpDirection * heightValue, RightLine.Origin - doc.ActiveView.UpDirection * heightValue + doc.ActiveView.RightDirection * 1)
		linetest.MakeUnbound()
		If linetest.Distance(Point0) = linetest.Distance(Point1) OrElse linetest.Distance(Point0) > linetest.Distance(Point1) Then
			Dim pie1 = RightLine.Project(Point1).XYZPoint
			pointEnd = pie1.Subtract(Point1).Normalize() * Point1.DistanceTo(pie1)
		ElseIf linetest.Distance(Point0) < linetest.Distance(Point1) Then
			Dim pie2 = RightLine.Project(Point0).XYZPoint
			pointEnd = pie2.Subtract(Point0).Normalize() * Point0.DistanceTo(pie2)
		End If

		L = New Transaction(doc, "Eventhing")
		L.Start()
		' One move applies all three offsets: midpoint onto UpLine, lower end onto RightLine, then
		' the per-group shift right.
		ElementTransformUtils.MoveElements(doc, ElementIdList, vector1 + TagOffSet + pointEnd)
		L.Commit()
		If Not Ele.IsValidObject Then Return
		Dim rebarnubmer As String = Nothing
		Dim Lenght As Double = 0
		Dim IDstyle As String = Nothing
		BasePublicClass.SelectBH(IDstyle, doc.GetElement(doc.GetElement(RebarData.Value(0)).GetTypeId()).Name)
		For Each para As Parameter In doc.GetElement(RebarData.Value(0)).Parameters
			If para.Definition.Name = "钢筋长度" Then
				Lenght = Math.Round(para.AsDouble() * 304.8, 3, MidpointRounding.AwayFromZero)
			ElseIf para.Definition.Name = "钢筋直径" Then
				rebarnubmer = para.AsValueString()
			End If
		Next
		' Builds the summary label. For key "3", four bars, a diameter string "20 mm" and a length
		' of 3000.4 mm, it reads N3-4-<IDstyle>20-3000mm -<RebarType>.
		Dim str = "N" & RebarData.Key & "-" & RebarData.Value.Count & "-" & IDstyle & Trim(rebarnubmer.Replace("m", " ")) & "-" & Math.Round(Lenght) & "mm -" & RebarType
		L.Start()

		EleLine = DirectCast(DirectCast(Ele.Location, LocationCurve).Curve, DBB.Line)
		meddilePoint = EleLine.Evaluate(0.5, True)
		EleLine.MakeUnbound()
		' Bounded copy of the UpLine axis, used only to test whether a segment runs vertically.
		Dim linetest0 = DBB.Line.CreateBound(UpLine.Origin - UpLine.Direction * heightValue, UpLine.Origin + UpLine.Direction * heightValue)
		For index = 0 To newelist.Count - 1
			Dim curris = DirectCast(newelist(index).Location, LocationCurve).Curve
			If TypeOf curris Is Arc Then
				Continue For
			End If
			Dim NewPoint = curris.Evaluate(0.5, True)
			Dim LarL = Math.Round(curris.Length, 3)
			' Only the first segment matching the longest length gets the summary. Clearing str
			' afterwards sends equal-length segments to the plain length-label branch.
			If LarL = Math.Round(L1, 3) And str <> "" Then
				Dim tag As TextNote = Nothing
				tag = DragLogoClass.NewTextNote(doc, doc.ActiveView, RebarTagStyleClass.TextStyle, NewPoint + doc.ActiveView.RightDirection * -1, Math.PI / 2, str.Length * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, str)
				DragLogoClass.NewTextNote(doc, doc.ActiveView, RebarTagStyleClass.LenghStyle, NewPoint + doc.ActiveView.RightDirection * -0.5, Math.PI / 2, Math.Round(lenghList(index), 0) * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, Math.Round(lenghList(index), 0))
				Dim TagPoint = RightLine.Project(NewPoint).XYZPoint
				' Lifts the summary tag onto RightLine's level, then 4.5 ft up.
				Dim TagTranLation = TagPoint.Subtract(NewPoint).Normalize() * NewPoint.DistanceTo(TagPoint) + doc.ActiveView.UpDirection * 4.5

				ElementTransformUtils.MoveElement(doc, tag.Id, TagTranLation)
				str = ""
				Continue For
			Else
				If Not BasePublicClass.IsParallelLine(curris, linetest0) Then
					Dim paint As Double = 0
					' Rotates the text to the segment's direction. Right × Up equals
					' ViewDirection, so an upward segment gives π/2 and a downward one gives 2π −
					' π/2 = 3π/2.
					If DrawDimensionsProlife.IsSameXyz(doc.ActiveView.RightDirection.CrossProduct(DirectCast(curris, DBB.Line).Direction).Normalize, doc.ActiveView.ViewDirection, 0.001) Then
						paint = doc.ActiveView.RightDirection.AngleTo(DirectCast(curris, DBB.Line).Direction)
					Else
						paint = Math.PI * 2 - doc.ActiveView.RightDirection.AngleTo(DirectCast(curris, DBB.Line).Direction)
					End If
					' ve1 points from the longest segment's midpoint toward this segment's start,
					' so the label is pushed outward along the bar, away from its middle.
					Dim ve1 = EleLine.Project(curris.GetEndPoint(0)).XYZPoint.Subtract(meddilePoint).Normalize()
					Dim tag As TextNote = DragLogoClass.NewTextNote(doc, doc.ActiveView, RebarTagStyleClass.LenghStyle, NewPoint - doc.ActiveView.UpDirection * 0.17 + ve1 * 0.3, paint, Math.Round(lenghList(index), 0) * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, Math.Round(lenghList(index), 0))
				Else
					DragLogoClass.NewTextNote(doc, doc.ActiveView, RebarTagStyleClass.LenghStyle, NewPoint, Math.PI / 2, Math.Round(lenghList(index), 0) * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, Math.Round(lenghList(index), 0))
				End If

			End If
		Next
		L.Commit()

	End Sub
	''' <summary>
	''' 标注箍筋和拉筋
	''' </summary>
	Private Sub LoopRebar(ByVal CurveList As List(Of ElementId), ByVal RebarType As String, ByRef Num As Integer, ByVal ZJNUM As Integer, ByVal RebarData As KeyValuePair(Of String, List(Of ElementId)))
		Dim CenterLine As DBB.Line = Line.CreateBound(UpLine.Origin - UpLine.Direction * 5000, UpLine.Origin + UpLine.Direction * 5000)
		Dim newcurh = GetCHoopLine(CurveList, CenterLine, doc)
		' Groups hoop curves by the exact distance of each midpoint from UpLine. Curves at the
		' same offset share a key.
		Dim dic As New Dictionary(Of Double, List(Of Curve))
		For index = 0 To newcurh.Count - 1
			Dim dis = UpLine.Distance(newcurh(index).Evaluate(0.5, True))
			If Not dic.ContainsKey(dis) Then
				dic.Add(dis, New List(Of Curve))
			End If

			dic(dis).Add(newcurh(index))
		Next
		Dim dic2 As New List(Of Curve)
		' Walks backwards so removing keys does not shift the indexes still to be visited. Every
		' single-curve group is merged into one list stored under key 0. For example, distances
		' 1.2, 1.2 and 3.0 end as {1.2: [a, b], 0: [c]}.
		For index0 = dic.Count - 1 To 0 Step -1
			If dic.Values(index0).Count = 1 Then
				dic2.Add(dic.Values(index0)(0))
				dic.Remove(dic.Keys(index0))
			End If
		Next
		If dic2.Count <> 0 And dic2.Count <> 0 Then
			dic.Add(0, dic2)
		End If
		Dim dicgroup As Dictionary(Of List(Of Curve), Integer) = New Dictionary(Of List(Of Curve), Integer)
		LoopRebarGroupCalc(dic, dicgroup)
		For Each dynamicArgument As List(Of Curve) In dicgroup.Keys
			newcurh = dynamicArgument
			Dim newelist = CraeteRebarHoopLine(newcurh, RebarType, UpLine, RightLine, Num, ZJNUM)
			CraeteRebarText(RebarData, dic, newcurh, RebarType, dicgroup, newelist, UpLine, RightLine)
			' Num is ByRef, so each drawn hoop group also pushes later vertical groups further
			' right in DrawRebarLine.
			Num += 1
		Next
	End Sub

End Class
