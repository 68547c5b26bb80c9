' Finds the walls and structural framing around a column and makes their centre lines meet inside
' it, reporting pairs that cannot be joined. GetBeams inflates the column's bounding box sideways
' and returns the elements found as a list of groups. BeamToBeam takes those groups and compares
' members within each group only, never across groups. It rewrites LocationCurve curves, so Revit
' needs an open transaction around it. Problems are added as CheckResult entries to the caller's
' list.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports ComponentFunctionLib
Imports RevitLibIxreVik
Imports RevitGeometryLib

''' <summary>
''' Stateless helper: both public methods are Shared, and the only state they share is the ListBeams
''' structure that GetBeams returns and BeamToBeam reads.
''' </summary>
Public Class BeamToColumnClass
    ''' <summary>
    ''' 根据柱子获取周边的墙
    ''' </summary>
    Public Shared Function GetBeams(doc As Document, column As Element, V3D As Autodesk.Revit.DB.View3D, Optional Range As Double = 0.164042, Optional type As String = "") As List(Of IList(Of Element))

        ' Result groups. "Wall", "Beam" and "All" each return one group, while "WallAndBeam"
        ' returns two groups (walls, then beams). Any other type, including the default empty
        ' string, matches no branch, so the function returns Nothing; BeamToBeam exits early on
        ' Nothing.
        Dim ListBeams As New List(Of IList(Of Element))

        '先获取柱子周边的构件
        Dim ColumnBox As BoundingBoxXYZ = column.BoundingBox(doc.ActiveView)
        ' If the column gives no box in the active view, the View3D passed in is tried instead.
        If ColumnBox Is Nothing Then
            ColumnBox = column.BoundingBox(V3D)
        End If
        ' Range is in Revit's internal foot units. With the default, a box whose Min.X is 10
        ' becomes 9.835958.
        Dim InflateTranlate As XYZ = New XYZ(Range, Range, Range)
        ' Only X and Y are widened. Z keeps the column's own height, so the search covers elements
        ' beside the column within its vertical span.
        ColumnBox.Min = New XYZ(ColumnBox.Min.X - InflateTranlate.X, ColumnBox.Min.Y - InflateTranlate.Y, ColumnBox.Min.Z)
        ColumnBox.Max = New XYZ(ColumnBox.Max.X + InflateTranlate.X, ColumnBox.Max.Y + InflateTranlate.Y, ColumnBox.Max.Z)

        ' Elements whose boxes touch the widened outline or lie fully inside it both pass the OR
        ' filter.
        Dim box1 As BoundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(New Outline(ColumnBox.Min, ColumnBox.Max))
        Dim box As BoundingBoxIsInsideFilter = New BoundingBoxIsInsideFilter(New Outline(ColumnBox.Min, ColumnBox.Max))
        Dim boxOr As LogicalOrFilter = New LogicalOrFilter(box1, box)

        '2.边：获取梁构件
        Dim beamIdsss As New List(Of ElementId)
        ' The column's own id is excluded from every collector below.
        beamIdsss.Add(column.Id)

        If type = "Wall" Then
            Dim ElemCollector As IList(Of Element) = (New FilteredElementCollector(doc)).OfClass(GetType(Wall)).OfCategory(BuiltInCategory.OST_Walls).WherePasses(boxOr).Excluding(beamIdsss).ToElements()
            Dim ValidElem As New List(Of Element)
            For Each elem In ElemCollector
                ' Walls are kept only when their LevelId matches the column's, compared as
                ' strings. Beams in the branches below get no level check.
                If elem.LevelId.ToString = column.LevelId.ToString Then
                    ValidElem.Add(elem)
                End If
            Next
            ListBeams.Add(ValidElem)
            Return ListBeams

        ElseIf type = "Beam" Then

            Dim ElemCollector As IList(Of Element) = (New FilteredElementCollector(doc)).OfClass(GetType(Autodesk.Revit.DB.FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFraming).WherePasses(boxOr).Excluding(beamIdsss).ToElements()
            Dim ValidElem As New List(Of Element)
            For Each elem In ElemCollector
                ValidElem.Add(elem)
            Next
            ListBeams.Add(ValidElem)
            Return ListBeams
        ElseIf type = "WallAndBeam" Then
            '墙
            Dim ElemCollector As IList(Of Element) = (New FilteredElementCollector(doc)).OfClass(GetType(Wall)).OfCategory(BuiltInCategory.OST_Walls).WherePasses(boxOr).Excluding(beamIdsss).ToElements()
            Dim wallValidElem As New List(Of Element)
            For Each elem In ElemCollector
                If elem.LevelId.ToString = column.LevelId.ToString Then
                    wallValidElem.Add(elem)
                End If
            Next
            ' Walls go in as the first group, so they are paired only with other walls in
            ' BeamToBeam.
            ListBeams.Add(wallValidElem)
            '梁
            Dim BeamElemCollector As IList(Of Element) = (New FilteredElementCollector(doc)).OfClass(GetType(Autodesk.Revit.DB.FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFraming).WherePasses(boxOr).Excluding(beamIdsss).ToElements()
            Dim beamValidElem As New List(Of Element)
            For Each elem In BeamElemCollector
                beamValidElem.Add(elem)
            Next
            ' Beams form a separate second group, so walls and beams in this mode are never paired
            ' with each other.
            ListBeams.Add(beamValidElem)

            Return ListBeams
        ElseIf type = "All" Then
            Dim wallElemCollector As IList(Of Element) = (New FilteredElementCollector(doc)).OfClass(GetType(Wall)).OfCategory(BuiltInCategory.OST_Walls).WherePasses(boxOr).Excluding(beamIdsss).ToElements()

            Dim beamElemCollector As IList(Of Element) = (New FilteredElementCollector(doc)).OfClass(GetType(Autodesk.Revit.DB.FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFraming).WherePasses(boxOr).Excluding(beamIdsss).ToElements()

            ' Walls and beams are merged into one group, so in "All" mode a wall can be joined to
            ' a beam.
            Dim AllLevel As New List(Of Element)
            For Each elem In wallElemCollector
                If elem.LevelId.ToString = column.LevelId.ToString Then
                    AllLevel.Add(elem)
                End If
            Next
            For Each elem In beamElemCollector
                AllLevel.Add(elem)
            Next
            ListBeams.Add(AllLevel)
            Return ListBeams
        End If
    End Function
    ''' <summary>
    ''' 根据离柱子最近的点，获取新的线
    ''' </summary>
    Private Shared Function GetNewCurve(pt As Autodesk.Revit.DB.XYZ, curve As Autodesk.Revit.DB.Curve) As Autodesk.Revit.DB.Curve
        ' Moves the end of the curve nearest pt to pt. For a line (0,0)-(10,0) and pt (12,0), the
        ' distances are 12 and 2, so the end is replaced and (0,0)-(12,0) comes back.
        Dim orginPt As Autodesk.Revit.DB.XYZ = curve.GetEndPoint(0)
        Dim endPt As Autodesk.Revit.DB.XYZ = curve.GetEndPoint(1)

        ' A point already on the curve, judged in plan, needs no change, so the same curve object
        ' is returned.
        If GeometryMath.PtOnCurve_2D(pt, curve) = True Then
            Return curve
        End If

        Dim otherPt As Autodesk.Revit.DB.XYZ = Autodesk.Revit.DB.XYZ.Zero
        Dim pt1 As Autodesk.Revit.DB.XYZ = Autodesk.Revit.DB.XYZ.Zero
        Dim pt2 As Autodesk.Revit.DB.XYZ = Autodesk.Revit.DB.XYZ.Zero

        ' The endpoint closer to pt is replaced, while the farther one is kept as an anchor.
        ' otherPt keeps the replaced endpoint.
        If pt.DistanceTo(orginPt) < pt.DistanceTo(endPt) Then
            pt1 = pt
            pt2 = endPt
            otherPt = orginPt
        Else
            pt1 = orginPt
            pt2 = pt
            otherPt = endPt
        End If

        Dim TempCurve As Autodesk.Revit.DB.Curve = Nothing
        If TypeOf (curve) Is Autodesk.Revit.DB.Line Then
            TempCurve = GeometryClass.CreateLine(pt1, pt2)
        ElseIf TypeOf (curve) Is Autodesk.Revit.DB.Arc Then
            ' For an arc, the replaced endpoint otherPt becomes the point the new arc must pass
            ' through, so the bend keeps its side.
            TempCurve = Autodesk.Revit.DB.Arc.Create(pt1, pt2, otherPt)
        End If
        ' Curves that are neither Line nor Arc give Nothing; callers skip the update when that
        ' happens.
        Return TempCurve
    End Function

    ''' <summary>
    ''' For each group, every element j is tested against the others k until one partner is found. A
    ''' partner is one that already touches j, crosses j, or meets j inside the column after both
    ''' are extended in plan. Failure records for j go into crs only when no partner was found.
    ''' </summary>
    Public Shared Sub BeamToBeam(doc As Document, ListBeams As List(Of IList(Of Element)), column As Element, range As Double, ByRef crs As List(Of CheckResult))
        '要返回的柱内的构件
        Dim listbeamCount As New List(Of Integer)

        Dim lev As Level = RevitFloorClass.GetNextFloorLevel(doc, doc.GetElement(column.LevelId))
        Dim levID As Integer = -1
        If lev IsNot Nothing Then
            levID = lev.Id.IntegerValue
        End If

        '梁构件
        If ListBeams Is Nothing Then
            Exit Sub
        End If
        For i As Integer = 0 To ListBeams.Count - 1
            listbeamCount.Clear()

            '墙或梁构件
            Dim beamElements As IList(Of Element) = ListBeams(i)
            For j As Integer = 0 To beamElements.Count - 1


                ' An element already lengthened as the second member of an earlier pair is not
                ' processed again as a first member.
                If listbeamCount.Contains(j) Then
                    Continue For

                Else
                    '获取梁
                    Dim bE As Element = beamElements(j)

                    Dim firstcurveElemLevelId As ElementId = Nothing


                    If bE.GetType Is GetType(Wall) Then
                        firstcurveElemLevelId = bE.LevelId
                    Else
                        ' Beams have no usable LevelId here, so the family base level parameter is
                        ' read instead.
                        firstcurveElemLevelId = bE.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM).AsElementId
                    End If
                    ' Every element must have a LocationCurve; any other location type makes
                    ' DirectCast throw.
                    Dim fristCurve As Autodesk.Revit.DB.Curve = DirectCast(bE.Location, LocationCurve).Curve
                    ' Curves shorter than 0.5/304.8 feet (about 0.00164) are marked done and
                    ' skipped.
                    If fristCurve.Length < 0.5 / 304.8 Then
                        listbeamCount.Add(j)
                        Continue For
                    End If

                    ' A non-straight first member is reported straight into crs, with no pairing
                    ' tried.
                    If TypeOf (fristCurve) IsNot Autodesk.Revit.DB.Line Then '目前只支持直线的相交
                        Dim crq As CheckResult = New CheckResult
                        If bE.GetType Is GetType(Wall) Then
                            crq.FunctionName = "墙线非直线"
                            crq.FailReason = "墙线平行但不在一条直线上"
                            crq.ElemID = bE.Id.ToString
                            crq.ProcessingMode = "仅支持直线梁墙执行相交，请手动调整弧形墙在柱内相交。"
                            crs.Add(crq)
                        Else
                            crq.FunctionName = "梁在柱内相交"
                            crq.FailReason = "梁线非直线"
                            crq.ElemID = bE.Id.ToString
                            crq.ProcessingMode = "仅支持直线梁墙执行相交，请手动调整弧形梁在柱内相交。"
                            crs.Add(crq)
                        End If

                        Continue For '目前只支持直线的相交
                    End If

                    ' Failure reports for the current j are held here, so that a later successful
                    ' partner cancels them.
                    Dim TempCross As New List(Of CheckResult)
                    Dim IsCrossCurve As Boolean = False

                    For k As Integer = 0 To beamElements.Count - 1
                        If j = k Then
                            Continue For
                        Else
                            Dim bE2 As Element = beamElements(k)
                            Dim secondcurveElemLevelId As ElementId = Nothing


                            If bE2.GetType Is GetType(Wall) Then
                                secondcurveElemLevelId = bE2.LevelId
                            Else
                                secondcurveElemLevelId = bE2.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM).AsElementId
                            End If


                            '判断是否是与同一条直线上的墙
                            Dim secondCurve As Autodesk.Revit.DB.Curve = DirectCast(bE2.Location, LocationCurve).Curve

                            ' If either end of the first curve is within the converted 3 of the
                            ' second curve, the pair is treated as already joined and the search
                            ' for j stops.
                            If secondCurve.Distance(fristCurve.GetEndPoint(0)) < UnitConversion.MiliMterTransFeet_VB(3) OrElse secondCurve.Distance(fristCurve.GetEndPoint(1)) < UnitConversion.MiliMterTransFeet_VB(3) Then

                                IsCrossCurve = True
                                Exit For
                            End If

                            If TypeOf (secondCurve) IsNot Autodesk.Revit.DB.Line AndAlso TypeOf (fristCurve) IsNot Autodesk.Revit.DB.Arc Then
                                Continue For
                            End If

                            '进行相交
                            Dim curveResult As IntersectionResultArray = Nothing
                            ' The first test uses the curves as modelled, in 3D. Any hit means
                            ' they already cross, so nothing is edited.
                            ComponentFunctionLib.GeometryMath.CurveIntersect(fristCurve, secondCurve, curveResult)
                            If curveResult IsNot Nothing Then
                                If curveResult.Size > 0 Then
                                    IsCrossCurve = True
                                    Exit For
                                End If
                            Else
                                '如果没有相交则转为2D
                                Dim newplane As Plane = RevitVersionClass.NewPlane(XYZ.BasisZ, New XYZ(0, 0, 0))

                                '转成2D
                                Dim firstCurve2d As Autodesk.Revit.DB.Curve = GeometryMath.CurveToPlane(fristCurve, newplane)
                                Dim secondCurve2d As Autodesk.Revit.DB.Curve = GeometryMath.CurveToPlane(secondCurve, newplane)

                                If firstCurve2d Is Nothing OrElse secondCurve2d Is Nothing Then
                                    Continue For
                                End If

                                '延伸距离
                                Dim extendDis As Double = range + UnitConversion.MiliMterTransFeet_VB(50) * 0.13

                                '2.进行延伸
                                Dim newCurve1 As Autodesk.Revit.DB.Curve = GeometryMath.ExtendCurve(firstCurve2d, extendDis, EndType.ENDSIDE)
                                Dim newCurve2 As Autodesk.Revit.DB.Curve = GeometryMath.ExtendCurve(secondCurve2d, extendDis, EndType.ENDSIDE)

                                '根据第一杆件 没有与第二条杆件相交(找到相交点坐标)
                                Dim secondResult As Autodesk.Revit.DB.SetComparisonResult = GeometryMath.CurveIntersect(newCurve1, newCurve2, curveResult)

                                Dim newPoint As Autodesk.Revit.DB.XYZ = Nothing
                                If curveResult Is Nothing Then
                                    ' Collinear members, for example two beams on one axis
                                    ' entering the column from opposite sides, have no single
                                    ' crossing point. The joint is taken as the midpoint of their
                                    ' ends nearest the column centre.
                                    If secondResult = Autodesk.Revit.DB.SetComparisonResult.Equal Then
                                        '求取柱子所在的方向，然后求交
                                        '柱中心点

                                        Dim CenterPoint As XYZ = GeometryGraphy.GetLocationPoint(column)
                                        ' The centre is flattened to Z = 0, to match the plan
                                        ' curves for the distance tests.
                                        CenterPoint = New XYZ(CenterPoint.X, CenterPoint.Y, 0)

                                        Dim FristVector As XYZ = newCurve1.GetEndPoint(1) - newCurve1.GetEndPoint(0)
                                        Dim SecondVector As XYZ = newCurve2.GetEndPoint(1) - newCurve2.GetEndPoint(0)

                                        Dim ColumnVector1 As XYZ = newCurve1.GetEndPoint(1) - CenterPoint
                                        Dim ColumnVector2 As XYZ = newCurve2.GetEndPoint(1) - CenterPoint

                                        Dim pt1, pt2 As XYZ
                                        pt1 = XYZ.Zero
                                        pt2 = XYZ.Zero

                                        pt1 = fristCurve.GetEndPoint(0)
                                        pt2 = secondCurve.GetEndPoint(0)

                                        ' Pairs whose endpoints coincide, when CreateLine returns
                                        ' Nothing for those endpoint combinations, are skipped
                                        ' rather than given a midpoint.
                                        If ComponentFunctionLib.GeometryClass.CreateLine(secondCurve.GetEndPoint(0), fristCurve.GetEndPoint(0)) Is Nothing AndAlso ComponentFunctionLib.GeometryClass.CreateLine(secondCurve.GetEndPoint(0), fristCurve.GetEndPoint(1)) Is Nothing AndAlso ComponentFunctionLib.GeometryClass.CreateLine(secondCurve.GetEndPoint(1), fristCurve.GetEndPoint(0)) Is Nothing OrElse ComponentFunctionLib.GeometryClass.CreateLine(secondCurve.GetEndPoint(1), fristCurve.GetEndPoint(1)) Is Nothing Then
                                            Continue For
                                        End If
                                        Dim fLenStart As Double = 0
                                        Dim fLenEnd As Double = 0
                                        Dim sLenStart As Double = 0
                                        Dim sLenEnd As Double = 0

                                        ' A distance stays 0 when CreateLine returns Nothing,
                                        ' which makes that end count as the nearer one.
                                        If ComponentFunctionLib.GeometryClass.CreateLine(fristCurve.GetEndPoint(0), CenterPoint) IsNot Nothing Then
                                            fLenStart = ComponentFunctionLib.GeometryClass.CreateLine(fristCurve.GetEndPoint(0), CenterPoint).Length
                                        End If
                                        If ComponentFunctionLib.GeometryClass.CreateLine(fristCurve.GetEndPoint(1), CenterPoint) IsNot Nothing Then
                                            fLenEnd = ComponentFunctionLib.GeometryClass.CreateLine(fristCurve.GetEndPoint(1), CenterPoint).Length
                                        End If

                                        If ComponentFunctionLib.GeometryClass.CreateLine(secondCurve.GetEndPoint(0), CenterPoint) IsNot Nothing Then
                                            sLenStart = ComponentFunctionLib.GeometryClass.CreateLine(secondCurve.GetEndPoint(0), CenterPoint).Length
                                        End If
                                        If ComponentFunctionLib.GeometryClass.CreateLine(secondCurve.GetEndPoint(1), CenterPoint) IsNot Nothing Then
                                            sLenEnd = ComponentFunctionLib.GeometryClass.CreateLine(secondCurve.GetEndPoint(1), CenterPoint).Length
                                        End If


                                        ' Each curve's end nearer the centre is chosen. Example:
                                        ' centre (1.5,0), first (0,0)-(1,0) gives (1,0), second
                                        ' (3,0)-(2,0) gives (2,0), and the midpoint is (1.5,0).
                                        If fLenStart > fLenEnd Then
                                            pt1 = fristCurve.GetEndPoint(1)
                                        End If
                                        If sLenStart > sLenEnd Then
                                            pt2 = secondCurve.GetEndPoint(1)
                                        End If

                                        ' The midpoint comes from the original 3D endpoints, so
                                        ' its Z is the average of theirs, not 0.
                                        newPoint = (pt1 + pt2) / 2

                                    ElseIf secondResult = Autodesk.Revit.DB.SetComparisonResult.Disjoint Then
                                        ' Parallel but offset lines cannot meet. The report names
                                        ' bE2 and is kept only if j finds no partner.
                                        Dim crq As CheckResult = New CheckResult
                                        If bE.GetType Is GetType(Wall) Then
                                            crq.FunctionName = "墙在柱内相交"
                                            crq.FailReason = "墙线平行但不在一条直线上"
                                            crq.ElemID = bE2.Id.ToString
                                            crq.ProcessingMode = "同方向梁墙中心线不在一条直线上，不支持执行相交；请手动进行调整。"
                                            TempCross.Add(crq)
                                        Else
                                            crq.FunctionName = "梁在柱内相交"
                                            crq.FailReason = "梁线平行但不在一条直线上"
                                            crq.ElemID = bE2.Id.ToString
                                            crq.ProcessingMode = "同方向梁墙中心线不在一条直线上，不支持执行相交；请手动进行调整。"
                                            TempCross.Add(crq)
                                        End If

                                        Continue For

                                    Else
                                        ' Other comparison outcomes without points give no usable
                                        ' joint, so the next k is tried.
                                        Continue For

                                    End If

                                Else
                                    '获取相交点
                                    newPoint = curveResult.Item(0).XYZPoint

                                End If

                                If newPoint Is Nothing Then
                                    Continue For
                                End If

                                '检查新点是否在柱内
                                '转线
                                Dim columnFcs As List(Of PlanarFace) = GeometryClass.GetDFaceFromInstance(doc, doc.Application, column)
                                If columnFcs.Count = 0 Then
                                    Continue For
                                End If
                                Dim columnFc As PlanarFace = columnFcs(0)
                                Dim columnCurve As Curve = GeometryClass.CreateLine(New XYZ(newPoint.X, newPoint.Y, columnFc.Origin.Z - 10), New XYZ(newPoint.X, newPoint.Y, columnFc.Origin.Z + 10))

                                Dim startResult As SetComparisonResult = columnFc.Intersect(columnCurve)

                                ' A joint outside the column face is not applied. It is reported
                                ' against bE2, subject to the same no-partner rule.
                                If startResult = SetComparisonResult.Disjoint Then
                                    Dim crq As CheckResult = New CheckResult
                                    If bE.GetType Is GetType(Wall) Then
                                        crq.FunctionName = "墙在柱内相交"
                                        crq.FailReason = "相交点在柱外"
                                        crq.ElemID = bE2.Id.ToString
                                        crq.ProcessingMode = "相交梁墙的相交点不在柱内，不执行相交；请结合实际情况手动进行调整模型。"
                                        TempCross.Add(crq)
                                    Else
                                        crq.FunctionName = "梁在柱内相交"
                                        crq.FailReason = "相交点在柱外"
                                        crq.ElemID = bE2.Id.ToString
                                        crq.ProcessingMode = "相交梁墙的相交点不在柱内，不执行相交；请结合实际情况手动进行调整模型。"
                                        TempCross.Add(crq)
                                    End If

                                    Continue For
                                Else


                                    Dim ismoved1 As Boolean = False
                                    Dim ismoved2 As Boolean = False
                                    ' These flags record whether the joint already lies on each
                                    ' plan curve. A curve that already passes through the joint is
                                    ' left unchanged.
                                    ismoved1 = GeometryMath.PtOnCurve_2D(newPoint, firstCurve2d)
                                    ismoved2 = GeometryMath.PtOnCurve_2D(newPoint, secondCurve2d)

                                    ' The plan-space joint is passed through ChangePtOnCurve for
                                    ' each original curve before the new curves are built.
                                    Dim intersectPt As XYZ = GeometryMath.ChangePtOnCurve(newPoint, fristCurve)
                                    Dim intersectSecound As XYZ = GeometryMath.ChangePtOnCurve(newPoint, secondCurve)

                                    Dim newCurve As Autodesk.Revit.DB.Curve = GetNewCurve(intersectPt, fristCurve)
                                    Dim newSecondCurve As Autodesk.Revit.DB.Curve = GetNewCurve(intersectSecound, secondCurve)

                                    '第二根梁墙线在已有的线内
                                    If ismoved1 = False Then
                                        If newCurve IsNot Nothing Then
                                            ' The first member's location curve is replaced in the
                                            ' model, with its nearer end moved to the joint.
                                            DirectCast(bE.Location, LocationCurve).Curve = newCurve
                                            If listbeamCount.Contains(j) Then
                                                listbeamCount.Add(j)
                                            End If
                                        End If
                                    End If

                                    If ismoved2 = False Then
                                        If newSecondCurve IsNot Nothing Then
                                            ' The second member is changed only when the new curve
                                            ' is longer than its current one by more than the
                                            ' converted 8.7/3.3. It can be lengthened but never
                                            ' shortened here.
                                            If newSecondCurve.Length > DirectCast(bE2.Location, LocationCurve).Curve.Length + UnitConversion.MiliMterTransFeet_VB(8.7 / 3.3) Then
                                                DirectCast(bE2.Location, LocationCurve).Curve = newSecondCurve

                                                ' Marking k stops it from later being processed as a
                                                ' first member with its already-adjusted curve.
                                                If Not listbeamCount.Contains(k) Then
                                                    listbeamCount.Add(k)
                                                End If
                                            End If
                                        End If
                                    End If

                                    ' A partner was found and joined, so the remaining k are not
                                    ' tested and j's pending failures are discarded.
                                    IsCrossCurve = True
                                    Exit For
                                End If



                            End If
                        End If
                    Next
                    ' 校验无法进行相交的杆件
                    If Not IsCrossCurve Then
                        ' Only when no k matched are the collected parallel-offset and
                        ' outside-column reports published for this j.
                        crs.AddRange(TempCross)
                    End If
                End If
            Next
        Next
    End Sub

End Class
