' Annotates the rebar hosted by one structural element in the active view. It draws detail leader
' lines for stirrups, places text notes and independent tags, groups bars by their number, and
' recolours them. init stores the document, host and rebar list, resolves the host's level and
' then calls the overridable GetRabarType, where subclasses are expected to fill RebarDataDic.
' GetReabrNumberDic groups that dictionary by rebar number, and CreateRebar3DTag consumes the
' grouping to write counts, comments and coloured tags. The stirrup path runs GetCHoopLine to
' build one segment per bar position, then CraeteRebarHoopLine to reorient, draw and shift those
' segments beside the host; CraeteRebarText and LoopRebarGroupCalc label the groups. The drawing
' methods each start their own Transaction, so they must be called while no other transaction is
' open.
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Mechanical
Imports CXSolidClass
Imports RevitTranCxSolid
Imports NetExtension
Imports RebarEngine
Imports Autodesk.Revit.DB.Structure
Imports Func
Imports RevitLib
Imports ProjectXmlAndImge
Imports GraphicsMathLib
''' <summary>
'''钢筋信息指引线创建
'''</summary>
Public Class HostRebarDataClass
    ''' <summary>
    ''' Level of the host element, resolved in init.
    ''' </summary>
    Public levl As Level
    Public m_doc As Document
    Public hostId As ElementId = Nothing
    ''' <summary>
    ''' init replaces this with the caller's list instance. HostTag and ShowElement iterate whatever
    ''' list is held here.
    ''' </summary>
    Public HostRebarList As New List(Of Rebar)
    ''' <summary>
    ''' Supplies LineStyleId, DimensStyle and TextStyle to the drawing methods; a Nothing
    ''' LineStyleId leaves new detail lines in their default style.
    ''' </summary>
    Public RebarTagStyleClass As RebarTagStyleClass = New RebarTagStyleClass
    ''' <summary>
    ''' Keyed by rebar element id. Nothing in this class adds to it, so it stays empty unless an
    ''' override of GetRabarType fills it; GetReabrNumberDic and GetRebarClassName only read it.
    ''' </summary>
    Public RebarDataDic As New Dictionary(Of ElementId, RebarClassData)
    ''' <summary>
    ''' Tag type handed to BasePublicClass.CreateInsTag by HostTag.
    ''' </summary>
    Public TagTypeId As ElementId = Nothing
    ''' <summary>
    ''' Applied to every detail line that DrawRebarLineStyle and CraeteRebarHoopLine create; it is
    ''' an empty override set unless a caller changes it.
    ''' </summary>
    Public OverRideColor As OverrideGraphicSettings = New OverrideGraphicSettings()
    ''' <summary>
    ''' The fields are assigned before the level lookup and the GetRabarType call, so an override
    ''' already sees the document, host and rebar list.
    ''' </summary>
    Public Sub init(m_doc As Document, hostId As ElementId, HostRebarList As List(Of Rebar))
        Me.m_doc = m_doc
        Me.hostId = hostId
        Me.HostRebarList = HostRebarList
        levl = RevitFloorClass.GetElemLevel(doc, doc.GetElement(hostId))
        GetRabarType()
    End Sub
    ''' <summary>
    ''' 获取箍筋
    ''' </summary>
    ''' <param name="rebarEle1"></param>
    ''' <param name="HostLine"></param>
    ''' <param name="doc"></param>
    ''' <returns></returns>
    Public Function GetCHoopLine(ByVal rebarEle1 As List(Of ElementId), ByVal HostLine As Curve, ByVal doc As Document) As List(Of Curve)
        ' Builds one reference segment per bar position for each stirrup. It takes the box around
        ' the bar's driving curves, places a 1000 mm segment there, and then copies that segment
        ' along the bar's normal by the spacing.
        Dim CHoopLine As New List(Of Curve)
        For Each _Id As ElementId In rebarEle1
            Dim curRebar = doc.GetElement(_Id)
            Dim crRebar = TryCast(curRebar, Rebar)
            ''获取钢筋的最大包围圈
            Dim listRebarCurve = New List(Of Curve)
            ' Bars with no driving curves add nothing to the result.
            listRebarCurve = RevitVersionClass.ComputeDrivingCurves(doc, crRebar)
            If listRebarCurve.Count = 0 Then
                Continue For
            End If
            ' Sentinel extremes that the first endpoint always replaces; only curve endpoints
            ' enter the box, so arc bulges between endpoints are not counted.
            Dim MinX As Double = 99999999
            Dim MinY As Double = 99999999
            Dim MinZ As Double = 99999999
            Dim MaxX As Double = -99999999
            Dim MaxY As Double = -99999999
            Dim MaxZ As Double = -99999999
            For Each _c As Curve In listRebarCurve
                Dim ptStart As XYZ = _c.GetEndPoint(0)
                MinX = Math.Min(MinX, ptStart.X)
                MinY = Math.Min(MinY, ptStart.Y)
                MinZ = Math.Min(MinZ, ptStart.Z)
                MaxX = Math.Max(MaxX, ptStart.X)
                MaxY = Math.Max(MaxY, ptStart.Y)
                MaxZ = Math.Max(MaxZ, ptStart.Z)
                Dim ptEnd As XYZ = _c.GetEndPoint(1)
                MinX = Math.Min(MinX, ptEnd.X)
                MinY = Math.Min(MinY, ptEnd.Y)
                MinZ = Math.Min(MinZ, ptEnd.Z)
                MaxX = Math.Max(MaxX, ptEnd.X)
                MaxY = Math.Max(MaxY, ptEnd.Y)
                MaxZ = Math.Max(MaxZ, ptEnd.Z)
            Next
            Dim StartLine As Line = Nothing
            Dim normal1 As XYZ = Nothing
            ' For a straight host the segment is vertical through the box's minimum corner; 500 /
            ' 304.8 converts 500 mm to feet, giving 500 mm on each side of that corner.
            If TypeOf HostLine Is Line Then
                normal1 = New XYZ(0, 0, 1)
                StartLine = Line.CreateBound(New XYZ(MinX, MinY, MinZ) - normal1 * 500 / 304.8, New XYZ(MinX, MinY, MinZ) + normal1 * 500 / 304.8)
            Else
                ' For an arc host, this builds an unbound line along the arc's axis (centre ±
                ' normal) and projects the box centre onto it. The radial direction from that foot
                ' to the centre orients the segment. Example: centre at the origin with normal Z
                ' and box centre (3,4,0) gives the foot (0,0,0) and the direction (0.6,0.8,0).
                Dim arc1 As Line = Line.CreateBound(DirectCast(HostLine, Arc).Center + DirectCast(HostLine, Arc).Normal, DirectCast(HostLine, Arc).Center - (DirectCast(HostLine, Arc).Normal))
                arc1.MakeUnbound()
                Dim arcPt As XYZ = arc1.Project(New XYZ((MaxX + MinX) / 2, (MaxY + MinY) / 2, (MaxZ + MinZ) / 2)).XYZPoint
                normal1 = New XYZ((MaxX + MinX) / 2, (MaxY + MinY) / 2, (MaxZ + MinZ) / 2).Subtract(arcPt).Normalize()
                StartLine = Line.CreateBound(New XYZ((MaxX + MinX) / 2, (MaxY + MinY) / 2, (MaxZ + MinZ) / 2) - normal1 * 500 / 304.8, New XYZ((MaxX + MinX) / 2, (MaxY + MinY) / 2, (MaxZ + MinZ) / 2) + normal1 * 500 / 304.8)
            End If
            ''有多少根钢筋
            For i As Integer = 1 To crRebar.NumberOfBarPositions Step 1
                If i = 1 Then
                Else
                    Dim direct = RevitVersionClass.RebarNormal(crRebar)
                    direct *= crRebar.GetParameters("间距")(0).AsDouble()
                    StartLine = TryCast(StartLine.CreateTransformed(Transform.CreateTranslation(direct)), Line)
                End If
                CHoopLine.Add(StartLine)
            Next
        Next
        Return CHoopLine
    End Function
    ''' <summary>
    ''' 获取钢筋编号钢筋集合的字典
    ''' </summary>
    ''' <returns></returns>
    Public Overridable Function GetReabrNumberDic() As Dictionary(Of String, List(Of ElementId))
        ' Groups rebar ids by RebarNumber. An entry that throws, such as one whose number is
        ' Nothing and so cannot be a dictionary key, is skipped silently.
        Dim ReabrNumberDic = New Dictionary(Of String, List(Of ElementId))
        For Each rebarCalsd In RebarDataDic.Values.ToList
            Try
                If Not ReabrNumberDic.ContainsKey(rebarCalsd.RebarNumber) Then
                    ReabrNumberDic.Add(rebarCalsd.RebarNumber, New List(Of ElementId))
                End If
                ReabrNumberDic(rebarCalsd.RebarNumber).Add(rebarCalsd.RebarId)
            Catch ex As Exception

            End Try
        Next
        Return ReabrNumberDic
    End Function
    Public Function ConvertCurvesToTargetView(ByVal CurveList As List(Of Curve),
                                                ByVal RightDirection As XYZ, ByVal UpDirection As XYZ) As List(Of Curve)
        ' Round trip: Revit curves go through the Cx reorientation and come back as Revit curves.
        Dim CxlistCurve = ConvertCxCurvesToTargetView(CurveList, RightDirection, UpDirection)
        '传回rvtCurveList
        Return TransformCxAndRvt.CxListCurveToRvtListCurve(CxlistCurve)
    End Function
    Public Function ConvertCxCurvesToTargetView(ByVal CurveList As List(Of Curve),
                                                ByVal RightDirection As XYZ, ByVal UpDirection As XYZ) As List(Of CxCurve)
        ' Converts the view directions and every curve to Cx types, then delegates to the Cx
        ' overload that takes CxXYZ directions.
        Dim cxRDir = New CxXYZ(RightDirection.X, RightDirection.Y, RightDirection.Z)
        Dim cxUpDir = New CxXYZ(UpDirection.X, UpDirection.Y, UpDirection.Z)
        Dim cxCurveList = New List(Of CxCurve)
        For idx = 0 To CurveList.Count - 1 Step 1
            cxCurveList.Add(TransformCxAndRvt.RvtCurveToCxCurve(CurveList(idx)))
        Next
        cxCurveList = ConvertCxCurvesToTargetView(cxCurveList, cxRDir, cxUpDir)
        Return cxCurveList
    End Function
    ''' <summary>
    ''' Each curve is rotated by the angle 90, as passed, about the given axis through its own
    ''' parameter-0.5 point, so it turns in place rather than around a shared centre.
    ''' </summary>
    Public Function CxCurveRotate(ByVal CxCurveList As List(Of CxCurve), ByVal axis As CxXYZ) As List(Of CxCurve)
        Dim ReturnCurveList As New List(Of CxCurve)
        For Each cxCurve As CxCurve In CxCurveList
            ReturnCurveList.Add(cxCurve.Rotate(axis, cxCurve.Evaluate(0.5), 90))
        Next
        Return ReturnCurveList
    End Function
    ''' <summary>
    ''' Derives a local frame from the geometry and maps it onto the requested view directions. The
    ''' frame's up axis is the direction of the longest curve. Its second axis (FzDir) points from
    ''' the longest curve toward the midpoint of another curve. One transform is applied to every
    ''' curve, so their relative layout is kept.
    ''' </summary>
    Public Function ConvertCxCurvesToTargetView(ByVal listCurve As List(Of CxCurve), ByVal rightDirection As CxXYZ, ByVal upDirection As CxXYZ) As List(Of CxCurve)
        Dim CrCrtrans As CxTransform = CxTransform.Identity
        ' Longest curve by CalcDistance; its start-to-end direction becomes upDir.
        Dim longline = listCurve.OrderByDescending(Function(c As CxCurve) c.CalcDistance()).FirstOrDefault
        Dim pt1 = longline.Evaluate(0)
        Dim pt2 = longline.Evaluate(1)
        Dim longDir = (pt2 - pt1).Normalize
        '以最长边作为辅助定位
        Dim upDir As CxXYZ = Nothing
        Dim FzDir As CxXYZ = Nothing
        ' 如果最长边是一条线
        Dim rightDir = rightDirection
        Dim updir1 = upDirection
        ' A lone line has no second curve to measure against, so FzDir is its direction with
        ' components cycled (Z, X, Y); for example, (1,0,0) becomes (0,1,0), a different axis.
        If listCurve.Count = 1 AndAlso TypeOf listCurve(0) Is CxLine Then
            upDir = longDir
            FzDir = New CxXYZ(longDir.Z, longDir.X, longDir.Y)
        Else
            ' Lengths are rounded to whole feet before comparing, so a curve that rounds to the
            ' same length as the longest is passed over. For example, 3.2 and 3.4 both round to 3,
            ' so the next curve is tried.
            Dim maxLength = Math.Round(longline.CalcDistance)
            Dim anotherCurve As CxXYZ = Nothing
            For Each crvt In listCurve
                Dim length = Math.Round(crvt.CalcDistance)
                If length = maxLength Then Continue For
                anotherCurve = crvt.Evaluate(0.5)
                Exit For
            Next
            upDir = (longline.Evaluate(1) - longline.Evaluate(0)).Normalize
            If anotherCurve Is Nothing Then
                FzDir = New CxXYZ(upDir.Z, upDir.X, upDir.Y)
            Else
                ' Vector from the midpoint's closest point on the longest curve to the midpoint
                ' itself, normalised.
                FzDir = (anotherCurve - longline.GetProjectPt(anotherCurve)).Normalize
            End If
            ' A midpoint lying on the longest curve gives an all-zero vector; the
            ' cyclic-permutation fallback is then used instead.
            If FzDir.X = 0 AndAlso
               FzDir.Y = 0 AndAlso
             FzDir.Z = 0 Then
                FzDir = New CxXYZ(upDir.Z, upDir.X, upDir.Y)
            End If
        End If
        Dim rst = New List(Of CxCurve)
        ' 需求改，不照柱子那样转
        Dim trans = CxTransform.RotateCoordinateSystem(upDir, FzDir, rightDir, updir1)
        For idx = 0 To listCurve.Count - 1 Step 1
            rst.Add(listCurve(idx).CreateTransformed(trans))
        Next
        Return rst
    End Function
    ''' <summary>
    ''' 绘制钢筋指引线
    ''' </summary>
    ''' <param name="lineList"></param>
    ''' <returns></returns>
    Public Function DrawRebarLineStyle(ByVal lineList As List(Of Curve), ByVal remarks As String) As List(Of Element)
        ' Draws all lines inside one transaction. Each line becomes a detail curve in the active
        ' view, optionally styled through "线样式", given OverRideColor, and tagged with the "板标记"
        ' entity whose "备注" holds remarks. On any exception the stack trace is shown, everything
        ' is rolled back and an empty list is returned, which callers treat as failure.
        Dim returnline As New List(Of Element)
        Dim trans = New Transaction(doc, "Eventhing")
        Try
            trans.Start()
            For Each line In lineList
                Dim linelement = doc.Create.NewDetailCurve(doc.ActiveView, line)
                If (Me.RebarTagStyleClass.LineStyleId IsNot Nothing) Then
                    linelement.GetParameters("线样式")(0).[Set](Me.RebarTagStyleClass.LineStyleId)
                End If
                returnline.Add(linelement)
                doc.ActiveView.SetElementOverrides(linelement.Id, OverRideColor)
                RevitDBOClass.AddProperty(linelement, RevitDBOClass.GetEntity("板标记", FuncIxreVik.PubModule.doc, Nothing, ""))
                Call RevitDBOClass.SetPropertyValue(linelement, "备注", remarks, FuncIxreVik.PubModule.doc)
            Next
            trans.Commit()
        Catch ex As Exception
            MsgBox(ex.StackTrace, MsgBoxStyle.OkOnly, "提示")
            trans.RollBack()
            returnline.Clear()
        End Try
        Return returnline
    End Function
    ''' <summary>
    ''' 创建箍筋的指引线
    ''' </summary>
    ''' <param name="lineList"></param>
    ''' <param name="remarks"></param>
    ''' <param name="UpLine"></param>
    ''' <param name="RightLine"></param>
    ''' <returns></returns>
    Public Function CraeteRebarHoopLine(ByVal lineList As List(Of Curve), ByVal remarks As String, ByVal UpLine As Line, ByVal RightLine As Line, ByVal Num As Integer, ByVal ZJNUM As Integer) As List(Of Element)
        ' Works on a copy of the caller's curves, so lineList itself is not changed.
        Dim lines As New List(Of Curve)
        If lines.Count = 0 Then lines.AddRange(lineList)
        ' Reorients the curves to the view, then turns each one in place about the view direction.
        Dim CxlistCurve = ConvertCxCurvesToTargetView(lines, doc.ActiveView.RightDirection, doc.ActiveView.UpDirection)
        ''转正视图平面
        CxlistCurve = CxCurveRotate(CxlistCurve, TransformCxAndRvt.RvtXYZToCxXYZ(doc.ActiveView.ViewDirection))
        lines = TransformCxAndRvt.CxListCurveToRvtListCurve(CxlistCurve)
        ' An empty result means DrawRebarLineStyle rolled back, so nothing further is attempted.
        Dim createlines = DrawRebarLineStyle(lines, remarks)
        If createlines.Count = 0 Then Return createlines
        Dim linecfsElementidList = createlines.Select(Function(e) e.Id).ToList
        Dim trans = New Transaction(doc, "Eventhing")
        trans.Start()
        ' Turns every drawn line a quarter turn about an axis through the model origin along the
        ' view direction. This is done in its own committed transaction, before the connector is
        ' computed from the rotated positions.
        ElementTransformUtils.RotateElements(doc, linecfsElementidList, Line.CreateBound(New XYZ(0, 0, 0), doc.ActiveView.ViewDirection), Math.PI / 2)
        trans.Commit()
        ' The connector runs from the first line's midpoint to its perpendicular foot on the last
        ' line, extended to infinity.
        Dim cfPoint = TryCast(createlines.First.Location, LocationCurve).Curve.Evaluate(0.5, True)
        Dim cfxLine = TryCast(createlines.Last.Location, LocationCurve).Curve
        cfxLine.MakeUnbound()
        Dim Prjpt = cfxLine.Project(cfPoint).XYZPoint
        Dim newLine As Line = Nothing


        ' When that midpoint lies on the last line (within 0.00001 ft), a one-foot stub along the
        ' view's up direction stands in for the connector.
        Dim xs = cfPoint.DistanceTo(Prjpt)
        If Math.Abs(xs) < 0.00001 Then
            newLine = Line.CreateBound(cfPoint, cfPoint + doc.ActiveView.UpDirection * 1)
        Else
            newLine = Line.CreateBound(cfPoint, Prjpt)
        End If
        If newLine Is Nothing Then Return createlines
        Dim endpoint = newLine.GetEndPoint(0)
        Dim endpoint2 = newLine.GetEndPoint(1)
        Dim BodyRebar3FxLine As Line = UpLine
        Dim Rebar3TYPTpt = BodyRebar3FxLine.Project(newLine.Evaluate(0.5, True)).XYZPoint
        ' Offset1 carries the connector's midpoint to its closest point on UpLine.
        Dim Offset1 = Rebar3TYPTpt.Subtract(newLine.Evaluate(0.5, True)).Normalize * Rebar3TYPTpt.DistanceTo(newLine.Evaluate(0.5, True))
        ' Offset2 is rightward spacing in mm converted to feet: 800 per Num, plus 200 per (Num −
        ' ZJNUM), plus 500. For example, Num = 2 and ZJNUM = 1 gives 1600 + 200 + 500 = 2300 mm,
        ' about 7.55 ft.
        Dim Offset2 = doc.ActiveView.RightDirection * ((800 * Num + (Num - ZJNUM) * 200 + 500) / 304.8)  '右边方向偏移量
        Dim Offset3 As XYZ = Nothing

        Dim BodyRebar = RightLine
        ' Reference line along the view's right direction through a point 1000 ft below
        ' RightLine's origin (feet, not converted). It is used to tell which connector endpoint
        ' sits lower in the view.
        Dim BodyRebarFxLine As Line = Line.CreateBound(BodyRebar.Origin - doc.ActiveView.UpDirection * 1000, BodyRebar.Origin - doc.ActiveView.UpDirection * 1000 + doc.ActiveView.RightDirection * 1)
        BodyRebarFxLine.MakeUnbound()
        ' Offset3 carries the connector endpoint nearer the reference line onto its closest point
        ' on RightLine; equal distances choose endpoint2.
        If BodyRebarFxLine.Distance(endpoint) = BodyRebarFxLine.Distance(endpoint2) OrElse BodyRebarFxLine.Distance(endpoint) > BodyRebarFxLine.Distance(endpoint2) Then
            Dim Avg1Ptf = BodyRebar.Project(endpoint2).XYZPoint
            Offset3 = (Avg1Ptf.Subtract(endpoint2)).Normalize * (endpoint2.DistanceTo(Avg1Ptf))
        ElseIf BodyRebarFxLine.Distance(endpoint) < BodyRebarFxLine.Distance(endpoint2) Then
            Dim Avg1Ptf = BodyRebar.Project(endpoint).XYZPoint
            Offset3 = (Avg1Ptf.Subtract(endpoint)).Normalize * (endpoint.DistanceTo(Avg1Ptf))

        End If
        ''添加标注
        trans.Start()
        ' The connector is drawn only for a positive distance, and its remark is "箍筋" rather than
        ' the caller's remarks.
        If xs > 0 Then
            Dim Rebar3NTY = doc.Create.NewDetailCurve(doc.ActiveView, newLine)
            If (Me.RebarTagStyleClass.LineStyleId IsNot Nothing) Then
                Rebar3NTY.GetParameters("线样式")(0).[Set](Me.RebarTagStyleClass.LineStyleId)
            End If
            createlines.Add(Rebar3NTY)
            doc.ActiveView.SetElementOverrides(Rebar3NTY.Id, OverRideColor)

            RevitDBOClass.AddProperty(Rebar3NTY, RevitDBOClass.GetEntity("板标记", FuncIxreVik.PubModule.doc, Nothing, ""))
            Call RevitDBOClass.SetPropertyValue(Rebar3NTY, "备注", "箍筋", FuncIxreVik.PubModule.doc)
            linecfsElementidList.Add(Rebar3NTY.Id)
        End If

        ' The quarter-turned lines and the connector move by one combined offset, so they keep
        ' their arrangement.
        ElementTransformUtils.MoveElements(doc, linecfsElementidList, Offset1 + Offset2 + Offset3)
        trans.Commit()
        Return createlines
    End Function



    ''' <summary>
    ''' 创建钢筋标注
    ''' </summary>
    ''' <param name="RebarData"></param>
    ''' <param name="DiclineList"></param>
    ''' <param name="lineList"></param>
    ''' <param name="RebarType"></param>
    ''' <param name="SameLoopRebar"></param>
    ''' <param name="RebarInsList"></param>
    ''' <param name="UpLine"></param>
    ''' <param name="RightLine"></param>
    Public Sub CraeteRebarText(ByVal RebarData As KeyValuePair(Of String, List(Of ElementId)), ByVal DiclineList As Dictionary(Of Double, List(Of Curve)), ByVal lineList As List(Of Curve),
                                       ByVal RebarType As String, ByVal SameLoopRebar As Dictionary(Of List(Of Curve), Integer), ByVal RebarInsList As List(Of Element), ByVal UpLine As Line, ByVal RightLine As Line)
        ' Builds the label from the group's first bar. The grade prefix comes from SelectBH on the
        ' bar type's name, the length from "钢筋长度", and the diameter text from "钢筋直径".
        Dim RebarDiameter As String = ""
        Dim rebarLength As Double = 0.0
        Dim Massstr As String = ""
        BasePublicClass.SelectBH(Massstr, doc.GetElement(doc.GetElement(RebarData.Value(0)).GetTypeId).Name)
        For Each element As Parameter In doc.GetElement(RebarData.Value(0)).Parameters
            If element.Definition.Name = "钢筋长度" Then
                ' Feet × 304.8 gives mm; for example, 4.0 ft becomes 1219.2 mm, which Math.Round
                ' shows as 1219 in the label.
                Dim rebarlength1 As Double = Math.Round(element.AsDouble() * 304.8, 3, MidpointRounding.AwayFromZero)
                rebarLength = rebarlength1
            ElseIf element.Definition.Name = "钢筋直径" Then
                Dim strbardiameter As String = element.AsValueString
                RebarDiameter = strbardiameter
            End If
        Next
        Dim label As String = ""
        If DiclineList.Count = 1 Then
            ' With one group the label reads N{key}-{lines}-{grade}{diameter}-{length}mm -{type}.
            ' Each "m" in the diameter becomes a space before trimming, so "12 mm" becomes "12".
            label = "N" & RebarData.Key & "-" & lineList.Count & "-" & Massstr & Trim(RebarDiameter.Replace("m", " ")) & "-" & Math.Round(rebarLength) & "mm -" & RebarType
        ElseIf DiclineList.Count >= 1 Then
            ' With several groups the count reads {repeats}x{lines}, such as 3x4. The lookup
            ' matches list references, so lineList must be the same instance LoopRebarGroupCalc
            ' stored as a key.
            label = "N" & RebarData.Key & "-" & SameLoopRebar(lineList) & "x" & lineList.Count & "-" & Massstr & Trim(RebarDiameter.Replace("m", " ")) & "-" & Math.Round(rebarLength) & "mm -" & RebarType
        End If
        Dim trans = New Transaction(doc, "Eventhing")
        trans.Start()
        ' The loop dimension and the text note are anchored on the first element of RebarInsList.
        ' The note is rotated π/2 and its width scales with label length (0.007 per character).
        BasePublicClass.taglooprebar(doc, TryCast(RebarInsList.First.Location, LocationCurve).Curve, RebarInsList, Me.RebarTagStyleClass.DimensStyle)
        ''计算标注位置
        Dim cfpoint = TryCast(RebarInsList.First.Location, LocationCurve).Curve.Evaluate(0.5, True)
        Dim notenote = DragLogoClass.NewTextNote(doc, doc.ActiveView, Me.RebarTagStyleClass.TextStyle, cfpoint, Math.PI / 2, label.Length * 0.007, TextAlignFlags.TEF_ALIGN_CENTER, label)
        ' Unbound line along the view direction through cfpoint's closest point on UpLine; the
        ' note first shifts 1.5 ft toward it.
        Dim previewline = Line.CreateBound(DirectCast(UpLine, Curve).Project(cfpoint).XYZPoint + doc.ActiveView.ViewDirection, DirectCast(UpLine, Line).Project(cfpoint).XYZPoint - doc.ActiveView.ViewDirection)
        previewline.MakeUnbound()
        DirectCast(notenote, Element).Location.Move(previewline.Project(cfpoint).XYZPoint.Subtract(cfpoint).Normalize() * 1.5)
        ''在右边方向偏移一定距离
        Dim AntherPt = DirectCast(RightLine, Line).Project(cfpoint).XYZPoint
        ' The second move is measured from the original cfpoint: the full offset to RightLine's
        ' closest point, plus 4.5 ft up.
        Dim rightOffset = (AntherPt.Subtract(cfpoint).Normalize()) * (cfpoint.DistanceTo(AntherPt)) + doc.ActiveView.UpDirection * 4.5
        ElementTransformUtils.MoveElement(doc, (CType(notenote, Element)).Id, rightOffset)
        trans.Commit()
    End Sub
    ''' <summary>
    ''' 循环钢筋分组计算并返回同循环钢筋Dic集合
    ''' </summary>
    ''' <param name="DiclineList"></param>
    ''' <param name="SameLoopRebar"></param>
    Public Sub LoopRebarGroupCalc(ByVal DiclineList As Dictionary(Of Double, List(Of Curve)), ByVal SameLoopRebar As Dictionary(Of List(Of Curve), Integer))
        ''设置标记
        For Each lineList As List(Of Curve) In DiclineList.Values
            If SameLoopRebar.Count = 0 Then
                SameLoopRebar.Add(lineList, 1)
            Else
                Dim IsHave As Boolean = False
                For Each sl As List(Of Curve) In SameLoopRebar.Keys
                    If sl.Count <> lineList.Count Then
                        Continue For
                    End If
                    ' For single-curve lists this loop never runs, so they are never merged with
                    ' another key.
                    For i As Integer = 0 To lineList.Count - 2
                        Dim num As Double = lineList(i).Distance(lineList(i + 1).Evaluate(0.5, True))
                        Dim sxnum As Double = sl(i).Distance(sl(i + 1).Evaluate(0.5, True))
                        If num <> sxnum Then
                            Exit For
                        End If
                        If i = lineList.Count - 2 Then
                            IsHave = True
                            SameLoopRebar(sl) += 1
                        End If
                    Next
                    If IsHave Then
                        Exit For
                    End If
                Next
                If IsHave = False Then
                    If SameLoopRebar.ContainsKey(lineList) Then
                        SameLoopRebar(lineList) += 1
                    Else
                        SameLoopRebar.Add(lineList, 1)
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' 主体标记
    ''' </summary>
    Public Sub HostTag(scale As Integer, fullp As ElementId)
        ' Places the host tag, with scale <> 0 passed as the flag, and paints every rebar's cut
        ' and projection fill in (128,64,64) with pattern fullp. Any failure rolls back all of it
        ' without a message.
        Dim trans = New Transaction(doc, "Eventhing")
        Try
            trans.Start()
            BasePublicClass.CreateInsTag(doc, hostId, scale <> 0, Me.TagTypeId)
            For Each rebar In HostRebarList
                Dim ori = doc.ActiveView.GetElementOverrides(rebar.Id)
                RevitVersionClass.SetCutFillColor(ori, New Color(128, 64, 64))
                RevitVersionClass.SetProjectionFillColor(ori, New Color(128, 64, 64))
                RevitVersionClass.SetProjectionFillPatternId(ori, fullp)
                RevitVersionClass.SetCutFillPatternId(ori, fullp)
                doc.ActiveView.SetElementOverrides(rebar.Id, ori)
            Next
            trans.Commit()
        Catch ex As Exception
            trans.RollBack()
        End Try
    End Sub
    ''' <summary>
    ''' 获取钢筋类型
    ''' </summary>
    Public Overridable Sub GetRabarType()
    End Sub
    ''' <summary>
    '''  将钢筋按类型分组 
    '''</summary>
    Public Overridable Sub SortRabarType()
    End Sub
    Public Overridable Sub ShowElement()
        ' Unhides the host, when set, and every rebar in the active view within one transaction.
        Dim elementIds As New List(Of ElementId)
        If Me.hostId IsNot Nothing Then
            elementIds.Add(Me.hostId)
        End If
        For Each rebar In Me.HostRebarList
            elementIds.Add(rebar.Id)
        Next
        Dim trans = New Transaction(doc, "Eventhing")
        trans.Start()
        If elementIds IsNot Nothing AndAlso elementIds.Count > 0 Then
            doc.ActiveView.UnhideElements(elementIds)
        End If
        trans.Commit()
    End Sub
    ''' <summary>
    ''' 绘制钢筋指引线
    ''' </summary>
    Public Overridable Sub DrawRebarLine()

    End Sub
    ''' <summary>
    ''' GetRebarClassName
    ''' </summary>
    ''' <param name="rebarId"></param>
    ''' <returns></returns>
    Public Function GetRebarClassName(ByVal rebarId As ElementId) As String
        ' Returns an empty string for ids that are not in RebarDataDic.
        Dim returnValue = ""
        If Me.RebarDataDic.ContainsKey(rebarId) Then
            returnValue = Me.RebarDataDic(rebarId).ClassName
        End If
        Return returnValue
    End Function

    ''' <summary>
    ''' 创建钢筋标注
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="IndependtagList"></param>
    ''' <returns></returns>
    Public Function CreateRebar3DTag(ByVal doc As Document, ByRef IndependtagList As List(Of ElementId)) As List(Of Element)
        ' Unlike the drawing methods, this starts no Transaction, yet it sets parameters and
        ' creates tags, so it must run inside a transaction the caller opened.
        Dim retuenTagList As New List(Of Element)
        ' Stays ElementId(-1) unless some fill pattern's name contains "实体填充"; the first such
        ' pattern is used.
        Dim solidFill As New ElementId(-1)
        Dim fillEles = (New FilteredElementCollector(doc)).OfClass(GetType(FillPatternElement)).ToElements.ToList
        For i = 0 To fillEles.Count - 1
            If fillEles(i).Name.Contains("实体填充") Then
                solidFill = fillEles(i).Id
                Exit For
            End If
        Next
        Dim hostEle = doc.GetElement(hostId)
        ' The centre of the host's box in the active view splits groups into above or below and
        ' left or right.
        Dim BB = hostEle.BoundingBox(doc.ActiveView)
        Dim BBX = (BB.Max.X + BB.Min.X) / 2
        Dim BBY = (BB.Max.Y + BB.Min.Y) / 2
        Dim BBZ = (BB.Max.Z + BB.Min.Z) / 2

        ' Ten colours are cycled by group index mod 10, so the eleventh group reuses the first
        ' colour.
        Dim ColorList As New List(Of Color)
        ColorList.Add(New Color(CByte(255), CByte(0), CByte(255)))
        ColorList.Add(New Color(CByte(0), CByte(255), CByte(0)))
        ColorList.Add(New Color(CByte(0), CByte(128), CByte(255)))
        ColorList.Add(New Color(CByte(255), CByte(128), CByte(0)))
        ColorList.Add(New Color(CByte(255), CByte(0), CByte(0)))
        ColorList.Add(New Color(CByte(193), CByte(164), CByte(62)))
        ColorList.Add(New Color(CByte(128), CByte(0), CByte(128)))
        ColorList.Add(New Color(CByte(0), CByte(64), CByte(64)))
        ColorList.Add(New Color(CByte(0), CByte(251), CByte(251)))
        ColorList.Add(New Color(CByte(0), CByte(0), CByte(255)))
        Dim Independtag As IndependentTag = Nothing
        Dim LineColor = New Color(CByte(0), CByte(255), CByte(0))
        Dim num = 0
        Dim TextColor = New Color(CByte(255), CByte(128), CByte(64))
        Dim RefColorNum = 0
        Dim Num1 As Integer = 0
        Dim Num2 As Integer = 0
        Dim Num3 As Integer = 0
        Dim Num4 As Integer = 0
        Dim ReabrNumberDic = GetReabrNumberDic()
        For Each kv As KeyValuePair(Of String, List(Of ElementId)) In ReabrNumberDic
            ' The bars' override (ReOrecset2) and the tag's override (ReOrecset) take their
            ' colours from the same index.
            Dim ReOrecset2 = New OverrideGraphicSettings()
            Dim IsLeft As Boolean = False
            TextColor = ColorList(RefColorNum Mod 10)
            LineColor = ColorList(RefColorNum Mod 10)
            ' The bars' projection lines take the same colour as their fill.
            ReOrecset2.SetProjectionLineColor(TextColor)
            RevitVersionClass.SetProjectionFillColor(ReOrecset2, TextColor)
            RevitVersionClass.SetProjectionFillPatternId(ReOrecset2, solidFill)
            Dim ReOrecset = New OverrideGraphicSettings()
            ReOrecset.SetProjectionLineColor(LineColor)
            RevitVersionClass.SetProjectionFillColor(ReOrecset, LineColor)
            RevitVersionClass.SetProjectionFillPatternId(ReOrecset, solidFill)
            ''获取数量
            Dim rebarNum As Integer = 0
            For Each ele2 As ElementId In kv.Value
                For Each rebarPara In doc.GetElement(ele2).Parameters
                    If rebarPara.Definition.Name = "数量" Then
                        rebarNum += rebarPara.AsInteger
                        Exit For
                    End If
                Next
            Next
            ''赋值标记数量
            For Each ele2 As ElementId In kv.Value
                For Each rebarPara In doc.GetElement(ele2).Parameters
                    If rebarPara.Definition.Name = "标记" Then
                        rebarPara.Set(rebarNum.ToString)
                        Exit For
                    End If
                Next
            Next
            ' The anchor is the first bar's box maximum, or its minimum when the box maximum lies
            ' below the host centre. Separate counters for below, above, left and right give each
            ' group on a side its own tier.
            Dim rebar1 As Element = doc.GetElement(kv.Value(0))
            Dim rebarP = rebar1.BoundingBox(doc.ActiveView).Max
            Dim DirectX = 1
            Dim DirectY = 0
            If rebarP.Z < BBZ Then
                Num4 -= 1
                DirectY = Num4
                rebarP = rebar1.BoundingBox(doc.ActiveView).Min
            Else
                Num3 += 1
                DirectY = Num3
            End If
            If rebarP.X < BBX Then
                IsLeft = True
                Num1 += 1
                DirectX = Num1
                num = -1
            Else
                Num2 += 1
                num = 1
                DirectX = Num2
            End If
            ' "注释" receives the class name, replaced by "纵筋" when the host is a structural column.
            Dim rebarClassName As String = GetRebarClassName(rebar1.Id)
            For Each p As Parameter In rebar1.Parameters
                If p.Definition.Name = "注释" Then
                    p.[Set](rebarClassName)
                    If hostEle.Category.Id.IntegerValue = CategoryC.OST_StructuralColumns Then
                        p.[Set]("纵筋")
                    End If
                Exit For
                End If
            Next
            ' The tag is placed by category on the first bar at the anchor point, and both leader
            ' parameters are then set to 1.
            Independtag = RevitVersionClass.IndependentTagCreate(doc, doc.ActiveView.Id, New Reference(rebar1), True, TagMode.TM_ADDBY_CATEGORY, TagOrientation.Horizontal, rebarP)

            For Each p As Parameter In Independtag.Parameters
                If p.Definition.Name = "引线" Then
                    p.[Set](1)
                End If
                If p.Definition.Name = "引线类型" Then
                    p.[Set](1)
                End If
            Next
            doc.ActiveView.SetElementOverrides(Independtag.Id, ReOrecset)
            For Each ele3 As ElementId In kv.Value
                doc.ActiveView.SetElementOverrides(ele3, ReOrecset2)
            Next
            ' The elbow sits DirectX × 1.5 ft from the anchor along the view's right direction,
            ' with num picking the side. For example, the third group on the left is placed 4.5 ft
            ' left of its anchor.
            Dim trp = rebarP + doc.ActiveView.RightDirection * DirectX * 1.5 * num

            ' The head rises 2 ft per tier (it drops for negative tiers below the host) and is
            ' nudged 0.229 ft in X and Y.
            Dim trp2 = trp + New XYZ(0, 0, 2) * DirectY
            trp2 = New XYZ(trp2.X + 0.229, trp2.Y + 0.229, trp2.Z)
            ' The leader end is freed first, then the elbow and end are set, and the head is
            ' positioned last.
            Independtag.LeaderEndCondition = LeaderEndCondition.Free
            Independtag.HasLeader = True
            RevitVersionClass.SetLeaderElbow(doc, Independtag, trp)
            RevitVersionClass.SetLeaderEnd(doc, Independtag, rebarP)
            Independtag.TagHeadPosition = trp2
            ' Tag ids are appended to the caller's ByRef list as well as returned.
            IndependtagList.Add(Independtag.Id)
            retuenTagList.Add(Independtag)
            RefColorNum += 1
        Next
        Return retuenTagList
    End Function
End Class
