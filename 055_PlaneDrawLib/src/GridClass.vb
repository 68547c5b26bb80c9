' Adds plan-view dimensions that tie walls to grid lines in a Revit document. TagOutWall finds the
' outermost straight walls beyond the extreme grids on each side. It then rebuilds the four
' existing outer grid dimensions so they also reach those walls' outer faces, and swaps the new
' dimensions into the caller's dictionary. TagInnerWall visits each straight wall that has no tag
' yet, picks its nearest grid with GetTheLeft, and collects the grid plus parallel wall edges with
' GetRefArryGrid. It then places a short dimension across the wall and labels it with extended
' properties. The other members are geometry helpers: tolerance tests on vectors, a collinearity
' check, edge collection and a horizontal/vertical test; dimensions are created and deleted, so
' calls need an open transaction.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture

Imports Autodesk.Revit.UI


Public Class GridClass
    ''' <summary>
    ''' listGridout must hold dimensions under "left", "right", "up" and "down", and sideGridList
    ''' must hold grid lists under the same four keys. At least one "up"/"down" grid and one
    ''' "right"/"left" grid are needed, because the extreme grids found below are dereferenced
    ''' without a null check. Entries in listGridout are replaced in place by the new dimensions.
    ''' </summary>
    Shared Sub TagOutWall(listGridout As Dictionary(Of String, Dimension), sideGridList As Dictionary(Of String, List(Of Grid)), wallList As List(Of Element), drawingViewPlan As ViewPlan)
        ' With no side grids there is nothing to extend, so the existing outer dimensions stay as
        ' they are.
        If sideGridList.Count = 0 Then
            Exit Sub
        End If

        Dim listWallTopXY As List(Of Element) = New List(Of Element)
        Dim listWallBottomXY As List(Of Element) = New List(Of Element)
        Dim listWallRightXY As List(Of Element) = New List(Of Element)
        Dim listWallLeftXY As List(Of Element) = New List(Of Element)
        Dim maxGridX As Grid = Nothing
        Dim minGridX As Grid = Nothing
        Dim maxGridY As Grid = Nothing
        Dim minGridY As Grid = Nothing
        Dim xyGrid As List(Of Grid) = New List(Of Grid)
        ' The "up"/"down" grids are ranked by the X of their start point and the "right"/"left"
        ' grids by Y, so each pair yields one extreme grid at each end of its axis.
        xyGrid.AddRange(sideGridList("up"))
        xyGrid.AddRange(sideGridList("down"))
        Dim xyInGrid As List(Of Grid) = New List(Of Grid)
        xyInGrid.AddRange(sideGridList("right"))
        xyInGrid.AddRange(sideGridList("left"))

        For Each grid In xyGrid
            If maxGridX Is Nothing OrElse ((grid.Curve.GetEndPoint(0)).X > maxGridX.Curve.GetEndPoint(0).X) Then
                maxGridX = grid
            End If
            If minGridX Is Nothing OrElse ((grid.Curve.GetEndPoint(0)).X < minGridX.Curve.GetEndPoint(0).X) Then
                minGridX = grid
            End If
        Next
        For Each grid In xyInGrid
            If maxGridY Is Nothing OrElse ((grid.Curve.GetEndPoint(0)).Y > maxGridY.Curve.GetEndPoint(0).Y) Then
                maxGridY = grid
            End If
            If minGridY Is Nothing OrElse ((grid.Curve.GetEndPoint(0)).Y < minGridY.Curve.GetEndPoint(0).Y) Then
                minGridY = grid
            End If
        Next

        ' The casts assume the extreme grids are straight lines; their directions are later
        ' compared with each wall's direction.
        Dim MaxGloype As Line = DirectCast(maxGridX.Curve, Line)
        Dim mingloype As Line = DirectCast(minGridX.Curve, Line)

        Dim MaxGloypeY As Line = DirectCast(maxGridY.Curve, Line)
        Dim MinGloypeY As Line = DirectCast(minGridY.Curve, Line)
        ' Running extremes start at the opposite limit, so the first qualifying wall on each side
        ' always wins.
        Dim topXY As Double = Double.MinValue
        Dim bottomXY As Double = Double.MaxValue
        Dim rightXY As Double = Double.MinValue
        Dim leftXY As Double = Double.MaxValue


        ' Walls without a LocationCurve and arc walls are ignored, because only a straight
        ' location line can be extended and compared with a grid direction.
        For Each itemWall In wallList
            If TypeOf (itemWall.Location) Is LocationCurve Then
                If TypeOf (DirectCast(itemWall.Location, LocationCurve).Curve) Is Arc Then
                    Continue For
                Else
                    Dim loyOfCurve As Line = DirectCast(DirectCast(itemWall.Location, LocationCurve).Curve, Line)
                    ' The midpoint is flattened to Z = 0, and the line is stretched 1000 feet each
                    ' way along the wall. Its start point then lies on the wall's infinite axis,
                    ' and its distance to a grid point measures the wall's offset.
                    Dim loyCenter As XYZ = New XYZ(loyOfCurve.Evaluate(0.5, True).X, loyOfCurve.Evaluate(0.5, True).Y, 0)
                    Dim lineWall As Line = Line.CreateBound(loyCenter + loyOfCurve.Direction * 1000, loyCenter - loyOfCurve.Direction * 1000)

                    ' A wall parallel or antiparallel to the "up"/"down" grids is tested against
                    ' their X extremes; any other wall is tested against the "right"/"left" Y
                    ' extremes.
                    If (IsSameXYZPt(lineWall.Direction, MaxGloype.Direction) Or IsSameXYZPt(lineWall.Direction, -MaxGloype.Direction)) Then
                        ' A wall qualifies when it lies beyond the extreme grid, or when its axis
                        ' passes within twice 0.0164 feet of that grid's start point, which treats
                        ' a wall on the grid as outermost too.
                        If lineWall.GetEndPoint(0).X > MaxGloype.GetEndPoint(0).X Or lineWall.Distance(MaxGloype.GetEndPoint(0)) < 0.016404199475065617 * 2 Then
                            ' A wall is added only when it beats the running maximum, so the last
                            ' list entry is the extreme wall. For example, X values of 10, 30 and
                            ' 20 add the first two walls and skip the third, leaving 30 last.
                            If lineWall.GetEndPoint(0).X > topXY Then
                                topXY = lineWall.GetEndPoint(0).X
                                listWallTopXY.Add(itemWall)
                            End If
                        End If
                        If lineWall.GetEndPoint(0).X < mingloype.GetEndPoint(0).X Or lineWall.Distance(mingloype.GetEndPoint(0)) < 0.016404199475065617 * 2 Then
                            If lineWall.GetEndPoint(0).X < bottomXY Then
                                bottomXY = lineWall.GetEndPoint(0).X
                                listWallBottomXY.Add(itemWall)
                            End If
                        End If
                    Else
                        If lineWall.GetEndPoint(0).Y > MaxGloypeY.GetEndPoint(0).Y Or lineWall.Distance(MaxGloypeY.GetEndPoint(0)) < 0.016404199475065617 * 2 Then
                            If lineWall.GetEndPoint(0).Y > rightXY Then
                                rightXY = lineWall.GetEndPoint(0).Y
                                listWallRightXY.Add(itemWall)
                            End If
                        End If
                        If lineWall.GetEndPoint(0).Y < MinGloypeY.GetEndPoint(0).Y Or lineWall.Distance(MinGloypeY.GetEndPoint(0)) < 0.016404199475065617 * 2 Then
                            If lineWall.GetEndPoint(0).Y < leftXY Then
                                leftXY = lineWall.GetEndPoint(0).Y
                                listWallLeftXY.Add(itemWall)
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' refAryDimensionXY gathers wall faces for the rebuilt "left" and "right" dimensions.
        Dim refAryDimensionXY As New ReferenceArray
        Dim refAryDimensionMinX As New ReferenceArray
        Dim refAryDimensionXYTemp As List(Of Element) = New List(Of Element)
        ' Only the last entry of each list is used, since it is the most extreme wall on that
        ' side.
        If listWallRightXY.Count > 0 Then
            refAryDimensionXYTemp.Add(listWallRightXY(listWallRightXY.Count - 1))
        End If
        If listWallLeftXY.Count > 0 Then
            refAryDimensionXYTemp.Add(listWallLeftXY(listWallLeftXY.Count - 1))
        End If
        ' zbJA stores rounded face coordinates already handled, so faces at the same position on
        ' either wall are considered once.
        Dim zbJA As List(Of Double) = New List(Of Double)
        For Each item In refAryDimensionXYTemp
            Dim isRight As Boolean = True
            ' Membership in the right-side list decides which face of the wall counts as outer.
            If listWallRightXY.Select(Function(x) x.Id).ToList.Contains(item.Id) Then
                isRight = True
            Else
                isRight = False
            End If
            Dim face As List(Of PlanarFace) = PlanDrawPublicClass.GetFaceList(FuncIxreVik.PubModule.doc, item, Nothing)
            For Each planarFace In face
                ' Only faces whose normal has a Y component are kept. These faces bound the wall
                ' across the Y axis, which is the axis the left/right dimensions measure.
                If planarFace.FaceNormal.Y > 0.0001 Or planarFace.FaceNormal.Y < -0.0001 Then
                    If planarFace.Reference Is Nothing Then
                        Continue For
                    End If
                    ' A coordinate is recorded even when its face is not appended, so a later face
                    ' at the same rounded Y is skipped either way.
                    If zbJA.Contains(Math.Round(planarFace.Origin.Y, 3)) Then
                        Continue For
                    End If
                    ' The wall's location midpoint splits its faces: a right-side wall keeps faces
                    ' above it and a left-side wall keeps faces below it, which leaves only the
                    ' outer face.
                    Dim ok As XYZ = DirectCast(item.Location, LocationCurve).Curve.Evaluate(0.5, True)
                    If isRight Then
                        If Math.Round(planarFace.Origin.Y, 3) > Math.Round(ok.Y, 3) Then
                            refAryDimensionXY.Append(planarFace.Reference)
                        End If
                    Else
                        If Math.Round(planarFace.Origin.Y, 3) < Math.Round(ok.Y, 3) Then
                            refAryDimensionXY.Append(planarFace.Reference)
                        End If
                    End If
                    zbJA.Add(Math.Round(planarFace.Origin.Y, 3))
                End If
            Next
        Next

        ' The rebuild runs only when at least one outer wall was found on the right or left.
        If refAryDimensionXYTemp.Count > 0 Then
            Dim loyCurve As Line = DirectCast(listGridout("left").Curve, Line)
            For Each item In listGridout("left").References
                ' Each grid referenced by the old "left" dimension is re-referenced by element, so
                ' the new dimension measures the same grids plus the outer wall faces.
                refAryDimensionXY.Append(New Reference(FuncIxreVik.PubModule.doc.GetElement(DirectCast(item, Reference).ElementId)))
            Next
            ' The new dimension is placed on the old dimension's line and uses the old dimension's
            ' type, so it appears where the old one was.
            Dim gridDimension As Autodesk.Revit.DB.Dimension = FuncIxreVik.PubModule.doc.Create.NewDimension(drawingViewPlan, loyCurve, refAryDimensionXY, listGridout("left").DimensionType)
            ' The first parameter named 引线 is set to 0; this assumes the dimension type exposes
            ' that parameter.
            gridDimension.GetParameters("引线")(0).Set(0)
            ' The old dimension is deleted before its key is removed and re-added, so the
            ' dictionary never points at a deleted element.
            FuncIxreVik.PubModule.doc.Delete(listGridout("left").Id)
            listGridout.Remove("left")
            listGridout.Add("left", gridDimension)

            loyCurve = DirectCast(listGridout("right").Curve, Line)

            ' The "right" dimension reuses the same reference array, which by now also holds the
            ' grid references taken from the "left" dimension.
            gridDimension = FuncIxreVik.PubModule.doc.Create.NewDimension(drawingViewPlan, loyCurve, refAryDimensionXY, listGridout("right").DimensionType)
            gridDimension.GetParameters("引线")(0).Set(0)
            FuncIxreVik.PubModule.doc.Delete(listGridout("right").Id)
            listGridout.Remove("right")
            listGridout.Add("right", gridDimension)
        End If

        Dim refAryDimensionXY2 As New ReferenceArray
        Dim refAryDimensionMinX2 As New ReferenceArray
        ' The same procedure is repeated for the top and bottom walls, this time using faces whose
        ' normal has an X component and X coordinates.
        refAryDimensionXYTemp.Clear()
        If listWallTopXY.Count > 0 Then
            refAryDimensionXYTemp.Add(listWallTopXY(listWallTopXY.Count - 1))
        End If
        If listWallBottomXY.Count > 0 Then
            refAryDimensionXYTemp.Add(listWallBottomXY(listWallBottomXY.Count - 1))
        End If
        zbJA.Clear()
        For Each item In refAryDimensionXYTemp
            Dim isTop As Boolean = True
            If listWallTopXY.Select(Function(x) x.Id).ToList.Contains(item.Id) Then
                isTop = True
            Else
                isTop = False
            End If
            Dim face As List(Of PlanarFace) = PlanDrawPublicClass.GetFaceList(FuncIxreVik.PubModule.doc, item, Nothing)
            For Each planarFace In face
                If planarFace.FaceNormal.X > 0.0001 Or planarFace.FaceNormal.X < -0.0001 Then
                    If planarFace.Reference Is Nothing Then
                        Continue For
                    End If
                    If zbJA.Contains(Math.Round(planarFace.Origin.X, 3)) Then
                        Continue For
                    End If
                    Dim ok As XYZ = DirectCast(item.Location, LocationCurve).Curve.Evaluate(0.5, True)
                    If isTop Then
                        ' A top-side wall keeps faces with X greater than its midpoint, and a
                        ' bottom-side wall keeps faces with X smaller than it.
                        If Math.Round(planarFace.Origin.X, 3) > Math.Round(ok.X, 3) Then
                            refAryDimensionMinX2.Append(planarFace.Reference)
                        End If
                    Else
                        If Math.Round(planarFace.Origin.X, 3) < Math.Round(ok.X, 3) Then
                            refAryDimensionMinX2.Append(planarFace.Reference)
                        End If
                    End If
                    zbJA.Add(Math.Round(planarFace.Origin.X, 3))
                End If
            Next
        Next
        ' The "up" and "down" dimensions are rebuilt in the same way, sharing refAryDimensionMinX2
        ' with the grid references of the old "up" dimension.
        If refAryDimensionXYTemp.Count > 0 Then
            Dim loyCurve1 As Curve = listGridout("up").Curve
            For Each item In listGridout("up").References
                refAryDimensionMinX2.Append(New Reference(FuncIxreVik.PubModule.doc.GetElement(DirectCast(item, Reference).ElementId)))
            Next
            Dim gridDimension1 As Autodesk.Revit.DB.Dimension = FuncIxreVik.PubModule.doc.Create.NewDimension(drawingViewPlan, loyCurve1, refAryDimensionMinX2, listGridout("up").DimensionType)
            gridDimension1.GetParameters("引线")(0).Set(0)
            FuncIxreVik.PubModule.doc.Delete(listGridout("up").Id)
            listGridout.Remove("up")
            listGridout.Add("up", gridDimension1)


            loyCurve1 = listGridout("down").Curve
            gridDimension1 = FuncIxreVik.PubModule.doc.Create.NewDimension(drawingViewPlan, loyCurve1, refAryDimensionMinX2, listGridout("down").DimensionType)
            gridDimension1.GetParameters("引线")(0).Set(0)
            FuncIxreVik.PubModule.doc.Delete(listGridout("down").Id)
            listGridout.Remove("down")
            listGridout.Add("down", gridDimension1)
        End If

    End Sub

    ''' <summary>
    ''' listTag is keyed by wall Id strings, and walls already present are skipped; this method does
    ''' not add new entries to it. The document passed in receives the new dimensions, while the
    ''' face and edge lookups in GetRefArryGrid read FuncIxreVik.PubModule.doc.
    ''' </summary>
    Shared Sub TagInnerWall(wallList As List(Of Element), drawingViewPlan As ViewPlan, listGrids As IEnumerable(Of ElementId), dimensionTypeGrid As DimensionType, doc As Document, listTag As Dictionary(Of String, Dimension))
        Dim listGridX As List(Of Grid) = New List(Of Grid)
        Dim listGridY As List(Of Grid) = New List(Of Grid)
        Dim listGridxy As List(Of Grid) = New List(Of Grid)
        DrawNameLogoClass.GetXYGrid(listGrids, listGridX, listGridY, listGridxy, doc)
        ' Grids that are in listGridxy but in neither the X nor the Y list are treated as
        ' inclined, and GetTheLeft uses them for walls that are not axis-aligned.
        Dim theInclined As List(Of Grid) = listGridxy.Except(listGridX.Union(listGridY)).ToList
        ' isHorizon is declared outside the loop. If JudgeWallDirection returns early for a wall,
        ' the previous wall's value carries over.
        Dim isHorizon As Boolean = True
        For Each wall In wallList
            If listTag.ContainsKey(wall.Id.ToString) Then
                Continue For
            End If
            ' The cast assumes every wall has a LocationCurve; arc walls are skipped because a
            ' perpendicular dimension line needs a straight wall.
            If TypeOf (DirectCast(wall.Location, LocationCurve).Curve) Is Arc Then
                Continue For
            End If
            ' A failure in the direction test is shown in a message box, and the wall is still
            ' processed with the current isHorizon value.
            Try
                JudgeWallDirection(wall, isHorizon)
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try

            Dim maxXyz As XYZ = Nothing
            If TypeOf (wall.Location) Is LocationPoint Then
                maxXyz = DirectCast(wall.Location, LocationPoint).Point
            ElseIf TypeOf (wall.Location) Is LocationCurve Then
                maxXyz = DirectCast(wall.Location, LocationCurve).Curve.Evaluate(0.5, True)
            Else
                Continue For
            End If

            ' The result is either Nothing, when the wall sits on a grid within tolerance, or a
            ' dictionary holding the single nearest grid and its distance.
            Dim gridleft As Dictionary(Of Grid, Double) = GetTheLeft(listGridX, listGridY, maxXyz, wall, isHorizon, theInclined)
            If gridleft Is Nothing OrElse gridleft.Count = 0 Then
                Continue For
            End If
            ' A wall collinear with its nearest grid gets no dimension, since the offset would be
            ' zero.
            If IsSameLine(CType(CType(wall.Location, LocationCurve).Curve, Curve), gridleft.Keys(0).Curve) Then
                Continue For
            End If

            Dim refArrayTag As ReferenceArray = New ReferenceArray
            If gridleft.Keys(0) Is Nothing Then
                Continue For
            End If
            ' Passing True puts the grid first in the list. Nothing comes back unless at least one
            ' parallel wall edge is found, so walls without usable edges are skipped.
            Dim lis As List(Of Object) = GetRefArryGrid(wall, gridleft.Keys(0), True)
            If lis Is Nothing Then
                Continue For
            End If
            Dim startPt As XYZ = Nothing
            Dim endPt As XYZ = Nothing
            ' Orientation X minus Y is 1 or -1 for orientations such as (1,0) or (0,1), and 0 for
            ' (0.707,0.707). Those cases start the dimension at the curve's start point; any other
            ' orientation starts it at the view bounding box minimum.
            Dim martX As Double = 0
            If TypeOf (wall) Is Wall Then
                martX = CType(wall, Wall).Orientation.X - CType(wall, Wall).Orientation.Y
            ElseIf TypeOf (wall) Is FamilyInstance Then
                martX = CType(wall, FamilyInstance).FacingOrientation.X - CType(wall, FamilyInstance).FacingOrientation.Y
            End If
            If Math.Abs(Math.Abs(martX) - 1) < 0.001 OrElse Math.Abs(Math.Abs(martX) - 0) < 0.001 Then
                startPt = CType(wall.Location, LocationCurve).Curve.GetEndPoint(0)
            Else
                startPt = wall.BoundingBox(drawingViewPlan).Min
            End If
            Dim line1 As Line = CType(CType(wall.Location, LocationCurve).Curve, Line)
            Dim orientation As XYZ = line1.Direction
            ' Crossing the wall direction with Z gives the in-plan normal. For a wall running
            ' along (1,0,0), this is (0,-1,0), so the dimension line runs one foot across the
            ' wall.
            Dim normal As XYZ = orientation.CrossProduct(XYZ.BasisZ)
            endPt = startPt + normal

            Dim virticalLine2 As Line = Line.CreateBound(startPt, endPt)
            Dim refAryDimension As New ReferenceArray

            ' Duplicate references along the dimension direction are dropped with a 0.001
            ' tolerance before the reference array is built.
            lis = MethodPublicClass.RemoveSameRefObj(virticalLine2.Direction, lis, 0.001)

            ' Faces and edges contribute their geometry references, and grids are referenced as
            ' whole elements.
            For Each refItem In lis

                If TypeOf (refItem) Is PlanarFace Then
                    refAryDimension.Append(CType(refItem, PlanarFace).Reference)
                ElseIf TypeOf (refItem) Is Edge Then
                    refAryDimension.Append(CType(refItem, Edge).Reference)
                ElseIf TypeOf (refItem) Is Grid Then
                    refAryDimension.Append(New Reference(CType(refItem, Grid)))
                End If
            Next

            ' The dimension uses the grid dimension type supplied by the caller, not the type of
            ' any existing dimension.
            Dim gridDimension As Autodesk.Revit.DB.Dimension = doc.Create.NewDimension(drawingViewPlan, virticalLine2, refAryDimension, dimensionTypeGrid)
            ' An extended-property entity is attached before values are set, because
            ' SetPropertyValue writes into that entity.
            RevitLibIxreVik.RevitDBOClass.AddProperty(gridDimension, RevitLibIxreVik.RevitDBOClass.GetEntity("尺寸标记", doc, Nothing, ""))
            gridDimension.GetParameters("引线")(0).Set(0)
            ' The 描述 property records the wall Id, which matches the key format used to look walls
            ' up in listTag.
            RevitLibIxreVik.RevitDBOClass.SetPropertyValue(gridDimension, "描述", wall.Id.ToString, doc)
            RevitLibIxreVik.RevitDBOClass.SetPropertyValue(gridDimension, "所属功能", "墙梁定位标注", doc)

        Next
    End Sub

    ''' <summary>
    ''' Only the XY coordinates of the end points are used, so curves at different heights can still
    ''' count as the same line.
    ''' </summary>
    Public Shared Function IsSameLine(curve1 As Curve, curve2 As Curve) As Boolean
        Dim curve1Start As XYZ = curve1.GetEndPoint(0)
        Dim curve1End As XYZ = curve1.GetEndPoint(1)
        Dim curve2Start As XYZ = curve2.GetEndPoint(0)
        Dim curve2End As XYZ = curve2.GetEndPoint(1)
        ' Revit feet are multiplied by 304.8 to get millimetres before the points are passed to
        ' the CadLib geometry.
        Dim pt1 As CadLib.PointDouble = New CadLib.PointDouble(curve1Start.X * 304.8, curve1Start.Y * 304.8)
        Dim pt2 As CadLib.PointDouble = New CadLib.PointDouble(curve1End.X * 304.8, curve1End.Y * 304.8)
        Dim pt1c As CadLib.PointDouble = New CadLib.PointDouble(curve2Start.X * 304.8, curve2Start.Y * 304.8)
        Dim pt2c As CadLib.PointDouble = New CadLib.PointDouble(curve2End.X * 304.8, curve2End.Y * 304.8)
        Dim graphicsBlockWall As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(pt1, pt2)
        Dim graphicsBlockGrid As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(pt1c, pt2c)
        Return GraphicsMathLib.ComponentMath.IsOnSameLineOrArc(graphicsBlockWall, graphicsBlockGrid)

    End Function

    ''' <summary>
    ''' Returns the grid (when v is True) followed by at most one edge per edge loop of each
    ''' qualifying face, or Nothing when fewer than two objects result.
    ''' </summary>
    Public Shared Function GetRefArryGrid(wall As Element, grid As Grid, v As Boolean) As List(Of Object)
        Dim gridDir As XYZ = CType(grid.Curve, Line).Direction.Normalize
        ' wallDir is just the reversed grid direction, so edges are accepted whether they run with
        ' the grid or against it.
        Dim wallDir As XYZ = gridDir * -1

        Dim listobj As List(Of Object) = New List(Of Object)
        If v = True Then
            listobj.Add(grid)
        End If
        Dim plFace As List(Of PlanarFace) = PlanDrawPublicClass.GetFaceList(FuncIxreVik.PubModule.doc, wall, Nothing)
        For Each pl In plFace
            If pl.Reference Is Nothing Then
                Continue For
            End If
            ' Keeps faces whose normal is perpendicular to the grid. Because wallDir equals
            ' -gridDir, both tests give the same result.
            If Math.Abs(gridDir.DotProduct(pl.FaceNormal)) < 0.001 OrElse Math.Abs(wallDir.DotProduct(pl.FaceNormal)) < 0.001 Then
                For Each facesL As EdgeArray In pl.EdgeLoops
                    For Each edge As Edge In facesL
                        ' Edges shorter than 0.0026 feet are ignored before the cast to Line;
                        ' edges that are not straight would fail that cast.
                        If edge.ApproximateLength < 0.0026 Then
                            Continue For
                        End If

                        Dim edgeLine As Line = CType(edge.AsCurve, Line)
                        If edgeLine.ApproximateLength < 0.001 Then
                            Continue For
                        End If
                        ' IsSameXYZPt compares raw components, so this matches edges running
                        ' parallel to the grid in either sense.
                        If IsSameXYZPt(edgeLine.Direction, gridDir) OrElse IsSameXYZPt(edgeLine.Direction, wallDir) Then
                            Try
                                ' The edge is flattened to Z = 0 so it can be compared with the
                                ' grid curve in plan.
                                Dim line3 As Line = Line.CreateBound(New XYZ(edgeLine.GetEndPoint(0).X, edgeLine.GetEndPoint(0).Y, 0), New XYZ(edgeLine.GetEndPoint(1).X, edgeLine.GetEndPoint(1).Y, 0))
                                '存在相同的
                                If RevitGeometryLib.GeometryCalculation.CurveOnCurve(line3, grid.Curve, False) Then
                                    ' An edge lying on the grid would duplicate the grid
                                    ' reference, so the loop stops and adds nothing from this edge
                                    ' loop.
                                    Exit For
                                End If
                                listobj.Add(edge)
                            Catch ex As Exception
                                MsgBox(ex.Message + ex.StackTrace)
                            End Try
                            ' After the first parallel edge is handled, the rest of this edge loop
                            ' is skipped.
                            Exit For
                        End If
                    Next
                Next
            End If
        Next

        ' A dimension needs at least two references; with the grid already included, one edge is
        ' enough.
        If listobj.Count < 2 Then
            Return Nothing
        End If

        Return listobj
    End Function

    ''' <summary>
    ''' Computed references are requested because the returned edges are meant to be used as
    ''' dimension references; non-visible geometry is included too.
    ''' </summary>
    Public Shared Function GetAllEdgeList(doc As Document, landing As Element) As List(Of Edge)
        Dim largeOptions As Options = doc.Application.Create.NewGeometryOptions
        largeOptions.ComputeReferences = True
        largeOptions.IncludeNonVisibleObjects = True
        Dim listEdge As List(Of Edge) = New List(Of Edge)
        Dim geometry As GeometryElement = landing.get_Geometry(largeOptions)
        ' An element with no geometry yields an empty list, not Nothing.
        If geometry Is Nothing OrElse geometry.Count <= 0 Then Return listEdge

        Dim isBart As Boolean = False
        ' Edges from solids directly in the element geometry are preferred. Instance geometry is
        ' read only when no referenced edge was found there.
        isBart = GetAllEdgeGroup(geometry, listEdge)
        If (isBart = True) Then Return listEdge
        For Each geoObj In geometry
            If (TypeOf geoObj Is GeometryInstance) Then
                Dim geoIns As GeometryInstance = CType(geoObj, GeometryInstance)
                Dim geometrySymbol As GeometryElement = geoIns.Symbol.get_Geometry(largeOptions)
                If Not geometrySymbol Is Nothing Then
                    ' Symbol geometry is in family coordinates, so it is transformed by the
                    ' instance transform before its edges are collected.
                    geometrySymbol = geometrySymbol.GetTransformed(geoIns.Transform)
                    GetAllEdgeGroup(geometrySymbol, listEdge)
                End If
            End If
        Next

        Return listEdge
    End Function

    ''' <summary>
    ''' Appends every edge that has a reference, from every solid in the geometry, and returns True
    ''' if at least one was added.
    ''' </summary>
    Public Shared Function GetAllEdgeGroup(Geometry As GeometryElement, ByRef DFaces As List(Of Edge)) As Boolean
        Dim bart As Boolean = False
        Dim geoObj As GeometryObject
        Dim s As Solid
        Dim edgeArr As EdgeArray
        For Each geoObj In Geometry
            If TypeOf geoObj Is Solid Then
                s = CType(geoObj, Solid)
                edgeArr = s.Edges
                For Each edg As Edge In edgeArr
                    If (edg Is Nothing) Then Continue For
                    If (edg.Reference Is Nothing) Then Continue For
                    bart = True
                    DFaces.Add(edg)
                Next
            End If
        Next
        Return bart
    End Function

    ''' <summary>
    ''' Compares components with a tolerance of 0.001 for X and Z but 0.0001 for Y. Callers use it
    ''' on direction vectors, so (0,1,0) and (0,-1,0) do not match.
    ''' </summary>
    Public Shared Function IsSameXYZPt(xyz1 As XYZ, xyz2 As XYZ) As Boolean
        If Math.Abs(xyz1.X - xyz2.X) < 0.001 AndAlso Math.Abs(xyz1.Y - xyz2.Y) < 0.0001 AndAlso Math.Abs(xyz1.Z - xyz2.Z) < 0.001 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True when the dot product is near zero, meaning the vectors are perpendicular when
    ''' they are unit length.
    ''' </summary>
    Public Shared Function IsCzXYZPt(xyz1 As XYZ, xyz2 As XYZ) As Boolean
        If Math.Abs(xyz1.DotProduct(xyz2)) < 0.0001 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The grid pool depends on the element's orientation: X grids for axis-aligned horizontal
    ''' walls, Y grids for axis-aligned vertical walls, and inclined grids otherwise. An empty pool
    ''' returns an empty dictionary.
    ''' </summary>
    Public Shared Function GetTheLeft(xGrid As List(Of Grid), YGrid As List(Of Grid), maxXyz As XYZ, wall As Element, isHorizon As Boolean, theInclined As List(Of Grid))
        Dim juli As Double = Double.MaxValue
        Dim grids As List(Of Grid) = New List(Of Grid)
        Dim mart As Double = 0
        If TypeOf (wall) Is Wall Then
            mart = CType(wall, Wall).Orientation.X - CType(wall, Wall).Orientation.Y
        ElseIf TypeOf (wall) Is FamilyInstance Then
            mart = CType(wall, FamilyInstance).FacingOrientation.X - CType(wall, FamilyInstance).FacingOrientation.Y
        End If
        If Math.Abs(Math.Abs(mart) - 1) < 0.001 OrElse Math.Abs(Math.Abs(mart) - 0) < 0.001 Then
            If isHorizon Then
                grids = xGrid
            Else
                grids = YGrid
            End If
        Else
            grids = theInclined
        End If
        Dim sname As Grid = Nothing
        Dim value As Dictionary(Of Grid, Double) = New Dictionary(Of Grid, Double)
        For Each grid In grids
            ' The dictionary is cleared each time a closer grid is found, so it holds only the
            ' nearest grid seen so far.
            If grid.Curve.Distance(maxXyz) < juli Then
                value.Clear()
                juli = grid.Curve.Distance(maxXyz)
                ' If an improving grid is within 0.0164 feet of the wall midpoint, the wall counts
                ' as on the grid and the search stops with Nothing.
                If juli < 0.016404199475065617 Then
                    Return Nothing
                End If
                sname = grid
                value.Add(grid, juli)
            End If
        Next

        Return value
    End Function

    ''' <summary>
    ''' Leaves isHorizon unchanged for point-located elements and for elements without a curve
    ''' location.
    ''' </summary>
    Public Shared Sub JudgeWallDirection(host As Element, ByRef isHorizon As Boolean)
        If TypeOf (host.Location) Is LocationPoint Then
            Return
        End If
        If TypeOf (host.Location) IsNot LocationCurve Then
            Return
        End If
        Dim yOrigin As Double
        ' For an arc, the centre's Y coordinate is tested instead of a direction.
        If TypeOf (DirectCast(host.Location, LocationCurve).Curve) Is Arc Then
            Dim curveArc As Arc = DirectCast(DirectCast(host.Location, LocationCurve).Curve, Arc)
            yOrigin = curveArc.Center.Y
        Else
            Dim curve As Curve = DirectCast(host.Location, LocationCurve).Curve
            Dim curveLine As Line = DirectCast(curve, Line)

            yOrigin = curveLine.Direction.Y

        End If

        ' A line direction with |Y| above 0.7 counts as vertical. For example, (0.6,0.8) gives
        ' False and (0.8,0.6) gives True.
        If Math.Abs(yOrigin) > 0.7 Then
            isHorizon = False
        Else
            isHorizon = True
        End If

    End Sub

    ''' <summary>
    ''' Same test as the ByRef overload, but it assumes a LocationCurve and returns the result,
    ''' defaulting to horizontal.
    ''' </summary>
    Public Shared Function JudgeWallDirection(host As Element) As Boolean
        Dim isHorizon As Boolean = True

        Dim yOrigin As Double

        If TypeOf (DirectCast(host.Location, LocationCurve).Curve) Is Arc Then
            Dim curveArc As Arc = DirectCast(DirectCast(host.Location, LocationCurve).Curve, Arc)
            yOrigin = curveArc.Center.Y
        Else
            Dim curve As Curve = DirectCast(host.Location, LocationCurve).Curve
            Dim curveLine As Line = DirectCast(curve, Line)

            yOrigin = curveLine.Direction.Y

        End If

        If Math.Abs(yOrigin) > 0.7 Then
            isHorizon = False
        Else
            isHorizon = True
        End If

        Return isHorizon
    End Function


End Class
