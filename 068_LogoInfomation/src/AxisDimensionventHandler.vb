' Creates grid dimensions in Revit's active view when the external event runs, with the form's
' checkboxes choosing the sides. Execute restyles and renames a dimension type inside one
' transaction, then AxisDimensionTag sorts the view's grids into horizontal, vertical and oblique
' groups. For each chosen side it takes the outermost two grids that reach past the outermost
' perpendicular grid and places one overall dimension between them. For oblique grids it
' dimensions the extreme parallel grids along the outer crossing grids. Each created dimension
' gets a property entity whose "描述" value is read back on later runs, so a side that already has a
' dimension is not drawn again.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Public Class AxisDimensionventHandler
    Implements IExternalEventHandler
    ''' <summary>
    ''' Execute reads the document and the form from these fields rather than from app, so both must
    ''' be assigned before the external event is raised.
    ''' </summary>
    Public doc As Document
    Public frm As AxisDimension
    Public viewId As String
    ''' <summary>
    ''' All parameter edits and every dimension created below share the transaction "axis". An
    ''' exception that escapes AxisDimensionTag leaves the Using block without Commit, so disposing
    ''' the transaction rolls everything back.
    ''' </summary>
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        ' Collecting with the view's id limits the result to grids visible in the active view.
        Dim gridIds = New FilteredElementCollector(doc, doc.ActiveView.Id).OfCategory(BuiltInCategory.OST_Grids) _
        .OfClass(GetType(Grid)).Select(Function(x) x.Id)
        ' Only an empty grid set stops here. The case of exactly one horizontal and one vertical
        ' grid is caught later in AxisDimensionTag.
        If gridIds Is Nothing OrElse gridIds.Count = 0 Then
            MsgBox("未找到两根以上平行的轴线，无法进行尺寸标记", vbInformation, "提示")

            Return

        End If
        ' The returned type is changed in place: font, width factor, bold flag and text size are
        ' overwritten and it is renamed. Every dimension that uses this type changes with it.
        Dim type As DimensionType = PublicClass.DimensionTypeSet(doc)
        Using tran As New Transaction(Me.doc, "axis")
        tran.Start()

        type.GetParameters("文字字体")(0).[Set]("Microsoft Sans Serif")
        ' Two alternative parameter names are tried for the width factor. If neither exists, the
        ' width factor is left as it is.
        If type.LookupParameter("宽度系数") IsNot Nothing Then
            type.GetParameters("宽度系数")(0).SetValueString("1")
        ElseIf type.LookupParameter("宽度因子") IsNot Nothing Then
            type.GetParameters("宽度因子")(0).SetValueString("1")
        End If
        type.GetParameters("粗体")(0).Set(0)
        type.GetParameters("文字大小")(0).SetValueString("2.5")
        CType(type, ElementType).Name = "对角线_1.5mm_Microsoft Sans Serif"

        ' The four checkbox states choose the sides. frm is also passed so that Label1 can be
        ' shown after drawing.
        AxisDimensionTag(gridIds, doc, doc.ActiveView, type, frm.CheckEditUp.Checked, frm.CheckEditDown.Checked, frm.CheckEditLeft.Checked, frm.CheckEditRight.Checked, frm)
        tran.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Works in two passes. First, for each requested side it draws one overall dimension across
    ''' the axis-aligned grids, unless an existing dimension already carries that side as its "描述"
    ''' value. Second, unless any "斜" dimension exists, it looks among the non-axis-aligned grids
    ''' for a parallel family and dimensions it.
    ''' </summary>
    Private Sub AxisDimensionTag(listGrids As IEnumerable(Of ElementId), doc As Document, activeView As View, dimensionType As DimensionType, up As Boolean, down As Boolean, left As Boolean, right As Boolean, frm As AxisDimension)
        ' This is a shared buffer. DrawUpDimen appends references into it, so it is cleared after
        ' every side.
        Dim listRefence As New ReferenceArray()
        Dim ygrid As List(Of Grid) = New List(Of Grid)()
        Dim xgrid As List(Of Grid) = New List(Of Grid)()
        Dim totalGrid As New List(Of Grid)()
        GetXYGrid(listGrids, xgrid, ygrid, totalGrid, doc)
        Dim dimIds = New FilteredElementCollector(doc, doc.ActiveView.Id).OfCategory(BuiltInCategory.OST_Dimensions).Select(Function(x) x.Id)
        Dim dimempty As New Dictionary(Of String, Dimension)
        ' Exactly one grid in each direction gives nothing to span. Other counts go on, and an
        ' empty direction just produces no references in GetTheSide.
        If ygrid.Count = 1 AndAlso xgrid.Count = 1 Then
            MsgBox("未找到两根以上平行的轴线，无法进行尺寸标记", vbInformation, "提示")
        Else
            Dim flag = False
            ' Only dimensions that carry a property entity are indexed. Their "描述" value becomes
            ' the key, and the first dimension seen for a value wins.
            For Each id In dimIds
                Dim [dim] = CType(doc.GetElement(id), Dimension)
                Dim ent = RevitLib.RevitDBOClass.GetPropertyEntity([dim])
                If ent IsNot Nothing Then
                    Dim value = RevitLib.RevitDBOClass.GetPropertyValue([dim], "描述", doc)
                    If Not dimempty.ContainsKey(value) Then
                        dimempty.Add(value, [dim])
                    End If
                End If
            Next

            ' aroundGrid maps up/down to the topmost/bottommost horizontal grid and left/right to
            ' the leftmost/rightmost vertical grid. These are the boundaries each side's grids
            ' must extend beyond.
            Dim aroundGrid = New Dictionary(Of String, Grid)()
            GetAroundGrid(aroundGrid, ygrid, xgrid, doc)
            ' Vertical grids (ygrid) are dimensioned at the top and bottom; horizontal grids
            ' (xgrid) at the left and right.
            If up AndAlso (Not dimempty.ContainsKey("up")) Then
                DrawUpDimen(ygrid, listRefence, activeView, dimensionType, "up", aroundGrid("up"), doc)
                listRefence.Clear()
            End If
            If down AndAlso (Not dimempty.ContainsKey("down")) Then
                DrawUpDimen(ygrid, listRefence, activeView, dimensionType, "down", aroundGrid("down"), doc)
                listRefence.Clear()
            End If
            If left AndAlso (Not dimempty.ContainsKey("left")) Then
                DrawUpDimen(xgrid, listRefence, activeView, dimensionType, "left", aroundGrid("left"), doc)
                listRefence.Clear()
            End If
            If right AndAlso (Not dimempty.ContainsKey("right")) Then
                DrawUpDimen(xgrid, listRefence, activeView, dimensionType, "right", aroundGrid("right"), doc)
                listRefence.Clear()
            End If
            frm.Label1.Visible = True
        End If

        ' One existing "斜" dimension suppresses the whole oblique pass, because every oblique
        ' dimension gets that same value whatever grids it spans.
        If dimempty.ContainsKey("斜") Then
            Return
        End If
        ' Except works because GetXYGrid put the very same Grid instances into all three lists.
        ' theOutGrid therefore holds the grids that are neither horizontal nor vertical.
        Dim mainGrid = xgrid.Union(ygrid).ToList()
        Dim theOutGrid = totalGrid.Except(mainGrid).ToList()
        Dim listRefenceX = New List(Of Grid)()
        Dim listRefenceY = New List(Of Grid)()

        Dim NewGrids = New List(Of Grid)()
        ' NewGrids is the same list object as theOutGrid, so each oblique grid is compared with
        ' every oblique grid, itself included. Being parallel to itself, item always lands in
        ' listRefenceY.
        NewGrids = theOutGrid
        For Each item In theOutGrid
            Dim halfStage = CType(item.Curve, Line)
            For Each newGrid As Grid In NewGrids
                Dim curve = CType(newGrid.Curve, Line)
                If RevitGeometryLib.GeometryCalculation.IsParallelLine(halfStage, curve) Then
                    If Not listRefenceY.Contains(newGrid) Then
                        listRefenceY.Add(newGrid)
                    End If
                Else
                    ' A non-zero dot product means the directions are neither parallel nor
                    ' perpendicular. Grids with a dot product of exactly 0 go into neither list.
                    Dim line = halfStage.Direction.DotProduct(curve.Direction)
                    If line <> 0 Then

                        If Not listRefenceX.Contains(newGrid) Then
                            listRefenceX.Add(newGrid)
                        End If
                    End If
                End If
            Next
            ' If neither group has two grids, both lists are reset and the next item is tried.
            ' Otherwise the first usable group is drawn and the loop ends, so at most one oblique
            ' family is dimensioned per run.
            If listRefenceY.Count < 2 AndAlso listRefenceX.Count < 2 Then
                listRefenceY.Clear()
                listRefenceX.Clear()
            Else
                Try
                    ' Called twice with the roles swapped, so each group is dimensioned along the
                    ' outermost grids of the other group. Errors are shown and swallowed, so the
                    ' transaction still commits whatever was already created.
                    DrawGriderTag(listRefenceY, listRefenceX, dimensionType, doc.ActiveView, doc)
                    DrawGriderTag(listRefenceX, listRefenceY, dimensionType, doc.ActiveView, doc)
                    frm.Label1.Visible = True
                Catch ex As Exception
                    MsgBox(ex.Message & vbCrLf & ex.StackTrace)
                End Try

                Exit For
            End If

        Next

    End Sub

    ''' <summary>
    ''' Finds the grids of listRefence with the highest and the lowest endpoint. These become the
    ''' edges along which the grids of listRefence1 are dimensioned.
    ''' </summary>
    Private Shared Sub DrawGriderTag(listRefence As List(Of Grid), listRefence1 As List(Of Grid), dimensionTypeGrid As DimensionType, newview As View, doc As Document)
        '在上面方法基础上，计算最上面轴网及最下面轴网的交叉线的最上、下
        Dim newgridHigher As Grid = Nothing
        Dim newgridLower As Grid = Nothing
        GetTheEdgeGrider(listRefence, newgridHigher, newgridLower, doc)
        GetTheGrider(listRefence1, newgridHigher, newgridLower, doc, dimensionTypeGrid)
    End Sub

    ''' <summary>
    ''' Dimensions listRefence1 twice: between the extreme grids that intersect edgeHigher, placed
    ''' on edgeHigher's line, and between those that intersect edgeLower, placed on edgeLower's
    ''' line.
    ''' </summary>
    Private Shared Sub GetTheGrider(listRefence1 As List(Of Grid), edgeHigher As Grid, edgeLower As Grid, doc As Document, dimensionTypeGrid As DimensionType)
        '计算跟轴网与边缘墙的交点Grider

        Dim listRefenceEdgeHigher = New List(Of Grid)()
        Dim listRefenceEdgeLower = New List(Of Grid)()
        ' Edges are Nothing only when listRefence was empty. No filtering is done then, and both
        ' groups hold every grid of listRefence1.
        If edgeHigher Is Nothing OrElse edgeLower Is Nothing Then
            listRefenceEdgeHigher = listRefence1
            listRefenceEdgeLower = listRefence1
        Else
            For Each grid As Grid In listRefence1
                Dim anotherCurve = grid.Curve
                ' A grid is kept for an edge only when Curve.Intersect reports Overlap with that
                ' edge's curve.
                If edgeHigher.Curve.Intersect(anotherCurve) = SetComparisonResult.Overlap Then
                    listRefenceEdgeHigher.Add(grid)
                End If
                If edgeLower.Curve.Intersect(anotherCurve) = SetComparisonResult.Overlap Then
                    listRefenceEdgeLower.Add(grid)
                End If
            Next
        End If

        Dim verHigher As Grid = Nothing
        Dim verLower As Grid = Nothing
        ' verHigher and verLower are the intersecting grids with the highest upper endpoint and
        ' the lowest lower endpoint. The dimension spans only these two.
        GetTheEdgeGrider(listRefenceEdgeHigher, verHigher, verLower, doc)
        Dim ver As Line = Nothing
        ' Both extremes being one grid means a single crossing grid, so this edge is skipped
        ' and the lower edge is still handled.
        If verHigher Is Nothing OrElse verLower Is Nothing OrElse verHigher.Id.ToString() = verLower.Id.ToString() Then
        Else
            Dim verList As New List(Of Grid)() From {
                    verHigher,
                    verLower
                }
            ' Without an upper edge, ver stays Nothing and DrawGriderTag builds its own line.
            ' out=True requests the upper placement.
            If edgeHigher IsNot Nothing Then
                ver = CType(edgeHigher.Curve, Line)
            End If
            Dim vers = ver
            DrawGriderTag(verList, vers, dimensionTypeGrid, doc.ActiveView, doc, True)
        End If

        ' verHigher and verLower are reused as outputs, now for the grids that intersect the lower
        ' edge.
        GetTheEdgeGrider(listRefenceEdgeLower, verHigher, verLower, doc)
        Dim verHigherList As New List(Of Grid)()
        If verHigher Is Nothing OrElse verLower Is Nothing Then
        Else
            If verHigher.Id.ToString() = verLower.Id.ToString() Then
                Return
            End If
            verHigherList = New List(Of Grid)() From
                {
                    verHigher,
                    verLower
                }
            If edgeLower IsNot Nothing Then
                ver = CType(edgeLower.Curve, Line)
            End If

            ' out=False requests the lower placement.
            DrawGriderTag(verHigherList, ver, dimensionTypeGrid, doc.ActiveView, doc, False)
        End If
    End Sub

    ''' <summary>
    ''' Creates one dimension that references every grid in listRefence along ver, moves it 4 feet
    ''' along the first grid's direction and tags it "斜". Fewer than two grids give nothing to
    ''' measure.
    ''' </summary>
    Private Shared Sub DrawGriderTag(listRefence As List(Of Grid), ver As Line, dimensionTypeGrid As DimensionType, newview As View, doc As Document, out As Boolean)
        If listRefence.Count < 2 Then
            Return
        End If
        Dim listParGrid1 As New ReferenceArray()
        For Each refItem As Grid In listRefence
            listParGrid1.Append(New Reference(refItem))
        Next

        ' This point is used only when ver is Nothing. It is the first grid's upper endpoint when
        ' out is True, and its lower endpoint otherwise.
        Dim palcePointOfLeft As XYZ = Nothing
        If out And ver Is Nothing Then
            palcePointOfLeft = GetTheYBigOrSmall(listRefence(0).Curve.GetEndPoint(0), listRefence(0).Curve.GetEndPoint(1), True)
        Else
            palcePointOfLeft = GetTheYBigOrSmall(listRefence(0).Curve.GetEndPoint(0), listRefence(0).Curve.GetEndPoint(1), False)
        End If

        If ver Is Nothing Then
            ' The unbound line passes through that endpoint, perpendicular to the grid in plan.
            ' For direction (0.6, 0.8, 0), direction × Z gives (0.8, -0.6, 0). out is inverted
            ' afterwards, so a line built at the upper end is shifted toward the lower end.
            Dim lineDirec = (listRefence(0).Curve.GetEndPoint(1) - listRefence(0).Curve.GetEndPoint(0)).Normalize()
            Dim vec = lineDirec.CrossProduct(XYZ.BasisZ)
            ver = Line.CreateUnbound(palcePointOfLeft, vec)
            out = Not out
        End If
        Dim secondYBiger As Dimension = doc.Create.NewDimension(newview, ver, listParGrid1, dimensionTypeGrid)
        secondYBiger.GetParameters("引线")(0).[Set](0)
        ' Example: direction (0.6, -0.8, 0) gives (2.4, -3.2, 0). With out True the Y is negative,
        ' so it flips to (-2.4, 3.2, 0); with out False it stays as it is. A direction with Y
        ' exactly 0 is never flipped.
        Dim offsetPoint As XYZ = CType(listRefence(0).Curve, Line).Direction * 4
        If out Then
            If offsetPoint.Y < 0 Then
                offsetPoint = -offsetPoint
            End If
        ElseIf Not out Then
            If offsetPoint.Y > 0 Then
                offsetPoint = -offsetPoint
            End If
        End If

        ElementTransformUtils.MoveElement(doc, secondYBiger.Id, offsetPoint)
        ' The entity and its "描述" value "斜" are what AxisDimensionTag reads back; "所属功能" receives
        ' "轴网标注".
        RevitLib.RevitDBOClass.AddProperty(secondYBiger, RevitLib.RevitDBOClass.GetEntity("尺寸标记", doc))
        secondYBiger.GetParameters("引线")(0).[Set](0)
        RevitLib.RevitDBOClass.SetPropertyValue(secondYBiger, "描述", "斜", doc)
        RevitLib.RevitDBOClass.SetPropertyValue(secondYBiger, "所属功能", "轴网标注", doc)
    End Sub

    ''' <summary>
    ''' Uses each grid's view line: edgeHigher gets the grid with the largest upper-endpoint Y, and
    ''' edgeLower the grid with the smallest lower-endpoint Y. Lower holds the running maximum and
    ''' higher the running minimum. Example: spans 0..10 and -5..8 give the first grid as edgeHigher
    ''' and the second as edgeLower. Strict comparisons keep the earlier grid on a tie; an empty
    ''' list yields Nothing for both.
    ''' </summary>
    Private Shared Sub GetTheEdgeGrider(listRefence As List(Of Grid), ByRef edgeHigher As Grid, ByRef edgeLower As Grid, doc As Document)
        Dim Lower As Double = Double.MinValue
        Dim higher As Double = Double.MaxValue
        Dim palceLower As Grid = Nothing
        Dim placeHigher As Grid = Nothing
        For Each grid As Grid In listRefence
            Dim line = CType(GetTheGridLine(grid, doc), Line)
            Dim poi As XYZ = GetTheYBigOrSmall(line.GetEndPoint(0), line.GetEndPoint(1), True)
            If poi.Y > Lower Then
                Lower = poi.Y
                placeHigher = grid
            End If
            poi = GetTheYBigOrSmall(line.GetEndPoint(0), line.GetEndPoint(1), False)
            If poi.Y < higher Then
                higher = poi.Y
                palceLower = grid
            End If
        Next
        edgeHigher = placeHigher
        edgeLower = palceLower
    End Sub

    ''' <summary>
    ''' When the Y values are equal, v True returns poi2 and v False returns poi1.
    ''' </summary>
    Private Shared Function GetTheYBigOrSmall(poi1 As XYZ, poi2 As XYZ, v As Boolean) As XYZ
        '获取Y大的点，v为真是获取Y大的点，v为假是获取Y小的点
        If poi1.Y > poi2.Y Then
            If v Then
                Return poi1
            End If
            Return poi2
        Else
            If v Then
                Return poi2
            End If
            Return poi1
        End If
    End Function

    ''' <summary>
    ''' Compares only the start point of each view line, which is enough for axis-aligned grids
    ''' because one coordinate is constant along them. left/right are reused for horizontal grids,
    ''' where they mean lowest and highest Y. All four keys are always added, and an empty list
    ''' stores Nothing under its keys.
    ''' </summary>
    Private Sub GetAroundGrid(ByRef aroundGrid As Dictionary(Of String, Grid), ygrid As List(Of Grid), xgrid As List(Of Grid), doc As Document)
        Dim minx As Double = Double.MaxValue
        Dim maxx As Double = Double.MinValue
        Dim left As Grid = Nothing
        Dim right As Grid = Nothing
        For Each grid As Grid In ygrid
            Dim line = CType(GetTheGridLine(grid, doc), Line)

            If line.GetEndPoint(0).X < minx Then
                minx = line.GetEndPoint(0).X
                left = grid
            End If
            If line.GetEndPoint(0).X > maxx Then
                maxx = line.GetEndPoint(0).X
                right = grid
            End If
        Next
        aroundGrid.Add("left", left)
        aroundGrid.Add("right", right)

        minx = Double.MaxValue
        maxx = Double.MinValue
        left = Nothing
        right = Nothing
        For Each grid As Grid In xgrid
            Dim line = CType(GetTheGridLine(grid, doc), Line)

            If line.GetEndPoint(0).Y < minx Then
                minx = line.GetEndPoint(0).Y
                left = grid
            End If
            If line.GetEndPoint(0).Y > maxx Then
                maxx = line.GetEndPoint(0).Y
                right = grid
            End If
        Next
        aroundGrid.Add("down", left)
        aroundGrid.Add("up", right)
    End Sub

    ''' <summary>
    ''' Fills the caller's ReferenceArray with the side's two outermost grids and dimensions them.
    ''' Any exception, including the one rethrown by DrawTagLine, is shown and swallowed, so the
    ''' remaining sides are still tried.
    ''' </summary>
    Private Sub DrawUpDimen(ygrid As List(Of Grid), refArryGridYup As ReferenceArray, activeView As View, dimensionType As DimensionType, direc As String, grid As Grid, doc As Document)
        '上

        Dim refArryGridXup As New ReferenceArray()
        GetTheSide(direc, ygrid, refArryGridYup, grid, doc)
        Try

            If refArryGridYup.Size = 0 Then
                Return
            End If
            DrawTagLine(direc, activeView, refArryGridYup, dimensionType, doc)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Private Sub DrawTagLine(direc As String, newview As View, refArryGrid As ReferenceArray, dimensionTypeGrid As DimensionType, doc As Document)
        Dim firstGrid = CType(doc.GetElement(CType(refArryGrid(0), Reference).ElementId), Grid)
        Dim oneType = CType(doc.GetElement(firstGrid.GetTypeId()), GridType)
        Dim firstPoint As XYZ = Nothing
        Dim secondPoint As XYZ = Nothing
        ' Both points come from the grids' view bounding boxes: the Max corner for up and right,
        ' the Min corner for down and left.
        GetPoint(0, firstPoint, refArryGrid, direc, doc)
        GetPoint(1, secondPoint, refArryGrid, direc, doc)

        ' A value of -1 makes the code fall back to the "比例值 1:" parameter.
        Dim scale As Integer = doc.ActiveView.GetParameters("视图比例")(0).AsInteger()
        If scale = -1 Then
            scale = doc.ActiveView.GetParameters("比例值 1:")(0).AsInteger()
        End If
        ' 18 mm on paper converted to model feet. At 1:100, 18*100/304.8 ≈ 5.91 ft.
        Dim townSpace As Double = 18 * scale / 304.8
        Dim firstTagPlace As XYZ = Nothing
        Dim secondTagPlace As XYZ = Nothing
        Dim yfirstPoint As Double = 0
        ' For up, the line sits townSpace below the lower of the two top corners, inside both
        ' grids' extents; down, left and right mirror this toward the interior. The line spans the
        ' two grids' X (or Y) values, so its length equals their spacing.
        Select Case direc
            Case "up"
                yfirstPoint = Math.Min(firstPoint.Y, secondPoint.Y)
                firstTagPlace = New XYZ(firstPoint.X, yfirstPoint - townSpace, firstPoint.Z)
                secondTagPlace = New XYZ(secondPoint.X, yfirstPoint - townSpace, secondPoint.Z)
            Case "down"
                yfirstPoint = Math.Max(firstPoint.Y, secondPoint.Y)
                firstTagPlace = New XYZ(firstPoint.X, yfirstPoint + townSpace, firstPoint.Z)
                secondTagPlace = New XYZ(secondPoint.X, yfirstPoint + townSpace, secondPoint.Z)
            Case "left"
                yfirstPoint = Math.Max(firstPoint.X, secondPoint.X)
                firstTagPlace = New XYZ(yfirstPoint + townSpace, firstPoint.Y, firstPoint.Z)
                secondTagPlace = New XYZ(yfirstPoint + townSpace, secondPoint.Y, secondPoint.Z)
            Case "right"
                yfirstPoint = Math.Min(firstPoint.X, secondPoint.X)
                firstTagPlace = New XYZ(yfirstPoint - townSpace, firstPoint.Y, firstPoint.Z)
                secondTagPlace = New XYZ(yfirstPoint - townSpace, secondPoint.Y, secondPoint.Z)
            Case Else
        End Select

        ' Two grids at almost the same position give a near-zero segment. This returns before
        ' Line.CreateBound, which rejects curves that are too short.
        If firstTagPlace.DistanceTo(secondTagPlace) < 0.00263 Then
            Return
        End If
        Dim workLine As Line = Line.CreateBound(firstTagPlace, secondTagPlace)

        Dim secondYBiger As Dimension = Nothing
        Try
            ' The "描述" value written here is the side name AxisDimensionTag checks, so each side
            ' is drawn once per view. On failure, a dimension already created is deleted before
            ' the exception is rethrown.
            secondYBiger = doc.Create.NewDimension(newview, workLine, refArryGrid, dimensionTypeGrid)
            RevitLib.RevitDBOClass.AddProperty(secondYBiger, RevitLib.RevitDBOClass.GetEntity("尺寸标记", doc))
            secondYBiger.GetParameters("引线")(0).[Set](0)
            RevitLib.RevitDBOClass.SetPropertyValue(secondYBiger, "描述", direc, doc)
            RevitLib.RevitDBOClass.SetPropertyValue(secondYBiger, "所属功能", "轴网标注", doc)
        Catch ex As Exception
            If secondYBiger IsNot Nothing Then
                doc.Delete(secondYBiger.Id)
            End If
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Writes the bounding-box corner of the i-th referenced grid into firstPoint. An unrecognized
    ''' direction leaves it unchanged.
    ''' </summary>
    Private Shared Sub GetPoint(i As Integer, ByRef firstPoint As XYZ, ListGrid As ReferenceArray, Direc As String, doc As Document)
        Dim firstGrid = CType(doc.GetElement(CType(ListGrid(i), Reference).ElementId), Grid)
        Select Case Direc
            Case "down", "left"
                firstPoint = firstGrid.get_BoundingBox(doc.ActiveView).Min
            Case "up", "right"
                firstPoint = firstGrid.get_BoundingBox(doc.ActiveView).Max
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Keeps the grids whose view bounding box extends past StandardGrid's start coordinate on the
    ''' requested side, then reduces them to the two outermost. Example for up: with the top
    ''' horizontal grid at Y = 50, a vertical grid whose box reaches Y = 55 is kept, and one ending
    ''' at Y = 48 is not.
    ''' </summary>
    Private Sub GetTheSide(direc As String, lGrid As List(Of Grid), ByRef refArryGridY As ReferenceArray, StandardGrid As Grid, doc As Document)
        Dim workLGrid As New List(Of Grid)()
        '获取指定轴网
        Dim lowerY As Double = 0
        Dim higherY As Double = 0
        Dim line1 = CType(GetTheGridLine(StandardGrid, doc), Line)
        ' StandardGrid is Nothing when the perpendicular direction has no grids. In that case
        ' every grid is kept.
        If line1 Is Nothing Then
            workLGrid = lGrid
        Else
            If direc = "up" OrElse direc = "down" Then
                lowerY = line1.GetEndPoint(0).Y
                For Each grid__1 As Grid In lGrid
                    Dim line = CType(GetTheGridLine(grid__1, doc), Line)
                    If direc = "up" Then
                        higherY = grid__1.get_BoundingBox(doc.ActiveView).Max.Y
                        If higherY > lowerY Then
                            workLGrid.Add(grid__1)
                        End If
                    End If
                    If direc = "down" Then
                        higherY = grid__1.get_BoundingBox(doc.ActiveView).Min.Y
                        If higherY < lowerY Then
                            workLGrid.Add(grid__1)
                        End If
                    End If
                Next
            Else
                lowerY = line1.GetEndPoint(0).X
                For Each grid__1 As Grid In lGrid
                    Dim line = CType(GetTheGridLine(grid__1, doc), Line)
                    If direc = "right" Then
                        higherY = grid__1.get_BoundingBox(doc.ActiveView).Max.X
                        If higherY > lowerY Then
                            workLGrid.Add(grid__1)
                        End If
                    End If
                    If direc = "left" Then
                        higherY = grid__1.get_BoundingBox(doc.ActiveView).Min.X
                        If higherY < lowerY Then
                            workLGrid.Add(grid__1)
                        End If
                    End If
                Next
            End If
        End If

        Select Case direc
            Case "up", "down"
                GetTheSide(True, workLGrid, refArryGridY, doc)
            Case "left", "right"
                GetTheSide(False, workLGrid, refArryGridY, doc)
            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' Picks the outermost two grids by start point: by X for vertical grids (isY True) and by Y
    ''' for horizontal ones. Max is appended before min. With one grid, both references point to it.
    ''' </summary>
    Private Sub GetTheSide(isY As Boolean, lGrid As List(Of Grid), ByRef refArryGridY As ReferenceArray, doc As Document)
        '获取x方向线的左右或者y方向的上下轴经
        Dim minx As Double = Double.MaxValue
        Dim maxx As Double = Double.MinValue
        Dim minGrid As Grid = Nothing
        Dim maxGrid As Grid = Nothing
        For Each grid As Grid In lGrid
            Dim line = CType(GetTheGridLine(grid, doc), Line)
            If isY Then
                If line.GetEndPoint(0).X < minx Then
                    minx = line.GetEndPoint(0).X
                    minGrid = grid
                End If
                If line.GetEndPoint(0).X > maxx Then
                    maxx = line.GetEndPoint(0).X
                    maxGrid = grid
                End If
            Else
                If line.GetEndPoint(0).Y < minx Then
                    minx = line.GetEndPoint(0).Y
                    minGrid = grid
                End If

                If line.GetEndPoint(0).Y > maxx Then
                    maxx = line.GetEndPoint(0).Y
                    maxGrid = grid
                End If
            End If
        Next
        ' An empty list leaves the array empty, which DrawUpDimen treats as nothing to draw.
        If lGrid.Count = 0 Then
            Return
        End If
        refArryGridY.Append(New Reference(maxGrid))
        refArryGridY.Append(New Reference(minGrid))
    End Sub

    ''' <summary>
    ''' Reads the grid's geometry as shown in the active view, with references computed, and returns
    ''' the last Line found. It returns Nothing for a null grid or when the geometry has no line.
    ''' The result is typed Object, so callers cast it to Line.
    ''' </summary>
    Private Shared Function GetTheGridLine(theLeft As Grid, doc As Document) As Object
        Dim theLine As Line = Nothing
        If theLeft IsNot Nothing Then
            Dim opt As Options = doc.Application.Create.NewGeometryOptions()
            opt.ComputeReferences = True
            opt.IncludeNonVisibleObjects = True
            opt.View = doc.ActiveView
            Dim geomElem As GeometryElement = theLeft.get_Geometry(opt)
            For Each geoBase As GeometryObject In geomElem
                If TypeOf geoBase Is Line Then
                    theLine = CType(geoBase, Line)
                End If
            Next
        End If
        Return theLine
    End Function

    ''' <summary>
    ''' Sorts grids by direction using IsAlmostEqualTo's default tolerance: ±Y goes to ygrid and ±X
    ''' to xgrid. Every grid, oblique ones included, goes to totalGrid as the same instance. Each
    ''' curve is cast to Line.
    ''' </summary>
    Public Shared Sub GetXYGrid(grider As IEnumerable(Of ElementId), ByRef xgrid As List(Of Grid), ByRef ygrid As List(Of Grid), ByRef totalGrid As List(Of Grid), doc As Document)
        Dim placeLeft As New XYZ(-1, 0, 0)
        Dim placeRight As New XYZ(1, 0, 0)
        Dim placeDeep As New XYZ(0, -1, 0)
        Dim placeHight As New XYZ(0, 1, 0)
        For Each girderId As ElementId In grider
            Dim ele = CType(doc.GetElement(girderId), Grid)
            Dim eleGrider = ele
            Dim line = CType(eleGrider.Curve, Line)
            totalGrid.Add(eleGrider)
            If line.Direction.IsAlmostEqualTo(placeDeep) OrElse line.Direction.IsAlmostEqualTo(placeHight) Then
                ygrid.Add(eleGrider)
            End If
            If line.Direction.IsAlmostEqualTo(placeLeft) OrElse line.Direction.IsAlmostEqualTo(placeRight) Then
                xgrid.Add(eleGrider)
            End If
        Next
    End Sub


    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "name"
    End Function
End Class
