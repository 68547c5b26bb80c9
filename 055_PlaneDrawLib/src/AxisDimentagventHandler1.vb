' Places grid dimension strings in a batch of Revit views from one external event. Execute walks
' listView inside a single AutoGrid transaction: it splits each view's straight grids into
' X-running, Y-running and other-angle groups and calls AxisDimensionTag once per view.
' AxisDimensionTag finds the outermost cross grid on each side and draws up to two tiers per side
' through DrawUpDimen, DrawTagLine and GetDrawLine. It can then add a third tier of detail-line
' ticks at doors and windows through TagThirdAxis, and it dimensions one pair of non-axis-aligned
' grid families through DrawGriderTag. State is shared across these calls: nowView and isSection
' must be set for the current view before any geometry helper runs, and winGrid collects each
' side's outer grids in DrawUpDimen so that TagThirdAxis can use them later for the same view.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports RevitGeometryLib
Imports RevitLibIxreVik
''' <summary>
''' Revit calls Execute when the external event is raised, so doc, listView and the tier and
''' direction switches must be filled in before that happens.
''' </summary>
Public Class AxisDimentagventHandler1
    Implements IExternalEventHandler
    ''' <summary>
    ''' Document used by every collector, transaction and NewDimension call; Execute reads it before
    ''' anything else.
    ''' </summary>
    Public doc As Document
    ''' <summary>
    ''' Shared switch for the first tier: one dimension between the two outermost grids of a side.
    ''' Because it is Shared, its value holds across every handler instance.
    ''' </summary>
    Public Shared firstTag As Boolean
    ''' <summary>
    ''' Shared switch for the second tier, which references every kept grid of a side. When it is
    ''' on, Execute shows the success message whatever isTag says.
    ''' </summary>
    Public Shared SecondTag As Boolean
    ''' <summary>
    ''' Per-instance switch for the third tier of door and window ticks that TagThirdAxis draws.
    ''' </summary>
    Public ThirdTag As Boolean

    ''' <summary>
    ''' Per-side switches read by DrawUpDimen and TagThirdAxis. A False value skips drawing on that
    ''' side, but DrawUpDimen has already recorded the side's grids in winGrid by the time it checks
    ''' the switch.
    ''' </summary>
    Public up_direc As Boolean
    Public down_direc As Boolean
    Public right_direc As Boolean
    Public left_direc As Boolean
    ''' <summary>
    ''' Spacing added per tier already drawn. Tier offsets are StartTag + n * NearTag, where n is
    ''' counted through orderl in DrawUpDimen, through order in GetTheGrider, or through sideSort
    ''' for the third tier.
    ''' </summary>
    Public Shared NearTag As Integer
    ''' <summary>
    ''' Offset of the first tier from the grid ends. GetDrawLine turns it into startTag / 100 * view
    ''' scale / 304.8 feet, and DrawGriderTag into position / 304.8 feet.
    ''' </summary>
    Public Shared StartTag As Integer
    ''' <summary>
    ''' Set by Execute for each view. When True, only the down side is drawn and GetDrawLine,
    ''' GetPoint1 and both GetTheSide overloads switch to their section rules.
    ''' </summary>
    Public isSection As Boolean

    ''' <summary>
    ''' 是否在同一视图下已进行标注，用于用户不标注门窗编号并不给出提示所用，表明是否出现了过问题
    ''' </summary>
    Public IsNowin As Boolean = False
    ''' <summary>
    ''' Set True whenever a grid dimension is created and False when the no-grid dialog appears.
    ''' Combined with firstTag it decides whether Execute reports success.
    ''' </summary>
    Public Shared isTag As Boolean

    ''' <summary>
    ''' 标注顺序计数
    ''' </summary>
    Public order As Integer
    ''' <summary>
    ''' The view being processed. GetTheGridLine reads grid geometry for this view and GetDrawLine
    ''' reads its scale, so Execute must assign it before each AxisDimensionTag call.
    ''' </summary>
    Public Shared nowView As View
    ''' <summary>
    ''' Window ids followed by door ids, as returned by GetTheOutWin for the current plan view.
    ''' TagThirdAxis reads their host walls and view bounding boxes.
    ''' </summary>
    Public outWinlist As List(Of ElementId)
    ''' <summary>
    ''' 第一个是方向，第二个是上下左右哪一面，内含一个构件，即方向的轴网，一般两个轴网组成一个标注，仅用于辅助尺寸标注
    ''' </summary>
    Public winGrid As New Dictionary(Of String, List(Of Grid))
    ''' <summary>
    ''' Views to process. Each id must resolve to a View, because Execute reads its Id straight
    ''' away.
    ''' </summary>
    Public listView As New List(Of ElementId)

    ''' <summary>
    ''' Resolves the dimension types, then makes two passes over listView in one transaction. The
    ''' first pass only counts views with too few straight grids, so that the dialog in
    ''' AxisDimensionTag can show that count; the second pass draws.
    ''' </summary>
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        Dim dimensionTypeGrid As DimensionType = Nothing
        Dim dimensionTypeTri As ElementType = Nothing
        Dim listDimType As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(DimensionType)).ToElements
        Dim listType As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(ElementType)).ToElements
        ' Neither type loop exits early, so when several types share the name, the last one in
        ' collector order wins; with no match, the variable stays Nothing.
        For Each e As Element In listDimType
            If e.Name = "CX-轴网尺寸标记" Then
                dimensionTypeGrid = e
            End If
        Next

        For Each e As ElementType In listType
            If e.Name = "对角线 1.4mm" Then
                dimensionTypeTri = e
            End If
        Next
        ' CreateDimen receives the found types, which may be Nothing, together with the full type
        ' list and the name and size values. The second loop then sets a parameter on
        ' dimensionTypeGrid, so it must hold a type by that point.
        DrawNameLogoClass.CreateDimen(dimensionTypeGrid, listDimType, dimensionTypeTri, "CX-轴网尺寸标记", "对角线 1.5mm", 1.5, doc)

        ' All views share this one transaction. If an exception escapes Execute, the Using block
        ' disposes the transaction uncommitted and Revit rolls back every dimension and detail
        ' line made in this run.
        Using t As Transaction = New Transaction(doc, "AutoGrid")
        t.Start()
        ' Passed ByRef as ignoreTip. Once the user dismisses the no-grid dialog for good, it stays
        ' True and no dialog appears for the remaining views.
        Dim isDelete As Boolean = False
        ' Count of views lacking enough straight grids. AxisDimensionTag hands it to the AxisTip
        ' form and takes back the form's viewNum afterwards.
        Dim noGridView As Integer = 0

        ' Maps each view id to its grid-id query. Select is deferred LINQ, so each stored value is
        ' enumerated again when AxisDimensionTag calls GetXYGrid.
        Dim kvp As New Dictionary(Of ElementId, IEnumerable(Of ElementId))

        ' Reset once per run, so the message about no doors or windows appears at most once per
        ' Execute.
        IsNowin = False
        For Each viewid As ElementId In listView
            Dim viewn As View = doc.GetElement(viewid)
            ' A collector built with a view id returns only elements visible in that view, so
            ' grids hidden there are neither counted nor dimensioned.
            Dim listGrides As IEnumerable(Of ElementId) = New FilteredElementCollector(doc, viewn.Id).OfCategory(BuiltInCategory.OST_Grids).OfClass(GetType(Grid)).Select(Function(x) x.Id)
            Dim Bygrid As New List(Of Grid)
            Dim Xgrid As New List(Of Grid)
            Dim listGrid3 As New List(Of Grid)
            GetXYGrid(listGrides, Xgrid, Bygrid, listGrid3, doc)
            Dim listGrid As List(Of Grid) = Xgrid.Union(Bygrid).ToList
            ' Same test as in AxisDimensionTag: fewer than two Y-running, fewer than two X-running
            ' and fewer than two other straight grids. For example, a view with one X grid, one Y
            ' grid and one diagonal grid is counted here.
            If Bygrid.Count < 2 AndAlso Xgrid.Count < 2 AndAlso listGrid3.Except(listGrid).ToList.Count < 2 Then
                noGridView += 1
            End If
            kvp.Add(viewid, listGrides)

        Next
        For Each viewid In listView
            Dim view As View = doc.GetElement(viewid)
            Dim GetFirstEnum = kvp(viewid)
            ' Must come before AxisDimensionTag, because GetTheGridLine and GetDrawLine read
            ' nowView while drawing.
            nowView = view
            ' Sets the type's 文字字体 parameter to RomanS again for every view, on the type found
            ' above.
            dimensionTypeGrid.GetParameters("文字字体")(0).Set("RomanS")
            ' Sections skip the door and window search, so outWinlist is recomputed only for
            ' non-section views.
            If TypeOf view Is ViewSection Then
                isSection = True
            Else
                isSection = False
                Dim listWall As New List(Of Element)
                listWall.AddRange(GetRevitElementClass.GetElementByClassName(doc, "砼内墙", view).ToList())
                listWall.AddRange(GetRevitElementClass.GetElementByClassName(doc, "砼外墙", view).ToList())
                listWall.AddRange(GetRevitElementClass.GetElementByClassName(doc, "砌体外墙", view).ToList())
                listWall.AddRange(GetRevitElementClass.GetElementByClassName(doc, "砌体内墙", view).ToList())
                Dim listWindow As List(Of Element) = GetRevitElementClass.GetElementByClassName(doc, "窗", view).ToList()
                Dim listDoor As List(Of Element) = GetRevitElementClass.GetElementByClassName(doc, "门", view).ToList()
                ' outDoorlist is declared As Object, so its Count and AddRange calls are
                ' late-bound. Doors and windows go through the same GetTheOutWin call with the
                ' same wall list.
                Dim outDoorlist As Object = PlanDrawPublicClass.GetTheOutWin(doc, doc.Application, listWall, listDoor, view)
                outWinlist = PlanDrawPublicClass.GetTheOutWin(doc, doc.Application, listWall, listWindow, view)
                ' Doors are appended after windows, so TagThirdAxis gets both in one list.
                If outDoorlist.Count > 0 Then outWinlist.AddRange(outDoorlist)
            End If
            ' StartTag is the shared first-tier offset. isDelete and noGridView come back updated
            ' whenever the no-grid dialog was shown.
            AxisDimensionTag(GetFirstEnum, doc, view, dimensionTypeGrid, StartTag, isDelete, noGridView)
        Next
        ' Success is reported when a dimension was made with the first tier on, or whenever the
        ' second tier is on, regardless of isTag.
        If (isTag AndAlso firstTag) OrElse SecondTag Then
            MsgBox("标注成功", vbInformation, "提示")
        End If
        ' Commit runs only after every view has been processed.
        t.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' 思路：先设置类，类包含各条轴网的位置信息，使用字典存取
    '''      再设置坐标方向，变量找到上下左右的外面的轴网坐标，作为基准标注
    '''      再引入第二排轴网列表，判断对齐的轴网，进行标注
    '''      最后完成 ，共计三轮标注，发生如下问题：
    ''' 1、图中任意一个视图的轴网出现问题：
    '''     有些并不是直的轴网，不好判断，需要抛弃这种不是直线的轴网
    '''     有轴网的同一视图，不能有相同标注设置，要不不标注
    ''' </summary>
    ''' <param name="listGrids">视图中的轴网</param>
    ''' <param name="doc">项目文档</param>
    ''' <param name="activeView">轴网所在的视图</param>
    '''  <param name="dimensionType">标注的类型</param>
    Private Sub AxisDimensionTag(listGrids As IEnumerable(Of ElementId), doc As Document, activeView As View, dimensionType As DimensionType, startTag As Integer, ByRef ignoreTip As Boolean, ByRef noGridView As Integer)
        Dim listGrid1 As New List(Of Grid)
        Dim listGrid2 As New List(Of Grid)
        Dim listGrid3 As New List(Of Grid)
        ' Because of the argument order, listGrid2 receives the X-running grids and listGrid1 the
        ' Y-running ones. listGrid3 receives every non-arc grid.
        GetXYGrid(listGrids, listGrid2, listGrid1, listGrid3, doc)
        Dim listGrid As List(Of Grid) = listGrid2.Union(listGrid1).ToList
        ' With too few straight grids, no side dimensions are drawn. The AxisTip dialog shows
        ' unless it was dismissed earlier, and the loose pass below finds at most one loose grid,
        ' so it draws nothing either.
        If listGrid1.Count < 2 AndAlso listGrid2.Count < 2 AndAlso listGrid3.Except(listGrid).ToList.Count < 2 Then
            If Not ignoreTip Then
                Dim frm As AxisTip = New AxisTip
                isTag = False
                frm.activeViewName = activeView.Name
                frm.viewNum = noGridView
                frm.ShowDialog()
                noGridView = frm.viewNum
                ' ignoreTip flows back to Execute's isDelete. Ticking the checkbox, or the form
                ' reporting zero remaining views, stops the dialog for later views.
                If frm.CheckBox1.Checked OrElse frm.viewNum = 0 Then ignoreTip = True
            End If
        Else
            ' Keys up, down, left and right map to the outermost cross grid on that side. A value
            ' is Nothing when its source list was empty, and GetTheSide then keeps every grid for
            ' that side.
            Dim sideGrid As New Dictionary(Of String, Grid)
            ' Passed ByRef as orderl to each DrawUpDimen call. Afterwards it holds the tier count
            ' of the last call that got past its early exits, and that count sets how far out the
            ' third tier sits.
            Dim sideSort = 0
            GetAroundGrid(sideGrid, listGrid1, listGrid2, doc)
            ' Plans get dimensions on all four sides; sections get them only along the bottom.
            ' Y-running grids are measured along the top, X-running grids along the left and
            ' right.
            If Not isSection Then
                DrawUpDimen(listGrid1, activeView, dimensionType, "up", sideGrid("up"), doc, startTag, sideSort)
                DrawUpDimen(listGrid2, activeView, dimensionType, "left", sideGrid("left"), doc, startTag, sideSort)
                DrawUpDimen(listGrid2, activeView, dimensionType, "right", sideGrid("right"), doc, startTag, sideSort)
            End If
            ' The down side uses the Y-running grids when there are any, and falls back to the
            ' X-running grids otherwise.
            Dim sideGridList As New List(Of Grid)
            If listGrid1.Count <> 0 Then
                sideGridList = listGrid1
            Else
                sideGridList = listGrid2
            End If
            DrawUpDimen(sideGridList, activeView, dimensionType, "down", sideGrid("down"), doc, startTag, sideSort)
            ' Third tier offset example: with StartTag 800, NearTag 800 and both tiers drawn on
            ' the last side, the ticks go at 800 + 2 * 800 = 2400.
            If outWinlist IsNot Nothing Then
                '标注门窗限制大于0
                If ThirdTag AndAlso outWinlist.Count > 0 AndAlso Not isSection Then
                    Try
                        TagThirdAxis(outWinlist, nowView, winGrid, dimensionType, doc, startTag + sideSort * NearTag)

                    Catch ex As Exception
                        MsgBox(ex.Message.ToString + ex.StackTrace)
                    End Try
                    '标注门窗限制等于0
                ElseIf ThirdTag AndAlso outWinlist.Count = 0 Then
                    If Not IsNowin Then
                        MsgBox("外围无门窗构件", vbInformation, "提示")
                        IsNowin = True
                        ' This Return also skips the loose grid pass for this view.
                        winGrid.Clear()
                        Return
                    End If
                End If
                ' winGrid must be emptied per view. DrawUpDimen only adds a side that is not yet
                ' present, so without clearing it would keep the previous view's outer grids.
                isTag = True
                winGrid.Clear()
            End If
        End If
        '标注其他零散轴网
        Dim listGrid5 As List(Of Grid) = listGrid3.Except(listGrid).ToList
        Dim listGrid_1st As List(Of Grid) = New List(Of Grid)
        Dim listGrid_2nd As List(Of Grid) = New List(Of Grid)
        Dim listGrid_3rd As List(Of Grid) = New List(Of Grid)
        ' listGrid_3rd is the same list object as listGrid5, so the inner loop compares item with
        ' every loose grid, itself included.
        listGrid_3rd = listGrid5
        For Each item As Grid In listGrid5
            Dim item_ver As Autodesk.Revit.DB.Line = item.Curve
            For Each iter As Grid In listGrid_3rd
                Dim iter_ver As Autodesk.Revit.DB.Line = iter.Curve
                ' Grids that GeometryCalculation.IsParallelLine accepts against item form one
                ' family. The others are tested for being perpendicular.
                If RevitGeometryLib.GeometryCalculation.IsParallelLine(item_ver, iter_ver) Then
                    If Not listGrid_1st.Contains(iter) Then
                        listGrid_1st.Add(iter)
                    End If
                Else
                    ' Perpendicular test on unit directions: the dot product must be within 0.001
                    ' of zero. For example, 45° and 135° lines give 0.707 * -0.707 + 0.707 * 0.707
                    ' = 0, so the 135° grid joins listGrid_2nd.
                    If Math.Abs(item_ver.Direction.DotProduct(iter_ver.Direction) - 0) < 0.001 Then
                        If Not listGrid_2nd.Contains(iter) Then
                            listGrid_2nd.Add(iter)
                        End If
                    End If
                End If
            Next
            ' With fewer than two grids in both families no dimension can be made. The lists are
            ' cleared so the next candidate starts fresh.
            If listGrid_1st.Count < 2 AndAlso listGrid_2nd.Count < 2 Then
                listGrid_1st.Clear()
                listGrid_2nd.Clear()
                Continue For
            End If
            Try
                ' Each family is dimensioned with the other family as its bounds, so the second
                ' call swaps the roles.
                DrawGriderTag(listGrid_1st, listGrid_2nd, dimensionType, nowView, doc)
                DrawGriderTag(listGrid_2nd, listGrid_1st, dimensionType, nowView, doc)
            Catch ex As Exception
                MsgBox(ex.Message + ex.StackTrace)
            End Try
            Exit For
        Next
    End Sub

    ''' <summary>
    ''' 按顺序、按方向进行标注,外围结合视图范围，包含门窗的外围的标注
    ''' </summary>
    ''' <param name="outWinlist">门窗图元列表</param>
    ''' <param name="activeView">活动视图</param>
    ''' <param name="sideGridList">每个方向上，最外圈的轴网，集合</param>
    Private Sub TagThirdAxis(outWinlist As List(Of ElementId), activeView As View,
                             sideGridList As Dictionary(Of String, List(Of Grid)), dimensionType As DimensionType,
                             doc As Document, ina As Integer)
        ' Builds one projection line per side from the grids stored in winGrid. A side with no
        ' stored grids leaves its line Nothing, and TagDimen then skips that side.
        Dim topLine As Line = Nothing
        Dim downLine As Line = Nothing
        Dim leftLine As Line = Nothing
        Dim rightLine As Line = Nothing
        GetTheproline(sideGridList, topLine, "up", ina)
        GetTheproline(sideGridList, downLine, "down", ina)
        GetTheproline(sideGridList, leftLine, "left", ina)
        GetTheproline(sideGridList, rightLine, "right", ina)
        Dim listDeUp As New List(Of DetailLine) '同一面上的上指直线集
        Dim listDeDown As New List(Of DetailLine)
        Dim listDeLeft As New List(Of DetailLine)
        Dim listDeRight As New List(Of DetailLine)
        ' Holds every projected point already ticked, shared across all four sides. GetLine draws
        ' no second tick at a point it finds in here.
        Dim xlist As New List(Of XYZ)
        For Each item As ElementId In outWinlist
            '先判断方向，上下左右
            Dim itemE As Element = doc.GetElement(item)
            ' Each id must be a FamilyInstance hosted by a Wall with a LocationCurve. The wall's
            ' direction decides which pair of sides the opening belongs to.
            Dim wwall As Wall = CType(itemE, FamilyInstance).Host
            Dim ww As Curve = CType(wwall.Location, LocationCurve).Curve
            Dim max As XYZ = itemE.BoundingBox(activeView).Max
            Dim min As XYZ = itemE.BoundingBox(activeView).Min
            ' 0.0026 ft is the length of each short tick. One of the two offsets is zeroed below,
            ' so each tick runs along a single axis.
            Dim xOffset As Double = 0.0026
            Dim yOffset As Double = 0.0026
            ' A wall parallel to the bottom projection line puts its opening on the top or bottom
            ' side, with a Y-only tick. Any other wall, or a missing bottom line, sends it to the
            ' left or right side with an X-only tick.
            If downLine IsNot Nothing AndAlso GeometryCalculation.IsParallelLine(ww, downLine) Then
                xOffset = 0
                ' Both bounding-box corners are projected, which gives one tick at each edge of
                ' the opening.
                GetLine(max, downLine, topLine, activeView, listDeUp, listDeDown, xlist, xOffset, yOffset)
                GetLine(min, downLine, topLine, activeView, listDeUp, listDeDown, xlist, xOffset, yOffset)
            Else
                yOffset = 0
                GetLine(max, rightLine, leftLine, activeView, listDeLeft, listDeRight, xlist, xOffset, yOffset)
                GetLine(min, rightLine, leftLine, activeView, listDeLeft, listDeRight, xlist, xOffset, yOffset)
            End If
        Next
        ' A side gets a dimension only if it received ticks and its direction switch is on. And
        ' evaluates both operands here; neither has side effects.
        If listDeDown.Count > 0 And down_direc Then
            TagDimen(listDeDown, activeView, downLine, sideGridList("down"), dimensionType, doc)
        End If
        If listDeUp.Count > 0 And up_direc Then
            TagDimen(listDeUp, activeView, topLine, sideGridList("up"), dimensionType, doc)
        End If
        If listDeLeft.Count > 0 And left_direc Then
            TagDimen(listDeLeft, activeView, leftLine, sideGridList("left"), dimensionType, doc)
        End If
        If listDeRight.Count > 0 And right_direc Then
            TagDimen(listDeRight, activeView, rightLine, sideGridList("right"), dimensionType, doc)
        End If

    End Sub

    ''' <summary>
    ''' 标注三级标注，传入参数，打断直线列表，跟视图,投影源直线
    ''' </summary>
    ''' <param name="listDet">打断后的DetailLine列表</param>
    ''' <param name="drawingViewPlan">所依附的视图</param>
    ''' <param name="projectionlineD">标注所投影的参考直线</param>
    ''' <param name="doc">项目管理器Document</param>
    Private Shared Sub TagDimen(listDet As List(Of DetailLine), drawingViewPlan As ViewPlan, projectionlineD As Line,
                         listGrid As List(Of Grid), dimensionTypeGrid As Element, doc As Document)
        If projectionlineD Is Nothing Then
            Return
        End If
        Dim refArryGrid As New ReferenceArray
        Dim newListDet As New List(Of DetailLine)
        ' Drops ticks that JudgeOnline matches against an already kept tick or against a grid, so
        ' the dimension does not reference the same position twice.
        For Each ite1m As DetailLine In listDet
            If JudgeOnline(ite1m.GeometryCurve, newListDet, listGrid) Then
                Continue For
            Else
                newListDet.Add(ite1m)
            End If
        Next
        ' Grids go first, then ticks. RemoveSameRefObj receives them all with the projection line
        ' direction and a 0.001 tolerance before they become references.
        Dim newRefe As New List(Of Object)
        For Each iteG As Grid In listGrid
            newRefe.Add(iteG)
        Next
        For Each item3 As DetailLine In newListDet
            newRefe.Add(item3)
        Next
        Dim newreffff = MethodPublicClass.RemoveSameRefObj(projectionlineD.Direction, newRefe, 0.001)
        TranObjToRef(newreffff, refArryGrid)
        ' drawingViewPlan is declared as ViewPlan while TagThirdAxis passes a View, so the
        ' argument is converted implicitly on each call.
        Dim dimension = doc.Create.NewDimension(drawingViewPlan, projectionlineD, refArryGrid, dimensionTypeGrid)
        dimension.GetParameters("引线").Item(0).Set(0)
    End Sub

    ''' <summary>
    ''' 将参考构件的集合转换为可标注的Reference集合
    ''' </summary>
    ''' <param name="newRefe">参考集合</param>
    ''' <param name="refArryGrid">可标注的引用对象集合</param>
    Private Shared Sub TranObjToRef(newRefe As List(Of Object), ByRef refArryGrid As ReferenceArray)
        ' Handles PlanarFace, Edge, Grid and DetailLine objects. Any other object in the list adds
        ' no reference, so the dimension gets fewer segments.
        For Each itr In newRefe
            If TypeOf itr Is PlanarFace Then
                refArryGrid.Append((CType(itr, PlanarFace)).Reference)
            ElseIf TypeOf itr Is Edge Then
                refArryGrid.Append((CType(itr, Edge)).Reference)
            ElseIf TypeOf itr Is Grid Then
                refArryGrid.Append(New Reference(CType(itr, Grid)))
            ElseIf TypeOf itr Is DetailLine Then
                refArryGrid.Append(New Reference(CType(itr, DetailLine)))
            End If
        Next
    End Sub

    ''' <summary>
    ''' 检测直线是否落在DetailLine中，不包括首段
    ''' </summary>
    ''' <param name="origin">原始线</param>
    ''' <param name="listGrid">轴网，变相检查</param>
    ''' <param name="newlistDet">DetailLines</param>
    ''' <returns>是否重合</returns>
    Private Shared Function JudgeOnline(origin As Line, newlistDet As List(Of DetailLine), listGrid As List(Of Grid)) As Boolean
        ' Returns True when origin starts at the same point as a kept detail line, by
        ' GridClass.IsSameXYZPt, or when Curve.Intersect against any grid curve returns Superset.
        ' The second loop runs even after the first has set the flag.
        Dim flag As Boolean = False
        For Each item As DetailLine In newlistDet
            If GridClass.IsSameXYZPt(origin.Origin, CType(item.GeometryCurve, Line).Origin) Then
                flag = True
                Exit For
            End If
        Next
        For Each iter1 As Grid In listGrid
            If CType(origin, Curve).Intersect(iter1.Curve) = SetComparisonResult.Superset Then
                flag = True
                Exit For
            End If
        Next
        Return flag
    End Function

    Private Sub GetLine1(maxy As XYZ, projectionlineR As Line, projectionlineL As Line,
                         drawingViewPlan As ViewPlan, ByRef listDeR As List(Of DetailLine), ByRef listDeL As List(Of DetailLine),
                         ByRef xlist As List(Of XYZ))
        ' Same choice as GetLine but with a fixed 0.0026 ft X tick. The point goes to whichever
        ' line has the nearer midpoint, and ties go to projectionlineL.
        If maxy.DistanceTo(CType(projectionlineL, Curve).Evaluate(0.5, True)) > maxy.DistanceTo(CType(projectionlineR, Curve).Evaluate(0.5, True)) Then
            Dim cc = CType(projectionlineR, Curve).Project(maxy).XYZPoint
            If xlist.Contains(cc) Then Exit Sub
            xlist.Add(cc)
            Dim mouseStartp2 As New XYZ(cc.X - 0.0026, cc.Y, cc.Z)
            Dim detailCurve = doc.Create.NewDetailCurve(drawingViewPlan, Line.CreateBound(cc, mouseStartp2))
            listDeR.Add(detailCurve)
        Else
            Dim dd = CType(projectionlineL, Curve).Project(maxy).XYZPoint
            If xlist.Contains(dd) Then Exit Sub
            xlist.Add(dd)
            Dim mouseStarp3 As New XYZ(dd.X + 0.0026, dd.Y, dd.Z)
            Dim detailCurve1 = doc.Create.NewDetailCurve(drawingViewPlan, Line.CreateBound(dd, mouseStarp3))
            listDeL.Add(detailCurve1)
        End If
    End Sub

    ''' <summary>
    ''' 获取dataIn点到line的投影，生成detailLine，x,y轴分开计算
    ''' </summary>
    ''' <param name="maxy">外墙点位</param>
    ''' <param name="projectionlineD">正方向投影线段</param>
    ''' <param name="projectionlineT">逆方向投影线段</param>
    ''' <param name="drawingViewPlan">投影视图</param>
    ''' <param name="listDet">正方向detailLine集合</param>
    ''' <param name="listDed">负方向detailline集合</param>
    ''' <param name="xlist">重复性判定</param>
    ''' <param name="xOffset">X偏移值</param>
    ''' <param name="yOffset">Y偏移值</param>
    Private Sub GetLine(maxy As XYZ, projectionlineD As Line, projectionlineT As Line,
                         drawingViewPlan As ViewPlan, ByRef listDet As List(Of DetailLine), ByRef listDed As List(Of DetailLine),
                         ByRef xlist As List(Of XYZ), xOffset As Double, yOffset As Double)
        ' Without the second projection line, nothing is drawn for this point.
        If projectionlineT Is Nothing Then
            Exit Sub
        End If
        ' Picks the line whose normalized midpoint is nearer to maxy, with ties going to
        ' projectionlineD. Example: maxy at Y 10 with midpoints at Y 20 and Y 0 gives distances 10
        ' and 10, so it projects onto projectionlineD.
        If maxy.DistanceTo(CType(projectionlineD, Curve).Evaluate(0.5, True)) > maxy.DistanceTo(CType(projectionlineT, Curve).Evaluate(0.5, True)) Then
            Dim cc = CType(projectionlineT, Curve).Project(maxy).XYZPoint
            If xlist.Contains(cc) Then Exit Sub
            xlist.Add(cc)
            ' Ticks on projectionlineT point towards negative X or Y and go into listDet.
            ' TagThirdAxis passes the top or left list in that position.
            Dim mouseStartp2 As New XYZ(cc.X - xOffset, cc.Y - yOffset, cc.Z)
            Dim detailCurve = doc.Create.NewDetailCurve(drawingViewPlan, Line.CreateBound(cc, mouseStartp2))
            listDet.Add(detailCurve)
        Else
            Dim dd = CType(projectionlineD, Curve).Project(maxy).XYZPoint
            If xlist.Contains(dd) Then Exit Sub
            xlist.Add(dd)
            ' Ticks on projectionlineD point towards positive X or Y and go into listDed, which is
            ' the bottom or right list.
            Dim mouseStarp3 As New XYZ(dd.X + xOffset, dd.Y + yOffset, dd.Z)
            Dim detailCurve1 = doc.Create.NewDetailCurve(drawingViewPlan, Line.CreateBound(dd, mouseStarp3))
            listDed.Add(detailCurve1)
        End If
    End Sub

    ''' <summary>
    ''' Turns side v's stored grids into an outermost pair of references, sorted on X for up and
    ''' down and on Y for left and right. GetDrawLine then builds the offset line using ina;
    ''' projectionline stays Nothing when v is absent from the dictionary.
    ''' </summary>
    Private Sub GetTheproline(sideGridList As Dictionary(Of String, List(Of Grid)), ByRef projectionline As Line, v As String, ina As Integer)
        Dim refArryGrid As New ReferenceArray
        For Each kb As String In sideGridList.Keys
            If kb <> v Then Continue For
            Dim moveGrid As List(Of Grid) = sideGridList(kb)
            Select Case v
                Case "up"
                    GetTheSide(True, moveGrid, refArryGrid, doc)
                Case "down"
                    GetTheSide(True, moveGrid, refArryGrid, doc)
                Case "left"
                    GetTheSide(False, moveGrid, refArryGrid, doc)
                Case "right"
                    GetTheSide(False, moveGrid, refArryGrid, doc)
            End Select
        Next
        GetDrawLine(refArryGrid, doc, v, projectionline, ina, True)
    End Sub

    ''' <summary>
    ''' 标注轴网内部距离，根据起始位置标注中间多次的的轴网标注，基于界限位置
    ''' </summary>
    ''' <param name="listRefence">分析剩余轴网</param>
    ''' <param name="newview">所在视图</param>
    ''' <param name="dimensionTypeGrid">标注类型</param>
    Private Shared Sub DrawGriderTag(listRefence As List(Of Grid), listRefence1 As List(Of Grid), dimensionTypeGrid As DimensionType,
                            newview As View, doc As Document)
        ' Takes the highest and lowest grids of the first family and uses them as limits while
        ' dimensioning the second family.
        Dim edgeHigher As Grid = Nothing
        Dim edgeLower As Grid = Nothing
        GetTheEdgeGrider(listRefence, edgeHigher, edgeLower, doc)
        '找到两条置于最上或最下的两根直线

        GetTheGrider(listRefence1, edgeHigher, edgeLower, doc, dimensionTypeGrid)

    End Sub

    ''' <summary>
    ''' Dimensions the second family twice: near edgeHigher using the grids that do not meet it, and
    ''' near edgeLower using the grids that do not meet that one.
    ''' </summary>
    Private Shared Sub GetTheGrider(listRefence1 As List(Of Grid), edgeHigher As Grid, edgeLower As Grid,
                             doc As Document, dimensionTypeGrid As DimensionType)
        Dim listHighGrid As New List(Of Grid)
        Dim ListLowGrid As New List(Of Grid)
        ' Without both edge grids, every grid goes to both sides, and the two lists become the
        ' same object.
        If edgeHigher Is Nothing OrElse edgeLower Is Nothing Then
            listHighGrid = listRefence1
            ListLowGrid = listRefence1
        Else
            For Each itG As Grid In listRefence1
                ' A result of Disjoint from Curve.Intersect means the two curves do not meet, so
                ' any grid crossing the edge grid is left out of that side.
                If edgeHigher.Curve.Intersect(itG.Curve) = SetComparisonResult.Disjoint Then
                    listHighGrid.Add(itG)
                End If
                If edgeLower.Curve.Intersect(itG.Curve) = SetComparisonResult.Disjoint Then
                    ListLowGrid.Add(itG)
                End If
            Next
        End If
        Dim edgeHigher1 As Grid = Nothing
        Dim edgeLower1 As Grid = Nothing
        GetTheEdgeGrider(listHighGrid, edgeHigher1, edgeLower1, doc)
        Dim startpose As Double = 0
        Dim order As Integer = 0
        Dim vertical As Line = Nothing
        ' Requires two distinct extreme grids in listHighGrid, compared by id text. The line then
        ' passes through the higher-Y end of the first of them.
        If edgeHigher1 IsNot Nothing AndAlso edgeLower1 IsNot Nothing AndAlso edgeHigher1.Id.ToString <> edgeLower1.Id.ToString Then
            ' A single grid is not dimensioned; the lower side below still runs.
            Dim gr1 As New List(Of Grid) From {edgeHigher1, edgeLower1}
            ' The dimension runs parallel to edgeHigher when it exists. Otherwise it runs
            ' perpendicular in plan to the first grid: ver × Z turns (0.707, 0.707, 0) into
            ' (0.707, -0.707, 0).
            If edgeHigher IsNot Nothing Then
                vertical = CType(edgeHigher.Curve, Line)
            End If
            Dim ZXYZpoint = GetTheYBigOrSmall(gr1(0).Curve.GetEndPoint(0), gr1(0).Curve.GetEndPoint(1), True)
            If vertical Is Nothing Then
                Dim ver As XYZ = (gr1.Item(0).Curve.GetEndPoint(1) - gr1.Item(0).Curve.GetEndPoint(0)).Normalize
                Dim hor As XYZ = ver.CrossProduct(XYZ.BasisZ)
                vertical = Line.CreateUnbound(ZXYZpoint, hor)
            End If
            ' Whatever its source, the line is rebuilt unbound through the chosen endpoint,
            ' keeping only the direction.
            vertical = Line.CreateUnbound(ZXYZpoint, vertical.Direction)
            If firstTag Then
                startpose = StartTag
                DrawGriderTag(gr1, vertical, dimensionTypeGrid, nowView, doc, startpose, True, order)
            End If
            If SecondTag Then
                ' order was raised by the first-tier call, so with both tiers on the second one
                ' sits at StartTag + NearTag.
                startpose = StartTag + order * NearTag
                DrawGriderTag(listHighGrid, vertical, dimensionTypeGrid, nowView, doc, startpose, True, order)
            End If
        End If

        ' The lower side repeats the same steps using the lower-Y endpoint and out = False, which
        ' flips the move direction in DrawGriderTag.
        order = 0
        startpose = 0
        GetTheEdgeGrider(ListLowGrid, edgeHigher1, edgeLower1, doc)
        If edgeHigher1 IsNot Nothing AndAlso edgeLower1 IsNot Nothing Then
            If edgeHigher1.Id.ToString = edgeLower1.Id.ToString Then Exit Sub
            Dim gr1 As New List(Of Grid) From {edgeHigher1, edgeLower1}
            If edgeLower IsNot Nothing Then
                vertical = CType(edgeLower.Curve, Line)
            End If
            Dim ZXYZpoint = GetTheYBigOrSmall(gr1(0).Curve.GetEndPoint(0), gr1(0).Curve.GetEndPoint(1), False)
            If vertical Is Nothing Then
                Dim ver As XYZ = (gr1.Item(0).Curve.GetEndPoint(1) - gr1.Item(0).Curve.GetEndPoint(0)).Normalize
                Dim hor As XYZ = ver.CrossProduct(XYZ.BasisZ)
                vertical = Line.CreateUnbound(ZXYZpoint, hor)
            End If
            vertical = Line.CreateUnbound(ZXYZpoint, vertical.Direction)
            If firstTag Then
                startpose = StartTag
                DrawGriderTag(gr1, vertical, dimensionTypeGrid, nowView, doc, startpose, False, order)
            End If
            If SecondTag Then
                startpose = StartTag + order * NearTag
                DrawGriderTag(ListLowGrid, vertical, dimensionTypeGrid, nowView, doc, startpose, False, order)
            End If
        End If

    End Sub

    ''' <summary>
    ''' 标注两个轴网的距离，使用同向的Dimension
    ''' </summary>
    ''' <param name="listRefence">数据集</param>
    ''' <param name="ver">垂直基准</param>
    ''' <param name="dimensionTypeGrid">标注类型</param>
    ''' <param name="newview">视图名称</param>
    ''' <param name="doc">Document对象</param>
    Private Shared Sub DrawGriderTag(listRefence As List(Of Grid), ver As Line, dimensionTypeGrid As DimensionType,
                            newview As View, doc As Document, position As Double, out As Boolean, ByRef orderl As Integer)
        ' A dimension needs at least two references.
        If listRefence.Count < 2 Then Exit Sub
        Dim refArryGrid As New ReferenceArray
        For Each item As Grid In listRefence
            refArryGrid.Append(New Reference(CType(item, Element)))
        Next
        Dim weToMoveSidePt As XYZ = Nothing
        ' The dimension is placed on ver itself, then moved by position millimetres along the
        ' first grid's direction, using 304.8 mm per foot.
        Dim dimension = doc.Create.NewDimension(newview, ver, refArryGrid, dimensionTypeGrid)
        orderl += 1
        isTag = True
        dimension.GetParameters("引线").Item(0).Set(0)
        ' Example: position 800 and grid direction (0.707, 0.707, 0) give (1.855, 1.855, 0) ft.
        ' With out True the positive Y component flips it to (-1.855, -1.855, 0).
        weToMoveSidePt = CType(listRefence.Item(0).Curve, Line).Direction * position / 304.8
        '避免调向鬼畜
        If Not out Then
            ' out False forces a move with Y ≥ 0 and out True a move with Y ≤ 0. A vector whose Y
            ' is exactly 0 is left unchanged.
            If weToMoveSidePt.Y < 0 Then weToMoveSidePt = -weToMoveSidePt
        ElseIf out Then
            If weToMoveSidePt.Y > 0 Then weToMoveSidePt = -weToMoveSidePt
        End If
        ElementTransformUtils.MoveElement(doc, dimension.Id, weToMoveSidePt)
        ' Attaches the 尺寸标记 entity through RevitDBOClass and writes 斜 and 轴网标注. 引线 is set again
        ' after the move.
        RevitDBOClass.AddProperty(dimension, RevitDBOClass.GetEntity("尺寸标记", doc, Nothing, ""))
        dimension.GetParameters("引线").Item(0).Set(0)
        RevitDBOClass.SetPropertyValue(dimension, "描述", "斜", doc)
        RevitDBOClass.SetPropertyValue(dimension, "所属功能", "轴网标注", doc)
    End Sub

    ''' <summary>
    ''' 获取四周边界的轴网
    ''' </summary>
    ''' <param name="doc">Document</param>
    Private Shared Sub GetTheEdgeGrider(listRefence As List(Of Grid), ByRef edgeHigher As Grid, ByRef edgeLower As Grid, doc As Document)
        ' yValueMin starts at Double.MinValue and tracks the greatest upper-end Y, so gridMin ends
        ' as the highest grid; yValueMax tracks the smallest lower-end Y, so gridMax ends as the
        ' lowest. Ties keep the first grid, and an empty list returns Nothing for both.
        Dim yValueMin As Double = Double.MinValue
        Dim yValueMax As Double = Double.MaxValue
        Dim gridMax As Grid = Nothing
        Dim gridMin As Grid = Nothing
        For Each itemGrid As Grid In listRefence
            Dim line = GetTheGridLine(itemGrid, doc)
            Dim pt1 As XYZ = line.GetEndPoint(0)
            Dim pt2 As XYZ = line.GetEndPoint(1)
            Dim goalP As XYZ = GetTheYBigOrSmall(pt1, pt2, True)
            If goalP.Y > yValueMin Then
                yValueMin = goalP.Y
                gridMin = itemGrid
            End If
            goalP = GetTheYBigOrSmall(pt1, pt2, False)
            If goalP.Y < yValueMax Then
                yValueMax = goalP.Y
                gridMax = itemGrid
            End If
        Next
        edgeHigher = gridMin
        edgeLower = gridMax
    End Sub

    ''' <summary>
    ''' 获得XYZ中y数值较大 或较大的点
    ''' </summary>
    ''' <param name="poi1"></param>
    ''' <param name="poi2"></param>
    ''' <returns></returns>
    Private Shared Function GetTheYBigOrSmall(poi1 As XYZ, poi2 As XYZ, v As Boolean) As XYZ
        ' v True returns the point with the greater Y and v False the smaller. On equal Y, True
        ' returns poi2 and False returns poi1.
        If poi1.Y > poi2.Y Then
            If v Then
                Return poi1
            Else
                Return poi2
            End If
        Else
            If v Then
                Return poi2
            Else
                Return poi1
            End If
        End If
    End Function

    ''' <summary>
    ''' Same rule on Z with an Integer switch: v = 1 gives the higher point and any other value the
    ''' lower. GetPoint1 passes its index, so index 0 takes the lower end and index 1 the upper.
    ''' </summary>
    Private Shared Function GetTheZBigOrSmall(poi1 As XYZ, poi2 As XYZ, v As Integer) As XYZ
        If poi1.Z > poi2.Z Then
            If v = 1 Then
                Return poi1
            Else
                Return poi2
            End If
        Else
            If v = 1 Then
                Return poi2
            Else
                Return poi1
            End If
        End If
    End Function

    ''' <summary>
    ''' Same rule on X: True gives the point with the larger X, and ties return poi2 for True and
    ''' poi1 for False.
    ''' </summary>
    Private Shared Function GetTheXBigOrSmall(poi1 As XYZ, poi2 As XYZ, v As Boolean) As XYZ
        If poi1.X > poi2.X Then
            If v Then
                Return poi1
            Else
                Return poi2
            End If
        Else
            If v Then
                Return poi2
            Else
                Return poi1
            End If
        End If
    End Function

    ''' <summary>
    ''' 获取四周轴网
    ''' </summary>
    ''' <param name="ygrid">Y向轴网</param>
    ''' <param name="aroundGrid">立面上、下、左、右方向的轴网</param>
    ''' <param name="doc">Document对象</param>
    Private Sub GetAroundGrid(ByRef aroundGrid As Dictionary(Of String, Grid), ygrid As List(Of Grid), xgrid As List(Of Grid), doc As Document)
        ' Picks outermost grids by the start point of each grid's view line: smallest X is left
        ' and largest X is right among ygrid, smallest Y is down and largest Y is up among xgrid.
        ' Ties keep the first grid, and an empty list stores Nothing under both of its keys.
        Dim xValueMin As Double = Double.MaxValue
        Dim xValueMax As Double = Double.MinValue
        Dim gridMax As Grid = Nothing
        Dim gridMin As Grid = Nothing
        For Each itemGrid As Grid In ygrid
            Dim line = GetTheGridLine(itemGrid, doc)
            If line.GetEndPoint(0).X < xValueMin Then
                xValueMin = line.GetEndPoint(0).X
                gridMin = itemGrid
            End If
            If line.GetEndPoint(0).X > xValueMax Then
                xValueMax = line.GetEndPoint(0).X
                gridMax = itemGrid
            End If
        Next
        ' Dictionary.Add throws on an existing key, so the caller must pass a fresh dictionary for
        ' each view.
        aroundGrid.Add("left", gridMin)
        aroundGrid.Add("right", gridMax)
        xValueMin = Double.MaxValue
        xValueMax = Double.MinValue
        gridMax = Nothing
        gridMin = Nothing
        For Each itemGrid As Grid In xgrid
            Dim line = GetTheGridLine(itemGrid, doc)
            If line.GetEndPoint(0).Y < xValueMin Then
                xValueMin = line.GetEndPoint(0).Y
                gridMin = itemGrid
            End If
            If line.GetEndPoint(0).Y > xValueMax Then
                xValueMax = line.GetEndPoint(0).Y
                gridMax = itemGrid
            End If
        Next
        aroundGrid.Add("down", gridMin)
        aroundGrid.Add("up", gridMax)
    End Sub

    ''' <summary>
    ''' Y向标注
    ''' </summary>
    ''' <param name="ygrid">Y向轴网列表</param>
    ''' <param name="activeView">活动视图</param>
    ''' <param name="dimensionType">标注类型</param>
    ''' <param name="doc">Document对象</param>
    Private Sub DrawUpDimen(ygrid As List(Of Grid), activeView As View, dimensionType As DimensionType, direc As String,
                            grid As Grid, doc As Document, startTag As Integer, ByRef orderl As Integer)
        ' refArryGrid receives the two extreme grids from GetTheSide, and Siderefs receives every
        ' kept grid.
        Dim refArryGrid As New ReferenceArray
        Dim Siderefs As New ReferenceArray
        '此时未排查掉在轴网无法在同一视图下放成面上的，视柱子过多而定。
        Dim firstFilter = GetTheSide(direc, ygrid, refArryGrid, Siderefs, grid, doc)
        ' Nothing means no grid passed the side filter. orderl then keeps the value from the
        ' previous side.
        If firstFilter Is Nothing Then Exit Sub
        ' Only the first filter result for a side is stored, and it is stored even when that
        ' side's switch is off.
        If winGrid.Count = 0 OrElse Not winGrid.ContainsKey(direc) Then
            '将外围一排轴网储存
            winGrid.Add(direc, firstFilter)
        End If
        Select Case direc
            Case "up"
                If Not up_direc Then Exit Sub
            Case "down"
                If Not down_direc Then Exit Sub
            Case "left"
                If Not left_direc Then Exit Sub
            Case "right"
                If Not right_direc Then Exit Sub
        End Select
        ' The tier count restarts here, so tier one sits at startTag and tier two at startTag +
        ' NearTag.
        orderl = 0
        If firstTag = True Then
            If refArryGrid.Size = 0 Then Exit Sub
            DrawTagLine(direc, activeView, refArryGrid, dimensionType, doc, startTag + orderl * NearTag)
            orderl += 1
        End If
        If SecondTag = True Then
            ' The second tier references every kept grid but takes its line ends from refArryGrid,
            ' passed as the optional side array, so it spans the same two outer grids as tier one.
            DrawTagLine(direc, activeView, Siderefs, dimensionType, doc, startTag + orderl * NearTag, refArryGrid)
            orderl += 1
        End If
    End Sub

    ''' <summary>
    ''' 添加主立面中的Y向轴网
    ''' </summary>
    ''' <param name="refArryGrid">Y向轴网引用集合</param>
    ''' <param name="doc">Document</param>
    ''' <param name="dimensionTypeGrid">Dimension的类型</param>
    Private Sub DrawTagLine(direc As String, newview As View, refArryGrid As ReferenceArray,
                            dimensionTypeGrid As DimensionType, doc As Document, startTag As Integer,
                            Optional SiderefArryGrid As ReferenceArray = Nothing)
        ' The first reference must resolve to a Grid in doc. A line of Nothing from GetDrawLine
        ' means nothing is drawn for this tier.
        Dim gg As Grid = doc.GetElement(CType(refArryGrid(0), Reference).ElementId)
        Dim tpp As GridType = CType(doc.GetElement(gg.GetTypeId), GridType)
        Dim line_grids As Line = Nothing
        GetDrawLine(refArryGrid, doc, direc, line_grids, startTag, False, SiderefArryGrid)
        If line_grids Is Nothing Then Exit Sub
        Try
            ' A failure in NewDimension or the tagging calls shows a message box, and drawing
            ' continues with the next tier or side.
            Dim dimension = doc.Create.NewDimension(newview, line_grids, refArryGrid, dimensionTypeGrid)
            isTag = True
            RevitDBOClass.AddProperty(dimension, RevitDBOClass.GetEntity("尺寸标记", doc, Nothing, ""))
            dimension.GetParameters("引线").Item(0).Set(0)
            RevitLibIxreVik.RevitDBOClass.SetPropertyValue(dimension, "描述", "轴网尺寸标记", doc)
            ' 备注 stores the side name: up, down, left or right.
            RevitLibIxreVik.RevitDBOClass.SetPropertyValue(dimension, "备注", direc, doc)
            RevitDBOClass.SetPropertyValue(dimension, "所属功能", "轴网标注", doc)
        Catch ex As Exception
            MsgBox(ex.Message + ex.StackTrace)

        End Try
    End Sub


    Private Sub GetDrawLine(refArryGrid As ReferenceArray, doc As Document, direc As String,
                            ByRef lineGrid As Line, startTag As Integer, Optional DisOF As Boolean = False,
                            Optional SiderefArryGrid As ReferenceArray = Nothing)

        Dim firstPoint As XYZ = Nothing
        Dim secondPoint As XYZ = Nothing
        ' When a side array is given, it replaces refArryGrid, so the line ends come from that
        ' array's first two grids.
        If SiderefArryGrid IsNot Nothing Then
            refArryGrid = SiderefArryGrid
        End If
        If refArryGrid.Size = 0 Then Exit Sub
        ' In the calls shown here, the first two references are the outer pair that GetTheSide
        ' appends, largest first and smallest second.
        GetPoint1(0, firstPoint, refArryGrid, direc, doc)
        GetPoint1(1, secondPoint, refArryGrid, direc, doc)
        ' The scale comes from 视图比例, falling back to 比例值 1: when that reads -1.
        Dim sM = nowView.GetParameters("视图比例")(0).AsInteger
        If sM = -1 Then
            sM = nowView.GetParameters("比例值 1:")(0).AsInteger
        End If
        Dim scaleOffset As Double = 0
        Dim scaleOffset1 As Double = 0
        ' Offset in feet is startTag / 100 * scale / 304.8. Example: 800 at 1:100 gives 800 / 100
        ' * 100 / 304.8 ≈ 2.62 ft, and at 1:50 about 1.31 ft.
        scaleOffset = startTag / 100 * sM / 304.8
        ' In sections the offset moves the line along Z instead, and only in the down case.
        If isSection Then
            scaleOffset1 = startTag / 100 * sM / 304.8
            scaleOffset = 0
        End If

        Dim firstForDraw As XYZ = Nothing
        Dim secondForDraw As XYZ = Nothing
        Dim ygoal As Double = 0
        ' Each side pulls the line inward from the grid ends by the offset. Up takes the lower of
        ' the two top ends and subtracts, down the higher bottom end and adds, left the larger
        ' left-end X and adds, and right the smaller right-end X and subtracts.
        Select Case direc
            Case "up"
                ygoal = Math.Min(firstPoint.Y, secondPoint.Y)
                firstForDraw = New XYZ(firstPoint.X, ygoal - scaleOffset, firstPoint.Z)
                secondForDraw = New XYZ(secondPoint.X, ygoal - scaleOffset, secondPoint.Z)
            Case "down"
                ygoal = Math.Max(firstPoint.Y, secondPoint.Y)
                firstForDraw = New XYZ(firstPoint.X, ygoal + scaleOffset, firstPoint.Z + scaleOffset1)
                secondForDraw = New XYZ(secondPoint.X, ygoal + scaleOffset, secondPoint.Z + scaleOffset1)
            Case "left"
                ygoal = Math.Max(firstPoint.X, secondPoint.X)
                firstForDraw = New XYZ(ygoal + scaleOffset, firstPoint.Y, firstPoint.Z)
                secondForDraw = New XYZ(ygoal + scaleOffset, secondPoint.Y, secondPoint.Z)
            Case "right"
                ygoal = Math.Min(firstPoint.X, secondPoint.X)
                firstForDraw = New XYZ(ygoal - scaleOffset, firstPoint.Y, firstPoint.Z)
                secondForDraw = New XYZ(ygoal - scaleOffset, secondPoint.Y, secondPoint.Z)
        End Select

        ' Ends closer than 0.00263 ft leave lineGrid untouched; callers treat Nothing as nothing
        ' to draw.
        If firstForDraw.DistanceTo(secondForDraw) < 0.00263 Then
            Exit Sub
        End If
        ' Sections get an unbound line along the crop box X axis through the first point. Plans
        ' get a bound line between the two points.
        If isSection Then
            lineGrid = Line.CreateUnbound(firstForDraw, nowView.CropBox.Transform.BasisX)
        Else
            lineGrid = Line.CreateBound(firstForDraw, secondForDraw)

        End If

    End Sub

    ''' <summary>
    ''' 获取一个轴网上的最左点或最上点
    ''' </summary>
    ''' <param name="v">第几个轴网</param>
    ''' <param name="firstPoint">轴网笔直的一端</param>
    ''' <param name="refArryGrid">Dimension对象</param>
    ''' <param name="direc">方向，用于判定取点的算法</param>
    ''' <param name="doc">Document对象</param>
    Private Sub GetPoint1(v As Integer, ByRef firstPoint As XYZ, refArryGrid As ReferenceArray, direc As String, doc As Document)
        ' Reads the grid at index v and takes the longest line of its view geometry. In plans both
        ' ends are set to the start point's Z, so only X and Y differ.
        Dim grid As Grid = doc.GetElement(CType(refArryGrid(v), Reference).ElementId)
        Dim lineTostandard = GetTheGridLine(grid, doc)
        Dim basePoint = GetTheGridLine(grid, doc).GetEndPoint(0)
        Dim point1 As XYZ = lineTostandard.GetEndPoint(0)
        Dim point2 As XYZ = lineTostandard.GetEndPoint(1)
        If Not isSection Then
            point1 = New XYZ(point1.X, point1.Y, basePoint.Z)
            point2 = New XYZ(point2.X, point2.Y, basePoint.Z)
        End If
        ' down takes the lower-Y end, or in sections the Z end chosen by index v; up takes the
        ' higher-Y end; left the smaller-X end; right the larger-X end.
        Select Case direc
            Case "down"
                firstPoint = GetTheYBigOrSmall(point1, point2, False)
                If isSection Then
                    firstPoint = GetTheZBigOrSmall(point1, point2, v)
                End If
            Case "up"
                firstPoint = GetTheYBigOrSmall(point1, point2, True)
            Case "left"
                firstPoint = GetTheXBigOrSmall(point1, point2, False)
            Case "right"
                firstPoint = GetTheXBigOrSmall(point1, point2, True)
        End Select
    End Sub

    ''' <summary>
    ''' 获取更接近的一面
    ''' </summary>
    ''' <param name="direc">方向</param>
    ''' <param name="lGrid">备用轴网</param>
    ''' <param name="refArryGridY">判定的参考轴网</param>
    ''' <param name="doc">Document</param>
    Private Function GetTheSide(direc As String, lGrid As List(Of Grid), ByRef refArryGridY As ReferenceArray, ByRef SideArryGridY As ReferenceArray, StandardGrid As Grid, doc As Document) As List(Of Grid)
        ' Keeps grids that reach past the outermost cross grid on this side and appends the
        ' extreme pair into refArryGridY. It then removes collinear grids and rebuilds
        ' SideArryGridY from what is left.
        Dim firstFilter As New List(Of Grid)
        Dim someValue As Double = 0
        Dim ValueThing As Double = 0
        Dim StandardGridLine As Line = GetTheGridLine(StandardGrid, doc)
        ' A Nothing standard grid, meaning no cross grid on that side, leaves every grid in the
        ' filter.
        If StandardGridLine IsNot Nothing Then
            If isSection Then
                '剖面进行优化
                someValue = StandardGridLine.GetEndPoint(0).Y
                For Each itG As Grid In lGrid
                    firstFilter.Add(itG)
                Next
            Else
                ' up keeps grids whose view bounding box top is above the standard line's start Y,
                ' and down keeps those whose bottom is below it. Example: with the standard at Y
                ' 50, a grid spanning Y 10 to 60 passes for up, but one spanning 10 to 45 does
                ' not.
                If direc = "up" Or direc = "down" Then
                    someValue = StandardGridLine.GetEndPoint(0).Y
                    For Each itG As Grid In lGrid
                        Dim Gridline As Line = GetTheGridLine(itG, doc)
                        If direc = "up" Then
                            ValueThing = itG.BoundingBox(nowView).Max.Y
                            If ValueThing > someValue Then
                                firstFilter.Add(itG)
                            End If
                        End If
                        If direc = "down" Then
                            ValueThing = itG.BoundingBox(nowView).Min.Y
                            If ValueThing < someValue Then
                                firstFilter.Add(itG)
                            End If
                        End If
                    Next
                Else
                    someValue = StandardGridLine.GetEndPoint(0).X
                    For Each itG As Grid In lGrid
                        Dim Gridline As Line = GetTheGridLine(itG, doc)
                        If direc = "right" Then
                            ValueThing = itG.BoundingBox(nowView).Max.X
                            If ValueThing > someValue Then
                                firstFilter.Add(itG)
                            End If
                        End If
                        If direc = "left" Then
                            ValueThing = itG.BoundingBox(nowView).Min.X
                            ' left also accepts a box edge within 0.001 of the standard X, while
                            ' right needs a strictly greater X.
                            If ValueThing < someValue OrElse Math.Abs(ValueThing - someValue) < 0.001 Then
                                firstFilter.Add(itG)
                            End If
                        End If
                    Next
                End If
            End If
        Else
            firstFilter = lGrid
        End If
        ' The extreme pair is taken before collinear grids are removed, so it comes from the
        ' filter as built above.
        Select Case direc
            Case "up"
                GetTheSide(True, firstFilter, refArryGridY, doc)
            Case "down"
                GetTheSide(True, firstFilter, refArryGridY, doc)
            Case "left"
                GetTheSide(False, firstFilter, refArryGridY, doc)
            Case "right"
                GetTheSide(False, firstFilter, refArryGridY, doc)
        End Select

        ' An empty filter leaves nothing to dimension on this side.
        If firstFilter.Count = 0 Then Return Nothing
        SideArryGridY = GetArryGridY(firstFilter)
        firstFilter = RemoveCollineGrid(firstFilter, SideArryGridY, doc, 0, direc)
        If firstFilter Is Nothing Then Return Nothing
        SideArryGridY = GetArryGridY(firstFilter)
        Return firstFilter
    End Function

    Private Function RemoveCollineGrid(firstFilter As List(Of Grid), sideArryGridY As ReferenceArray, doc As Document, v As Integer, direc As String) As List(Of Grid)
        Dim newRef As New List(Of Object)
        For Each itrm As Grid In firstFilter
            newRef.Add(itrm)
        Next
        ' Passes the grids to RemoveSameRefObj with the plan normal of the first grid's line
        ' (direction × Z) and a 0.001 tolerance, keeping only Grid results. firstFilter must not
        ' be empty; GetTheSide checks this before calling.
        Dim newreffff = MethodPublicClass.RemoveSameRefObj((CType(firstFilter(0).Curve, Line).Direction.CrossProduct(XYZ.BasisZ)), newRef, 0.001)
        Dim ReturnGrid As New List(Of Grid)
        For Each ite As Object In newreffff
            If TypeOf ite Is Grid Then
                ReturnGrid.Add(ite)
            End If
        Next
        Return ReturnGrid
    End Function

    Private Function GetArryGridY(firstFilter As List(Of Grid)) As ReferenceArray
        Dim refgrid As New ReferenceArray
        For Each itG As Grid In firstFilter
            ' One Reference per grid, in list order.
            refgrid.Append(New Reference(CType(itG, Element)))
        Next
        Return refgrid
    End Function

    ''' <summary>
    ''' Appends the grid with the largest key first and the smallest second. The key is the start Y
    ''' in sections, the start X when isY, and the start Y otherwise. Ties keep the first grid, a
    ''' single grid is appended twice, and an empty list appends nothing.
    ''' </summary>
    Private Sub GetTheSide(isY As Boolean, lGrid As List(Of Grid), ByRef refArryGridY As ReferenceArray, doc As Document)
        Dim yValue As Double = Double.MaxValue
        Dim yValueLow As Double = Double.MinValue
        Dim gridTopY As Grid = Nothing
        Dim gridBottomY As Grid = Nothing
        For Each itG As Grid In lGrid
            Dim line = GetTheGridLine(itG, doc)
            If isSection Then
                If line.GetEndPoint(0).Y < yValue Then
                    yValue = line.GetEndPoint(0).Y
                    gridTopY = itG
                End If
                If line.GetEndPoint(0).Y > yValueLow Then
                    yValueLow = line.GetEndPoint(0).Y
                    gridBottomY = itG
                End If
            ElseIf isY Then
                If line.GetEndPoint(0).X < yValue Then
                    yValue = line.GetEndPoint(0).X
                    gridTopY = itG
                End If
                If line.GetEndPoint(0).X > yValueLow Then
                    yValueLow = line.GetEndPoint(0).X
                    gridBottomY = itG
                End If
            Else
                If line.GetEndPoint(0).Y < yValue Then
                    yValue = line.GetEndPoint(0).Y
                    gridTopY = itG
                End If
                If line.GetEndPoint(0).Y > yValueLow Then
                    yValueLow = line.GetEndPoint(0).Y
                    gridBottomY = itG
                End If
            End If
        Next
        If lGrid.Count = 0 Then Return
        refArryGridY.Append(New Reference(CType(gridBottomY, Element)))
        refArryGridY.Append(New Reference(CType(gridTopY, Element)))

    End Sub

    ''' <summary>
    ''' 获取轴网的折线
    ''' </summary>
    ''' <param name="theLeft">轴网对象</param>
    ''' <param name="doc">Document</param>
    ''' <returns>折线</returns>
    Private Shared Function GetTheGridLine(theLeft As Grid, doc As Document) As Line
        ' Returns the longest Line in the grid's geometry for nowView, with non-visible objects
        ' included. It returns Nothing for a Nothing grid or when the geometry holds no Line.
        Dim left1 As Element = theLeft
        Dim geoLEfT As GeometryElement
        Dim LineCertain As Line = Nothing
        Dim maxLength As Double = 0
        If left1 IsNot Nothing Then
            Dim opt = doc.Application.Create.NewGeometryOptions
            opt.ComputeReferences = True
            opt.IncludeNonVisibleObjects = True
            opt.View = nowView
            geoLEfT = left1.Geometry(opt)
            For Each objNow In geoLEfT
                If TypeOf objNow Is Line Then
                    If CType(objNow, Line).ApproximateLength > maxLength Then
                        maxLength = CType(objNow, Line).ApproximateLength
                        LineCertain = CType(objNow, Line)
                    End If
                End If
            Next
        End If
        Return LineCertain
    End Function


    ''' <summary>
    '''  分离出轴网中的水平和垂直轴网
    ''' </summary>
    ''' <param name="grider">所有轴网</param>
    ''' <param name="xgrid">X轴网</param>
    ''' <param name="ygrid">Y轴网</param>
    ''' <param name="totalGrid">计数Grid</param>
    ''' <param name="doc">Document</param>
    Public Shared Sub GetXYGrid(grider As IEnumerable(Of ElementId), ByRef xgrid As List(Of Grid), ByRef ygrid As List(Of Grid), ByRef totalGrid As List(Of Grid), doc As Document)
        ' Arc grids are skipped entirely. Every other grid goes into totalGrid, and also into
        ' ygrid or xgrid when GridClass.IsSameXYZPt matches its direction to ±Y or ±X. Grids at
        ' other angles stay only in totalGrid, which callers use as the loose set.
        Dim xminusDirection As XYZ = New XYZ(-1, 0, 0)
        Dim xPlusDirection As XYZ = New XYZ(1, 0, 0)
        Dim yminusDirection As XYZ = New XYZ(0, -1, 0)
        Dim yPlusDirection As XYZ = New XYZ(0, 1, 0)
        For Each iterator As ElementId In grider
            Dim itGrid As Grid = doc.GetElement(iterator)
            If TypeOf itGrid.Curve Is Arc Then
                Continue For
            End If
            Dim curveGrid As Line = itGrid.Curve
            totalGrid.Add(itGrid)
            If GridClass.IsSameXYZPt(curveGrid.Direction, yminusDirection) OrElse GridClass.IsSameXYZPt(curveGrid.Direction, yPlusDirection) Then
                ygrid.Add(itGrid)
            End If
            If GridClass.IsSameXYZPt(curveGrid.Direction, xminusDirection) OrElse GridClass.IsSameXYZPt(curveGrid.Direction, xPlusDirection) Then
                xgrid.Add(itGrid)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Name that Revit reports for this external event handler.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "name"
    End Function
End Class
