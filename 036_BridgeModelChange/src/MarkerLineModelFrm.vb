' Turns a chain of picked CAD import curves into road markings on floors, either as railings along
' the part of the curve over each floor's top face or as face-hosted Parking-category family
' instances placed at a fixed interval. The button click checks the type combo box for the current
' mode, registers this form with the handler and raises event 1, which comes back to ChangeModel.
' ChangeModel picks the curve, collects nearby floors and dispatches on the checked radio button.
' typeDic is filled on Load and read by both draw methods, and modelCurves holds temporary pick
' markers until picking ends. Each model change commits in its own transaction, so elements
' created before a failure stay.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CadLib
Imports FuncIxreVik
Imports GraphicsMathLib
Imports RevitGeometryLib

''' <summary>
''' ChangeModel is the IModelChangeUpdata entry point, and btnPickCurve_Click raises the handler so
''' that this method runs with 1.
''' </summary>
Public Class MarkerLineModelFrm
    Implements IModelChangeUpdata
    ''' <summary>
    ''' Filled once in Load with element types keyed by category: OST_StairsRailing holds railing
    ''' types and OST_Parking holds parking types. Both draw methods look up the type by the name
    ''' shown in their combo box.
    ''' </summary>
    Private typeDic As New Dictionary(Of BuiltInCategory, List(Of Element))
    ''' <summary>
    ''' Set by the radio button handlers and read only by btnPickCurve_Click to decide which combo
    ''' box must have a value.
    ''' </summary>
    Private markerLineType As MarkerLineTypeEnum
    ''' <summary>
    ''' Used as the minimum rotation angle in CreateParkingInstance, and as the lower bound of the
    ''' window in which DrawSolidCurve snaps a start fraction to 0.
    ''' </summary>
    Public Precision As Double = 0.0001
    ''' <summary>
    ''' In DrawSolidCurve's farthest-pair search, two candidate points closer than this are not
    ''' treated as a pair.
    ''' </summary>
    Private Precision2 As Double = 0.00263
    Private uiDoc As UIDocument = Nothing
    ''' <summary>
    ''' Revision-cloud elements drawn as visual feedback for each accepted pick; PickDwgCurve
    ''' deletes them once picking ends.
    ''' </summary>
    Private modelCurves As New List(Of Element)

    ''' <summary>
    ''' Any value other than the integer 1 is ignored. A Nothing curve means picking was cancelled
    ''' or the list was cleared, and then nothing is drawn.
    ''' </summary>
    Public Sub ChangeModel(obj As Object) Implements IModelChangeUpdata.ChangeModel
        If TypeOf obj Is Integer Then
            If CInt(obj) = 1 Then
                Dim c As Curve = PickDwgCurve()
                If c Is Nothing Then Exit Sub
                Dim floorElems As List(Of Element) = GetFloors(c)
                If rbSolidLine.Checked Then
                    DrawSolidCurve(c, floorElems)
                ElseIf rbDashedLine.Checked Then
                    DrawDashedCurve(c, floorElems)
                End If

            End If
        End If

    End Sub
    ''' <summary>
    ''' Places instances at the curve start, then one every distance along the curve, then one extra
    ''' beyond the end. Example: length 10, distance 3 gives pointCount = CType(3.33)+1 = 4. Indices
    ''' 1 to 3 evaluate normalized parameters 0.3, 0.6 and 0.9. Index 4 takes the end branch:
    ''' restDis = 10-9 = 1, moveDis = 2, so the point lies 2 past the end along the end tangent, and
    ''' the loop then exits because 1.2 &gt; 1.
    ''' </summary>
    Private Sub DrawDashedCurve(dwgCurve As Curve, floorElems As List(Of Element))
        Try
            Dim plane = Autodesk.Revit.DB.Plane.CreateByNormalAndOrigin(XYZ.BasisZ, XYZ.Zero)
            Dim datas = typeDic(Autodesk.Revit.DB.BuiltInCategory.OST_Parking)
            Dim familySymbol As FamilySymbol = CType(datas.Find(Function(x) x.Name = cbeDashedLine.Text), FamilySymbol)
            ' NewFamilyInstance needs an active symbol, and activation has to be committed in its
            ' own transaction before placement.
            If Not familySymbol.IsActive Then
                Using tran As New Transaction(doc, "active")
                    tran.Start()
                    familySymbol.Activate()
                    tran.Commit()
                End Using
            End If
            ' The interval box value is divided by FT_MM into document units. Non-numeric text
            ' makes CDbl throw, and the Catch below shows the message.
            Dim distance As Double = CDbl(tbDiatance.Text) / SelectTypeFrm.FT_MM
            '获取曲线的总长度
            Dim totalLength As Double = dwgCurve.ApproximateLength
            ' A curve shorter than one interval places nothing, and Exit Sub skips the success
            ' message.
            If distance > totalLength Then
                Exit Sub
            End If
            '计算需要放置的点的数量
            Dim pointCount As Integer = CType(totalLength / distance, Integer) + 1
            '在曲线上按距离分配点
            For index = 0 To pointCount
                Dim xyz As XYZ = Nothing
                Dim dir As XYZ = Nothing
                Dim line As Line = Nothing
                If index = 0 Then
                    xyz = dwgCurve.GetEndPoint(0)
                    Dim derivatives = dwgCurve.ComputeDerivatives(0, True)
                    dir = derivatives.BasisX.Normalize()
                ElseIf index = pointCount OrElse (distance * index / totalLength) > 1 Then
                    xyz = dwgCurve.GetEndPoint(1)
                    Dim derivatives = dwgCurve.ComputeDerivatives(1, True)
                    dir = derivatives.BasisX.Normalize()
                    Dim restDis As Double = totalLength - distance * (index - 1)
                    Dim moveDis As Double = distance - restDis
                    xyz += dir * moveDis
                Else
                    ' The fraction of total length is used directly as the normalized curve
                    ' parameter.
                    Dim param As Double = distance * index / totalLength
                    xyz = dwgCurve.Evaluate(param, True)
                    Dim derivatives = dwgCurve.ComputeDerivatives(param, True)
                    dir = derivatives.BasisX.Normalize()
                End If
                ' Kept outside the floor loop so that after a floor's faces are tried, a
                ' non-Nothing result means an instance was placed and the remaining floors are
                ' skipped.
                Dim IntersectionResult As IntersectionResult = Nothing
                For Each elem As Element In floorElems
                    Dim lstRef = RevitGeometryClass.GetHostObjectTopFaceReference(elem)
                    If lstRef.Count = 0 Then Continue For
                    For Each ref In lstRef
                        Dim vFace = CType(elem.GetGeometryObjectFromReference(ref), Face)
                        ' Face.Project returns Nothing when the point does not project onto the
                        ' face, so a sample point with no floor under it gets no instance.
                        IntersectionResult = vFace.Project(xyz)
                        If IntersectionResult Is Nothing Then Continue For
                        CreateParkingInstance(xyz, dir, familySymbol, elem, IntersectionResult, ref, vFace, line)
                        Exit For
                    Next
                    If Not IntersectionResult Is Nothing Then
                        Exit For
                    End If
                Next
                ' Stops after the overshoot point so no further indices are evaluated.
                If distance * index / totalLength > 1 Then
                    Exit For
                End If
            Next
        Catch ex As Exception
            ' One failure stops all remaining points, while instances already committed by
            ' CreateParkingInstance remain in the model.
            MessageBox.Show(ex.Message.ToString(), "提示")
            Exit Sub
        End Try
        MessageBox.Show("生成成功", "提示")
    End Sub

    ''' <summary>
    ''' For each candidate floor, this finds where the flattened picked curve crosses the flattened
    ''' edges of the floor's top faces and keeps the two candidates farthest apart. It trims the
    ''' curve between them, replaces the trimmed piece with a line or arc, and creates a railing
    ''' hosted on that floor if the piece's midpoint lies over a top face. At most one railing is
    ''' made per floor.
    ''' </summary>
    Private Sub DrawSolidCurve(dwgCurve As Curve, floorElems As List(Of Element))
        Dim plane = Autodesk.Revit.DB.Plane.CreateByNormalAndOrigin(XYZ.BasisZ, XYZ.Zero)
        Dim datas = typeDic(Autodesk.Revit.DB.BuiltInCategory.OST_StairsRailing)
        Dim railingType As RailingType = CType(datas.Find(Function(x) x.Name = cbeSolidLine.Text), RailingType)
        Try
            For index As Integer = floorElems.Count - 1 To 0 Step -1

                Dim elem = floorElems(index)
                Dim lst = RevitGeometryClass.GetHostObjectTopFace(elem)
                If lst.Count = 0 Then Continue For
                Dim bic = elem.Id.IntegerValue
                '记录带路径栏杆与建筑物面相交的点
                Dim pntList As New List(Of XYZ)
                Dim lstPointParamter As New List(Of PointParameterDataClass)
                Dim maxDis As Double = Double.MinValue
                Dim maxPnt As XYZ = Nothing
                Dim spPnt = dwgCurve.GetEndPoint(0)
                Dim epPnt = dwgCurve.GetEndPoint(1)
                Dim spParam = dwgCurve.GetEndParameter(0)
                Dim epParam = dwgCurve.GetEndParameter(1)
                ' The floor outline and both curve end points are compared in PointDouble
                ' coordinates scaled by FT_MM. If both ends lie inside, only the crossing farthest
                ' from the start point is kept instead of every crossing.
                Dim graph = RevitGeometryClass.GetMaxGraphy(elem)
                Dim spPntEnt = New PointDouble(spPnt.X * SelectTypeFrm.FT_MM, spPnt.Y * SelectTypeFrm.FT_MM)
                Dim epPntEnt = New PointDouble(epPnt.X * SelectTypeFrm.FT_MM, epPnt.Y * SelectTypeFrm.FT_MM)
                Dim bot = False
                If OverlayClass.IsPointInGraphy(graph, spPntEnt) AndAlso OverlayClass.IsPointInGraphy(graph, epPntEnt) Then
                    bot = True
                End If
                '获取所有与板相交的点
                For Each face In lst
                    Dim crvloops = face.GetEdgesAsCurveLoops()
                    For Each crvloop In crvloops
                        For Each crv In crvloop
                            ' Floor edges sit at floor height, while CreateCurve flattened the
                            ' picked curve to Z = 0, so each edge is projected onto the Z = 0
                            ' plane before intersecting.
                            Dim myhost = ProjectOntoPlane(crv, plane)
                            Dim cri As New IntersectionResultArray()
                            dwgCurve.Intersect(myhost, cri)
                            If cri IsNot Nothing Then
                                For index1 As Integer = 0 To cri.Size - 1
                                    Dim result = cri.Item(index1)
                                    Dim pnt = result.XYZPoint
                                    If bot Then
                                        Dim d As Double = pnt.DistanceTo(spPnt)
                                        If d > maxDis Then
                                            maxDis = d
                                            maxPnt = pnt
                                        End If
                                    Else
                                        Dim run = New PointParameterDataClass
                                        run.Xyz = pnt
                                        lstPointParamter.Add(run)
                                    End If

                                Next
                            Else
                                Continue For
                            End If
                        Next
                    Next

                Next
                ' With both ends inside, this is the single crossing used in the bot case.
                If Not maxPnt Is Nothing Then
                    Dim run = New PointParameterDataClass
                    run.Xyz = maxPnt
                    lstPointParamter.Add(run)
                End If
                ' One crossing means one curve end lies inside the floor. The chord between the
                ' ends is adjusted with GeometryOperation.ExtendCurve, and each adjusted end that
                ' falls inside the outline adds the matching original end point. Example: a curve
                ' starting outside and ending inside adds epPnt, giving the segment from the
                ' crossing to the end.
                If lstPointParamter.Count = 1 Then
                    Dim ln As Line = Line.CreateBound(spPnt, epPnt)
                    ln = CType(GeometryOperation.ExtendCurve(ln, -100 / SelectTypeFrm.FT_MM, 2, 0), Line)
                    Dim startPnt = ln.GetEndPoint(0)
                    Dim endPnt = ln.GetEndPoint(1)
                    ' The outline test does not depend on face, so each of these two loops adds at
                    ' most one point.
                    For Each face In lst
                        Dim spEntPnt = New PointDouble(startPnt.X * SelectTypeFrm.FT_MM, startPnt.Y * SelectTypeFrm.FT_MM)
                        If OverlayClass.IsPointInGraphy(graph, spEntPnt) Then
                            Dim run = New PointParameterDataClass
                            run.Xyz = spPnt
                            lstPointParamter.Add(run)
                            Exit For
                        End If
                    Next
                    For Each face In lst
                        Dim epEntPnt = New PointDouble(endPnt.X * SelectTypeFrm.FT_MM, endPnt.Y * SelectTypeFrm.FT_MM)
                        If OverlayClass.IsPointInGraphy(graph, epEntPnt) Then
                            Dim run = New PointParameterDataClass
                            run.Xyz = epPnt
                            lstPointParamter.Add(run)
                            Exit For
                        End If
                    Next

                End If
                ' Compares every pair of candidates and keeps the longest chord. If every pair is
                ' closer than Precision2, no pair is chosen and the floor is skipped.
                If lstPointParamter.Count >= 2 Then
                    Dim max As Double = 0.0
                    Dim allSpPnt As PointParameterDataClass = Nothing
                    Dim allEpPnt As PointParameterDataClass = Nothing
                    For i As Integer = 0 To lstPointParamter.Count - 1
                        Dim data = lstPointParamter(i)
                        Dim pnt = data.Xyz
                        For j As Integer = i + 1 To lstPointParamter.Count - 1
                            Dim dataj = lstPointParamter(j)
                            Dim pntj = dataj.Xyz
                            If pnt.DistanceTo(pntj) < Precision2 Then Continue For
                            Dim ln As Line = Line.CreateBound(pnt, pntj)
                            If ln.Length > max Then
                                max = ln.Length
                                allSpPnt = data
                                allEpPnt = dataj
                            End If
                        Next
                    Next
                    If allSpPnt Is Nothing OrElse allEpPnt Is Nothing Then Continue For

                    ' Projected parameters are divided by the curve's end parameter to get the
                    ' fractions CreateTrimmed expects, with the smaller as the start. Example: end
                    ' parameter 20 and projections at 5 and 15 give 0.25 and 0.75.
                    Dim startProject = dwgCurve.Project(allSpPnt.Xyz)
                    Dim endProject = dwgCurve.Project(allEpPnt.Xyz)
                    Dim totalLength = dwgCurve.GetEndParameter(1)
                    Dim startParam As Double = If(startProject.Parameter < endProject.Parameter, startProject.Parameter / totalLength, endProject.Parameter / totalLength)
                    Dim endParam As Double = If(startProject.Parameter > endProject.Parameter, startProject.Parameter / totalLength, endProject.Parameter / totalLength)
                    ' Fractions just past the ends are snapped so CreateTrimmed's range check does
                    ' not reject them. For example, 1.0004 becomes 1.
                    If startParam > Precision AndAlso startParam < 0.001 Then startParam = 0
                    If endParam > 1 AndAlso endParam < 1.001 Then endParam = 1
                    ' Nothing comes back for out-of-range or empty ranges, so that floor gets no
                    ' railing.
                    Dim newCurve = CreateTrimmed(dwgCurve, startParam, endParam)
                    If newCurve Is Nothing Then Continue For
                    Dim newCurveLoop = New CurveLoop()
                    Dim startVec = newCurve.ComputeDerivatives(0, True).BasisX.Normalize
                    Dim endVec = newCurve.ComputeDerivatives(1, True).BasisX.Normalize
                    Dim newCurveTran As Curve = Nothing
                    ' Tangents at both ends that agree within 0.01 mean a nearly straight piece,
                    ' which becomes a line. Otherwise it becomes an arc through both ends and the
                    ' point at normalized parameter 0.5, so the railing path is always a single
                    ' line or arc.
                    If startVec.IsAlmostEqualTo(endVec, 0.01) Then
                        newCurveTran = Line.CreateBound(newCurve.GetEndPoint(0), newCurve.GetEndPoint(1))
                    Else
                        newCurveTran = Arc.Create(newCurve.GetEndPoint(0), newCurve.GetEndPoint(1), newCurve.Evaluate(0.5, True))
                    End If
                    ' Two crossings can bracket a gap in the floor, such as a notch. The piece is
                    ' kept only if its midpoint projects onto one of the top faces.
                    Dim midPnt = newCurveTran.Evaluate(0.5, True)
                    Dim bot2 As Boolean = False
                    For Each face As Face In lst
                        If face.Project(midPnt) Is Nothing Then
                            Continue For
                        Else
                            bot2 = True
                            Exit For
                        End If
                    Next
                    If bot2 = False Then Continue For
                    newCurveLoop.Append(newCurveTran)
                    ' Runs in its own transaction, so a failure on one floor does not undo
                    ' railings already made on other floors.
                    SetRailingPath(railingType.Id, newCurveLoop, elem)
                End If

            Next
            ' Shown after the loop however many railings were actually created.
            MessageBox.Show("生成成功", "提示")
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString(), "提示")

        End Try
    End Sub
    ''' <summary>
    ''' Repeats point picks on CAD import instances until the pick is cancelled. Each accepted curve
    ''' or polyline is moved into model coordinates, marked with a revision cloud and merged into
    ''' one ordered point chain by AddXYZs. The chain is turned into a flat spline and the markers
    ''' are deleted before returning.
    ''' </summary>
    Private Function PickDwgCurve() As Autodesk.Revit.DB.Curve
        Dim xyzlist As New List(Of XYZ)
        Dim preCurve As Curve = Nothing
        Dim vDoc = PublicModule.commandData.Application.ActiveUIDocument
        Dim selection = vDoc.Selection
        Do
            Dim r As Reference = Nothing
            Try
                ' Cancelling the pick throws; the exception is swallowed so r stays Nothing and
                ' the loop ends.
                r = selection.PickObject(Autodesk.Revit.UI.Selection.ObjectType.PointOnElement, New ImportCadSelectFilter, "拾取CAD")
            Catch ex As Exception
            End Try
            If r Is Nothing Then Exit Do
            Dim cadimportInstance = TryCast(doc.GetElement(r), ImportInstance)
            Dim geometryObj = cadimportInstance.GetGeometryObjectFromReference(r)
            Dim transfrom = cadimportInstance.GetTransform()
            ' Picking anything other than a curve or polyline discards all collected points, so
            ' the final CreateCurve returns Nothing and ChangeModel exits.
            If Not TypeOf geometryObj Is Curve AndAlso TryCast(geometryObj, PolyLine) Is Nothing Then
                xyzlist.Clear()
                Exit Do
            End If
            ' The first accepted pick seeds the point chain without any continuity test.
            If preCurve Is Nothing Then
                If TypeOf geometryObj Is Curve Then
                    Dim curve = CType(geometryObj, Curve).CreateTransformed(transfrom)
                    ' The markers are collected in modelCurves so they can be removed after
                    ' picking.
                    Dim lst = RevitCommonClass.DrawRevisionCloud(curve, Nothing, 500)
                    If Not lst Is Nothing Then modelCurves.AddRange(lst)
                    Dim tessList = curve.Tessellate()
                    preCurve = CreateCurve(tessList)
                    xyzlist = AddXYZs(xyzlist, tessList)
                ElseIf TypeOf geometryObj Is PolyLine Then
                    Dim polyline = TryCast(geometryObj, PolyLine)
                    polyline = polyline.GetTransformed(transfrom)

                    Dim xyzLi = polyline.GetCoordinates
                    preCurve = CreateCurve(xyzLi)
                    Dim lst = RevitCommonClass.DrawRevisionCloud(preCurve, Nothing, 500)
                    If Not lst Is Nothing Then modelCurves.AddRange(lst)
                    xyzlist = AddXYZs(xyzlist, xyzLi)
                End If
            Else

                If TypeOf geometryObj Is Curve Then
                    Dim newCurve = CType(geometryObj, Curve).CreateTransformed(transfrom)
                    ' The running curve is rebuilt from all accepted points before each test. A
                    ' pick is accepted only when Intersect returns Subset or Overlap; any other result shows
                    ' the message and discards that pick.
                    preCurve = CreateCurve(xyzlist)

                    Dim interResultArray = preCurve.Intersect(newCurve)
                    If interResultArray = SetComparisonResult.Subset OrElse interResultArray = SetComparisonResult.Overlap Then
                        Dim lst = RevitCommonClass.DrawRevisionCloud(newCurve, Nothing, 500)
                        If Not lst Is Nothing Then modelCurves.AddRange(lst)
                        Dim newTessList = CType(newCurve, Curve).Tessellate()
                        xyzlist = AddXYZs(xyzlist, newTessList)
                    Else
                        MessageBox.Show("请选择连续的线", "提示")
                    End If
                ElseIf TypeOf geometryObj Is PolyLine Then
                    Dim polyline = TryCast(geometryObj, PolyLine)
                    polyline = polyline.GetTransformed(transfrom)

                    Dim xyzLi = polyline.GetCoordinates
                    Dim newCurve = CreateCurve(xyzLi)
                    preCurve = CreateCurve(xyzlist)
                    Dim interResultArray = preCurve.Intersect(newCurve)
                    If interResultArray = SetComparisonResult.Subset OrElse interResultArray = SetComparisonResult.Overlap Then
                        Dim lst = RevitCommonClass.DrawRevisionCloud(newCurve, Nothing, 500)
                        If Not lst Is Nothing Then modelCurves.AddRange(lst)
                        xyzlist = AddXYZs(xyzlist, xyzLi)
                    Else
                        MessageBox.Show("请选择连续的线", "提示")

                    End If
                End If
            End If


        Loop
        ' CreateCurve flattens the merged points to Z = 0 in place and densifies them before
        ' building the spline.
        preCurve = CreateCurve(xyzlist)
        If modelCurves.Count > 0 Then
            Using tran As New Transaction(doc, "delete modelcurve")
                tran.Start()
                ' Deleting from the end means RemoveAt never shifts indices not yet visited.
                ' Elements that are no longer valid are skipped and stay in the list.
                For index As Integer = modelCurves.Count - 1 To 0 Step -1
                    Dim elem = modelCurves(index)
                    If Not elem.IsValidObject Then Continue For
                    doc.Delete(elem.Id)
                    modelCurves.RemoveAt(index)
                Next

                tran.Commit()
            End Using

        End If

        Return preCurve
    End Function
    ''' <summary>
    ''' Joins a new point chain to the running chain at whichever pair of end points match within
    ''' 0.01, reversing a list in place when needed. Example: running A..B with new C..A gives
    ''' C..A..B. Points already present under RoadCommonClass.IsSameXYZ are filtered out so the
    ''' shared joint is not duplicated. If no ends match, xyzlist comes back unchanged and the new
    ''' points are dropped.
    ''' </summary>
    Private Shared Function AddXYZs(xyzlist As List(Of XYZ), xyzs As List(Of XYZ)) As List(Of XYZ)
        If xyzlist Is Nothing OrElse xyzlist.Count = 0 Then
            Return xyzs
        End If

        If xyzs Is Nothing OrElse xyzs.Count = 0 Then
            Return xyzlist
        End If

        Dim firstXYZ1 = xyzlist.First()
        Dim lastXYZ1 = xyzlist.Last()
        Dim firstXYZ2 = xyzs.First()
        Dim lastXYZ2 = xyzs.Last()

        ' 检查并连接两个列表
        If lastXYZ1.IsAlmostEqualTo(firstXYZ2, 0.01) Then
            xyzlist.AddRange(xyzs.Where(Function(m_xyz) Not xyzlist.Exists(Function(x) RoadCommonClass.IsSameXYZ(x, m_xyz))).ToList)
        ElseIf firstXYZ1.IsAlmostEqualTo(firstXYZ2, 0.01) Then
            ' First points match, so the running chain is reversed: A..B with A..C becomes
            ' B..A..C.
            xyzlist.Reverse()
            xyzlist.AddRange(xyzs.Where(Function(m_xyz) Not xyzlist.Exists(Function(x) RoadCommonClass.IsSameXYZ(x, m_xyz))).ToList)
        ElseIf lastXYZ1.IsAlmostEqualTo(lastXYZ2, 0.01) Then
            xyzs.Reverse()
            xyzlist.AddRange(xyzs.Where(Function(m_xyz) Not xyzlist.Exists(Function(x) RoadCommonClass.IsSameXYZ(x, m_xyz))).ToList)
        ElseIf firstXYZ1.IsAlmostEqualTo(lastXYZ2, 0.01) Then
            xyzs.AddRange(xyzlist.Where(Function(m_xyz) Not xyzs.Exists(Function(x) RoadCommonClass.IsSameXYZ(x, m_xyz))).ToList)
            xyzlist = xyzs
        End If
        Return xyzlist
    End Function
    ''' <summary>
    ''' Sets each point's Z to 0 in the caller's list, then inserts points along any segment of at
    ''' least step, measured after scaling by FT_MM, and builds an open HermiteSpline. Example: a
    ''' 3500 segment gives CInt(3.5) = 4, inserting points at 1000, 2000 and 3000 and jumping index
    ''' by 4 to the next original point. A 2500 segment gives CInt(2.5) = 2, so only one point is
    ''' inserted. An empty list returns Nothing.
    ''' </summary>
    Private Shared Function CreateCurve(xyzlist As List(Of XYZ)) As Curve
        Dim spline As Curve = Nothing
        If xyzlist.Count > 0 Then
            For i As Integer = 0 To xyzlist.Count - 1
                xyzlist(i) = New XYZ(xyzlist(i).X, xyzlist(i).Y, 0)
            Next
            Dim [step] As Double = 1000 '移动的步长

            ' 使用索引而不是直接修改集合
            Dim index = 0

            While index <= xyzlist.Count - 2
                Dim currentPoint = xyzlist(index)
                Dim nextPoint = xyzlist(index + 1)
                Dim distance As Double = currentPoint.DistanceTo(nextPoint) * SelectTypeFrm.FT_MM

                If distance < [step] Then
                    index += 1
                    Continue While
                End If

                Dim segmentsCount As Integer = CInt(distance / [step])
                Dim direction = nextPoint.Subtract(currentPoint).Normalize()

                ' 插入新的中间点
                If segmentsCount > 1 Then
                    For j As Integer = 1 To segmentsCount - 1
                        Dim newPoint As XYZ = currentPoint + direction * j * ([step] / SelectTypeFrm.FT_MM)
                        ' Inserting at index+j and then advancing by segmentsCount keeps index on
                        ' the original next point.
                        xyzlist.Insert(index + j, newPoint)
                    Next
                    index += segmentsCount
                Else
                    index += 1
                End If
            End While
            spline = HermiteSpline.Create(xyzlist, False)
        End If
        Return spline
    End Function
    ''' <summary>
    ''' Samples eleven points evenly spaced in parameter from start to end inclusive and projects
    ''' each onto the plane.
    ''' </summary>
    Public Function ProjectCurveOntoPlane(curve As Curve, plane As Autodesk.Revit.DB.Plane) As List(Of XYZ)
        Dim projectedPoints As New List(Of XYZ)()

        ' 选择一些点来表示曲线
        ' 可以根据需要选择不同数量的点以获得更好的拟合
        Dim numPoints As Integer = 10 ' 选择点的数量
        For i As Integer = 0 To numPoints
            Dim param As Double = curve.GetEndParameter(0) + (curve.GetEndParameter(1) - curve.GetEndParameter(0)) * i / numPoints
            Dim point As XYZ = curve.Evaluate(param, True) ' 获取曲线上的点

            ' 将点投影到平面上
            Dim projectedPoint As XYZ = ProjectPointOntoPlane(point, plane)
            projectedPoints.Add(projectedPoint)
        Next

        ' 返回投影后的点列表
        Return projectedPoints
    End Function

    ''' <summary>
    ''' Two points give a straight Line, and three or more give an open HermiteSpline through all of
    ''' them. Fewer than two throws.
    ''' </summary>
    Public Function CreateCurveFromPoints(points As List(Of XYZ)) As Curve
        If points.Count < 2 Then
            Throw New InvalidOperationException("需要至少两个点来创建曲线。")
        End If

        ' 将点按顺序连接成一条曲线
        Dim lines As New List(Of Line)()

        For i As Integer = 0 To points.Count - 2
            lines.Add(Line.CreateBound(points(i), points(i + 1)))
        Next

        If lines.Count = 1 Then
            Return lines(0)
        End If
        ' 将所有线段合并成一条曲线
        Dim compoundCurve As HermiteSpline
        compoundCurve = HermiteSpline.Create(points, False)

        Return compoundCurve
    End Function
    ''' <summary>
    ''' Lines and arcs keep their type after projection, the arc being rebuilt through the projected
    ''' ends and the projected point at normalized 0.5. Other curves become a spline or line through
    ''' eleven projected samples. DrawSolidCurve uses this to flatten floor edges onto Z = 0.
    ''' </summary>
    Public Function ProjectOntoPlane(curve As Curve, plane As Autodesk.Revit.DB.Plane) As Curve
        ' 获取曲线上的点
        Dim startPoint As XYZ = curve.GetEndPoint(0)
        Dim endPoint As XYZ = curve.GetEndPoint(1)
        Dim middlePoint As XYZ = curve.Evaluate(0.5, True)
        ' 将每个点投影到平面上
        Dim projectedStartPoint As XYZ = ProjectPointOntoPlane(startPoint, plane)
        Dim projectedEndPoint As XYZ = ProjectPointOntoPlane(endPoint, plane)

        ' 创建投影后的曲线
        '实际投影为同一曲线类型
        Dim projectedCurve As Curve = Nothing
        If TypeOf curve Is Line Then
            projectedCurve = Line.CreateBound(projectedStartPoint, projectedEndPoint)
        ElseIf TypeOf curve Is Arc Then
            Dim projectedMiddlePoint = ProjectPointOntoPlane(middlePoint, plane)
            projectedCurve = Arc.Create(projectedStartPoint, projectedEndPoint, projectedMiddlePoint)
        Else
            ' 对曲线采样点进行投影
            Dim projectedPoints As List(Of XYZ) = ProjectCurveOntoPlane(curve, plane)
            ' 使用投影后的点创建新的曲线
            projectedCurve = CreateCurveFromPoints(projectedPoints)
        End If
        Return projectedCurve
    End Function
    ''' <summary>
    ''' Removes the point's signed offset along the plane normal. Example: plane through the origin
    ''' with normal BasisZ and point (3,4,7) gives offset 7 and result (3,4,0).
    ''' </summary>
    Public Function ProjectPointOntoPlane(point As XYZ, plane As Autodesk.Revit.DB.Plane) As XYZ
        ' 计算点到平面的距离
        Dim vectorToPoint As XYZ = point - plane.Origin
        Dim distanceToPlane As Double = vectorToPoint.DotProduct(plane.Normal)

        ' 计算投影点
        Dim projectedPoint As XYZ = point - distanceToPlane * plane.Normal
        Return projectedPoint
    End Function
    ''' <summary>
    ''' 根据指定的起始和结束参数创建修剪后的曲线。
    ''' </summary>
    ''' <param name="curve">原始曲线</param>
    ''' <param name="startParam">起始参数</param>
    ''' <param name="endParam">结束参数</param>
    ''' <returns>修剪后的曲线</returns>
    Public Function CreateTrimmed(curve As Curve, startParam As Double, endParam As Double) As Curve
        ' Maps the 0 to 1 fractions linearly onto the curve's own parameter range and bounds a
        ' clone, leaving the input curve untouched. Example: range 2 to 12 with fractions 0.25 and
        ' 0.75 gives 4.5 to 9.5.
        Dim retCrv As Curve = Nothing
        ' 确保参数在合理范围内
        If curve Is Nothing OrElse
           startParam < 0 OrElse startParam > 1 OrElse
           endParam < 0 OrElse endParam > 1 OrElse
           startParam >= endParam Then
            Return retCrv
        End If

        ' 获取曲线的起始和结束参数
        Dim crvStartParam As Double = curve.GetEndParameter(0)
        Dim crvEndParam As Double = curve.GetEndParameter(1)

        ' 计算新的参数范围
        Dim newStartParam As Double = crvStartParam + (crvEndParam - crvStartParam) * startParam
        Dim newEndParam As Double = crvStartParam + (crvEndParam - crvStartParam) * endParam

        ' 创建并返回修剪后的曲线
        retCrv = curve.Clone()
        retCrv.MakeBound(newStartParam, newEndParam)
        Return retCrv
    End Function

    ''' <summary>
    ''' 获取与曲线相交的所有楼板元素
    ''' </summary>
    ''' <param name="hermiteSpline">输入的曲线（可以是HermiteSpline、Line、Arc等）</param>
    ''' <returns>与曲线相交的所有楼板元素列表</returns>
    Private Function GetFloors(hermiteSpline As Curve) As List(Of Element)
        ' Builds a plan box around the tessellated curve, widened on X and Y by 1000 converted
        ' with FT_MM, with a Z range wide enough to span levels. It returns floors whose bounding
        ' boxes intersect or lie inside that box. This is only a coarse candidate list; the draw
        ' methods do the exact face tests.
        Dim moveRadius As Double = 1000 / SelectTypeFrm.FT_MM

        Dim floors As New List(Of Element)
        '包围盒
        Dim startPoint As XYZ = hermiteSpline.GetEndPoint(0)
        Dim endPoint As XYZ = hermiteSpline.GetEndPoint(1)
        Dim midPoint = hermiteSpline.Evaluate(0.5, True)
        Dim points = hermiteSpline.Tessellate

        Dim maxX As Double = startPoint.X
        Dim minX As Double = startPoint.X
        Dim maxY As Double = startPoint.Y
        Dim minY As Double = startPoint.Y

        For Each point As XYZ In points
            maxX = Math.Max(maxX, point.X)
            minX = Math.Min(minX, point.X)
            maxY = Math.Max(maxY, point.Y)
            minY = Math.Min(minY, point.Y)
        Next
        Dim boundingBox As New BoundingBoxXYZ()
        boundingBox.Max = New XYZ(maxX + moveRadius, maxY + moveRadius, 10000)
        boundingBox.Min = New XYZ(minX - moveRadius, minY - moveRadius, -100000)

        Dim intersectsFilter = New BoundingBoxIntersectsFilter(New Outline(boundingBox.Min, boundingBox.Max))
        Dim isInsideFilter = New BoundingBoxIsInsideFilter(New Outline(boundingBox.Min, boundingBox.Max))
        Dim logicFilter = New LogicalOrFilter(intersectsFilter, isInsideFilter)
        Dim freeForms = (New FilteredElementCollector(doc) _
                            .OfClass(GetType(Floor)) _
                            .OfCategory(BuiltInCategory.OST_Floors) _
                            .WherePasses(logicFilter)).ToList()
        If freeForms IsNot Nothing AndAlso freeForms.Count > 0 Then
            floors.AddRange(freeForms)
        End If

        Return floors
    End Function
    Public Sub SetRailingPath(railingTypeId As ElementId, curveLoop As CurveLoop, host As Element)
        ' The railing is placed on the host floor's level and then hosted to the floor itself.
        Dim myLevel = CType(doc.GetElement(host.LevelId), Level)
        Try
            Dim rel As Railing = Nothing
            Using tran As New Transaction(doc, "更新栏杆路径")
                tran.Start()
                Try
                    rel = Railing.Create(doc, curveLoop, railingTypeId, myLevel.Id)
                    rel.HostId = host.Id
                    tran.Commit()
                Catch ex As Exception
                    ' A creation failure is rolled back without a message, so that floor simply
                    ' gets no railing.
                    tran.RollBack()
                End Try
            End Using

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' The first transaction places a face-based instance on the face reference at the projected
    ''' point. The second transaction rotates the instance about the face normal so its longest edge
    ''' follows direction, then moves it by pointDir. Example: sample point (10,5,0) and face point
    ''' (10.2,5,3) give point (10,5,3) and a move of (-0.2,0,0), so the instance returns to the
    ''' sample's plan position at face height.
    ''' </summary>
    Private Sub CreateParkingInstance(ByVal point As XYZ, ByVal direction As XYZ, ByVal parkingSymbol As FamilySymbol, host As Element,
                                    result As IntersectionResult, bf As Reference, face As Face, directionLine As Line)
        Dim pointOnFace = result.XYZPoint
        Dim uv = result.UVPoint
        Dim level_get = CType(doc.GetElement(host.LevelId), Level)
        point = New XYZ(point.X, point.Y, pointOnFace.Z)
        Dim pointDir As XYZ = point.Subtract(pointOnFace).Normalize() * point.DistanceTo(pointOnFace)
        Dim parkingInstance As FamilyInstance = Nothing
        Try
            Using tran As New Transaction(doc, "create parkingInstance")
                tran.Start()
                parkingInstance = doc.Create.NewFamilyInstance(bf, pointOnFace, New XYZ(0, 0, 0), parkingSymbol)
                tran.Commit()
            End Using
            Using tran As New Transaction(doc, "Rotate Element")
                tran.Start()
                RoadCommonClass.SetFailedHandlerBeforeTransaction(New BrivaLinFailureHandler(), tran)
                If Not parkingInstance Is Nothing Then

                    Dim opt = New Options()
                    opt.ComputeReferences = True
                    opt.IncludeNonVisibleObjects = True

                    Dim curveloopTop As New CurveLoop()
                    Dim geoele = parkingInstance.get_Geometry(opt)
                    ' The longest edge of the placed geometry is taken as the instance's own
                    ' direction, and the cast below assumes that edge is a Line.
                    Dim crv = GetSymbolLineFromGeometryElement(geoele)
                    If crv IsNot Nothing Then
                        Dim instanceDir = CType(crv, Line).Direction.Normalize()
                        Dim flatDir = face.ComputeNormal(uv).Normalize()
                        ' The angle is signed and measured about the face normal, and the rotation
                        ' axis is a line through the location point along that normal.
                        Dim angle As Double = instanceDir.AngleOnPlaneTo(direction, flatDir)
                        Dim instanceLocPnt = CType(parkingInstance.Location, LocationPoint)
                        If Math.Abs(angle) > Precision Then
                            Dim instancePnt = instanceLocPnt.Point
                            Dim newPnt = New XYZ(instancePnt.X, instancePnt.Y, instancePnt.Z) + flatDir * 5
                            ElementTransformUtils.RotateElement(doc, parkingInstance.Id, Line.CreateBound(instancePnt, newPnt), angle)
                        End If
                        ElementTransformUtils.MoveElement(doc, parkingInstance.Id, pointDir)
                    End If
                End If
                tran.Commit()
            End Using
        Catch ex As Exception
            MsgBox(ex.Message.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' At each level, keeps the longest edge of any solid that has faces. For a GeometryInstance,
    ''' the result of searching its instance geometry recursively is taken.
    ''' </summary>
    Public Function GetSymbolLineFromGeometryElement(geoElem As GeometryElement) As Curve
        Dim symbolLine As Curve = Nothing
        Dim len As Double = 0.0

        For Each geObject As GeometryObject In geoElem
            If TypeOf geObject Is GeometryInstance Then
                Dim inst As GeometryInstance = CType(geObject, GeometryInstance)
                symbolLine = GetSymbolLineFromGeometryElement(inst.GetInstanceGeometry())
            ElseIf TypeOf geObject Is Solid Then
                Dim solid As Solid = CType(geObject, Solid)
                If solid.Faces.Size > 0 Then
                    For Each edge As Edge In solid.Edges
                        Dim curve As Curve = edge.AsCurve()
                        If curve.Length > len Then
                            symbolLine = curve
                            len = curve.Length
                        End If
                    Next
                End If
            End If
        Next
        Return symbolLine
    End Function
    Private Sub MarkerLineModelFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Checking the solid radio here fires its CheckedChanged handler when the state changes,
        ' which sets markerLineType.
        uiDoc = PublicModule.commandData.Application.ActiveUIDocument
        rbSolidLine.Checked = True
        typeDic = New Dictionary(Of BuiltInCategory, List(Of Element))
        ' The combo boxes list element names in collector order, and the draw methods find the
        ' type by that displayed name.
        Dim datas = GetFamilySymbol(PublicModule.doc, BuiltInCategory.OST_StairsRailing)
        For Each elem In datas
            cbeSolidLine.Properties.Items.Add(elem.Name)
        Next
        cbeSolidLine.SelectedIndex = 0
        typeDic.Add(BuiltInCategory.OST_StairsRailing, datas)

        datas = GetFamilySymbol(PublicModule.doc, BuiltInCategory.OST_Parking)
        For Each elem In datas
            cbeDashedLine.Properties.Items.Add(elem.Name)
        Next
        cbeDashedLine.SelectedIndex = 0
        typeDic.Add(BuiltInCategory.OST_Parking, datas)
    End Sub
    ''' <summary>
    ''' Holds a candidate end point for a railing segment, collected in DrawSolidCurve.
    ''' </summary>
    Private Class PointParameterDataClass
        Public Xyz As XYZ
        Public Param As Double
    End Class
    ''' <summary>
    ''' Only the combo box for the current markerLineType is checked. The form is then registered
    ''' with the handler, and raising event 1 runs ChangeModel's picking and drawing branch.
    ''' </summary>
    Private Sub btnPickCurve_Click(sender As Object, e As EventArgs) Handles btnPickCurve.Click
        If markerLineType = MarkerLineTypeEnum.DashedLine Then

            If String.IsNullOrEmpty(cbeDashedLine.Text) Then
                MessageBox.Show("未选择要生成的标线类型", "提示")
                Return
            End If
        ElseIf markerLineType = MarkerLineTypeEnum.SolidLine Then

            If String.IsNullOrEmpty(cbeSolidLine.Text) Then
                MessageBox.Show("未选择要生成的标线类型", "提示")
                Return
            End If
        End If
        FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
        FuncIxreVik.PubModule.m_RevitHandler.EventRaise(1)
    End Sub
    ''' <summary>
    ''' Collects ElementType rather than FamilySymbol, so railing types are included as well as
    ''' parking family symbols.
    ''' </summary>
    Private Function GetFamilySymbol(doc As Document, category As BuiltInCategory) As List(Of Element)
        Dim lst = (New FilteredElementCollector(doc) _
                           .OfClass(GetType(ElementType)) _
                           .OfCategory(category)).ToList()
        Return lst
    End Function

    Private Sub rbSolidLine_CheckedChanged(sender As Object, e As EventArgs) Handles rbSolidLine.CheckedChanged
        markerLineType = MarkerLineTypeEnum.SolidLine
    End Sub

    Private Sub rbDashedLine_CheckedChanged(sender As Object, e As EventArgs) Handles rbDashedLine.CheckedChanged
        markerLineType = MarkerLineTypeEnum.DashedLine
    End Sub

    Private Sub tbDiatance_Leave(sender As Object, e As EventArgs) Handles tbDiatance.Leave
        ' When RoadCommonClass.FloatNumberMatch rejects the text, the interval resets to 1000,
        ' which DrawDashedCurve converts with FT_MM.
        If Not RoadCommonClass.FloatNumberMatch(tbDiatance.Text, 999, False, False) Then
            tbDiatance.Text = 1000
        End If

    End Sub
End Class
