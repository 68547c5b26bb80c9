' Builds lane regions (filled regions) in the active Revit view from lane centre lines, and runs
' the lane form's controls. Centre lines come either from CAD layers picked in the form (ChangZD)
' or from detail curves the user draws (CurveElementToLane). Each straight segment becomes a band
' built with half the width in txtLaneWidth, with its ends fitted to a single joining segment.
' Each arc becomes a cut arc band. ChangZD hands all bands to the shared CreatArea, which finds
' the outer contours, subtracts overlaps, repairs gaps in the loops and creates the regions
' through CreateLane. The buttons raise handler events that ChangeModel answers by posting Revit
' commands or switching layer visibility.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports GraphicsMathLib
Imports CadLib
Imports RebarChange
Imports FuncIxreVik
Imports BaseControlLib

Public Class LaneChange : Implements BaseFormInterFace, IModelChangeUpdata

    ''' <summary>
    ''' ChangeModel reads this document in cases 1 and 2 to post commands, so it must be set before
    ''' those cases run.
    ''' </summary>
    Public uidoc As UIDocument = Nothing
    ''' <summary>
    ''' Layer names that hold lane centre lines, as passed to Init. ChangZD reads this field, while
    ''' the list box is filled from RevitDwgClass.ZLCol.
    ''' </summary>
    Dim ZLCol As Collection
    ''' <summary>
    ''' Maps a layer name to a Collection of that layer's elements. ChangZD looks it up by each name
    ''' in ZLCol.
    ''' </summary>
    Dim AllLayerCol As Collection
    Dim PickedBox As PickedBox

    Public ReadOnly Property ClassName As String Implements BaseFormInterFace.ClassName
        Get
            Return "车道"
        End Get
    End Property


    ''' <summary>
    ''' Only ZLCol and AllLayerCol are stored; the other two collections are not used here.
    ''' </summary>
    Public Sub Init(ZFCol As Collection, ZLCol As Collection, MCDCol As Collection, AllLayerCol As Collection)
        Me.ZLCol = ZLCol
        Me.AllLayerCol = AllLayerCol
    End Sub

    Public Sub FormReLoad() Implements BaseFormInterFace.FormReLoad
        ' The list shows RevitDwgClass.ZLCol, so it can differ from the ZLCol field set by Init.
        Load_ListParkingName()
        Me.Button1.Focus()
    End Sub
    Private Sub Load_ListParkingName()
        Me.ListLane.Items.Clear()

        If RevitDwgClass.ZLCol IsNot Nothing = True Then
            Dim aa As String
            For Each aa In RevitDwgClass.ZLCol
                Me.ListLane.Items.Add(aa)
            Next
        End If
    End Sub
    Public Sub PickPointChange(pickPoint As XYZ) Implements BaseFormInterFace.PickPointChange
    End Sub

    Public Sub PickBoxChange(pickBox As PickedBox) Implements BaseFormInterFace.PickBoxChange
    End Sub

    ''' <summary>
    ''' Returns True only when no centre-line layer has been set, after warning the user; when it
    ''' reaches the end without a Return, the VB Function gives back the default False.
    ''' </summary>
    Public Function ChangZD() As Boolean Implements BaseFormInterFace.ChangZD
        If ZLCol Is Nothing = True OrElse ZLCol.Count = 0 Then
            TaskDialog.Show("提示", "请先提取车道中心线图层。")
            Return True
        End If
        '生成中心线
        '1、获取所有图形块
        Dim lines As New List(Of LineShape)
        Dim arcs As New List(Of ArcShape)
        ' The Collections are 1-based, so the loops run from 1 to Count. Every usable element on
        ' every centre-line layer is flattened into plain segments and arcs before any band is
        ' built, so LaneLineCutting can look for joints across layers.
        For i As Integer = 1 To ZLCol.Count
            Dim layername As String = ZLCol(i)
            Dim ElemList As Collection = AllLayerCol(layername)
            If ElemList Is Nothing OrElse ElemList.Count = 0 Then Continue For
            For j As Integer = 1 To ElemList.Count
                Dim grap As CadLib.GraphicsBlock = CADConvertClass.GetGraphyByElem(ElemList(j))
                If grap Is Nothing Then Continue For
                GraphicsAdd(grap, lines, arcs)
            Next
        Next
        Dim GrapList As New Collection
        ' The marquee is started before the Try, and the Finally closes it even when band building
        ' or region creation throws.
        Progress.MarqueeProgress.Start()
        Try
        Progress.MarqueeProgress.SetTipInfo("正在生成车道")
        For Each modelLine As LineShape In lines
            '如果长度小于一定值不进行生成
            If ComponentMath.CalcDistance(modelLine.Pt1, modelLine.pt2) < 650 Then Continue For
            ' The full segment list is passed in, so each band can be fitted to the one segment
            ' that meets it at either end.
            LaneLineCutting(modelLine, lines, GrapList)
        Next

        For Each Arc As ArcShape In arcs
            LaneArcCutting(Arc, GrapList)
        Next

        CreatArea(GrapList)
        Finally
        Progress.MarqueeProgress.close()
        End Try
    End Function

    ''' <summary>
    ''' Shared by this form and other callers. When IsLane is True, each contour becomes a lane
    ''' through CreateLane, and lane regions that repeat existing ones are then handed off for
    ''' deletion. When it is False, plain filled regions of TypeId are created and no such check
    ''' runs. Every block in GrapList must cast to UnionBlock, because the loop below reads its
    ''' data.Count.
    ''' </summary>
    Public Shared Sub CreatArea(GrapList As Collection, Optional TypeId As ElementId = Nothing, Optional IsLane As Boolean = True)
        '1、需要求出所有大轮廓
        Dim MaxAreaList As New List(Of GraphicsBlock)
        ' MaxAreaList keeps the outer contours unchanged. totalList starts as a copy of them and
        ' is then cut up into pieces.
        GetAllMaxArea(GrapList, MaxAreaList)
        Dim totalList As New List(Of GraphicsBlock)
        totalList.AddRange(MaxAreaList)
        Dim areaList As List(Of Integer)
        Dim j As Integer
        ' Repeats whole passes until a pass changes nothing. A snapshot of each block's piece
        ' count is taken first, and the loop exits when totalList has the same length and every
        ' block still has the same count. For example, counts {4, 6} before a pass and {4, 6}
        ' after it end the loop, while {4, 6} becoming {4, 6, 4} runs another pass.
        Do
            areaList = New List(Of Integer)
            For Each areaObj In totalList
                areaList.Add(CType(areaObj, UnionBlock).data.Count)
            Next
            '在移除Grap在Maxarea中的内容
            For Each GrapObj As GraphicsBlock In GrapList
                j = 0
                Do While j < totalList.Count
                    Dim areaObj As GraphicsBlock = totalList(j)
                    '实心填充构件与房间合并面的交集,返回交集得到的顶点数组
                    Dim unlist() As UnionBlock = Nothing
                    ' The shared CAD object is assigned before each geometry call, since the
                    ' GraphicsMathLib routines take it from the module.
                    GraphicsMathLib.PubModule.CadObj = CADComponentMath.CadObj
                    GetNotOverGraphy2(GraphicsMathLib.PubModule.CadObj, areaObj, GrapObj, unlist)
                    ' A Nothing result from any of the three steps leaves block j unchanged and
                    ' moves on to the next block.
                    If unlist Is Nothing Then
                        j += 1
                        Continue Do
                    End If
                    '实心填充构件与房间合并面的差集,获取多个面多边形图形块
                    Dim grapList2() As UnionBlock = Nothing
                    GetRidOfObj2(unlist, GrapObj, grapList2)
                    If grapList2 Is Nothing Then
                        j += 1
                        Continue Do
                    End If
                    '保证大轮廓
                    Dim grapList1() As UnionBlock = Nothing
                    GetRidOfObj2(grapList2, areaObj, grapList1)
                    If grapList1 Is Nothing Then
                        j += 1
                        Continue Do
                    End If
                    ' The first piece replaces block j and j is not advanced, so that piece is
                    ' tested again against the same GrapObj. The remaining pieces go to the end of
                    ' the list and are reached later in the same pass. An empty result moves on.
                    If grapList1.Length > 0 Then
                        totalList.RemoveAt(j)
                        totalList.Insert(j, CType(grapList1(0), GraphicsBlock))
                        For k = 1 To grapList1.Length - 1
                            totalList.Add(CType(grapList1(k), GraphicsBlock))
                        Next
                    Else
                        j += 1
                    End If
                Loop
            Next
            If areaList.Count = totalList.Count Then
                Dim AllRight As Boolean = True
                For k = 0 To areaList.Count - 1
                    If areaList(k) <> CType(totalList(k), UnionBlock).data.Count Then
                        AllRight = False
                        Exit For
                    End If
                Next
                If AllRight = True Then
                    Exit Do
                End If
            End If
        Loop
        '2、遍历所有grap，判断是否是大轮廓范围内的
        Dim i As Integer = 0
        ' Removes every piece that IsOverGraphy or IsOverGraphy1 reports against any member of an
        ' outer contour's data. After RemoveAt the next piece shifts into index i, so the jump to
        ' lp skips the increment.
        Do While i < totalList.Count
            Dim ele As GraphicsBlock = totalList(i)
            For Each area As UnionBlock In MaxAreaList
                For Each areaObj As GraphicsBlock In area.data
                    If IsOverGraphy(ele, areaObj) OrElse IsOverGraphy1(ele, areaObj) Then
                        totalList.RemoveAt(i)
                        GoTo lp
                    End If
                Next
            Next
            i += 1
lp:     Loop

        '3、将counts中的数据遍历，将交集面塞入到里面
        Dim newListList As New List(Of List(Of GraphicsBlock))
        ' Each group starts with its outer contour, followed by every remaining piece that
        ' IsOverGraphy1 matches against that contour. The group becomes the loop list of one
        ' region.
        For Each areaObj1 As GraphicsBlock In MaxAreaList
            Dim newlst As New List(Of GraphicsBlock)
            newlst.Add(areaObj1)
            For Each j1 As GraphicsBlock In totalList
                If IsOverGraphy1(areaObj1, j1) Then
                    '将面添加到列表中
                    newlst.Add(j1)
                End If
            Next
            '将遍历的图形添加到集合中，然后生成面
            newListList.Add(newlst)
        Next

        Dim bmListList As New List(Of List(Of CurveLoop))
        For Each bmList As List(Of GraphicsBlock) In newListList
            Dim curves As New List(Of CurveLoop)
            For Each bm As GraphicsBlock In bmList
                Try
                    ' Loops are placed at the elevation of the active view's level. A block that
                    ' fails to convert, or returns Nothing, is left out of its group without any
                    ' message.
                    Dim cl As CurveLoop = PublicMethod.TurnCurveloop(bm, PubModule.m_doc.ActiveView.GenLevel.Elevation)
                    If cl Is Nothing Then Continue For
                    CheckCurveloop(cl)
                    curves.Add(cl)
                Catch ex As Exception

                End Try

            Next
            bmListList.Add(curves)
        Next
        ' A single Transaction object is restarted for each contour, so each region commits on its
        ' own. The inner Catch passes creation errors on, so that contour is rolled back and
        ' reported.
        Dim tr As New Transaction(PubModule.m_doc)
        Dim ParkingChangeList As New List(Of Element)
        ' Existing lane regions are captured before any new one is created, so the duplicate check
        ' at the end compares new regions against the old ones.
        Dim ParkingChangeDic As Dictionary(Of ElementId, GraphicsBlock) = ParkingChange.GetAreaDic(Nothing, "车道")
        For Each bmList As List(Of CurveLoop) In bmListList
            Try
                tr.Start("生成车道")
                Try
                    If IsLane Then
                        Dim element As Element = CreateLane(bmList)
                        If element Is Nothing = False Then
                            ParkingChangeList.Add(element)
                        End If
                    Else
                        Dim areaEle As FilledRegion = FilledRegion.Create(PubModule.m_doc, TypeId, PubModule.m_doc.ActiveView.Id, bmList)
                    End If
                Catch ex As Exception
                    Throw
                End Try
                tr.Commit()
            Catch ex1 As Exception
                tr.RollBack()
                MsgBox(ex1.Message & vbLf & ex1.StackTrace)
            End Try
        Next
        If IsLane = True Then
            Try
                tr.Start("删除重叠车道")
                ' Runs in a second use of the same Transaction object. A failure here is rolled
                ' back without any message.
                ParkingChange.DelSamGraEle(ParkingChangeList, ParkingChangeDic)
                tr.Commit()
            Catch ex As Exception
                tr.RollBack()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Closes gaps between consecutive curves in the XY plane. Curve i is compared with curve i+1,
    ''' and the last curve with the first. When its end point differs in X or Y, curve i is rebuilt
    ''' from its own start to the next curve's start. For example, a line from (0,0) to (10,0)
    ''' followed by a curve starting at (10,0.001) becomes a line from (0,0) to (10,0.001). The
    ''' comparison is exact and ignores Z. ByRef lets the repaired loop replace the caller's loop.
    ''' </summary>
    Public Shared Sub CheckCurveloop(ByRef cl As CurveLoop)
        Dim newCl As New CurveLoop
        For i As Integer = 0 To cl.Count - 1
            Dim lastCurve As Curve = cl.ElementAtOrDefault(i)
            Dim curCurve As Curve = Nothing
            If i = cl.Count - 1 Then
                curCurve = cl.ElementAtOrDefault(0)
            Else
                curCurve = cl.ElementAtOrDefault(i + 1)
            End If

            Dim curPt As XYZ = lastCurve.EndPoint
            Dim nextPt As XYZ = curCurve.StartPoint

            If Not curPt.X = nextPt.X OrElse Not curPt.Y = nextPt.Y Then
                '不重合
                If lastCurve.IsCyclic Then
                    '如果是圆弧
                    Dim newArc As Arc = Arc.Create(lastCurve.StartPoint, nextPt, DirectCast(lastCurve, Arc).Evaluate(0.5, True))
                    newCl.Append(newArc)
                Else
                    Dim newLine As Line = Line.CreateBound(lastCurve.StartPoint, nextPt)
                    newCl.Append(newLine)
                End If
            Else
                newCl.Append(lastCurve)
            End If
        Next
        cl = newCl
    End Sub


    ''' <summary>
    ''' Recursive. It takes the largest block, keeps only the blocks that IsOverGraphy1 does not
    ''' match against it, and repeats on those. It stops when no largest block is found or nothing
    ''' is left. Contours are appended in the order they are found, which is largest first.
    ''' </summary>
    Public Shared Sub GetAllMaxArea(GrapList As Collection, ByRef MaxAreaList As List(Of GraphicsBlock))
        Dim maxarea As GraphicsBlock = LayerObjectClass.GetMaxAreaGraphy(GraphicsMathLib.PubModule.CadObj, GrapList)
        If maxarea Is Nothing Then Exit Sub
        MaxAreaList.Add(maxarea)
        Dim coll2 As New Collection
        For j = 1 To GrapList.Count
            Dim grap As GraphicsBlock = GrapList(j)
            If IsOverGraphy1(maxarea, grap) = False Then
                coll2.Add(grap)
            End If
        Next
        If coll2.Count < 1 Then Exit Sub
        GetAllMaxArea(coll2, MaxAreaList)
    End Sub


    ''' <summary>
    ''' Flattens a CAD block into LineShape and ArcShape lists, walking into UnionBlock children. A
    ''' PolyLineBlock adds only its first two points. Any other block type is ignored.
    ''' </summary>
    Public Sub GraphicsAdd(obj As CadLib.GraphicsBlock, ByRef lines As List(Of LineShape), ByRef arcs As List(Of ArcShape))
        If TypeOf obj Is CadLib.PolyLineBlock Then
            Dim pl As New LineShape
            pl.Pt1 = CType(obj, PolyLineBlock).ps(0)
            pl.pt2 = CType(obj, PolyLineBlock).ps(1)
            lines.Add(pl)
        ElseIf TypeOf obj Is CadLib.ArcBlock Then
            Dim arc As New ArcShape
            ' Centre and radius are derived from the arc's bounding rectangle. The angles are
            ' mirrored as 360 minus each angle, and start and end are swapped to keep their order.
            ' For example, an arc from 30 to 90 becomes 270 to 330.
            arc.OriginPt = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            arc.Radius = ComponentMath.GetRadiusByMbr(obj.DblMbr)
            arc.StartAngle = 360 - CType(obj, ArcBlock).EndAng
            arc.EndAngle = 360 - CType(obj, ArcBlock).StartAng
            arcs.Add(arc)
        ElseIf TypeOf obj Is CadLib.UnionBlock Then
            For j = 1 To CType(obj, UnionBlock).data.Count
                GraphicsAdd(CType(obj, UnionBlock).data(j), lines, arcs)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same traversal as GraphicsAdd, but it collects the original blocks unchanged.
    ''' </summary>
    Public Shared Sub GraphicsBlock(obj As CadLib.GraphicsBlock, ByRef lines As List(Of PolyLineBlock), ByRef arcs As List(Of ArcBlock))
        If TypeOf obj Is CadLib.PolyLineBlock Then
            Dim pl As PolyLineBlock = obj
            lines.Add(pl)
        ElseIf TypeOf obj Is CadLib.ArcBlock Then
            Dim arc As ArcBlock = obj
            arcs.Add(arc)
        ElseIf TypeOf obj Is CadLib.UnionBlock Then
            For j = 1 To CType(obj, UnionBlock).data.Count
                GraphicsBlock(CType(obj, UnionBlock).data(j), lines, arcs)
            Next
        End If
    End Sub


    ''' <summary>
    ''' Builds one band around a segment from half the typed width; "/" yields a Double, so a width
    ''' of 3500 gives 1750. It then looks for other segments that are at least that long and not
    ''' parallel, and that have an endpoint within 1 unit of this segment's Pt1 or pt2. The segment
    ''' itself is in the list but is skipped as parallel. Only an end with exactly one such segment
    ''' is fitted through ReSetPts. An end with none or several stays square.
    ''' </summary>
    Private Sub LaneLineCutting(pline As LineShape, lines As List(Of LineShape), ByRef GrapList As Collection)
        Dim laneGrap As CadLib.GraphicsBlock = CADCommGraphyClass.GetAreaObj(LayerObjectClass.ConstructGraphy(pline.Pt1, pline.pt2), CType(txtLaneWidth.Text, Integer) / 2)
        '将laneGrap变为顺逆时针都为true

        Dim OrderPts As CadLib.PointDouble()
        UnionTransOrderPs(laneGrap, OrderPts)
        laneGrap = ConstructGraphy1(OrderPts)

        Dim pCutLineList As New List(Of LineShape)
        Dim lCutLineList As New List(Of LineShape)
        For Each line1 As LineShape In lines
            If ComponentMath.CalcDistance(line1.Pt1, line1.pt2) < CType(txtLaneWidth.Text, Integer) / 2 Then
                Continue For
            End If
            '不平行是代表相交了
            If ComponentMath.IsParallel(pline.Pt1, pline.pt2, line1.Pt1, line1.pt2) Then Continue For
            '这个线段的起点或终点是在两个点的附近，认为是断点了。
            If ComponentMath.IsSamePoint(pline.Pt1, line1.Pt1, 1) OrElse ComponentMath.IsSamePoint(pline.Pt1, line1.pt2, 1) Then
                pCutLineList.Add(line1)
            ElseIf ComponentMath.IsSamePoint(pline.pt2, line1.Pt1, 1) OrElse ComponentMath.IsSamePoint(pline.pt2, line1.pt2, 1) Then
                lCutLineList.Add(line1)
            End If
        Next
        If pCutLineList.Count = 1 Then
            Dim calLine As LineShape = pCutLineList(0)
            Dim carCutGrap As CadLib.GraphicsBlock = CADCommGraphyClass.GetAreaObj(LayerObjectClass.ConstructGraphy(calLine.Pt1, calLine.pt2), CType(txtLaneWidth.Text, Integer) / 2)

            Dim calOrderPts As CadLib.PointDouble()
            UnionTransOrderPs(carCutGrap, calOrderPts)
            carCutGrap = ConstructGraphy1(calOrderPts)
            If ComponentMath.IsSamePoint(pline.Pt1, calLine.Pt1, 1) Then
                ' ReSetPts takes the shared point, this segment's far end and the other segment's
                ' far end, so it knows which end to move and which side faces the joint.
                ReSetPts(laneGrap, carCutGrap, pline.Pt1, pline.pt2, calLine.pt2)
            ElseIf ComponentMath.IsSamePoint(pline.Pt1, calLine.pt2, 1) Then
                '转置
                ReSetPts(laneGrap, carCutGrap, pline.Pt1, pline.pt2, calLine.Pt1)
            End If
        End If
        If lCutLineList.Count = 1 Then
            Dim calLine As LineShape = lCutLineList(0)
            Dim carCutGrap As CadLib.GraphicsBlock = CADCommGraphyClass.GetAreaObj(LayerObjectClass.ConstructGraphy(calLine.Pt1, calLine.pt2), CType(txtLaneWidth.Text, Integer) / 2)
            '将carCutGrap变为顺逆时针都为true

            Dim calOrderPts As CadLib.PointDouble()
            UnionTransOrderPs(carCutGrap, calOrderPts)
            carCutGrap = ConstructGraphy1(calOrderPts)
            If ComponentMath.IsSamePoint(pline.pt2, calLine.Pt1, 1) Then
                ' The pt2 end is fitted to the band already reshaped at Pt1, so a segment with
                ' joints at both ends gets both corners.
                ReSetPts(laneGrap, carCutGrap, pline.pt2, pline.Pt1, calLine.pt2)
            ElseIf ComponentMath.IsSamePoint(pline.pt2, calLine.pt2, 1) Then
                ReSetPts(laneGrap, carCutGrap, pline.pt2, pline.Pt1, calLine.Pt1)
            End If
        End If
        GrapList.Add(laneGrap)
    End Sub

    ''' <summary>
    ''' Fits wallGrap's end to tempwallGrap. Each band must yield exactly two edges parallel to its
    ''' own centre line, each ordered with the end nearest the shared point first. The other band's
    ''' edges are sorted so that index 0 is the one nearer this segment's far end, which is its side
    ''' facing this band. This band's edge nearer the other far end is paired with it. Only the near
    ''' ends are moved, to the points GetTowLineIntersecPt returns.
    ''' </summary>
    Private Sub ReSetPts(ByRef wallGrap As CadLib.GraphicsBlock, tempwallGrap As CadLib.GraphicsBlock, SamePt As CadLib.PointDouble, plineDiffPt As CadLib.PointDouble, leDiffPt As CadLib.PointDouble)
        Dim pllist As List(Of List(Of CadLib.PointDouble)) = GetPLinePts(wallGrap, SamePt, plineDiffPt)
        Dim lelist As List(Of List(Of CadLib.PointDouble)) = GetPLinePts(tempwallGrap, SamePt, leDiffPt)
        '变为顺序
        If ComponentMath.CalcDistance(plineDiffPt, lelist(0)(0)) > ComponentMath.CalcDistance(plineDiffPt, lelist(1)(0)) Then
            lelist = {lelist(1), lelist(0)}.ToList
        End If
        If ComponentMath.CalcDistance(leDiffPt, pllist(0)(0)) < ComponentMath.CalcDistance(leDiffPt, pllist(1)(0)) Then
            pllist(0)(0) = ComponentMath.GetTowLineIntersecPt(pllist(0)(0), pllist(0)(1), lelist(0)(0), lelist(0)(1))
            pllist(1)(0) = ComponentMath.GetTowLineIntersecPt(pllist(1)(0), pllist(1)(1), lelist(1)(0), lelist(1)(1))
        Else
            pllist(1)(0) = ComponentMath.GetTowLineIntersecPt(pllist(1)(0), pllist(1)(1), lelist(0)(0), lelist(0)(1))
            pllist(0)(0) = ComponentMath.GetTowLineIntersecPt(pllist(0)(0), pllist(0)(1), lelist(1)(0), lelist(1)(1))
        End If
        ' Rebuilds a closed four-sided outline in the order far0, near0, near1, far1, then back to
        ' far0.
        wallGrap = LayerObjectClass.ConstructGraphy1({pllist(0)(1), pllist(0)(0), pllist(1)(0), pllist(1)(1), pllist(0)(1)})
    End Sub

    ''' <summary>
    ''' Keeps only the edges parallel to NearPt–DistantlyPt, so the two cap edges of a band are
    ''' dropped. Each edge is returned with its point nearer NearPt first.
    ''' </summary>
    Private Function GetPLinePts(wallGrap As CadLib.GraphicsBlock, NearPt As CadLib.PointDouble, DistantlyPt As CadLib.PointDouble) As List(Of List(Of CadLib.PointDouble))
        Dim pllist As New List(Of List(Of CadLib.PointDouble))
        For Each plineGrap1 As CadLib.GraphicsBlock In CType(wallGrap, CadLib.UnionBlock).data
            Dim spt As New CadLib.PointDouble
            Dim ept As New CadLib.PointDouble
            plineGrap1.GetBegEndPoint(spt, ept)
            If ComponentMath.IsParallel(NearPt, DistantlyPt, spt, ept) Then
                If ComponentMath.CalcDistance(NearPt, spt) < ComponentMath.CalcDistance(NearPt, ept) Then
                    pllist.Add({spt, ept}.ToList)
                Else
                    pllist.Add({ept, spt}.ToList)
                End If
            End If
        Next
        Return pllist
    End Function

    Private Sub LaneArcCutting(parc As ArcShape, ByRef GrapList As Collection)
        Dim CarCutGraphy As CadLib.GraphicsBlock = CADCommGraphyClass.GetAreaObj(LayerObjectClass.ConstructGraphy(parc.OriginPt, parc.Radius, parc.StartAngle, parc.EndAngle), CType(txtLaneWidth.Text, Integer) / 2)
        ' The band is kept only when GetCutArcArea returns a block. Otherwise the arc adds nothing
        ' to GrapList.
        Dim cutgrap As CadLib.GraphicsBlock = LayerObjectClass.GetCutArcArea(CarCutGraphy, 10)
        If cutgrap IsNot Nothing Then
            GrapList.Add(cutgrap)
        End If
    End Sub

    ''' <summary>
    ''' Must run inside an open transaction, because it may duplicate a type and set type
    ''' parameters. It returns Nothing when the document has no filled region type or no fill
    ''' pattern whose name contains "实体填充". The type named "车道" is reused, or copied from the first
    ''' type found. Its pattern, background and colour are set again on every call, so all regions
    ''' of that type share the last values written.
    ''' </summary>
    Public Shared Function CreateLane(cl As List(Of CurveLoop)) As Element
        Dim FilledRegionTypeList As List(Of FilledRegionType) = New FilteredElementCollector(PubModule.m_doc).OfClass(GetType(FilledRegionType)).Cast(Of FilledRegionType).ToList()
        Dim FillPatternElement As Element = New FilteredElementCollector(PubModule.m_doc).OfClass(GetType(FillPatternElement)).FirstOrDefault(Function(x) x.Name.Contains("实体填充"))
        If FilledRegionTypeList.Count = 0 Then Return Nothing
        If FillPatternElement Is Nothing Then Return Nothing
        Dim FilledRegionType As FilledRegionType = FilledRegionTypeList.FirstOrDefault(Function(x) x.Name.Equals("车道"))
        If FilledRegionType Is Nothing Then
            FilledRegionType = CType(FilledRegionTypeList(0), ElementType).Duplicate("车道")
            FilledRegionTypeList.Add(FilledRegionType)
        End If

        ' The parameter is looked up by "填充样式" first, then by "前景填充样式". When neither exists, the
        ' pattern is left as it is.
        Dim patternParam As Parameter = FilledRegionType.LookupParameter("填充样式")
        If patternParam Is Nothing Then
            patternParam = FilledRegionType.LookupParameter("前景填充样式")
        End If
        If patternParam IsNot Nothing Then patternParam.Set(FillPatternElement.Id)
        If FilledRegionType.GetParameters("背景").Count > 0 Then
            FilledRegionType.GetParameters("背景")(0).Set(1)
        End If
        If FilledRegionType.GetParameters("颜色").Count > 0 Then
            FilledRegionType.GetParameters("颜色")(0).Set(5332572)
        Else
            If FilledRegionType.GetParameters("前景图案颜色").Count > 0 Then
                FilledRegionType.GetParameters("前景图案颜色")(0).Set(5332572)
            End If
        End If

        Dim returnEle As FilledRegion = FilledRegion.Create(PubModule.m_doc, FilledRegionType.Id, PubModule.m_doc.ActiveView.Id, cl)
        Return returnEle
    End Function

    ''' <summary>
    ''' Every id must refer to a DetailCurve. All the curves are flattened first, so a drawn segment
    ''' can be fitted to another one drawn in the same batch. Each curve is then turned into its own
    ''' band and regions, one call to CreateLane per loop. Ids whose conversion or creation fails
    ''' are collected. Only the other ids are added to LaneUpdate.DelElements, so a failed curve is
    ''' not listed there.
    ''' </summary>
    Public Sub CurveElementToLane(addList As List(Of ElementId))
        If addList.Count = 0 Then Exit Sub
        '1、获取所有直线段和弧线段
        Dim lines As New List(Of LineShape)
        Dim arcs As New List(Of ArcShape)
        For Each e1 As ElementId In addList
            Dim detailLineCurve As Curve = CType(PubModule.m_doc.GetElement(e1), DetailCurve).GeometryCurve
            Dim grap As CadLib.GraphicsBlock = CADConvertClass.GetGraphyByElem(detailLineCurve)
            GraphicsAdd(grap, lines, arcs)
        Next
        Dim failedIds As New List(Of ElementId)
        For i = 0 To addList.Count - 1
            Dim detailLineCurve As Curve = CType(PubModule.m_doc.GetElement(addList(i)), DetailCurve).GeometryCurve
            Dim GrapList As New Collection
            '2、生成车道
            Dim lines1 As New List(Of LineShape)
            Dim arcs1 As New List(Of ArcShape)
            Dim grap As CadLib.GraphicsBlock = CADConvertClass.GetGraphyByElem(detailLineCurve)
            ' This skips only this curve, which is then kept rather than registered.
            If grap Is Nothing Then
                failedIds.Add(addList(i))
                Continue For
            End If
            ' A cyclic curve is handled as an arc and any other curve as a segment. Each relies on
            ' GraphicsAdd having produced at least one shape.
            If detailLineCurve.IsCyclic Then
                GraphicsAdd(grap, lines1, arcs1)
                LaneArcCutting(arcs1(0), GrapList)
            Else
                GraphicsAdd(grap, lines1, arcs1)
                LaneLineCutting(lines1(0), lines, GrapList)
            End If
            Dim cl As New List(Of CurveLoop)
            For Each areas In GrapList
                Try
                    ' Loops are placed at elevation 0, not at the view level used by CreatArea,
                    ' and CheckCurveloop is not applied here.
                    Dim thiscl As CurveLoop = PublicMethod.TurnCurveloop(areas, 0)
                    cl.Add(thiscl)
                Catch ex As Exception
                    failedIds.Add(addList(i))
                End Try
            Next
            '3、生成车道
            For Each areas As CurveLoop In cl
                Try
                    If CreateLane(New List(Of CurveLoop) From {areas}) Is Nothing Then failedIds.Add(addList(i))
                Catch ex As Exception
                    failedIds.Add(addList(i))
                End Try
            Next
        Next
        ' Except yields distinct ids, so an id added to failedIds more than once does not matter.
        LaneUpdate.DelElements.AddRange(addList.Except(failedIds))
    End Sub
    ''' <summary>
    ''' The first added element must be a Dimension. Its 总长度 value is copied into the width box
    ''' in whole millimetres. The dimension is then deleted and measuring mode ends.
    ''' </summary>
    Public Sub DimWidth(addList As List(Of ElementId))
        Dim dim1 As Dimension = CType(PubModule.m_doc.GetElement(addList.First()), Dimension)
        '3、判断是否具有宽度标记，如果有的话，更新标记中的信息到属性界面上。
        If dim1.GetParameters("总长度").Count > 0 Then
            ' For example, a total length of 11.4829 feet times 304.8 is about 3499.99, which
            ' rounds to 3500.
            txtLaneWidth.Text = CInt(Math.Round(dim1.GetParameters("总长度")(0).AsDouble() * 304.8)).ToString()
        End If
        PubModule.m_doc.Delete(dim1.Id)
        ' Clearing IsDemens ends the measuring mode that ChangeModel case 2 started.
        LaneUpdate.IsDemens = False
        AnalogButton.AnalogButton.SetOk()
        AnalogButton.AnalogButton.SetOk()
    End Sub

    Private Sub ParkingChange_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Registers this form with the shared handler as the current lane form before the list is
        ' filled.
        FuncIxreVik.PubModule.m_Handler.m_FormType = FormType.车道
        FuncIxreVik.PubModule.m_Handler.m_Form = Me
        Call FormReLoad()
    End Sub

    Private Sub BtnDrawParking_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Clears LaneUpdate.dataClass so that this form is no longer the target, then asks the
        ' handler to convert lanes.
        LaneUpdate.dataClass = Nothing
        FuncIxreVik.PubModule.m_Handler.EventRaise(EnumButtonType.车道转化)
    End Sub

    Private Sub ParkingChange_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        FuncIxreVik.PubModule.m_Handler.EventRaise(EnumButtonType.车道关闭)
    End Sub

    Private Sub BtnParkNameGet_Click(sender As Object, e As EventArgs) Handles BtnLaneGet.Click
        FuncIxreVik.PubModule.m_Handler.EventRaise(EnumButtonType.提取车道)
    End Sub

    Private Sub BtnParkNameDel_Click(sender As Object, e As EventArgs) Handles BtnLaneDel.Click
        ' SetOk runs even when nothing is selected; only the removal depends on a selection.
        AnalogButton.AnalogButton.SetOk()
        If Me.ListLane.SelectedIndex < 0 Then Exit Sub
        FuncIxreVik.PubModule.m_Handler.deleteListBox(ListLane, RevitDwgClass.ZLCol, EnumButtonType.删除车道)
    End Sub

    Private Sub BtnParkNameClear_Click(sender As Object, e As EventArgs) Handles BtnLaneClear.Click
        FuncIxreVik.PubModule.m_Handler.deleteListBox(ListLane, RevitDwgClass.ZLCol, EnumButtonType.清空车道)
    End Sub

    ''' <summary>
    ''' Accepts only whole numbers from 1 to 99999. Text with a ".", text outside that range, and
    ''' text that cannot be converted to Integer (the conversion throws, and the Catch handles it)
    ''' all reset the box to 3500. For example, "0", "120000", "12.5" and "abc" all become 3500.
    ''' </summary>
    Private Sub txtLaneWidth_LostFocus(sender As Object, e As EventArgs) Handles txtLaneWidth.LostFocus
        Try
            If txtLaneWidth.Text.Contains(".") Then
                MsgBox("请输入99999以内的正整数。", vbInformation, "提示")
                txtLaneWidth.Text = 3500
                Exit Sub
            End If
            Dim num As Integer = txtLaneWidth.Text
            If num > 99999 OrElse Not num > 0 Then
                MsgBox("请输入99999以内的正整数。", vbInformation, "提示")
                txtLaneWidth.Text = 3500
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox("请输入99999以内的正整数。", vbInformation, "提示")
            txtLaneWidth.Text = 3500
        End Try
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' The form is registered as the handler's target, and the number raised matches case 1 of
        ' ChangeModel.
        FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
        FuncIxreVik.PubModule.m_RevitHandler.EventRaise(1)
    End Sub

    Private Sub LaneChange_Closing(sender As Object, e As ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Clears LaneUpdate.dataClass so that it no longer points at this form after it closes.
        LaneUpdate.dataClass = Nothing
    End Sub

    ''' <summary>
    ''' The Integer in obj picks the action. Case 1 posts the detail line command so the user can
    ''' draw centre lines. Case 2 sets IsDemens and posts the aligned dimension command, so the user
    ''' can measure a width that DimWidth then reads. Case 3 switches the drawing and layer
    ''' visibility to match cbShow. Cases 1 and 2 leave this form in LaneUpdate.dataClass.
    ''' </summary>
    Public Sub ChangeModel(obj As Object) Implements IModelChangeUpdata.ChangeModel
        Select Case CType(obj, Integer)
            Case 1
                LaneUpdate.dataClass = Me
                Dim revitCommandId As RevitCommandId = RevitCommandId.LookupPostableCommandId(PostableCommand.DetailLine)
                uidoc.Application.PostCommand(revitCommandId)
            Case 2
                LaneUpdate.dataClass = Me
                LaneUpdate.IsDemens = True
                Dim revitCommandId As RevitCommandId = RevitCommandId.LookupPostableCommandId(PostableCommand.AlignedDimension)
                uidoc.Application.PostCommand(revitCommandId)
            Case 3
                Dim tr As New Transaction(PubModule.m_doc, "visible layer")
                Try
                    tr.Start()
                    If cbShow.Checked Then
                        RevitDwgClass.SetSelectedDwgVisible(False)
                        CADConvertEventHandler.SetSelectedLayerVisible(True)
                    Else
                        RevitDwgClass.SetSelectedDwgVisible(True)
                    End If
                Catch ex As Exception

                End Try
                ' Commit runs after the Catch, so the transaction is committed even when a
                ' visibility call throws.
                tr.Commit()

        End Select
    End Sub
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
        ' Raises code 2, which matches the width-measuring case of ChangeModel.
        FuncIxreVik.PubModule.m_RevitHandler.EventRaise(2)
    End Sub

    Private Sub cbShow_CheckedChanged(sender As Object, e As EventArgs) Handles cbShow.CheckedChanged
        FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
        ' Raises code 3, so ChangeModel applies the new state of cbShow to layer visibility.
        FuncIxreVik.PubModule.m_RevitHandler.EventRaise(3)
    End Sub
End Class
