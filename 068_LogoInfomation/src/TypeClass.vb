' Draws straight and loop rebar groups of a host element as detail lines in the active Revit view
' and labels them with text notes. DrawRebarLine builds two reference lines from the host's
' bounding box in the view, then walks the numbered rebar groups. Straight groups go through
' VerticalRebar, while 箍筋 and 拉筋 groups go through LoopRebar. Both read RebarDataDic, which
' GetRabarType fills, and UpLine and RightLine, which DrawRebarLine sets first. A shared counter
' NUM moves each drawing further right so that successive groups do not overlap.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.ApplicationServices
Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports BaseControlLib
Imports RevitExtension
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports BasePublicClass
Imports System.Math
Imports RevitDevHelper
Imports NetExtension
Imports SqlDbOperating
Imports LockClass
Imports ProjectXmlAndImge
Imports RevitGeometryLib
Imports RebarTagStyleClass
Imports Func
Imports RevitLib

''' <summary>
''' Reuses HostRebarDataClass state (hostId, HostRebarList, RebarDataDic, tag style) and overrides
''' its drawing and type-loading steps.
''' </summary>
Public Class TypeClass
    Inherits HostRebarDataClass
    ''' <summary>
    ''' Unbounded line through the host box's Max corner along the view's up direction; drawings are
    ''' shifted sideways onto it.
    ''' </summary>
    Public UpLine As Line = Nothing
    ''' <summary>
    ''' Unbounded line through the host box's Min corner along the view's right direction; drawings
    ''' and name labels are shifted vertically onto it.
    ''' </summary>
    Public RightLine As Line = Nothing
    ''' <summary>
    ''' Length in Revit internal units (feet), used to build UpLine before it is unbounded, to place
    ''' the helper line in VerticalRebar far below RightLine, and to bound testLine2.
    ''' </summary>
    Public heightValue As Double = 1000
    ''' <summary>
    ''' VerticalRebar reads RebarTagStyleClass.TextStyle and LenghStyle, which this overload
    ''' assigns.
    ''' </summary>
    Public Sub New(ByVal m_doc As Document, ByVal hostId As ElementId, ByVal HostRebarList As List(Of Rebar), ByVal RebarTagStyleClass As RebarTagStyleClass, ByVal TagTypeId As ElementId)
        init(m_doc, hostId, HostRebarList)
        Me.RebarTagStyleClass = RebarTagStyleClass
        Me.TagTypeId = TagTypeId
        OverRideColor.SetProjectionLineColor(New Color(255, 0, 0))
    End Sub

    Public Sub New(ByVal m_doc As Document, ByVal hostId As ElementId, ByVal HostRebarList As List(Of Rebar))
        init(m_doc, hostId, HostRebarList)
    End Sub

    ''' <summary>
    ''' Must run after GetRabarType, because every group is looked up in RebarDataDic by its first
    ''' element id.
    ''' </summary>
    Public Overrides Sub DrawRebarLine()

        Dim m_z As Element = FuncIxreVik.PubModule.doc.GetElement(hostId)
        Dim NUM As Integer = 0
        Dim ZJNUM As Integer = -1
        Dim bbox As BoundingBoxXYZ = FuncIxreVik.PubModule.doc.GetElement(hostId).BoundingBox(FuncIxreVik.PubModule.doc.ActiveView)
        ' Only the direction matters, because the line is unbounded next; heightValue just gives a
        ' non-degenerate segment.
        UpLine = Line.CreateBound(bbox.Max, bbox.Max - FuncIxreVik.PubModule.doc.ActiveView.UpDirection * heightValue)
        RightLine = Line.CreateBound(bbox.Min, bbox.Min - FuncIxreVik.PubModule.doc.ActiveView.RightDirection)
        RightLine.MakeUnbound()
        UpLine.MakeUnbound()
        ' NUM counts the drawings placed so far and sets each one's right offset. ZJNUM starts at
        ' -1 and rises only for straight groups, so it is 1 once two straight groups are drawn.
        For Each item In GetReabrNumberDic()
            Dim Rebar_Fx_List As List(Of Curve) = RevitVersionClass.GetCenterlineCurves(FuncIxreVik.PubModule.doc.GetElement(item.Value(0)), False, False, False, MultiplanarOption.IncludeAllMultiplanarCurves, 0)
            ' The first bar's class decides the branch for the whole group.
            If RebarDataDic(item.Value(0)).ClassName <> "箍筋" And RebarDataDic(item.Value(0)).ClassName <> "拉筋" Then '不是箍筋方向的钢筋
                VerticalRebar(Rebar_Fx_List, RebarDataDic(item.Value(0)).ClassName, NUM, item) '基础钢筋
                NUM = NUM + 1
                ZJNUM = ZJNUM + 1
            Else
                ' NUM is passed ByRef and LoopRebar advances it once per merged group, so a loop
                ' group that yields two merged lists moves NUM from 1 to 3.
                LoopRebar(item.Value, RebarDataDic(item.Value(0)).ClassName, NUM, ZJNUM, item)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fills RebarDataDic, which DrawRebarLine indexes by element id.
    ''' </summary>
    Public Overrides Sub GetRabarType()
        RebarDataDic = BeamRebarClass.GetRebarDataClassList(FuncIxreVik.PubModule.doc, HostRebarList)
    End Sub

    ''' <summary>
    ''' Draws the first bar's centerline as lines, turns them upright, moves them beside the host at
    ''' an offset set by Num, then adds one name note and a length note per segment.
    ''' </summary>
    Private Sub VerticalRebar(ByVal CurveList As List(Of Curve), ByVal RebarType As String, ByVal Num As Integer, ByVal RebarData As KeyValuePair(Of String, List(Of ElementId)))

        Dim RebarCurveList As List(Of Curve) = ConvertCurvesToTargetView(CurveList, FuncIxreVik.PubModule.doc.ActiveView.RightDirection, FuncIxreVik.PubModule.doc.ActiveView.UpDirection)

        ' The returned elements must have LocationCurve locations, because every later cast
        ' depends on it.
        Dim NewRecList As List(Of Element) = DrawRebarLineStyle(RebarCurveList, RebarType) '创建直线钢筋
        Dim trans As New Transaction(FuncIxreVik.PubModule.doc, "Eventhing")
        Try
            trans.Start()
            Dim RotateIds As New List(Of ElementId)
            ' Union of the new lines' view boxes, so the group rotates about its own center.
            Dim MaxX As Double = Double.MinValue
            Dim MaxY As Double = Double.MinValue
            Dim MaxZ As Double = Double.MinValue
            Dim MinX As Double = Double.MaxValue
            Dim MinY As Double = Double.MaxValue
            Dim MinZ As Double = Double.MaxValue
            For Each NewRec As Element In NewRecList
                Dim RecCurve As Curve = DirectCast(NewRec.Location, LocationCurve).Curve
                Dim RecBox As BoundingBoxXYZ = NewRec.BoundingBox(FuncIxreVik.PubModule.doc.ActiveView)
                If RecBox.Max.X > MaxX Then MaxX = RecBox.Max.X
                If RecBox.Max.Y > MaxY Then MaxY = RecBox.Max.Y
                If RecBox.Max.Z > MaxZ Then MaxZ = RecBox.Max.Z
                If RecBox.Min.X < MinX Then MinX = RecBox.Min.X
                If RecBox.Min.Y < MinY Then MinY = RecBox.Min.Y
                If RecBox.Min.Z < MinZ Then MinZ = RecBox.Min.Z
                RotateIds.Add(NewRec.Id)
            Next
            Dim CenterPoint As New XYZ((MaxX + MinX) / 2, (MaxY + MinY) / 2, (MaxZ + MinZ) / 2)
            ' Quarter turn about an axis through the center along the view direction, so the
            ' drawing turns within the view plane. On failure the stack trace is shown and the
            ' rotation rolled back, and the method carries on.
            ElementTransformUtils.RotateElements(FuncIxreVik.PubModule.doc, RotateIds, Line.CreateBound(CenterPoint, CenterPoint + FuncIxreVik.PubModule.doc.ActiveView.ViewDirection * 2), PI / 2)
            trans.Commit()
        Catch ex As Exception
            MsgBox(ex.StackTrace, MsgBoxStyle.OkOnly, "提示")
            trans.RollBack()
        End Try
        Dim RecId As List(Of ElementId) = NewRecList.Select(Function(e) e.Id).ToList()
        Dim TxtLenght As New List(Of Double)
        ' NewRecList must be non-empty here.
        Dim maxLenght As Double = NewRecList.Max(Function(e) DirectCast(e.Location, LocationCurve).Curve.Length)
        ' Fills TxtLenght with lengths rounded to whole millimetres; it is read later by the same
        ' index as NewRecList, so it must match that list's count and order.
        BasePublicClass.GetRebarLength(FuncIxreVik.PubModule.doc.GetElement(RebarData.Value(0)), "四舍五入", "1毫米", "毫米单位", "0", TxtLenght)
        '放到视图里
        Dim ChooseElement As Element = Nothing
        ' The first segment whose length equals the longest, to three decimals, anchors the
        ' placement and receives the name label.
        For i = 0 To NewRecList.Count - 1
            Dim rec As Curve = DirectCast(NewRecList(i).Location, LocationCurve).Curve
            If Math.Round(rec.Length, 3) = Math.Round(maxLenght, 3) Then
                ChooseElement = NewRecList(i)
                Exit For
            End If
        Next
        If ChooseElement Is Nothing Then Exit Sub
        Dim recLine As Line = DirectCast(DirectCast(ChooseElement.Location, LocationCurve).Curve, Line)
        Dim pt1 As XYZ = recLine.GetEndPoint(0)
        Dim pt2 As XYZ = recLine.GetEndPoint(1)

        Dim OriginPoint As XYZ = recLine.Evaluate(0.5, True)

        ' Vector from the anchor's midpoint to its foot on UpLine, which lines the midpoint up
        ' sideways with the host box's Max corner.
        Dim Upnear As XYZ = UpLine.Project(OriginPoint).XYZPoint
        Dim UpVector As XYZ = (Upnear.Subtract(OriginPoint).Normalize() * Upnear.DistanceTo(OriginPoint))

        ' Offset in millimetres converted to feet (304.8 mm per foot). Num 0 gives 500 mm, about
        ' 1.64 ft, and Num 2 gives 2100 mm, about 6.89 ft, so each drawing sits 800 mm right of
        ' the last.
        Dim RightVector As XYZ = FuncIxreVik.PubModule.doc.ActiveView.RightDirection * (800 * Num + 500) / 304.8
        Dim RightNearVector As XYZ = Nothing
        ' Horizontal helper line heightValue below RightLine; the anchor endpoint nearer to it is
        ' the lower one in the view.
        Dim testLine As Line = Line.CreateBound(RightLine.Origin - FuncIxreVik.PubModule.doc.ActiveView.UpDirection * heightValue, RightLine.Origin - FuncIxreVik.PubModule.doc.ActiveView.UpDirection * heightValue + (FuncIxreVik.PubModule.doc.ActiveView.RightDirection * 1))
        testLine.MakeUnbound()


        ' On a tie pt2 is used. The lower endpoint's offset to RightLine becomes the vertical
        ' shift, so the bar's bottom lands at the host box's Min level.
        If testLine.Distance(pt1) = testLine.Distance(pt2) OrElse testLine.Distance(pt1) > testLine.Distance(pt2) Then
            Dim Leftnear As XYZ = RightLine.Project(pt2).XYZPoint
            RightNearVector = (Leftnear.Subtract(pt2).Normalize() * pt2.DistanceTo(Leftnear))
        ElseIf testLine.Distance(pt1) < testLine.Distance(pt2) Then
            Dim Leftnear As XYZ = RightLine.Project(pt1).XYZPoint
            RightNearVector = (Leftnear.Subtract(pt1).Normalize() * pt1.DistanceTo(Leftnear))
        End If

        trans = New Transaction(FuncIxreVik.PubModule.doc, "Eventhing")
        trans.Start()
        ' One move applies the sideways alignment, the Num-based right offset and the vertical
        ' drop together.
        ElementTransformUtils.MoveElements(FuncIxreVik.PubModule.doc, RecId, UpVector + RightVector + RightNearVector)

        trans.Commit()

        ' No labels are drawn if the anchor is no longer valid after the move.
        If Not ChooseElement.IsValidObject Then Exit Sub
        Dim Diameter As String = Nothing
        Dim Lenghtvalue As Double = 0
        Dim lenghtstr As String = ""
        Dim BarNumber As String = Nothing
        BasePublicClass.SelectBH(BarNumber, FuncIxreVik.PubModule.doc.GetElement(FuncIxreVik.PubModule.doc.GetElement(RebarData.Value(0)).GetTypeId()).Name)
        For Each para As Parameter In FuncIxreVik.PubModule.doc.GetElement(RebarData.Value(0)).Parameters
            If para.Definition.Name = "钢筋长度" Then
                ' 钢筋长度 is stored in feet, so multiplying by 304.8 gives millimetres; for example
                ' 8.04 ft gives 2450.592 mm.
                Dim lenght As Double = Math.Round(para.AsDouble * 304.8, 3, MidpointRounding.AwayFromZero)
                Lenghtvalue = lenght
            ElseIf para.Definition.Name = "钢筋直径" Then
                Diameter = para.AsValueString()
            End If
        Next
        ' Example: key 3, four bars, BarNumber B, diameter "12 mm" and length 2450.592 give
        ' "N3-4-B12-2451mm -" followed by the class name. Replacing m with spaces and trimming
        ' removes the unit.
        Dim RebarNameStr As String = "N" & RebarData.Key & "-" & RebarData.Value.Count & "-" & BarNumber & Trim(Diameter.Replace("m", " ")) & "-" & Math.Round(Lenghtvalue) & "mm " & "-" & RebarType
        trans.Start()

        ' Read again after the move, then unbounded so that segment starts can be projected onto
        ' the anchor's full line.
        recLine = DirectCast(DirectCast(ChooseElement.Location, LocationCurve).Curve, Line)
        OriginPoint = recLine.Evaluate(0.5, True)
        recLine.MakeUnbound()
        ' Bounded copy of UpLine, used only as the vertical reference in the parallel test.
        Dim testLine2 As Line = Line.CreateBound(UpLine.Origin - UpLine.Direction * heightValue, UpLine.Origin + UpLine.Direction * heightValue)
        For id = 0 To NewRecList.Count - 1
            Dim rec1 As Curve = DirectCast(NewRecList(id).Location, LocationCurve).Curve
            ' Arcs get no note; every other curve is cast to Line below, so the drawn segments
            ' must be arcs or lines.
            If TypeOf rec1 Is Arc Then Continue For
            Dim recPoint As XYZ = rec1.Evaluate(0.5, True)
            ' Only the first longest segment gets the name. Clearing RebarNameStr sends later
            ' segments of equal length to the length-note branch.
            If Math.Round(rec1.Length, 3) = Math.Round(maxLenght, 3) And RebarNameStr <> "" Then

                Dim txt As TextNote = Nothing
                ' Both notes are upright (PI/2) and sit 1 ft and 0.5 ft left of the midpoint.
                ' Their widths are the name's character count times 0.007 and the rounded length
                ' value times 0.007.
                txt = DragLogoClass.NewTextNote(FuncIxreVik.PubModule.doc, FuncIxreVik.PubModule.doc.ActiveView, RebarTagStyleClass.TextStyle, recPoint + FuncIxreVik.PubModule.doc.ActiveView.RightDirection * -1, PI / 2, RebarNameStr.Length * 0.007, TextAlignFlags.TEF_ALIGN_CENTER, RebarNameStr)
                DragLogoClass.NewTextNote(FuncIxreVik.PubModule.doc, FuncIxreVik.PubModule.doc.ActiveView, RebarTagStyleClass.LenghStyle, recPoint + FuncIxreVik.PubModule.doc.ActiveView.RightDirection * -0.5, PI / 2, Math.Round(TxtLenght(id), 0) * 0.007, TextAlignFlags.TEF_ALIGN_CENTER, Math.Round(TxtLenght(id), 0))
                Dim Upnear1 As XYZ = RightLine.Project(recPoint).XYZPoint
                ' The name note is moved by the midpoint's offset to RightLine plus 4.5 ft up, so
                ' its height follows the host box's Min level and not the bar.
                Dim UpVector1 As XYZ = (Upnear1.Subtract(recPoint).Normalize() * recPoint.DistanceTo(Upnear1)) + FuncIxreVik.PubModule.doc.ActiveView.UpDirection * 4.5
                ElementTransformUtils.MoveElement(FuncIxreVik.PubModule.doc, txt.Id, UpVector1)
                RebarNameStr = ""
            Else
                If BasePublicClass.IsParallelLine(rec1, testLine2) = False Then
                    Dim rectLine As Line = DirectCast(rec1, Line)
                    Dim ToHorizontalAngle As Double = 0
                    ' AngleTo returns 0 to π, and the cross product's sign against the view
                    ' direction sets the turn direction, giving a range of 0 to 2π. A segment
                    ' pointing 45° below the right direction gives 2π - π/4 = 7π/4.
                    If DrawDimensionsProlife.IsSameXyz(FuncIxreVik.PubModule.doc.ActiveView.RightDirection.CrossProduct(rectLine.Direction).Normalize, FuncIxreVik.PubModule.doc.ActiveView.ViewDirection, 0.001) Then
                        ToHorizontalAngle = FuncIxreVik.PubModule.doc.ActiveView.RightDirection.AngleTo(rectLine.Direction)
                    Else
                        ToHorizontalAngle = ((PI * 2) - FuncIxreVik.PubModule.doc.ActiveView.RightDirection.AngleTo(rectLine.Direction))
                    End If
                    ' Unit vector along the anchor line, from its midpoint toward this segment's
                    ' start; the note is pushed 0.3 ft that way and 0.17 ft down.
                    Dim IsRightVecotr As XYZ = recLine.Project(rec1.GetEndPoint(0)).XYZPoint.Subtract(OriginPoint).Normalize()
                    Dim txt As TextNote = DragLogoClass.NewTextNote(FuncIxreVik.PubModule.doc, FuncIxreVik.PubModule.doc.ActiveView, RebarTagStyleClass.LenghStyle, recPoint - FuncIxreVik.PubModule.doc.ActiveView.UpDirection * 0.17 + IsRightVecotr * 0.3, ToHorizontalAngle, Math.Round(TxtLenght(id), 0) * 0.007, TextAlignFlags.TEF_ALIGN_CENTER, Math.Round(TxtLenght(id), 0))
                Else
                    ' Segments parallel to the view's up direction get an upright note at their
                    ' midpoint.
                    DragLogoClass.NewTextNote(FuncIxreVik.PubModule.doc, FuncIxreVik.PubModule.doc.ActiveView, RebarTagStyleClass.LenghStyle, recPoint, PI / 2, Math.Round(TxtLenght(id), 0) * 0.007, TextAlignFlags.TEF_ALIGN_CENTER, Math.Round(TxtLenght(id), 0))
                End If
            End If
        Next
        trans.Commit()


    End Sub

    ''' <summary>
    ''' Curves are grouped by distance from UpLine and single curves are pooled together.
    ''' LoopRebarGroupCalc then merges the groups, and each merged list is drawn and labelled.
    ''' </summary>
    Private Sub LoopRebar(ByVal CurveList As List(Of ElementId), ByVal RebarType As String, ByRef Num As Integer, ByVal ZJNUM As Integer, ByVal RebarData As KeyValuePair(Of String, List(Of ElementId)))
        ' Copy of UpLine bounded to ±5000 ft, passed to GetCHoopLine.
        Dim Uplinetest As Line = Line.CreateBound(UpLine.Origin - UpLine.Direction * 5000, UpLine.Origin + UpLine.Direction * 5000)
        Dim rec As List(Of Curve) = GetCHoopLine(CurveList, Uplinetest, FuncIxreVik.PubModule.doc)

        ' Keys are the exact distances of each curve's midpoint from UpLine, so only exactly equal
        ' distances share a group.
        Dim TestDictionary As Dictionary(Of Double, List(Of Curve)) = New Dictionary(Of Double, List(Of Curve))
        For Each re In rec
            Dim dis As Double = UpLine.Distance(re.Evaluate(0.5, True))
            If TestDictionary.ContainsKey(dis) = False Then
                TestDictionary.Add(dis, New List(Of Curve))
            End If
            TestDictionary(dis).Add(re)
        Next
        Dim NewRec As List(Of Curve) = New List(Of Curve)
        ' Groups that hold a single curve are removed and collected in NewRec.
        For Number = TestDictionary.Count - 1 To 0 Step -1
            If TestDictionary.Values(Number).Count = 1 Then '如果为单一直线
                NewRec.Add(TestDictionary.Values(Number).Item(0))
                TestDictionary.Remove(TestDictionary.Keys(Number))
            End If
        Next
        ' The pooled single curves are stored as one group under key 0.
        If NewRec.Count <> 0 And NewRec.Count <> 0 Then
            TestDictionary.Add(0, NewRec)
        End If

        Dim MergingDictionary As New Dictionary(Of List(Of Curve), Integer)
        ' MergingDictionary is filled here, and its keys are the curve lists drawn below.
        LoopRebarGroupCalc(TestDictionary, MergingDictionary)
        For Each item In MergingDictionary.Keys
            rec = item
            Dim NewRecList As List(Of Element) = CraeteRebarHoopLine(rec, RebarType, UpLine, RightLine, Num, ZJNUM) '标记
            CraeteRebarText(RebarData, TestDictionary, rec, RebarType, MergingDictionary, NewRecList, UpLine, RightLine)
            ' Advances the caller's NUM for each merged group, keeping later drawings 800 mm
            ' further right.
            Num = Num + 1
        Next
    End Sub


End Class
