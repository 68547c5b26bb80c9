' Builds a 2D rebar detail drawing in the active view for one beam or a group of spliced beams.
' DrawRebarLine is the driver. It derives the view-plane centerline (MLine/VMLine or MArc/VMArc)
' and the two offset directions, then walks GetReabrNumberDic group by group. Straight bars go to
' VerticalRebar and VerticalArcRebar; "箍筋"/"拉筋" bars go to LoopRebar. Each routine draws detail
' lines, rotates them parallel to the beam, slides them beside it, and keeps pushing them outward
' until they no longer overlap lines already listed in RebarLineIdList, then adds text and
' dimensions. GetRabarType must fill RebarDataDic first. Lengths convert between millimetres and
' Revit's internal feet with 304.8.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Func
Imports RevitLib
Imports System.Math

Public Class BeamClass
    Inherits HostRebarDataClass

    ''' <summary>
    ''' Beam centerline in model space. For an arc beam it becomes the chord between the arc ends,
    ''' and DrawRebarLine later makes it unbound so points anywhere along the beam can be projected
    ''' onto it.
    ''' </summary>
    Public MLine As Line = Nothing '梁中心线
    ''' <summary>
    ''' Bound copy of MLine taken before MLine is made unbound, so LoopRebar can still take a real
    ''' midpoint from it.
    ''' </summary>
    Public VMLine As Line = Nothing '视图方向梁中心线
    ''' <summary>
    ''' Set only for arc beams; every arc-specific branch below tests this field for Nothing.
    ''' </summary>
    Public MArc As Arc = Nothing '弧形梁中心线
    ''' <summary>
    ''' MArc rebuilt with the view's up/right axes so it lies in the view plane; made unbound after
    ''' creation.
    ''' </summary>
    Public VMArc As Arc = Nothing

    ''' <summary>
    ''' Element id strings read from the "拼接梁" property, or just the host id; every entry is parsed
    ''' with CInt wherever it is used.
    ''' </summary>
    Public idList As List(Of String) '梁id集合
    ''' <summary>
    ''' Ids of every detail element drawn so far; collision loops search this set, so groups drawn
    ''' later move clear of groups drawn earlier.
    ''' </summary>
    Public RebarLineIdList As New List(Of ElementId)()

    ''' <summary>
    ''' Default offset directions; DrawRebarLine overwrites both from the beam direction. "面筋" bars
    ''' move along the UL direction, other straight bars along RD.
    ''' </summary>
    Public MoveSecendULDir As XYZ = doc.ActiveView.UpDirection '二次德加方向
    Public MoveSecendRDDir As XYZ = -doc.ActiveView.UpDirection '二次德加方向

    ''' <summary>
    ''' Collects the rebar of every spliced beam listed on the host before calling init, so all
    ''' pieces are drawn as one beam.
    ''' </summary>
    Public Sub New(m_doc As Document, hostId As ElementId, hostDic As Dictionary(Of ElementId, List(Of Rebar)), RebarTagStyleClass As RebarTagStyleClass, TagTypeId As ElementId)
        ' The property holds a comma-separated id list; when it is empty the host alone is used.
        Dim RebarIdListStr As String = RevitDBOClass.GetPropertyValue(doc.GetElement(hostId), "拼接梁", doc) '拼接梁
        If RebarIdListStr = "" Then RebarIdListStr = hostId.ToString
        idList = RebarIdListStr.Split(",").ToList
        ' Drops an empty entry, such as the one a trailing comma leaves, so CInt is not called on
        ' "".
        idList.Remove("")
        For Each id In idList
            ' Beams with no entry in hostDic contribute no bars and are skipped silently.
            If hostDic.ContainsKey(New ElementId(CInt(id))) Then
                HostRebarList.AddRange(hostDic.Item(New ElementId(CInt(id))))
            End If
        Next
        Me.TagTypeId = TagTypeId
        Me.RebarTagStyleClass = RebarTagStyleClass
        ' This red colour is applied later to the stirrup base curve drawn in LoopRebar.
        OverRideColor.SetProjectionLineColor(New Autodesk.Revit.DB.Color(255, 0, 0))
        init(m_doc, hostId, HostRebarList)
    End Sub

    ''' <summary>
    ''' Takes the bar list as given: no splice lookup, and no tag style or tag type is set.
    ''' </summary>
    Public Sub New(m_doc As Document, hostId As ElementId, HostRebarList As List(Of Rebar))
        init(m_doc, hostId, HostRebarList)
    End Sub

    '!--------------弹出独立元素
    Public Overrides Sub ShowElement()
        ' Unhides the beams, the supports whose boxes meet them, and all host rebar in the active
        ' view, inside one transaction.
        Dim ReBarHostIdList As New List(Of ElementId)

        ' Support categories come from the "可设置的支座" property of the first element type named
        ' "出图设置". With no such type, only beams and rebar are unhidden.
        Dim ElementTypeList As List(Of Element) = GetRevitElementClass.GetElementType(doc, "出图设置")
        Dim NewCategoryList As New List(Of BuiltInCategory)
        If ElementTypeList.Count > 0 Then
            Dim CategoryListStr As String = RevitDBOClass.GetPropertyValue(ElementTypeList(0), "可设置的支座", doc)
            ' Unrecognised entries are ignored; "结构墙" and "墙" both map to OST_Walls.
            For Each CategoryStr In CategoryListStr.Split(",")
                Select Case CategoryStr
                    Case "结构基础"
                        NewCategoryList.Add(BuiltInCategory.OST_StructuralFoundation)
                    Case "结构柱"
                        NewCategoryList.Add(BuiltInCategory.OST_StructuralColumns)
                    Case "结构墙", "墙"
                        NewCategoryList.Add(BuiltInCategory.OST_Walls)
                    Case "结构框架"
                        NewCategoryList.Add(BuiltInCategory.OST_StructuralFraming)
                    Case "常规模型"
                        NewCategoryList.Add(BuiltInCategory.OST_GenericModel)
                End Select
            Next
            ' Only family instances and walls are gathered as supports.
            Dim allwalls = New FilteredElementCollector(doc).WherePasses(New ElementMulticlassFilter(New List(Of Type) From {GetType(FamilyInstance), GetType(Wall)})).ToElements
            For Each ele As Element In allwalls
                For Each buildin As BuiltInCategory In NewCategoryList
                    ' Compares the category's integer id with the BuiltInCategory enum value,
                    ' which holds the same number.
                    If ele.Category.Id.IntegerValue = buildin Then
                        ReBarHostIdList.Add(ele.Id)
                    End If
                Next
            Next
        End If

        Dim DrawElementList As New List(Of ElementId)
        For Each id As String In idList
            If Not DrawElementList.Contains(New ElementId(CInt(id))) Then
                DrawElementList.Add(New ElementId(CInt(id)))
            End If
            ' Each beam's view bounding box is passed with the collected support ids to find
            ' neighbouring supports; duplicates are filtered out.
            For Each ele As Element In RevitIntersectClass.GetElementByBox(doc, doc.GetElement(New ElementId(CInt(id))).BoundingBox(doc.ActiveView), ReBarHostIdList)

                If Not DrawElementList.Contains(ele.Id) Then DrawElementList.Add(ele.Id)
            Next
        Next

        ' Rebar ids are appended without a duplicate check.
        For Each aRebar In HostRebarList
            DrawElementList.Add(aRebar.Id)
        Next

        Dim tran As New Transaction(doc, "Eventhing")
        tran.Start()
        ' The call is skipped when the list is empty.
        If DrawElementList.Count > 0 Then doc.ActiveView.UnhideElements(DrawElementList)
        tran.Commit()
    End Sub
    '---------------绘制钢筋线
    Public Overrides Sub DrawRebarLine()
        ' Sets the centerline and offset fields, then draws each rebar group in the order
        ' GetReabrNumberDic returns.
        Dim ele As Element = doc.GetElement(HostId)
        ' Passed ByRef through every drawing call. Straight bars raise it to their largest number
        ' of placement passes, and each loop group adds one, so later stirrups are pushed further
        ' out.
        Dim NUM As Integer = 0 '轴网可用变量
        Dim HostBox As BoundingBoxXYZ = doc.GetElement(HostId).BoundingBox(doc.ActiveView)
        If TypeOf CType(ele.Location, LocationCurve).Curve Is Line Then
            MLine = CType(CType(ele.Location, LocationCurve).Curve, Line) '获取梁中心线


            ' When the beam runs along the view direction, its centerline would collapse to a
            ' point on screen. MLine is then replaced by a 2000 ft line along view right through
            ' the origin, so later cross products are non-zero.
            If BasePublicClass.IsParallelLine(MLine, Line.CreateBound(doc.ActiveView.ViewDirection, doc.ActiveView.ViewDirection * -1)) Then
                MLine = Line.CreateBound(doc.ActiveView.RightDirection * -1000, doc.ActiveView.RightDirection * 1000)
            End If
        Else
            MArc = CType(CType(ele.Location, LocationCurve).Curve, Arc) '获取梁弧线
            ' The chord between the arc ends serves as MLine for the direction tests that follow.
            MLine = Line.CreateBound(MArc.GetEndPoint(0), MArc.GetEndPoint(1))
        End If


        Dim f As New Transaction(doc, "Eventhing")
        ' Unbound axis along view right; both beam ends are projected onto it to see which way the
        ' beam runs on screen.
        Dim x As Line = Line.CreateBound(doc.ActiveView.RightDirection, doc.ActiveView.RightDirection * -1)

        x.MakeUnbound()
        Dim Pstar1 As XYZ = MLine.GetEndPoint(0)
        Dim Pend1 As XYZ = MLine.GetEndPoint(1)
        ' The UL/RD offsets follow the beam's on-screen direction. Example in a plan view
        ' (ViewDirection (0,0,1), RightDirection (1,0,0)) with a beam from (0,0,0) to (10,0,0):
        ' the projected difference is +Right, so UL = (1,0,0)×(0,0,-1) = (0,1,0) and RD =
        ' (0,-1,0).
        If DrawDimensionsProlife.IsSameXyz(x.Project(Pend1).XYZPoint.Subtract(x.Project(Pstar1).XYZPoint).Normalize, doc.ActiveView.RightDirection, 0.001) Then
            MoveSecendULDir = MLine.Direction.CrossProduct(-doc.ActiveView.ViewDirection).Normalize
            MoveSecendRDDir = MLine.Direction.CrossProduct(doc.ActiveView.ViewDirection).Normalize
        ElseIf DrawDimensionsProlife.IsSameXyz(x.Project(Pend1).XYZPoint.Subtract(x.Project(Pstar1).XYZPoint).Normalize, -doc.ActiveView.RightDirection, 0.001) Then
            MoveSecendULDir = MLine.Direction.CrossProduct(doc.ActiveView.ViewDirection).Normalize
            MoveSecendRDDir = MLine.Direction.CrossProduct(-doc.ActiveView.ViewDirection).Normalize
        Else
            ' Both ends project to one point when the beam has no on-screen component along right.
            ' The offsets then become left and right instead.
            If DrawDimensionsProlife.IsSameXyz(x.Project(Pend1).XYZPoint, x.Project(Pstar1).XYZPoint, 0.001) Then
                MoveSecendULDir = doc.ActiveView.RightDirection * -1
                MoveSecendRDDir = doc.ActiveView.RightDirection
            End If
        End If
        If MArc IsNot Nothing Then
            ' Arc.Create with view up as X axis and view right as Y axis keeps the beam's centre,
            ' radius and end parameters but places the arc in the view plane.
            VMArc = Arc.Create(MArc.Center, MArc.Radius, MArc.GetEndParameter(0), MArc.GetEndParameter(1), doc.ActiveView.UpDirection, doc.ActiveView.RightDirection) '获取梁视图弧线
            ' Unbound arcs are full circles, so Project works for points beyond the beam's ends.
            VMArc.MakeUnbound()
            MArc.MakeUnbound()
        End If

        VMLine = Line.CreateBound(MLine.GetEndPoint(0), MLine.GetEndPoint(1)) '获取梁视图中心线
        MLine.MakeUnbound()
        Dim Zdir As New XYZ(0, 0, 1)

        ' Horizontal direction across the beam. For a beam along (1,0,0), (1,0,0)×(0,0,1) =
        ' (0,-1,0). VerticalRebar builds its endpoint crosslines along it.
        Dim RebarDraDir As XYZ = MLine.Direction.CrossProduct(Zdir)

        ' Each entry is one rebar number; its class is judged by the first bar. Straight classes
        ' come before "拉筋" and "箍筋" in the dictionary, so NUM is set before loop bars use it.
        For Each keyvalue In GetReabrNumberDic()
            If RebarDataDic(keyvalue.Value(0)).ClassName <> "箍筋" And RebarDataDic(keyvalue.Value(0)).ClassName <> "拉筋" Then
                VerticalRebar(NUM, RebarDraDir, keyvalue)
            Else
                LoopRebar(keyvalue.Value, RebarDataDic(keyvalue.Value(0)).ClassName, NUM, keyvalue)

            End If

        Next

    End Sub
    '-------------获取钢筋类型
    Public Overrides Sub GetRabarType()
        ' Fills RebarDataDic keyed by rebar id; GetReabrNumberDic and every drawing routine index
        ' into it, so this must run first.
        RebarDataDic = BeamRebarClass.GetRebarDataClassList(doc, HostRebarList, "梁")
    End Sub
    '-----------获取直段钢筋线直段线
    Private Sub VerticalRebar(ByRef NUM As Integer, RViewDir As XYZ, RebarData As KeyValuePair(Of String, List(Of ElementId)))


        ' Splits one rebar-number group into sets whose segment endpoints line up across the beam,
        ' then draws only the first bar of each set.
        Dim VMRebarLine As New List(Of Line)
        Dim RebarNewClassList As New List(Of String)
        Dim JoinRebarClassList As New List(Of List(Of String))
        Dim CurvesList As New List(Of List(Of Curve))

        Dim RNewCurvsList As New List(Of List(Of List(Of Curve)))
        For i = 0 To RebarData.Value.Count - 1
            ' One centerline curve list per bar, with the class name kept at the same index in
            ' RebarNewClassList.
            CurvesList.Add(RevitVersionClass.GetCenterlineCurves(doc.GetElement(RebarData.Value(i)), False, False, False, MultiplanarOption.IncludeAllMultiplanarCurves, 0))
            RebarNewClassList.Add(RebarDataDic(RebarData.Value(i)).ClassName)
        Next
        ' Each pass takes the first remaining bar as the reference and builds a 2000 ft line
        ' through every one of its segment endpoints, along RViewDir.
        Do While CurvesList.Count > 0
            VMRebarLine.Clear()
            Dim RJoinCurvsList As New List(Of List(Of Curve))
            Dim RJoinRebarClassList As New List(Of String)
            For Each linless As Curve In CurvesList.First
                VMRebarLine.Add(Line.CreateBound(linless.GetEndPoint(0) + RViewDir * 1000, linless.GetEndPoint(0) - RViewDir * 1000))
                VMRebarLine.Add(Line.CreateBound(linless.GetEndPoint(1) + RViewDir * 1000, linless.GetEndPoint(1) - RViewDir * 1000))
            Next

            RJoinCurvsList.Add(CurvesList.First)
            CurvesList.Remove(CurvesList.First)
            RJoinRebarClassList.Add(RebarNewClassList.First)
            RebarNewClassList.Remove(RebarNewClassList.First)
            Dim Error1 As Boolean = False
            ' Walks backwards so removing a matched bar does not shift the indices still to be
            ' visited.
            For p1 = CurvesList.Count - 1 To 0 Step -1
                Dim RNum As Integer = 0
                Error1 = False
                For p2 = 0 To CurvesList(p1).Count - 1

                    ' Endpoints are matched in order: crosslines 0 and 1 belong to segment 0, 2
                    ' and 3 to segment 1, and so on. The distance in feet is rounded to a whole
                    ' number, so an end 0.3 ft off a crossline still counts and one 0.6 ft off
                    ' does not.
                    If Math.Round(VMRebarLine(RNum).Project(CurvesList(p1)(p2).GetEndPoint(0)).XYZPoint.DistanceTo(CurvesList(p1)(p2).GetEndPoint(0))) <> 0 Then
                        Error1 = True
                        Exit For

                    End If
                    RNum += 1
                    If Math.Round(VMRebarLine(RNum).Project(CurvesList(p1)(p2).GetEndPoint(1)).XYZPoint.DistanceTo(CurvesList(p1)(p2).GetEndPoint(1))) <> 0 Then
                        Error1 = True
                        Exit For
                    End If
                    RNum += 1
                Next
                ' A matching bar joins the reference's set, and its curves and class are removed
                ' together so both lists stay aligned.
                If Error1 = False Then
                    RJoinCurvsList.Add(CurvesList(p1))
                    CurvesList.Remove(CurvesList(p1))
                    RJoinRebarClassList.Add(RebarNewClassList(p1))
                    RebarNewClassList.Remove(RebarNewClassList(p1))
                End If
            Next
            RNewCurvsList.Add(RJoinCurvsList)
            JoinRebarClassList.Add(RJoinRebarClassList)

        Loop
        ' Only the first member of each set, with its class, is drawn; straight and arc beams use
        ' different placement routines.
        If MArc Is Nothing Then
            For i = 0 To RNewCurvsList.Count - 1
                VerticalRebar(RNewCurvsList(i)(0), JoinRebarClassList(i)(0), NUM, RebarData)
            Next
        Else
            For i = 0 To RNewCurvsList.Count - 1
                VerticalArcRebar(RNewCurvsList(i)(0), JoinRebarClassList(i)(0), NUM, RebarData)
            Next
        End If


    End Sub

    '-------------画直段线
    Private Sub VerticalRebar(CurveList As List(Of Curve), RebarType As String, ByRef NUM As Integer, RebarData As KeyValuePair(Of String, List(Of ElementId)))
        ' Draws one bar, turns it parallel to the beam, moves it onto the centerline, pushes it
        ' out until it clears earlier drawings, then adds the group label and segment lengths.
        Dim t As New Transaction(doc, "Eventhing")


        ' Maps the model curves into view coordinates. The loops below expect CurveList,
        ' RebarDataCurveList and ElementList to share indices.
        Dim RebarDataCurveList As List(Of Curve) = RevitExtension.PublicBLL.ConvertCurvesToTargetView(CurveList, doc.ActiveView.RightDirection, doc.ActiveView.UpDirection)
        Dim ElementList As List(Of Element) = DrawRebarLineStyle(RebarDataCurveList, RebarType) '绘制钢筋线


        Dim IdLIst As List(Of ElementId) = ElementList.Select(Function(e) e.Id).ToList
        RebarLineIdList.AddRange(IdLIst)
        Dim RebarNumberList As New List(Of Double)
        Dim MLength As Double = ElementList.Max(Function(e) CType(e.Location, LocationCurve).Curve.Length) '获取最长钢筋长度
        Dim FindLine As Element = Nothing
        Dim V2FindLineCurve As Line = Nothing
        Dim LineCurve As Line = Nothing

        ' RebarNumberList is read later with the same index as ElementList, one length value per
        ' drawn segment.
        BasePublicClass.GetRebarLength(doc.GetElement(RebarData.Value(0)), "四舍五入", "1毫米", "毫米单位", "0", RebarNumberList)
        Dim xv As Line = Line.CreateBound(New XYZ(0, 0, 0), MLine.Direction)
        ' The reference segment is the longest one parallel to the beam, or the only segment when
        ' there is one.
        For Index As Integer = 0 To CurveList.Count - 1
            If BasePublicClass.IsParallelLine(CurveList(Index), xv) Or CurveList.Count = 1 Then
                If FindLine Is Nothing Then
                    FindLine = ElementList(Index)
                    V2FindLineCurve = RebarDataCurveList(Index)
                    LineCurve = CurveList(Index)
                Else
                    If CurveList(Index).Length > CType(FindLine.Location, LocationCurve).Curve.Length Then
                        FindLine = ElementList(Index)
                        V2FindLineCurve = RebarDataCurveList(Index)
                        LineCurve = CurveList(Index)
                    End If
                End If
            End If

        Next

        ' With no reference segment the lines stay where they were drawn, with no placement or
        ' labels.
        If FindLine Is Nothing Then Return

        Dim RebarLine As Curve = CType(FindLine.Location, LocationCurve).Curve
        '判断旋转值
        Dim bRotateAngle As Double = 0
        ' The rotation axis passes through the reference midpoint and points along -ViewDirection,
        ' because it is built from +ViewDirection to -ViewDirection.
        Dim aLine As Line = Line.CreateBound(RebarLine.Evaluate(0.5, True) + doc.ActiveView.ViewDirection, RebarLine.Evaluate(0.5, True) - doc.ActiveView.ViewDirection)
        ' Example: MLine (1,0,0), reference at 30° in a plan view. The cross product is
        ' +ViewDirection, so the angle is 30°, and turning 30° about the -Z axis brings the
        ' reference back onto 0°.
        If DrawDimensionsProlife.IsSameXyz(MLine.Direction.CrossProduct(CType(RebarLine, Line).Direction).Normalize(), doc.ActiveView.ViewDirection, 0.001) Then
            bRotateAngle = MLine.Direction.AngleTo(CType(RebarLine, Line).Direction)
        Else
            bRotateAngle = 2 * PI - MLine.Direction.AngleTo(CType(RebarLine, Line).Direction)
        End If

        t.Start()
        ElementTransformUtils.RotateElements(doc, IdLIst, aLine, bRotateAngle)

        t.Commit()

        Dim Gp1 As XYZ = RebarLine.GetEndPoint(0)
        Dim Gp2 As XYZ = RebarLine.GetEndPoint(1)
        Dim RL1midP As XYZ = RebarLine.Evaluate(0.5, True)
        Dim RL2midP As XYZ
        If MArc Is Nothing Then
            RL2midP = MLine.Project(LineCurve.Evaluate(0.5, True)).XYZPoint
        Else
            RL2midP = MArc.Project(LineCurve.Evaluate(0.5, True)).XYZPoint
        End If

        ' Normalised direction times distance equals the plain difference: the move that brings
        ' the reference midpoint onto the beam centerline, or onto the arc.
        Dim Jvec As XYZ = RL2midP.Subtract(RL1midP).Normalize * RL2midP.DistanceTo(RL1midP)
        t.Start()
        ElementTransformUtils.MoveElements(doc, IdLIst, Jvec)
        t.Commit()
        Dim MvVec As XYZ = Nothing

        Dim SJ1vecdir As XYZ = Nothing


        Dim iError As Boolean = True
        Dim i As Integer = 0
        ' The first offset is 800 mm (800/304.8 ≈ 2.62 ft), upward for "面筋" and downward for other
        ' classes.
        If RebarType = "面筋" Then
            MvVec = MoveSecendULDir * 800 / 304.8

        Else
            MvVec = MoveSecendRDDir * 800 / 304.8

        End If


        t.Start()
        ElementTransformUtils.MoveElements(doc, IdLIst, MvVec)
        Dim StopNum As Integer = 1
        t.Commit()
        ' Pass 0 only tests. Pass k (k ≥ 1) adds another 300 mm × (k+1), so the total offset grows
        ' 800, 1400, 2300, 3500 mm until the test passes.
        Do While iError


            If i <> 0 Then
                If RebarType = "面筋" Then
                    MvVec = MoveSecendULDir * 300 / 304.8 * StopNum

                Else
                    MvVec = MoveSecendRDDir * 300 / 304.8 * StopNum

                End If

                t.Start()
                ElementTransformUtils.MoveElements(doc, IdLIst, MvVec)
                t.Commit()
            End If

            Dim LineNUm As Integer = 0
            ' The reference line's current view box is searched among all drawn lines; ids from
            ' this group do not count.
            Dim ISElementList As ICollection(Of Element) = RevitIntersectClass.GetElementByBox(doc, FindLine.BoundingBox(doc.ActiveView), RebarLineIdList)

            For Each p In ISElementList
                If Not IdLIst.Contains(p.Id) Then LineNUm += 1

            Next
            If LineNUm = 0 Then iError = False
            StopNum += 1

            i += 1

        Loop
        ' Only non-"面筋" groups raise NUM, because loop bars are pushed to the RD side.
        If RebarType <> "面筋" And i > NUM Then NUM = i
        ''画标记'''
        Dim RebarR As String = Nothing
        Dim RebarCD As Double = 0
        Dim RebarLN As String = ""
        Dim BeamLNUM As String = Nothing
        BasePublicClass.SelectBH(BeamLNUM, doc.GetElement(doc.GetElement(RebarData.Value(0)).GetTypeId).Name)
        ' "钢筋长度" is converted from feet to millimetres at 3 decimals; "钢筋直径" is kept as its
        ' display string.
        For Each par As Parameter In doc.GetElement(RebarData.Value(0)).Parameters
            If par.Definition.Name = "钢筋长度" Then

                Dim lc As Double = Math.Round(par.AsDouble * 304.8, 3, MidpointRounding.AwayFromZero)
                RebarCD = lc
            ElseIf par.Definition.Name = "钢筋直径" Then

                Dim LengthValue As String = par.AsValueString
                RebarR = LengthValue


            End If
        Next
        ' Example: key "3", 4 bars, diameter "20 mm", length 5000.4 gives "N3-4-" & BeamLNUM &
        ' "20-5000mm -" & RebarType. Every "m" becomes a space before Trim, and Math.Round uses
        ' banker's rounding, so 5000.5 also gives 5000.
        Dim RebarLNUM As String = "N" & RebarData.Key & "-" & RebarData.Value.Count & "-" & BeamLNUM & Trim(RebarR.Replace("m", " ")) & "-" & Math.Round(RebarCD) & "mm -" & RebarType


        t.Start()

        RL2midP = RebarLine.Evaluate(0.5, True)
        ' Unbound, so endpoints of other segments can be projected onto the reference axis below.
        RebarLine.MakeUnbound()
        For I4 As Integer = 0 To ElementList.Count - 1
            Dim LinLine As Curve = CType(ElementList(I4).Location, LocationCurve).Curve
            If TypeOf LinLine Is Arc Then Continue For
            Dim midP As XYZ = LinLine.Evaluate(0.5, True)
            ' Text angle follows each segment. The sign of Right×direction against ViewDirection
            ' picks AngleTo or PI minus it, keeping the text within a half turn.
            If DrawDimensionsProlife.IsSameXyz(doc.ActiveView.RightDirection.CrossProduct(CType(LinLine, Line).Direction).Normalize(), doc.ActiveView.ViewDirection, 0.001) Then
                bRotateAngle = doc.ActiveView.RightDirection.AngleTo(CType(LinLine, Line).Direction)
            Else
                bRotateAngle = PI - doc.ActiveView.RightDirection.AngleTo(CType(LinLine, Line).Direction)
            End If

            ' The first segment matching the reference length (to 3 decimals) gets the group label
            ' 1 ft to the left and its length 0.4 ft toward UL. Clearing RebarLNUM stops a second
            ' match. Text widths scale with 0.007 per character, or per unit of the length value.
            If Math.Round(LinLine.Length, 3) = Math.Round(V2FindLineCurve.Length, 3) And RebarLNUM <> "" Then
                Dim aTextNote As TextNote = Nothing
                aTextNote = DragLogoClass.NewTextNote(doc, doc.ActiveView, RebarTagStyleClass.TextStyle, midP + doc.ActiveView.RightDirection * -1, bRotateAngle, RebarLNUM.Length * 0.007, TextAlignFlags.TEF_ALIGN_CENTER, RebarLNUM)
                DragLogoClass.NewTextNote(doc, doc.ActiveView, RebarTagStyleClass.LenghStyle, midP + MoveSecendULDir * 0.4, bRotateAngle, Math.Round(RebarNumberList(I4), 0) * 0.007, TextAlignFlags.TEF_ALIGN_CENTER, Math.Round(RebarNumberList(I4), 0))
                RebarLNUM = ""
            Else
                ' Other beam-parallel segments get their length 0.17 ft left and 0.3 ft toward
                ' their own end. Bends and hooks are labelled at their midpoint.
                If BasePublicClass.IsParallelLine(LinLine, xv) Then
                    Dim xv2 As XYZ = RebarLine.Project(LinLine.GetEndPoint(0)).XYZPoint.Subtract(RL2midP).Normalize
                    Dim RL As TextNote = DragLogoClass.NewTextNote(doc, doc.ActiveView, RebarTagStyleClass.LenghStyle, midP - doc.ActiveView.RightDirection * 0.17 + xv2 * 0.3, bRotateAngle, Math.Round(RebarNumberList(I4), 0) * 0.007, TextAlignFlags.TEF_ALIGN_CENTER, Math.Round(RebarNumberList(I4), 0))
                Else
                    DragLogoClass.NewTextNote(doc, doc.ActiveView, RebarTagStyleClass.LenghStyle, midP, bRotateAngle, Math.Round(RebarNumberList(I4), 0) * 0.007, TextAlignFlags.TEF_ALIGN_CENTER, Math.Round(RebarNumberList(I4), 0))
                End If

            End If
        Next
        t.Commit()

    End Sub


    '-------------画直段圆弧筋线
    Private Sub VerticalArcRebar(CurveList As List(Of Curve), RebarType As String, ByRef NUM As Integer, RebarData As KeyValuePair(Of String, List(Of ElementId)))
        ' Arc-beam version of the straight routine above. Bars are placed radially around MArc's
        ' centre and pushed outward along the radius in fixed 800 mm steps.
        Dim t As New Transaction(doc, "Eventhing")


        Dim RebarDataCurveList As List(Of Curve) = RevitExtension.PublicBLL.ConvertCurvesToTargetView(CurveList, doc.ActiveView.RightDirection, doc.ActiveView.UpDirection)
        Dim ElementList As List(Of Element) = DrawRebarLineStyle(RebarDataCurveList, RebarType) '绘制钢筋线


        Dim IdLIst As List(Of ElementId) = ElementList.Select(Function(e) e.Id).ToList
        RebarLineIdList.AddRange(IdLIst)
        Dim RebarNumberList As New List(Of Double)
        Dim MLength As Double = ElementList.Max(Function(e) CType(e.Location, LocationCurve).Curve.Length) '获取最长钢筋长度
        Dim FindLine As Element = Nothing
        Dim V2FindLineCurve As Curve = Nothing
        Dim LineCurve As Curve = Nothing

        BasePublicClass.GetRebarLength(doc.GetElement(RebarData.Value(0)), "四舍五入", "1毫米", "毫米单位", "0", RebarNumberList)
        Dim xv As Line = Line.CreateBound(New XYZ(0, 0, 0), MLine.Direction)
        For Index As Integer = 0 To CurveList.Count - 1
            ' On an arc beam every segment qualifies, so the reference is simply the longest
            ' segment.
            If BasePublicClass.IsParallelLine(CurveList(Index), xv) OrElse MArc IsNot Nothing Then
                If FindLine Is Nothing Then
                    FindLine = ElementList(Index)
                    V2FindLineCurve = RebarDataCurveList(Index)
                    LineCurve = CurveList(Index)
                Else
                    If CurveList(Index).Length > CType(FindLine.Location, LocationCurve).Curve.Length Then
                        FindLine = ElementList(Index)
                        V2FindLineCurve = RebarDataCurveList(Index)
                        LineCurve = CurveList(Index)
                    End If
                End If
            End If

        Next

        If FindLine Is Nothing Then Return
        Dim RebarLine As Curve = CType(FindLine.Location, LocationCurve).Curve
        '判断旋转值
        Dim bRotateAngle As Double = 0
        Dim aLine As Line
        If TypeOf LineCurve Is Arc Then
            ' In-plane base direction perpendicular to the arc normal and the view direction. It
            ' falls back to view right when the two are parallel and the cross product is zero.
            Dim matA As XYZ = MArc.Normal.CrossProduct(doc.ActiveView.ViewDirection)
            If DrawDimensionsProlife.IsSameXyz(matA, New XYZ(0, 0, 0), 0.001) Then
                matA = doc.ActiveView.RightDirection
            End If

            ' Angle of the bar arc's midpoint around the beam centre, taken over a full turn: 2π
            ' minus it when the cross product agrees with MArc.Normal.
            Dim matAngle1 As Double = matA.AngleTo(CType(LineCurve, Arc).Evaluate(0.5, True).Subtract(MArc.Center).Normalize)
            If DrawDimensionsProlife.IsSameXyz(matA.CrossProduct(CType(LineCurve, Arc).Evaluate(0.5, True).Subtract(CType(LineCurve, Arc).Center).Normalize).Normalize, MArc.Normal, 0.001) Then
                matAngle1 = 2 * Math.PI - matA.AngleTo(CType(LineCurve, Arc).Evaluate(0.5, True).Subtract(CType(LineCurve, Arc).Center).Normalize)
            ElseIf DrawDimensionsProlife.IsSameXyz(matA.CrossProduct(CType(LineCurve, Arc).Evaluate(0.5, True).Subtract(CType(LineCurve, Arc).Center).Normalize).Normalize, -MArc.Normal, 0.001) Then
                matAngle1 = matA.AngleTo(CType(LineCurve, Arc).Evaluate(0.5, True).Subtract(CType(LineCurve, Arc).Center).Normalize)
            End If
            Dim aArc As Arc = V2FindLineCurve
            aLine = Line.CreateBound(MArc.Center - doc.ActiveView.ViewDirection, MArc.Center + doc.ActiveView.ViewDirection)
            Dim bLine As Line = Line.CreateBound(aArc.Center, aArc.Evaluate(0.5, True))
            ' ad is the drawn arc's radial direction at its midpoint, with any component along the
            ' view direction removed.
            Dim cLine As Line = Line.CreateBound(aArc.Center + doc.ActiveView.ViewDirection * 1000, aArc.Center - doc.ActiveView.ViewDirection * 1000)
            Dim dLine As XYZ = cLine.Project(aArc.Evaluate(0.5, True)).XYZPoint
            Dim ad As XYZ = aArc.Evaluate(0.5, True).Subtract(dLine).Normalize
            bLine = Line.CreateBound(aArc.Center, aArc.Center + ad * 1000)
            If DrawDimensionsProlife.IsSameXyz(bLine.Direction.CrossProduct(doc.ActiveView.RightDirection).Normalize(), doc.ActiveView.ViewDirection, 0.001) Then
                ' The radial angle to view right, plus matAngle1. The angle is zero when ad×Right
                ' is neither +ViewDirection nor −ViewDirection.
                bRotateAngle = bLine.Direction.AngleTo(doc.ActiveView.RightDirection) + matAngle1
            ElseIf DrawDimensionsProlife.IsSameXyz(bLine.Direction.CrossProduct(doc.ActiveView.RightDirection).Normalize(), -doc.ActiveView.ViewDirection, 0.001) Then
                bRotateAngle = 2 * PI - bLine.Direction.AngleTo(doc.ActiveView.RightDirection) + matAngle1
            Else
                bRotateAngle = 0
            End If
        Else
            Dim aLine2 = CType(LineCurve, Line)
            ' This axis points along +ViewDirection, so the sign test uses −ViewDirection.
            aLine = Line.CreateBound(CType(RebarLine, Line).Evaluate(0.5, True) - doc.ActiveView.ViewDirection, CType(RebarLine, Line).Evaluate(0.5, True) + doc.ActiveView.ViewDirection)
            If DrawDimensionsProlife.IsSameXyz(aLine2.Direction.CrossProduct(CType(RebarLine, Line).Direction).Normalize(), -doc.ActiveView.ViewDirection, 0.001) Then
                bRotateAngle = aLine2.Direction.AngleTo(CType(RebarLine, Line).Direction)
            Else
                bRotateAngle = 2 * PI - aLine2.Direction.AngleTo(CType(RebarLine, Line).Direction)
            End If

        End If

        t.Start()
        ElementTransformUtils.RotateElements(doc, IdLIst, aLine, bRotateAngle)
        t.Commit()

        Dim Gp1 As XYZ = RebarLine.GetEndPoint(0)
        Dim Gp2 As XYZ = RebarLine.GetEndPoint(1)
        Dim RL1midP As XYZ = Nothing
        Dim RL2midP As XYZ = Nothing
        Dim Jvec As XYZ = Nothing

        If TypeOf RebarLine Is Line Then
            RL1midP = RebarLine.Evaluate(0.5, True)
            ' When the beam arc and the view arc share a normal, one move puts the reference
            ' midpoint at the arc centre and then one radius out, perpendicular to the beam
            ' tangent at the bar. Otherwise the move is split in two and the radius offset uses
            ' the reference's own direction.
            If DrawDimensionsProlife.IsSameXyz(MArc.Normal, VMArc.Normal, 0.001) Or DrawDimensionsProlife.IsSameXyz(MArc.Normal, -VMArc.Normal, 0.001) Then
                Jvec = MArc.Center.Subtract(RL1midP).Normalize * MArc.Center.DistanceTo(RL1midP) + BasePublicClass.GetTangent(MArc, CType(LineCurve, Line).Evaluate(0.5, True)).Direction.CrossProduct(doc.ActiveView.ViewDirection).Normalize * MArc.Radius
            Else
                Jvec = MArc.Center.Subtract(RL1midP).Normalize * MArc.Center.DistanceTo(RL1midP)

                t.Start()
                ElementTransformUtils.MoveElements(doc, IdLIst, Jvec)
                t.Commit()

                Jvec = CType(RebarLine, Line).Direction.CrossProduct(doc.ActiveView.ViewDirection).Normalize * MArc.Radius
            End If
        Else
            ' An arc reference is moved so its centre meets the beam arc centre.
            RL2midP = MArc.Center
            RL1midP = CType(RebarLine, Arc).Center
            Jvec = RL2midP.Subtract(RL1midP).Normalize * RL2midP.DistanceTo(RL1midP)
        End If

        t.Start()
        ElementTransformUtils.MoveElements(doc, IdLIst, Jvec)
        t.Commit()

        Dim MvVec As XYZ = Nothing
        Dim SJ1vecdir As XYZ = Nothing
        Dim aError As Boolean = True
        Dim i As Integer = 0
        ' Axis through the arc centre along the view direction. vecDir is the radial direction
        ' from that axis to the reference midpoint, and every outward push follows it.
        Dim lin3 As Line = Line.CreateBound(MArc.Center + doc.ActiveView.ViewDirection * 1000, MArc.Center - doc.ActiveView.ViewDirection * 1000)
        Dim vecDir As XYZ = RebarLine.Evaluate(0.5, True).Subtract(lin3.Project(RebarLine.Evaluate(0.5, True)).XYZPoint).Normalize
        MvVec = vecDir * 800 / 304.8


        t.Start()
        ElementTransformUtils.MoveElements(doc, IdLIst, MvVec)
        t.Commit()
        Dim lin2 As Line = Line.CreateBound(VMArc.Center - doc.ActiveView.ViewDirection, VMArc.Center + doc.ActiveView.ViewDirection)
        lin2.MakeUnbound()



        Do While aError

            If i <> 0 Then
                MvVec = vecDir * 800 / 304.8
                t.Start()
                ElementTransformUtils.MoveElements(doc, IdLIst, MvVec)
                t.Commit()
            End If

            Dim LineNUm As Integer = 0

            ' The box is extended 1 ft each way along lin2, the view-depth axis. A flat box, such
            ' as one with equal Min.Z and Max.Z in plan, still catches lines at other depths.
            Dim fb As BoundingBoxXYZ = FindLine.BoundingBox(doc.ActiveView)
            Dim RRV As XYZ = Nothing
            ' When both corners project to the same point, lin2's own direction is used, since the
            ' difference would be zero.
            If DrawDimensionsProlife.IsSameXyz(lin2.Project(fb.Max).XYZPoint, lin2.Project(fb.Min).XYZPoint, 0.001) Then RRV = lin2.Direction Else RRV = lin2.Project(fb.Max).XYZPoint.Subtract(lin2.Project(fb.Min).XYZPoint).Normalize()
            fb.Max += RRV * 1
            fb.Min -= RRV * 1
            Dim ISElementList As ICollection(Of Element) = RevitIntersectClass.GetElementByBox(doc, fb, RebarLineIdList)
            Dim ISElementList2 As New List(Of Element)
            For Each p In ISElementList
                If Not IdLIst.Contains(p.Id) Then ISElementList2.Add(p)
            Next

            If ISElementList2.Count > 0 Then LineNUm += 1

            If LineNUm = 0 Then aError = False

            i += 1

        Loop
        ' Same NUM rule as the straight routine.
        If RebarType <> "面筋" And i > NUM Then NUM = i

        ''画标记'''
        Dim RebarR As String = Nothing
        Dim RebarCD As Double = 0
        Dim RebarLN As String = ""
        Dim BeamLNUM As String = Nothing
        BasePublicClass.SelectBH(BeamLNUM, doc.GetElement(doc.GetElement(RebarData.Value(0)).GetTypeId).Name)
        For Each par As Parameter In doc.GetElement(RebarData.Value(0)).Parameters
            If par.Definition.Name = "钢筋长度" Then

                Dim lc As Double = Math.Round(par.AsDouble * 304.8, 3, MidpointRounding.AwayFromZero)
                RebarCD = lc
            ElseIf par.Definition.Name = "钢筋直径" Then

                Dim LengthValue As String = par.AsValueString
                RebarR = LengthValue

            End If
        Next
        ' Unlike the straight routine, the label ends with the first bar's element id.
        Dim RebarLNUM As String = "N" & RebarData.Key & "-" & RebarData.Value.Count & "-" & BeamLNUM & Trim(RebarR.Replace("m", " ")) & "-" & Math.Round(RebarCD) & "mm -" & RebarType & RebarData.Value(0).ToString

        t.Start()

        RL2midP = RebarLine.Evaluate(0.5, True)
        ' The tangent line at the midpoint replaces an arc reference, so MakeUnbound and Project
        ' act on a line.
        If TypeOf RebarLine Is Arc Then RebarLine = BasePublicClass.GetTangent(RebarLine, RebarLine.Evaluate(0.5, True))
        RebarLine.MakeUnbound()
        For I4 As Integer = 0 To ElementList.Count - 1
            Dim LinLine As Curve = CType(ElementList(I4).Location, LocationCurve).Curve
            Dim LinLine1 As Curve = LinLine
            ' Arc segments take their text angle and midpoint from their tangent line at the
            ' midpoint.
            If TypeOf LinLine Is Arc Then LinLine1 = BasePublicClass.GetTangent(LinLine, LinLine.Evaluate(0.5, True)) Else bRotateAngle = 0

            Dim midP As XYZ = LinLine1.Evaluate(0.5, True)

            If DrawDimensionsProlife.IsSameXyz(doc.ActiveView.RightDirection.CrossProduct(CType(LinLine1, Line).Direction).Normalize(), doc.ActiveView.ViewDirection, 0.001) Then
                bRotateAngle = doc.ActiveView.RightDirection.AngleTo(CType(LinLine1, Line).Direction)
            Else
                bRotateAngle = PI - doc.ActiveView.RightDirection.AngleTo(CType(LinLine1, Line).Direction)
            End If

            If Math.Round(LinLine.Length, 3) = Math.Round(V2FindLineCurve.Length, 3) And RebarLNUM <> "" Then
                Dim aTextNote As TextNote = Nothing
                aTextNote = DragLogoClass.NewTextNote(doc, doc.ActiveView, RebarTagStyleClass.TextStyle, midP + doc.ActiveView.RightDirection * -1, bRotateAngle, RebarLNUM.Length * 0.007, TextAlignFlags.TEF_ALIGN_CENTER, RebarLNUM)
                Dim RL As XYZ = Nothing
                ' The length text goes 0.4 ft inward or outward along vecDir, depending on which
                ' way VMArc's tangent at that point turns relative to view right.
                If DrawDimensionsProlife.IsSameXyz(BasePublicClass.GetTangent(VMArc, LinLine.Evaluate(0.5, True)).Direction.CrossProduct(doc.ActiveView.RightDirection).Normalize(), -doc.ActiveView.ViewDirection, 0.001) Then

                    RL = midP - vecDir * 0.4
                Else
                    RL = midP + vecDir * 0.4
                End If
                DragLogoClass.NewTextNote(doc, doc.ActiveView, RebarTagStyleClass.LenghStyle, RL, bRotateAngle, Math.Round(RebarNumberList(I4), 0) * 0.007, TextAlignFlags.TEF_ALIGN_CENTER, Math.Round(RebarNumberList(I4), 0))
                RebarLNUM = ""
            Else


                If BasePublicClass.IsParallelLine(LinLine, xv) Then
                    Dim xv2 As XYZ = RebarLine.Project(LinLine.GetEndPoint(0)).XYZPoint.Subtract(RL2midP).Normalize

                    ' The offset runs across vecDir in the view plane, instead of along view right
                    ' as in the straight routine.
                    Dim RL As TextNote = DragLogoClass.NewTextNote(doc, doc.ActiveView, RebarTagStyleClass.LenghStyle, midP - vecDir.CrossProduct(doc.ActiveView.ViewDirection) * 0.17 + xv2 * 0.3, bRotateAngle, Math.Round(RebarNumberList(I4), 0) * 0.007, TextAlignFlags.TEF_ALIGN_CENTER, Math.Round(RebarNumberList(I4), 0))
                Else
                    DragLogoClass.NewTextNote(doc, doc.ActiveView, RebarTagStyleClass.LenghStyle, midP, bRotateAngle, Math.Round(RebarNumberList(I4), 0) * 0.007, TextAlignFlags.TEF_ALIGN_CENTER, Math.Round(RebarNumberList(I4), 0))
                End If

            End If
        Next

        t.Commit()


    End Sub
    '-----------画箍筋线
    Private Sub LoopRebar(CurveList As List(Of ElementId), RebarType As String, ByRef Num As Integer, RebarData As KeyValuePair(Of String, List(Of ElementId)))
        ' Draws a stirrup or tie group as a row of lines plus one base curve. The row moves with
        ' that base curve until it clears earlier drawings, then gets a label and dimensions. Num
        ' rises by one per group.
        Dim t As New Transaction(doc, "Eventhing")

        Dim RebarCurveList As New List(Of Curve)
        Dim BasisLineAngle As Double = 0
        Dim Gline As Line = Nothing
        If MArc IsNot Nothing Then
            ' Rotation axis along view right through the arc centre; each hoop curve is turned by
            ' the angle between the view arc and beam arc normals.
            Gline = Line.CreateBound(MArc.Center + doc.ActiveView.RightDirection, MArc.Center - doc.ActiveView.RightDirection)
            RebarCurveList = BeamRebarClass.GetHoopLine(CurveList, MArc, doc, 304.8)
            ' No rotation when the normals are parallel or opposite.
            If VMArc.Normal.AngleTo(MArc.Normal) <> 0 AndAlso VMArc.Normal.AngleTo(MArc.Normal) <> PI Then
                If VMArc.Normal.AngleTo(MArc.Normal) > 2 * Math.PI - VMArc.Normal.AngleTo(MArc.Normal) Then
                    BasisLineAngle = 2 * Math.PI - VMArc.Normal.AngleTo(MArc.Normal)
                Else
                    BasisLineAngle = VMArc.Normal.AngleTo(MArc.Normal)
                End If
            End If
            For Index As Integer = 0 To RebarCurveList.Count - 1
                RebarCurveList(Index) = RebarCurveList(Index).CreateTransformed(Transform.CreateRotationAtPoint(Gline.Direction, BasisLineAngle, VMArc.Center))
            Next
        Else
            RebarCurveList = BeamRebarClass.GetHoopLine(CurveList, MLine, doc, 304.8)
        End If


        Dim RebarDataCurveList As List(Of Curve) = RebarCurveList
        Dim ElementList As List(Of Element) = DrawRebarLineStyle(RebarDataCurveList, RebarType) '绘制钢筋线
        Dim IdLIst As List(Of ElementId) = ElementList.Select(Function(e) e.Id).ToList
        ' The base line runs from the first stirrup's midpoint to its projection on the last
        ' stirrup's unbound line, spanning the whole row.
        Dim StartLine As Curve = CType(ElementList.First.Location, LocationCurve).Curve
        Dim SCP As XYZ = StartLine.Evaluate(0.5, True) '开始钢筋中点
        Dim LastLine As Curve = CType(ElementList.Last.Location, LocationCurve).Curve
        LastLine.MakeUnbound()
        Dim SLPM As XYZ = LastLine.Project(SCP).XYZPoint
        Dim RebarBJLine As Curve = Nothing
        Dim LengthBJ = SCP.DistanceTo(SLPM)
        ' A single stirrup, or first and last coinciding, gives zero length. A 1 ft line along
        ' view up is used instead so CreateBound does not fail.
        If LengthBJ = 0 Then
            RebarBJLine = Line.CreateBound(SCP, SCP + doc.ActiveView.UpDirection * 1)
        Else
            RebarBJLine = Line.CreateBound(SCP, SLPM)
        End If
        If RebarBJLine Is Nothing Then Return
        Dim BjRotateAngle As Double = 0
        ' The row turns about an axis through the first stirrup's start point, along view up.
        Gline = Line.CreateBound(StartLine.GetEndPoint(0) + doc.ActiveView.UpDirection, StartLine.GetEndPoint(0) - doc.ActiveView.UpDirection)

        ' Only straight beams rotate. The angle comes from view right to the base line, with the
        ' sign of their cross product against view up choosing between AngleTo and 2π minus it.
        If VMArc Is Nothing Then
            If DrawDimensionsProlife.IsSameXyz(doc.ActiveView.RightDirection.CrossProduct(CType(RebarBJLine, Line).Direction).Normalize(), doc.ActiveView.UpDirection, 0.001) Then
                BjRotateAngle = doc.ActiveView.RightDirection.AngleTo(CType(RebarBJLine, Line).Direction)
            Else
                BjRotateAngle = 2 * PI - doc.ActiveView.RightDirection.AngleTo(CType(RebarBJLine, Line).Direction)
            End If
        End If

        t.Start()
        ElementTransformUtils.RotateElements(doc, IdLIst, Gline, BjRotateAngle)
        t.Commit()
        StartLine = CType(ElementList.First.Location, LocationCurve).Curve
        SCP = StartLine.Evaluate(0.5, True) '开始钢筋中点
        LastLine = CType(ElementList.Last.Location, LocationCurve).Curve
        LastLine.MakeUnbound()
        SLPM = LastLine.Project(SCP).XYZPoint
        ' For an arc beam a bound copy of the view arc becomes the base curve, so its centre
        ' matches the beam arc centre.
        If MArc IsNot Nothing Then
            Dim HostArc As Arc = CType(CType(doc.GetElement(HostId).Location, LocationCurve).Curve, Arc)
            RebarBJLine = Arc.Create(HostArc.Center, HostArc.Radius, HostArc.GetEndParameter(0), HostArc.GetEndParameter(1), doc.ActiveView.UpDirection, doc.ActiveView.RightDirection)
        End If


        t.Start()
        ' The base curve gets the optional line style, the red override and a "板标记" entity with
        ' "备注" set to "箍筋". It joins ElementList and IdLIst, so it moves with the stirrups.
        Dim aDetailCurve As Element = doc.Create.NewDetailCurve(doc.ActiveView, RebarBJLine)
        If RebarTagStyleClass.LineStyleId IsNot Nothing Then
            aDetailCurve.GetParameters("线样式")(0).Set(RebarTagStyleClass.LineStyleId)
        End If
        ElementList.Add(aDetailCurve)
        doc.ActiveView.SetElementOverrides(aDetailCurve.Id, OverRideColor)
        RevitDBOClass.AddProperty(aDetailCurve, RevitDBOClass.GetEntity("板标记", doc, Nothing, ""))
        RevitDBOClass.SetPropertyValue(aDetailCurve, "备注", "箍筋", doc)
        IdLIst.Add(aDetailCurve.Id)
        t.Commit()

        ' Registered only now, after the base curve is added, so later groups test against it too.
        RebarLineIdList.AddRange(IdLIst)
        Dim MvVec As XYZ = Nothing
        ' Arc beams align the base arc centre with the beam arc centre and move along −view up.
        ' Straight beams move the base line's midpoint onto MLine and use RD.
        If MArc IsNot Nothing Then
            Dim ArcCenterP As XYZ = MArc.Center
            Dim linVec As XYZ = ArcCenterP.Subtract(CType(RebarBJLine, Arc).Center).Normalize * ArcCenterP.DistanceTo(CType(RebarBJLine, Arc).Center)
            t.Start()
            ElementTransformUtils.MoveElements(doc, IdLIst, linVec)
            t.Commit()
            MvVec = -doc.ActiveView.UpDirection

        Else
            Dim A3 As XYZ = MLine.Project(RebarBJLine.Evaluate(0.5, True)).XYZPoint
            Dim linVec As XYZ = A3.Subtract(RebarBJLine.Evaluate(0.5, True)).Normalize * A3.DistanceTo(RebarBJLine.Evaluate(0.5, True))
            t.Start()
            ElementTransformUtils.MoveElements(doc, IdLIst, linVec)
            t.Commit()
            MvVec = MoveSecendRDDir
        End If
        Dim lin2 As Line = Nothing

        If MArc IsNot Nothing Then
            lin2 = Line.CreateBound(VMArc.Center - doc.ActiveView.ViewDirection, VMArc.Center + doc.ActiveView.ViewDirection)
        Else
            lin2 = Line.CreateBound(VMLine.Evaluate(0.5, True) - doc.ActiveView.ViewDirection, VMLine.Evaluate(0.5, True) + doc.ActiveView.ViewDirection)
        End If


        lin2.MakeUnbound()
        Dim addNum As Integer = 1
        Dim boolError As Boolean = True
        Do While boolError

            Dim mv As XYZ = Nothing

            If MArc IsNot Nothing Then
                ' Arc beams step a constant 1600 mm per pass. Straight beams step (600·Num +
                ' 600·addNum + 800) mm. With Num = 2 that is 2600 mm, then 3200 mm, so the total
                ' reaches 5800 mm after two passes.
                mv = (MvVec * 800 / 304.8 * 2)
            Else
                mv = (MvVec * (600 * Num + 600 * addNum + 800) / 304.8)
            End If
            Dim RotatePoint As XYZ = Nothing


            t.Start()
            ElementTransformUtils.MoveElements(doc, IdLIst, mv)
            t.Commit()
            Dim LineNUm = 0
            ' Collision box comes from the base curve, widened along view depth as in
            ' VerticalArcRebar.
            Dim fb As BoundingBoxXYZ = aDetailCurve.BoundingBox(doc.ActiveView)
            Dim RRV As XYZ = Nothing
            If DrawDimensionsProlife.IsSameXyz(lin2.Project(fb.Max).XYZPoint, lin2.Project(fb.Min).XYZPoint, 0.001) Then RRV = lin2.Direction Else RRV = lin2.Project(fb.Max).XYZPoint.Subtract(lin2.Project(fb.Min).XYZPoint).Normalize()
            fb.Max += RRV * 1
            fb.Min -= RRV * 1

            Dim ISElementList As ICollection(Of Element) = RevitIntersectClass.GetElementByBox(doc, fb, RebarLineIdList)
            For Each p In ISElementList
                If Not IdLIst.Contains(p.Id) Then LineNUm += 1
            Next
            If LineNUm = 0 Then boolError = False
            addNum += 1
        Loop

        Dim RebarR As String = Nothing
        Dim RebarCD As Double = 0
        Dim RebarLN As String = ""
        Dim BeamLNUM As String = Nothing
        BasePublicClass.SelectBH(BeamLNUM, doc.GetElement(doc.GetElement(RebarData.Value(0)).GetTypeId).Name)
        For Each par As Parameter In doc.GetElement(RebarData.Value(0)).Parameters
            If par.Definition.Name = "钢筋长度" Then

                Dim lc As Double = Math.Round(par.AsDouble * 304.8, 3, MidpointRounding.AwayFromZero)
                RebarCD = lc
            ElseIf par.Definition.Name = "钢筋直径" Then

                Dim LengthValue As String = par.AsValueString
                RebarR = LengthValue

            End If
        Next
        Dim RebarLNUM As String = ""
        ' The count in this label is the number of hoop curves, not the number of bars.
        RebarLNUM = "N" & RebarData.Key & "-" & RebarCurveList.Count & "-" & BeamLNUM & Trim(RebarR.Replace("m", " ")) & "-" & Math.Round(RebarCD) & "mm -" & RebarType

        Dim Lin As Curve = Nothing
        If MArc Is Nothing Then


            t.Start()
            ' The row is dimensioned first. The label then follows the last element, which is the
            ' base line added above.
            BasePublicClass.taglooprebar(doc, CType(ElementList.First.Location, LocationCurve).Curve, ElementList, RebarTagStyleClass.DimensStyle)

            Lin = CType(ElementList.Last.Location, LocationCurve).Curve

            If DrawDimensionsProlife.IsSameXyz(doc.ActiveView.RightDirection.CrossProduct(CType(Lin, Line).Direction).Normalize(), doc.ActiveView.ViewDirection, 0.001) Then
                BjRotateAngle = doc.ActiveView.RightDirection.AngleTo(CType(Lin, Line).Direction)
            Else
                BjRotateAngle = 2 * PI - doc.ActiveView.RightDirection.AngleTo(CType(Lin, Line).Direction)
            End If
            Dim RebarLX As TextNote = DragLogoClass.NewTextNote(doc, doc.ActiveView, RebarTagStyleClass.TextStyle, Lin.Evaluate(0.5, True), BjRotateAngle, RebarLNUM.Length * 0.007, TextAlignFlags.TEF_ALIGN_CENTER, RebarLNUM)

            Dim midLine As Line = Line.CreateBound(MLine.Project(Lin.Evaluate(0.5, True)).XYZPoint + doc.ActiveView.ViewDirection, MLine.Project(Lin.Evaluate(0.5, True)).XYZPoint - doc.ActiveView.ViewDirection)
            midLine.MakeUnbound()
            ' The label moves 1.5 ft from the base line toward the beam centerline, measured in
            ' the plane at the base line's depth.
            RebarLX.Location.Move(midLine.Project(Lin.Evaluate(0.5, True)).XYZPoint.Subtract(Lin.Evaluate(0.5, True)).Normalize() * 1.5)

            t.Commit()
        Else
            t.Start()
            Lin = CType(ElementList.Last.Location, LocationCurve).Curve
            ' The arc label sits at the base arc centre, turned π. The base arc is then removed
            ' from ElementList so only stirrup lines are dimensioned.
            Dim RebarLX As TextNote = DragLogoClass.NewTextNote(doc, doc.ActiveView, RebarTagStyleClass.TextStyle, CType(Lin, Arc).Center, Math.PI, RebarLNUM.Length * 0.007, TextAlignFlags.TEF_ALIGN_CENTER, RebarLNUM)
            ElementList.RemoveAt(ElementList.Count - 1)
            t.Commit()

            ' References are computed so each line's end points can be fed to NewDimension.
            Dim geoOptions As Options = doc.Application.Create.NewGeometryOptions()
            geoOptions.ComputeReferences = True
            geoOptions.IncludeNonVisibleObjects = True

            ' Each stirrup is dimensioned to the next at both start points and end points. The
            ' last wraps to index 0, closing the ring around the arc.
            For index = 0 To ElementList.Count - 1
                t.Start()

                Dim Bindex = index + 1
                If Bindex > ElementList.Count - 1 Then Bindex = 0
                ' The cast requires every remaining element to be a DetailLine.
                Dim i As DetailLine = ElementList(index)
                Dim i2 As DetailLine = ElementList(Bindex)
                Dim rebarA1 As Dimension = Nothing


                Dim rebarA2 As New ReferenceArray()

                Dim rebarg1 As GeometryElement = i.Geometry(geoOptions)
                Dim rebarg2 As GeometryElement = i2.Geometry(geoOptions)
                For Each obj In rebarg1
                    If TypeOf obj Is Line Then
                        rebarA2.Append(CType(obj, Line).GetEndPointReference(0))
                    End If
                Next
                For Each obj In rebarg2
                    If TypeOf obj Is Line Then
                        rebarA2.Append(CType(obj, Line).GetEndPointReference(0))
                    End If
                Next

                Dim rebarB1 As Line = Line.CreateBound(CType(ElementList(index).Location, LocationCurve).Curve.GetEndPoint(0), CType(ElementList(Bindex).Location, LocationCurve).Curve.GetEndPoint(0))

                rebarA1 = doc.Create.NewDimension(doc.ActiveView, rebarB1, rebarA2, RebarTagStyleClass.DimensStyle)
                rebarA2.Clear()
                For Each obj In rebarg1
                    If TypeOf obj Is Line Then
                        rebarA2.Append(CType(obj, Line).GetEndPointReference(1))
                    End If
                Next
                For Each obj In rebarg2
                    If TypeOf obj Is Line Then
                        rebarA2.Append(CType(obj, Line).GetEndPointReference(1))
                    End If
                Next
                Dim rebarB2 As Line = Line.CreateBound(CType(ElementList(index).Location, LocationCurve).Curve.GetEndPoint(1), CType(ElementList(Bindex).Location, LocationCurve).Curve.GetEndPoint(1))

                rebarA1 = doc.Create.NewDimension(doc.ActiveView, rebarB2, rebarA2, RebarTagStyleClass.DimensStyle)
                ' Dimension type sizes are given in millimetres divided by 304.8.
                BasePublicClass.SetDimensType(doc, RebarTagStyleClass.DimensStyle, 1 / 304.8, 0.4 / 304.8, 0.8 / 304.8, "Arial", 0.6 / 304.8, 0.2 / 304.8, 0.5, 0, 0.3 / 304.8)
                t.Commit()


            Next

        End If

        ' Raised once per loop group, so the next stirrup group starts one 600 mm step further
        ' out.
        Num += 1
    End Sub
    '获取钢筋类型集合
    Public Overrides Function GetReabrNumberDic() As Dictionary(Of String, List(Of ElementId))
        ' Groups bar ids by RebarNumber, then rebuilds the dictionary with groups inserted by the
        ' class of their first bar: "底筋", "侧面筋", "面筋", "拉筋", "箍筋".
        Dim NewListDic As New Dictionary(Of String, List(Of ElementId))
        Dim ReturenDic As New Dictionary(Of String, List(Of ElementId))
        For Each rebardata In RebarDataDic.Values.ToList

            If Not NewListDic.ContainsKey(rebardata.RebarNumber) Then
                NewListDic.Add(rebardata.RebarNumber, New List(Of ElementId))

            End If
            ' Bars keep the order RebarDataDic lists them in, so Value(0) is the first bar seen
            ' for that number.
            NewListDic(rebardata.RebarNumber).Add(rebardata.RebarId)

        Next
        For Each key In NewListDic

            ' Groups whose first bar has any other class name are left out of the result and never
            ' drawn.
            If RebarDataDic(doc.GetElement(key.Value(0)).Id).ClassName = "底筋" Then ReturenDic.Add(key.Key, key.Value)
        Next
        For Each key In NewListDic
            If RebarDataDic(doc.GetElement(key.Value(0)).Id).ClassName = "侧面筋" Then ReturenDic.Add(key.Key, key.Value)
        Next
        For Each key In NewListDic
            If RebarDataDic(doc.GetElement(key.Value(0)).Id).ClassName = "面筋" Then ReturenDic.Add(key.Key, key.Value)
        Next
        For Each key In NewListDic
            If RebarDataDic(doc.GetElement(key.Value(0)).Id).ClassName = "拉筋" Then ReturenDic.Add(key.Key, key.Value)
        Next
        For Each key In NewListDic
            If RebarDataDic(doc.GetElement(key.Value(0)).Id).ClassName = "箍筋" Then ReturenDic.Add(key.Key, key.Value)
        Next
        Return ReturenDic
    End Function


End Class
