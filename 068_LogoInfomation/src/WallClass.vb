' Draws rebar detail for a wall host in the active view. The constructors load the host and its
' rebar through init, and GetRabarType classifies each rebar into RebarDataDic. DrawRebarLine
' builds UpLine, BLine and TLine from the host's bounding box, then hands each rebar-number group
' to VerticalRebar or LoopRebar, reading each group's ClassName from RebarDataDic. The two helpers
' read those three lines, which are set only in DrawRebarLine, so it must run before them. The
' counters NUM, SPZJNUM and ZJNUM push each successive group further out from the host.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI

Imports Func
Imports Func.DrawDimensionsProlife
Imports Func.PublicClass
Imports Func.RebarTypeStyleClass

Imports RevitLib.RevitVersionClass
Imports RevitLib.ConvertCurvesToTargetView

Public Class WallClass
    Inherits HostRebarDataClass

    ''' <summary>
    ''' Reference lines built by DrawRebarLine from the host box. UpLine runs along the view's up
    ''' direction through one box corner, and BLine and TLine run along the view's right direction
    ''' through the bottom and top corners. All three are made unbound before use.
    ''' </summary>
    Public UpLine As Line = Nothing
    Public BLine As Line = Nothing
    Public TLine As Line = Nothing
    Sub New(ByVal m_doc As Document, ByVal hostId As ElementId, ByVal HostRebarList As List(Of Rebar), ByVal RebarTagStyleClass As RebarTagStyleClass, ByVal TagTypeId As ElementId)
        MyBase.New()
        init(m_doc, hostId, HostRebarList)
        Me.TagTypeId = TagTypeId
        Me.RebarTagStyleClass = RebarTagStyleClass
        ' Sets projection lines of the override graphics to red; the second constructor leaves
        ' this override untouched.
        Me.OverRideColor.SetProjectionLineColor(New Color(255, 0, 0))
    End Sub
    ''' <summary>
    ''' 使用该方法生成钢筋标记时，请将TagTypeId标记族类型Id和RebarTagStyleClass标记族类型的文字格式类的实例化后的对象赋值到基类的TagTypeId和RebarTagStyleClass中
    ''' </summary>
    ''' <param name="m_doc"></param>
    ''' <param name="hostId">构件Id</param>
    ''' <param name="HostRebarList"></param>
    Sub New(ByVal m_doc As Document, ByVal hostId As ElementId, ByVal HostRebarList As List(Of Rebar))
        ' VerticalRebar reads RebarTagStyleClass.TextStyle and LenghStyle when it places text, so
        ' those members must be assigned after this constructor before drawing.
        MyBase.New()
        init(m_doc, hostId, HostRebarList)
    End Sub

    Public Overrides Sub DrawRebarLine()
        Dim hostElement = doc.GetElement(hostId)

        Dim NUM As Integer = 0
        Dim SPZJNUM As Integer = 0

        Dim ZJNUM As Integer = -1

        Dim t As Transaction


        Dim HostBox As BoundingBoxXYZ = doc.GetElement(hostId).get_BoundingBox(doc.ActiveView)
        ' PROJECTPOINT is Min projected onto a long line through Max along UpDirection, so it
        ' keeps Max's position across the view and takes Min's height.
        Dim myline As Line = Line.CreateBound(HostBox.Max + doc.ActiveView.UpDirection * 1000, HostBox.Max - doc.ActiveView.UpDirection * 1000)
        Dim PROJECTPOINT As XYZ = myline.Project(HostBox.Min).XYZPoint
        myline = Line.CreateBound(HostBox.Min, PROJECTPOINT)
        ' The side that UpLine passes through (Max or Min) is chosen from how the
        ' Min-to-PROJECTPOINT direction turns about ViewDirection, rather than assuming Max lies
        ' to the right.
        If DrawDimensionsProlife.IsSameXyz(myline.Direction.Normalize.CrossProduct(doc.ActiveView.ViewDirection).Normalize, -doc.ActiveView.UpDirection, 0.001) Then
            UpLine = Line.CreateBound(HostBox.Max, HostBox.Max - doc.ActiveView.UpDirection * 1000)
        Else
            UpLine = Line.CreateBound(HostBox.Min, HostBox.Min - doc.ActiveView.UpDirection * 1000)
        End If
        ' When PROJECTPOINT lies below Max along UpDirection, Min is the bottom corner, so BLine
        ' passes through Min and TLine through Max; otherwise the two swap.
        If DrawDimensionsProlife.IsSameXyz(HostBox.Max.Subtract(PROJECTPOINT).Normalize, doc.ActiveView.UpDirection, 0.001) Then
            BLine = Line.CreateBound(HostBox.Min, HostBox.Min - doc.ActiveView.RightDirection * 1000)
            TLine = Line.CreateBound(HostBox.Max, HostBox.Max - doc.ActiveView.RightDirection * 1000)

        Else
            BLine = Line.CreateBound(HostBox.Max, HostBox.Max - doc.ActiveView.RightDirection * 1000)
            TLine = Line.CreateBound(HostBox.Min, HostBox.Min - doc.ActiveView.RightDirection * 1000)

        End If
        t = New Transaction(doc, "Eventhing")


        BLine.MakeUnbound()
        UpLine.MakeUnbound()
        TLine.MakeUnbound()

        ' Each entry maps a rebar number to its ids, and only the first id supplies the curves and
        ' class. Every non-hoop group advances NUM and ZJNUM; because ZJNUM starts at -1, the
        ' first group leaves it at 0. SPZJNUM advances inside VerticalRebar, through ByRef, for
        ' each non-vertical bar.
        For Each item In GetReabrNumberDic()
            Dim rebarlist As List(Of Curve) = GetCenterlineCurves(doc.GetElement(item.Value(0)), False, False, False, MultiplanarOption.IncludeAllMultiplanarCurves, 0)


            ''创建直线的钢筋标记
            'draw rebarlist
            If RebarDataDic(item.Value(0)).ClassName <> "箍筋" And RebarDataDic(item.Value(0)).ClassName <> "拉筋" Then
                VerticalRebar(rebarlist, RebarDataDic(item.Value(0)).ClassName, NUM, SPZJNUM, item)
                NUM += 1
                ZJNUM += 1
            Else
                ' NUM - SPZJNUM counts the VerticalRebar calls that did not take the non-vertical
                ' branch. Because an expression is passed to the ByRef Num, LoopRebar's increments
                ' stay inside that call.
                LoopRebar(item.Value, RebarDataDic(item.Value(0)).ClassName, NUM - SPZJNUM, ZJNUM, item)
            End If

        Next

    End Sub
    ''' <summary>
    ''' Adds one entry per rebar id and skips ids already present, so repeated calls only add rebar
    ''' not yet classified.
    ''' </summary>
    Public Overrides Sub GetRabarType()
        For Each rebar In HostRebarList
            If RebarDataDic.ContainsKey(rebar.Id) Then Continue For
            '钢筋
            Dim RebarNumber As String = ""
            If rebar.GetParameters("钢筋编号") Is Nothing = False Then
                RebarNumber = rebar.GetParameters("钢筋编号").Item(0).AsString
            End If
            Dim RebarTypeOrCalss As String = ""
            ' With a missing or empty comment parameter, the class comes from geometry: "拉筋" if
            ' GetIsHoop reports true, "纵筋" otherwise. A non-empty comment is used verbatim, and
            ' DrawRebarLine later compares it with "箍筋" and "拉筋".
            If rebar.GetParameters("注释") Is Nothing = True Or rebar.GetParameters("注释").Item(0).AsString = "" Then
                If PublicClass.GetIsHoop(rebar) Then
                    RebarTypeOrCalss = "拉筋"
                Else
                    RebarTypeOrCalss = "纵筋"
                End If

            Else
                RebarTypeOrCalss = rebar.GetParameters("注释").Item(0).AsString

            End If

            Dim RCD = New RebarClassData
            RCD.ClassName = RebarTypeOrCalss
            ' Turns a Nothing number into an empty string, so RebarNumber is never Nothing.
            If RebarNumber Is Nothing = True OrElse RebarNumber = "" Then
                RebarNumber = ""
            End If
            RCD.RebarNumber = RebarNumber
            RCD.RebarId = rebar.Id

            RebarDataDic.Add(rebar.Id, RCD)
        Next
    End Sub


    ''' <summary>
    ''' Draws one straight-bar group and labels it, treating the longest drawn segment as the main
    ''' bar. A main bar parallel to UpLine is shifted Num steps along RightDirection. Any other bar
    ''' is stacked SPZJNUM steps along UpDirection, and SPZJNUM is then incremented for the caller.
    ''' </summary>
    Private Sub VerticalRebar(ByVal CurveList As List(Of Curve), ByVal RebarType As String, ByVal Num As Integer, ByRef SPZJNUM As Integer, ByVal RebarData As KeyValuePair(Of String, List(Of ElementId)))

        Dim curveList1 = ConvertCurvesToTargetView(CurveList, doc.ActiveView.RightDirection, doc.ActiveView.UpDirection)
        '创建一个线样式的分线
        Dim ls As List(Of Element) = DrawRebarLineStyle(curveList1, RebarType)
        Dim elementList As List(Of ElementId) = ls.Select(Function(e) e.Id).ToList
        Dim Lens As New List(Of Double)
        Dim maxleb As Double = ls.Max(Function(e) CType(e.Location, LocationCurve).Curve.Length)
        Dim MaxLineElement As Element = Nothing
        ' The text loop reads Lens(x) for ls(x), so it relies on GetRebarLength giving one length
        ' per drawn segment in the same order.
        BasePublicClass.GetRebarLength(doc.GetElement(RebarData.Value(0)), "四舍五入", "1毫米", "毫米单位", "0", Lens)

        For i = 0 To ls.Count - 1
            Dim rebarCurve As Curve = CType(ls(i).Location, LocationCurve).Curve
            ' Lengths are compared at three decimals of a foot so floating noise cannot hide the
            ' maximum; the first match wins.
            If Math.Round(rebarCurve.Length, 3) = Math.Round(maxleb, 3) Then
                MaxLineElement = ls(i)
                Exit For
            End If
        Next
        If MaxLineElement Is Nothing Then
            Return
        End If
        Dim curve2 As Curve = CType(MaxLineElement.Location, LocationCurve).Curve
        Dim RebarStart As XYZ = curve2.GetEndPoint(0)
        Dim RebarEnd As XYZ = curve2.GetEndPoint(1)
        Dim REntv As XYZ = curve2.Evaluate(0.5, True)
        Dim t As Transaction
        t = New Transaction(doc, "Eventhing")


        Dim iLine = Line.CreateBound(UpLine.Origin - UpLine.Direction * 1000, UpLine.Origin + UpLine.Direction * 1000)
        ''获取曲线标记Point
        Dim RebarAngle As Double = 0
        If TypeOf curve2 Is Line AndAlso BasePublicClass.IsParallelLine(curve2, iLine) Then
            '平分钢筋
            'draw hor
            Dim myHor = UpLine.Project(REntv).XYZPoint
            Dim RebarHor = myHor.Subtract(REntv).Normalize * myHor.DistanceTo(REntv)
            ' Millimetres divided by 304.8 give feet. Num 0 gives 500 mm (about 1.64 ft) and Num 1
            ' gives 1300 mm (about 4.27 ft), so each vertical group sits 800 mm further along
            ' RightDirection.
            Dim RebarVer = doc.ActiveView.RightDirection * ((800 * Num + 500) / 304.8)
            Dim RebarOther As XYZ = Nothing
            Dim iLine2 = Line.CreateBound(BLine.Origin - doc.ActiveView.UpDirection * 1000, BLine.Origin - doc.ActiveView.UpDirection * 1000 + doc.ActiveView.RightDirection * 1)
            iLine2.MakeUnbound()
            ' iLine2 is a horizontal line far below BLine, so the endpoint closer to it is the
            ' lower one (End on a tie). That end is projected onto BLine, and RebarOther carries
            ' it there.
            If iLine2.Distance(RebarStart) = iLine2.Distance(RebarEnd) OrElse iLine2.Distance(RebarStart) > iLine2.Distance(RebarEnd) Then
                Dim RebarTextPoint = BLine.Project(RebarEnd).XYZPoint
                RebarOther = RebarTextPoint.Subtract(RebarEnd).Normalize * RebarEnd.DistanceTo(RebarTextPoint)
            ElseIf iLine2.Distance(RebarStart) < iLine2.Distance(RebarEnd) Then
                Dim RebarTextPoint = BLine.Project(RebarStart).XYZPoint
                RebarOther = RebarTextPoint.Subtract(RebarStart).Normalize * RebarStart.DistanceTo(RebarTextPoint)
            End If


            t.Start()
            ' RebarHor brings the midpoint onto UpLine and RebarOther brings the lower end to
            ' BLine's height. RebarVer then steps the group out along RightDirection.
            ElementTransformUtils.MoveElements(doc, elementList, RebarHor + RebarVer + RebarOther)
            t.Commit()
            RebarAngle = Math.PI / 2
        Else
            Dim myVer = TLine.Project(REntv).XYZPoint
            Dim RebarHor = myVer.Subtract(REntv).Normalize * myVer.DistanceTo(REntv)
            ' SPZJNUM 0 gives 800 mm (about 2.62 ft) and SPZJNUM 1 gives 1600 mm, so each
            ' non-vertical bar is stacked one step higher than the last.
            Dim RebarVer = doc.ActiveView.UpDirection * ((800 * (SPZJNUM + 1)) / 304.8)
            Dim RebarOther As XYZ = Nothing
            Dim iLine2 = Line.CreateBound(TLine.Origin + doc.ActiveView.RightDirection * 1000, TLine.Origin + doc.ActiveView.RightDirection * 1000 + doc.ActiveView.UpDirection * 1)
            iLine2.MakeUnbound()
            ' iLine2 is a vertical line far to the right of TLine, so the endpoint nearer it is
            ' the right-hand end (End on a tie). That end is projected onto UpLine.
            If iLine2.Distance(RebarStart) = iLine2.Distance(RebarEnd) OrElse iLine2.Distance(RebarStart) > iLine2.Distance(RebarEnd) Then
                Dim RebarTextPoint = UpLine.Project(RebarEnd).XYZPoint
                RebarOther = RebarTextPoint.Subtract(RebarEnd).Normalize * RebarEnd.DistanceTo(RebarTextPoint)
            ElseIf iLine2.Distance(RebarStart) < iLine2.Distance(RebarEnd) Then
                Dim RebarTextPoint = UpLine.Project(RebarStart).XYZPoint
                RebarOther = RebarTextPoint.Subtract(RebarStart).Normalize * RebarStart.DistanceTo(RebarTextPoint)
            End If

            t.Start()
            ElementTransformUtils.MoveElements(doc, elementList, RebarHor + RebarVer + RebarOther)
            t.Commit()

            ' This increment reaches DrawRebarLine through ByRef, so the next non-vertical bar
            ' stacks one step higher.
            SPZJNUM = SPZJNUM + 1
            RebarAngle = Math.PI
        End If


        Dim strhj As String = Nothing
        Dim strlen As Double = 0
        Dim stdjs As String = ""
        Dim BH As String = Nothing
        BasePublicClass.SelectBH(BH, doc.GetElement(doc.GetElement(RebarData.Value(0)).GetTypeId).Name)
        Dim RebarNumberStr As String = Nothing
        For Each m1 In doc.GetElement(RebarData.Value(0)).Parameters
            Dim i As Parameter
            i = m1
            If i.Definition.Name = "钢筋长度" Then
                Dim lensint As Double
                lensint = Math.Round(i.AsDouble * 304.8, 3, MidpointRounding.AwayFromZero)
                strlen = lensint
            ElseIf i.Definition.Name = "钢筋直径" Then
                Dim str1 As String
                str1 = i.AsValueString
                strhj = str1
            End If
        Next
        ' Example: key "3", four ids, diameter string "12 mm" and length 3000.4 mm. Replacing "m"
        ' with spaces and trimming leaves "12", so the label becomes "N3-4-", then BH, then
        ' "12-3000mm -", then RebarType.
        RebarNumberStr = "N" & RebarData.Key & "-" & RebarData.Value.Count & "-" & BH & Trim(strhj.Replace("m", " ")) & "-" & Math.Round(strlen) & "mm -" & RebarType
        t.Start()
        REntv = curve2.Evaluate(0.5, True)

        ' The midpoint is taken first; making curve2 unbound afterwards lets the CurveVec
        ' projections below land anywhere along the main bar's infinite line.
        curve2.MakeUnbound()
        For x = 0 To ls.Count - 1
            Dim eCurve As Curve = CType(ls(x).Location, LocationCurve).Curve
            Dim eEntv As XYZ = eCurve.Evaluate(0.5, True)
            '执行判断和操作
            If Math.Round(eCurve.Length, 3) = Math.Round(maxleb, 3) And RebarNumberStr <> "" Then
                ' Text width scales at 0.007 ft per character. The label starts 1 ft and the
                ' length text 0.5 ft against RightDirection from the segment midpoint.
                Dim MT = DragLogoClass.NewTextNote(doc, doc.ActiveView, RebarTagStyleClass.TextStyle, eEntv + doc.ActiveView.RightDirection * -1, RebarAngle, RebarNumberStr.Length * 0.007, TextAlignFlags.TEF_ALIGN_CENTER, RebarNumberStr)

                DragLogoClass.NewTextNote(doc, doc.ActiveView, RebarTagStyleClass.LenghStyle, eEntv + doc.ActiveView.RightDirection * -0.5, RebarAngle, Math.Round(Lens(x), 0) * 0.007, TextAlignFlags.TEF_ALIGN_CENTER, Math.Round(Lens(x), 0))
                Dim PointOnBorder = BLine.Project(eEntv).XYZPoint
                ' Non-vertical bars (angle π) only lift the label 0.5 ft. Vertical bars move it to
                ' BLine's height and then 4.5 ft along UpDirection.
                If RebarAngle = Math.PI Then
                    Dim MoveVer = doc.ActiveView.UpDirection * 0.5
                    ElementTransformUtils.MoveElement(doc, MT.Id, MoveVer)
                Else
                    Dim MoveVec = PointOnBorder.Subtract(eEntv).Normalize * eEntv.DistanceTo(PointOnBorder) + doc.ActiveView.UpDirection * 4.5
                    ElementTransformUtils.MoveElement(doc, MT.Id, MoveVec)
                End If
                ' Clearing the string means only the first longest segment gets the label; a later
                ' segment of equal length falls to the else branch and gets only its length.
                RebarNumberStr = ""
            Else
                ' Arcs get no length text, since the casts below need a Line.
                If TypeOf eCurve Is Arc Then Continue For

                Dim RebarAngle2 As Double = 0
                ' The cross product shows which way the segment turns from RightDirection about
                ' ViewDirection. AngleTo only returns 0 to π, so the opposite turn becomes 2π
                ' minus it; for example, 90 degrees clockwise becomes 270 degrees.
                If DrawDimensionsProlife.IsSameXyz(doc.ActiveView.RightDirection.CrossProduct(CType(eCurve, Line).Direction).Normalize, doc.ActiveView.ViewDirection, 0.001) Then
                    RebarAngle2 = doc.ActiveView.RightDirection.AngleTo(CType(eCurve, Line).Direction)
                Else
                    RebarAngle2 = Math.PI * 2 - doc.ActiveView.RightDirection.AngleTo(CType(eCurve, Line).Direction)
                End If
                ' CurveVec points from the main bar's midpoint toward this segment's start along
                ' the main bar, so the length text is pushed 0.3 ft toward that end.
                Dim CurveVec = curve2.Project(eCurve.GetEndPoint(0)).XYZPoint.Subtract(REntv).Normalize
                ' Segments parallel to the view's up direction offset their text 0.17 ft against
                ' RightDirection; other segments offset it 0.17 ft against UpDirection.
                If BasePublicClass.IsParallelLine(eCurve, iLine) Then
                    DragLogoClass.NewTextNote(doc, doc.ActiveView, RebarTagStyleClass.LenghStyle, eEntv - doc.ActiveView.RightDirection * 0.17 + CurveVec * 0.3, RebarAngle2, Math.Round(Lens(x), 0) * 0.007, TextAlignFlags.TEF_ALIGN_CENTER, Math.Round(Lens(x), 0))
                Else
                    DragLogoClass.NewTextNote(doc, doc.ActiveView, RebarTagStyleClass.LenghStyle, eEntv - doc.ActiveView.UpDirection * 0.17 + CurveVec * 0.3, RebarAngle2, Math.Round(Lens(x), 0) * 0.007, TextAlignFlags.TEF_ALIGN_CENTER, Math.Round(Lens(x), 0))
                End If
            End If

        Next


        t.Commit()
    End Sub
    ''' <summary>
    ''' Draws hoop or tie groups. Curves from GetHoopLine are bucketed by their midpoint's distance
    ''' from a global vertical line through UpLine's origin, rounded to three decimals, so curves at
    ''' the same horizontal distance share a bucket. LoopRebarGroupCalc turns the buckets into
    ''' HoopGroupDic. Each curve list is then drawn and labelled, advancing the local Num once per
    ''' group.
    ''' </summary>
    Private Sub LoopRebar(ByVal CurveList As List(Of ElementId), ByVal RebarType As String, ByRef Num As Integer, ByVal ZJNUM As Integer, ByVal RebarData As KeyValuePair(Of String, List(Of ElementId)))
        Dim iLine = Line.CreateBound(UpLine.Origin - UpLine.Direction * 1000, UpLine.Origin + UpLine.Direction * 1000)

        Dim OnlyXLine = Line.CreateBound(UpLine.Origin - New XYZ(0, 0, 1), UpLine.Origin + New XYZ(0, 0, 1))
        OnlyXLine.MakeUnbound()

        Dim RebarCurves As List(Of Curve) = BeamRebarClass.GetHoopLine(CurveList, iLine, doc, 304.8)

        '对箍筋线分组
        Dim dic As New Dictionary(Of Double, List(Of Curve))
        For Each k In RebarCurves
            Dim key = Math.Round(OnlyXLine.Distance(k.Evaluate(0.5, True)), 3)

            If Not dic.ContainsKey(key) Then
                dic.Add(key, New List(Of Curve))
            End If
            dic(key).Add(k)
        Next

        Dim HoopGroupDic As New Dictionary(Of List(Of Curve), Integer)
        LoopRebarGroupCalc(dic, HoopGroupDic)

        For Each RebarCurves In HoopGroupDic.Keys
            Dim RebarLineStyle As List(Of Element) = CraeteRebarHoopLine(RebarCurves, RebarType, Me.UpLine, Me.BLine, Num, ZJNUM)
            '创建箍筋编号
            CraeteRebarText(RebarData, dic, RebarCurves, RebarType, HoopGroupDic, RebarLineStyle, Me.UpLine, Me.BLine)

            Num += 1
        Next

    End Sub


End Class
