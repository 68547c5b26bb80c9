' Drives an interactive floor-tile layout in Revit through an external event. Execute does one of
' three things: it tears down preview views, it prepares a sketch plane (from a picked face or the
' view's level) and posts a line-drawing command, or, when typeIndex is 1, it calls
' CreataFamilyIns. GetAreaBlock is the core pipeline: it reads boundary model curves and converts
' them to 2D graphics blocks in millimetres, picks the smallest closed loop around the user's
' point, gathers column, wall, beam and room outlines as holes, and hands the region and holes to
' a tile cutter. Other helpers convert blocks back into Revit curves and curve loops, build and
' save a blend family, and manage preview views kept in the shared projectDic. The members share
' doc, uiapp, floortile, skech, PlanarFace and z, so skech and floortile must be assigned before
' GetAreaBlock runs, and z is written there before the curve builders read it.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.IO
Imports System.Reflection
Imports CadLib
Imports GraphicsMathLib
Partial Public Class ExternalFloortile
    Implements IExternalEventHandler

    Public uiapp As UIApplication
    Public command As ExternalCommandData
    Public doc As Document
    ''' <summary>
    ''' When True, the next Execute skips drawing entirely and only deletes the preview views and
    ''' element lists recorded in projectDic.
    ''' </summary>
    Public isClose As Boolean = False  '是否为取消命令
    ''' <summary>
    ''' Form whose radio buttons, check boxes, size combo text, angle text and ppSet values are read
    ''' by GetAreaBlock, GetEleOpenGraphy and GetFiterElementBlock; it must be set before those run.
    ''' </summary>
    Public floortile As FloorTile
    ''' <summary>
    ''' Written by CopyActiveView with the view that was active before duplication; ResultPreviewFrm
    ''' switches back to it before deleting or hiding preview elements.
    ''' </summary>
    Private firstView As View
    ''' <summary>
    ''' Besides choosing the face-pick branch in Execute, True makes GetAreaBlock keep only boundary
    ''' lines on the picked plane, and makes GetEleCenterLine and GetNeedRoom drop elements whose
    ''' bounding-box top lies below z.
    ''' </summary>
    Public selectFace As Boolean  '是否选择面
    ''' <summary>
    ''' Consulted only when selectFace is False: True builds a sketch plane from the active view's
    ''' level; False sends Execute down the DrawLinesWithInferencing path instead.
    ''' </summary>
    Public selectPoint As Boolean
    ''' <summary>
    ''' Plane on which DrawModelLine creates curves; its normal also decides whether curves are
    ''' rotated between plane coordinates and XY in GetAreaBlock, DisposeArc and GetObjAndlistCurve.
    ''' </summary>
    Public skech As SketchPlane = Nothing
    ''' <summary>
    ''' Face resolved from ref; used by the plane-coincidence test in GetAreaBlock and as the
    ''' projection target in GetDistance.
    ''' </summary>
    Public PlanarFace As PlanarFace = Nothing
    ''' <summary>
    ''' Cached face reference: once set, Execute reuses it instead of asking the user to pick again.
    ''' </summary>
    Public ref As Reference = Nothing
    ''' <summary>
    ''' GetAreaBlock overwrites this with the boundary height, and every curve rebuilt from 2D
    ''' blocks (DrawModelLine, GetObjAndlistCurve, AccordingLineAreaFiterElement) takes it as its Z.
    ''' </summary>
    Public z As Double = 0  '选择面的标高
    Public isBoole As Boolean = False
    ''' <summary>
    ''' 0 runs the selection branch of Execute and 1 the creation branch; any other value makes the
    ''' non-close branch do nothing.
    ''' </summary>
    Public typeIndex As Integer = 0
    Public eleline As Element = Nothing
    ''' <summary>
    ''' Shared by every instance; each value carries a preview view, the element ids in _DzList and
    ''' _HideList, and a _project flag. It is emptied after each cleanup path.
    ''' </summary>
    Public Shared projectDic As New Dictionary(Of String, ProjectClass)
    Private proindex As Integer = 0
    ''' <summary>
    ''' Receives the bottom faces of the probe extrusion built in AccordingLineAreaFiterElement.
    ''' </summary>
    Private listFace As New List(Of PlanarFace)
    ''' <summary>
    ''' Revit calls this on its API thread when the event is raised; a single Transaction object
    ''' serves whichever branch runs.
    ''' </summary>
    Public Sub Execute(app As Autodesk.Revit.UI.UIApplication) Implements Autodesk.Revit.UI.IExternalEventHandler.Execute
        Dim trans As New Transaction(Me.doc, "po")
        If isClose Then
            Try
                trans.Start("delete else")
                If projectDic.Count > 0 Then
                    ' Ids of every view still in the document, so entries whose preview view is
                    ' already gone are skipped instead of making Delete throw and roll back the
                    ' whole cleanup.
                    Dim elelist = (New FilteredElementCollector(doc).OfClass(GetType(View))).Select(Function(e) e.Id).ToList
                    For Each p In projectDic.Values
                        If elelist.Contains(p._view.Id) Then
                            ' The recorded elements are deleted before their view.
                            doc.Delete(p._DzList)
                            doc.Delete(p._view.Id)
                        End If
                    Next
                    ' Cleared even for entries whose view was already missing; being Shared, this
                    ' empties it for all instances.
                    projectDic.Clear()
                End If
                trans.Commit()
            Catch ex As Exception
                trans.RollBack()
            End Try
        Else
            If typeIndex = 0 Then '当按钮处于选择时
                Me.isBoole = True
                trans.Start()
                Dim rvt1 As RevitCommandId
                If selectFace Then
                    Try
                        ' A face picked on an earlier event is reused, so only the first run
                        ' prompts.
                        If Me.ref Is Nothing Then
                            ' PickObject throws when the user cancels; the Catch then rolls back
                            ' and leaves without posting any command.
                            Me.ref = Me.uiapp.ActiveUIDocument.Selection.PickObject(ObjectType.Face) '请求用户选择面
                        End If
                        Dim selElement As Element = doc.GetElement(ref.ElementId)
                        ' CType throws for a non-planar face, which also lands in the Catch and
                        ' aborts.
                        Me.PlanarFace = CType(selElement.GetGeometryObjectFromReference(ref), PlanarFace)
                        ' The sketch plane is built on the picked face and made the view's sketch
                        ' plane, so the ModelLine command posted below draws on that face.
                        Me.skech = SketchPlane.Create(doc, ref)
                        doc.ActiveView.SketchPlane = Me.skech
                    Catch
                        trans.RollBack()
                        Exit Sub
                    End Try
                Else
                    If selectPoint Then
                        ' Requires the active view to have an associated level; the plane lies at
                        ' that level.
                        Me.skech = SketchPlane.Create(doc, doc.ActiveView.GenLevel.Id)
                    Else
                        ' Neither face nor point mode: this instance is handed to
                        ' AnnotationUpdater and the line-drawing command is posted. Nothing was
                        ' created, so the transaction is rolled back.
                        Dim postevent5 As Autodesk.Revit.UI.RevitCommandId = Autodesk.Revit.UI.RevitCommandId.LookupPostableCommandId(PostableCommand.DrawLinesWithInferencing)
                        Try
                            AnnotationUpdater.ExternalFloortile = Me
                            uiapp.PostCommand(postevent5)
                        Catch ex As Exception
                            MsgBox(ex.Message)
                        End Try
                        trans.RollBack()
                        Exit Sub
                    End If
                End If
                ' The sketch plane must be committed before ModelLine is posted, because the
                ' posted command runs only after this handler returns.
                trans.Commit()
                rvt1 = Autodesk.Revit.UI.RevitCommandId.LookupPostableCommandId(PostableCommand.ModelLine)
                uiapp.PostCommand(rvt1)
            ElseIf typeIndex = 1 Then  '创建的时候
                ' Reset first, so the next raised event falls back to the selection branch even if
                ' CreataFamilyIns throws.
                typeIndex = 0
                CreataFamilyIns()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Draws every segment of every UnionBlock as a straight model curve on skech at height z.
    ''' Block coordinates are millimetres, and dividing by 304.8 gives feet; for example, x = 3048
    ''' becomes 10 ft. An exception stops the remaining segments, and curves already created stay.
    ''' </summary>
    Private Sub DrawModelLine(ListGrablock As List(Of GraphicsBlock))
        ' Makes sure the line category named 边界线 exists, in black, before any curve is drawn.
        MethodPublicClass.CreateLineCategory(doc, "边界线", New Color(0, 0, 0))
        AnnotationUpdater.TestDrawLine = Nothing
        Try
            For Each grab In ListGrablock
                For Each seg As GraphicsBlock In CType(grab, UnionBlock).data
                    Dim pt1 As New PointDouble
                    Dim pt2 As New PointDouble
                    seg.GetBegEndPoint(pt1, pt2)
                    ' Only the end points are used, so an arc segment becomes its chord; the
                    ' height comes from z, not from the block.
                    Dim lin = Line.CreateBound(New XYZ(pt1.X / 304.8, pt1.Y / 304.8, z), New XYZ(pt2.X / 304.8, pt2.Y / 304.8, z))
                    Dim mod1 = doc.Create.NewModelCurve(lin, skech)
                Next
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Raises index until no element is named dzname-index. Each hit recurses and rescans the whole
    ''' list, so list order doesn't matter. With names DZ-0 and DZ-1 and index 0, the first scan
    ''' hits DZ-0 (index 1), the nested scan hits DZ-1 (index 2), and no name matches DZ-2, so index
    ''' ends at 2.
    ''' </summary>
    Private Sub Getindex(ByVal allMats As IList(Of [Element]), ByVal dzname As String, ByRef index As Integer)
        '注意是递归调用 自己调用自己 需注意函数返回的边界
        For Each mat In allMats
            If mat.Name = dzname & "-" & index Then
                index += 1
                Getindex(allMats, dzname, index)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Replaces hideele with the ids of all non-type elements visible in copyView that CanBeHidden
    ''' reports as hideable.
    ''' </summary>
    Private Sub GetHideEleList(dzlist As List(Of ElementId), copyView As View, ByRef hideele As List(Of ElementId))
        Dim eles = New FilteredElementCollector(doc, copyView.Id).WhereElementIsNotElementType _
            .Where(Function(e) e.CanBeHidden(copyView)).Select(Function(el) el.Id).ToList
        hideele = eles
    End Sub
    ''' <summary>
    ''' For each face of the instance parallel to the sketch plane (same or opposite normal), this
    ''' measures the distance from that face's origin to the picked face and keeps the smallest. The
    ''' result stays Double.MaxValue when no face is parallel or every projection fails.
    ''' </summary>
    Private Sub GetDistance(famas As FamilyInstance, getPlane As SketchPlane, ByRef distance As Double)
        Dim facelist = CreateStairsFrm.GetAllFaceList(doc, famas)
        distance = Double.MaxValue
        Dim pplane = getPlane.GetPlane
        For Each face In facelist
            If GridClass.IsSameXYZPt(pplane.Normal, face.FaceNormal) OrElse GridClass.IsSameXYZPt(pplane.Normal, -face.FaceNormal) Then
                ' Face.Project returns Nothing when the point does not project inside the face's
                ' bounds.
                Dim result As IntersectionResult = PlanarFace.Project(face.Origin)
                Dim ds As Double = 0
                If result Is Nothing Then
                    ' Fallback target: the bottom face of a wide slab from GetSolidDownFace,
                    ' enlarged by the origin-to-origin distance so that the point lands inside it.
                    Dim facedown = GetSolidDownFace(doc, Me.PlanarFace, face.Origin.DistanceTo(Me.PlanarFace.Origin))(0)
                    Dim re = facedown.Project(face.Origin)
                    If Not re Is Nothing Then
                        ds = re.Distance
                    End If
                Else
                    ds = result.Distance
                End If  '获取所选面向下的平面
                If ds < distance Then
                    distance = ds
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Converts the segments of a UnionBlock (millimetres) into a CurveArray of straight lines at z
    ''' in feet. It is the inverse of the plane-to-XY rotation in GetAreaBlock: when skech is not
    ''' horizontal, each line is rotated from the XY axes into the plane's XVec/YVec frame.
    ''' </summary>
    Private Function GetObjAndlistCurve(obj As GraphicsBlock) As CurveArray
        Dim curveArr As New CurveArray
        For Each seg As GraphicsBlock In CType(obj, UnionBlock).data
            Dim pt1 As New PointDouble
            Dim pt2 As New PointDouble
            seg.GetBegEndPoint(pt1, pt2)
            Dim lin = Line.CreateBound(New XYZ(pt1.X / 304.8, pt1.Y / 304.8, Me.z), New XYZ(pt2.X / 304.8, pt2.Y / 304.8, Me.z))
            ' A horizontal sketch plane needs no rotation, so the line is appended as built.
            If Not GridClass.IsSameXYZPt(skech.GetPlane().Normal, New XYZ(0, 0, 1)) Then
                Dim trann As CXSolidClass.CxTransform = CXSolidClass.CxTransform.RotateCoordinateSystem(New CXSolidClass.CxXYZ(1, 0, 0), New CXSolidClass.CxXYZ(0, 1, 0), RevitTranCxSolid.TransformCxAndRvt.RvtXYZToCxXYZ(skech.GetPlane().XVec).Normalize, RevitTranCxSolid.TransformCxAndRvt.RvtXYZToCxXYZ(skech.GetPlane().YVec).Normalize)
                Dim xx As CXSolidClass.CxCurve = RevitTranCxSolid.TransformCxAndRvt.RvtCurveToCxCurve(lin).CreateTransformed(trann)
                Dim rvtcurve As Curve = RevitTranCxSolid.TransformCxAndRvt.CxCurveToRvtCurve(xx)
                curveArr.Append(rvtcurve)
            Else
                curveArr.Append(lin)
            End If
        Next
        Return curveArr
    End Function
    ''' <summary>
    ''' Adds one to index for every family whose name contains DZ (case-sensitive), counting on from
    ''' the caller's starting value.
    ''' </summary>
    Private Sub GetDzNum(ByRef index As Integer)
        Dim worksetfilter = New FilteredElementCollector(doc)
        worksetfilter.OfClass(GetType(Family))
        Dim allmats = worksetfilter.ToElements
        For Each mat In allmats
            If mat.Name.Contains("DZ") Then
                index += 1
            End If
        Next
    End Sub


    ''' <summary>
    ''' 获取方块底部所有的面
    ''' </summary>
    Private Function GetBottomFaceFromInstance(Solid As Solid) As List(Of PlanarFace)
        '先获取所有的面
        '分别计算每个面的法向量与（0,0，1）的夹角
        '计算每个面的最小距离 只保留最小的面列表
        Dim listResult As New List(Of PlanarFace)
        ' Keeps candidate faces whose normal at UV(0.5, 0.5) is within 45 degrees of vertical,
        ' whether up or down. A single candidate is returned only if it faces downward; otherwise
        ' every candidate at the lowest evaluated Z is returned. With no candidate the result is
        ' empty.
        Dim listPlan As New List(Of PlanarFace)
        Dim itor As FaceArrayIterator = Solid.Faces.ForwardIterator()
        Dim minZ As Double
        Dim i As Integer
        Dim pFace As PlanarFace
        Dim anglex As Double
        Dim minAngle As Double
        Dim minFace As PlanarFace
        While itor.MoveNext()
            pFace = TryCast(itor.Current, PlanarFace)
            If pFace Is Nothing Then
                Continue While
            End If
            anglex = 0
            ' The angle is folded into 0..π/2, so up and down normals count alike; a normal of
            ' (0,0,-1) gives π, which folds to 0.
            anglex = pFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ)
            If anglex > Math.PI / 2 Then anglex = Math.PI - anglex
            If anglex < Math.PI / 4 Then
                listPlan.Add(pFace)
            End If
        End While
        ' With only one near-horizontal face, it is accepted only if it points downward, within 45
        ' degrees of -Z.
        If listPlan.Count = 1 Then
            minFace = listPlan(0)
            minAngle = 0
            minAngle = minFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo(New XYZ(0, 0, -1))
            If minAngle < Math.PI / 4 Then
                listResult.Add(minFace)
            End If
            Return listResult
        Else
            '相近的Face的选取和最大的Face的选取
            minZ = 999
            ' Keeps a running minimum of Z: a lower face clears the list, and a face level with
            ' the minimum within double_equals tolerance joins it. For a box, the top and bottom
            ' are candidates and only the bottom survives.
            i = 0
            For Each face In listPlan
                Dim curz = face.Evaluate(New UV(0.5, 0.5)).Z
                If i = 0 Then
                    minZ = curz
                    listResult.Add(face)
                    i += 1
                Else
                    If curz < minZ Then
                        minZ = curz
                        listResult.Clear()
                        listResult.Add(face)
                    ElseIf RevitGeometryLib.GeometryGraphy.double_equals(curz, minZ) Then
                        listResult.Add(face)
                    End If
                    i += 1
                End If
            Next
            Return listResult
        End If

    End Function
    ''' <summary>
    ''' 建一个拉伸族
    ''' </summary>
    Public Function CreateBlend(fdoc As Document, CurveA As CurveArray, height As Double, dzName As String, center As XYZ) As String
        ' Builds the bottom and top profiles for NewBlendFamily. vv equals the negated center
        ' vector, so the bottom profile moves until center sits at the origin; center (10,5,0)
        ' gives a shift of (-10,-5,0).
        Dim curveArrayBottom As New CurveArray
        Dim curveArrayTop As New CurveArray
        Dim vv As XYZ = (center - New XYZ(0, 0, 0)).Normalize
        vv = center.DistanceTo(New XYZ(0, 0, 0)) * -1 * vv
        For Each cu As Curve In CurveA
            Dim distance As Double = 0
            Dim tran As Transform = Transform.CreateTranslation(vv)
            Dim bb As Curve = cu.CreateTransformed(tran)
            curveArrayBottom.Append(bb)
        Next
        ' The center is recomputed from the bounding box of the shifted profile.
        center = GetCenterPtForCurveArr(curveArrayBottom)
        ' The top profile is the bottom shifted by a unit vector; when the new center is (0,0,0),
        ' vv normalizes (0,0,1/304.8) to (0,0,1), raising the copy one foot.
        vv = (center - New XYZ(0, 0, 1 / 304.8)).Normalize
        For Each cu As Curve In curveArrayBottom
            Dim tran As Transform = Transform.CreateTranslation(vv)
            Dim bb As Curve = cu.CreateTransformed(tran)
            curveArrayTop.Append(bb)
        Next
        ' An empty outline produces no family and returns an empty path.
        If curveArrayBottom.Size = 0 OrElse curveArrayTop.Size = 0 Then Return ""
        ' height arrives in millimetres and is converted to feet; the project document in the doc
        ' field is passed as the second document.
        Dim rvtfaminstall = NewBlendFamily(fdoc, curveArrayBottom, curveArrayTop, height / 304.8, dzName, doc)
        Return rvtfaminstall
    End Function
    ''' <summary>
    ''' 修改单个族类型的材质
    ''' </summary>
    Private Sub ChangeFamlyType(ByRef type As FamilySymbol, text As String)
        ' Scans every material in the project for an exact name match; if several match, the last
        ' one wins.
        Dim worksetfilter = New FilteredElementCollector(doc)
        Dim allmats = worksetfilter.OfClass(GetType(Material)).ToElements
        Dim ele As ElementId = Nothing
        For Each mats In allmats
            Dim elem = CType(mats, Material)
            If elem.Name = text Then
                ele = elem.Id
            End If
        Next
        ' The type's parameter named 材质 receives the matched material id.
        Dim pa As Parameter = type.LookupParameter("材质")
        pa.Set(ele)
    End Sub
    ''' <summary>
    ''' 获取一个闭合Curve的中心点
    ''' </summary>
    Public Function GetCenterPtForCurveArr(curveArray As CurveArray) As XYZ
        ' Returns the center of the axis-aligned box around all curve end points, not an area
        ' centroid. A square with corners (0,0) and (2,2) gives (1,1,0). The bulge of an arc
        ' beyond its end points is ignored, and an empty array gives the origin.
        Dim x1 As Double = 0
        Dim y1 As Double = 0
        Dim z1 As Double = 0
        Dim x2 As Double = 0
        Dim y2 As Double = 0
        Dim z2 As Double = 0
        Dim i As Integer = 0
        For Each cur As Curve In curveArray
            If i = 0 Then
                x1 = cur.GetEndPoint(0).X
                y1 = cur.GetEndPoint(0).Y
                z1 = cur.GetEndPoint(0).Z
                x2 = cur.GetEndPoint(1).X
                y2 = cur.GetEndPoint(1).Y
                z2 = cur.GetEndPoint(1).Z
            Else
                ' Both end points of each later curve widen the min and max corners.
                x1 = Math.Min(cur.GetEndPoint(0).X, x1)
                y1 = Math.Min(cur.GetEndPoint(0).Y, y1)
                z1 = Math.Min(cur.GetEndPoint(0).Z, z1)
                x1 = Math.Min(cur.GetEndPoint(1).X, x1)
                y1 = Math.Min(cur.GetEndPoint(1).Y, y1)
                z1 = Math.Min(cur.GetEndPoint(1).Z, z1)
                x2 = Math.Max(cur.GetEndPoint(0).X, x2)
                y2 = Math.Max(cur.GetEndPoint(0).Y, y2)
                z2 = Math.Max(cur.GetEndPoint(0).Z, z2)
                x2 = Math.Max(cur.GetEndPoint(1).X, x2)
                y2 = Math.Max(cur.GetEndPoint(1).Y, y2)
                z2 = Math.Max(cur.GetEndPoint(1).Z, z2)
            End If
            i += 1
        Next
        Dim ptCenter As New XYZ((x1 + x2) / 2, (y1 + y2) / 2, (z1 + z2) / 2)
        Return ptCenter
    End Function
    ''' <summary>
    ''' Finds the closed boundary around point1 and cuts it into tiles. closeArea receives the
    ''' region and listGrablock the tile blocks. ts is started and committed twice, so it must
    ''' arrive not started. If no loop contains the point, the method returns early and leaves the
    ''' outputs untouched.
    ''' </summary>
    Public Sub GetAreaBlock(ByRef closeArea As GraphicsBlock, ByRef listGrablock As List(Of GraphicsBlock), ByRef openBlock As List(Of GraphicsBlock), point1 As XYZ, point2 As XYZ, ts As Transaction)
        Dim textlx As String = ""
        Dim selectPt As CXSolidClass.CxXYZ = Nothing
        Dim closeNeedBlock As Element = Nothing
        ' The laying pattern comes from the radio buttons; with none checked, the pattern text
        ' stays empty.
        If floortile.Radiolx.Checked Then
            textlx = "连续"
        ElseIf floortile.Radiocw.Checked Then
            textlx = "错位"
        ElseIf floortile.Radiorz.Checked Then
            textlx = "人字"
        End If
        Dim offset As Double = 0
        ' Only a positive ppSet offset, in millimetres, is applied; zero or negative leaves the
        ' points where they are.
        If floortile.ppSet.offset > 0 Then
            offset = floortile.ppSet.offset / 304.8
        End If
        point1 = New XYZ(point1.X, point1.Y, point1.Z + offset)
        point2 = New XYZ(point2.X, point2.Y, point2.Z + offset)
        ' The boundary height is the view level's elevation plus the offset, or point1's
        ' already-offset Z in a view without a level.
        If doc.ActiveView.GenLevel Is Nothing Then  '获取边界线的高度
            z = point1.Z
        Else
            z = doc.ActiveView.GenLevel.Elevation + offset
        End If
        '需要旋转一个角度
        Dim tran As Transform = Transform.CreateRotationAtPoint(-XYZ.BasisZ, Math.PI / 180 * CDbl(floortile.TxtBox_Angle.Text), point1)
        ' point2 turns about point1 around -Z by the angle in degrees, clockwise seen from above:
        ' 90 degrees takes (1,0,0) about the origin to (0,-1,0). CDbl throws on non-numeric text.
        point2 = tran.OfPoint(point2)
        ' All curve elements in the document are read, not only those in the view.
        Dim listLine = (New FilteredElementCollector(doc).OfClass(GetType(CurveElement))).ToElements().ToList()
        '先将要切割的闭合线找出来
        Dim listSelectGraB As New List(Of GraphicsBlock)
        Dim dicCtgory As New Dictionary(Of String, List(Of [Element]))
        '切割图形数
        Dim listCutGraph As New List(Of CXSolidClass.CxCurve)
        For Each line In listLine
            ' Only model curves whose line style is exactly CX-边界线 take part.
            If TypeOf line IsNot ModelCurve Then
                Continue For
            End If
            Dim modelLine As ModelCurve = CType(line, ModelCurve)
            If modelLine.LineStyle.Name <> "CX-边界线" Then
                Continue For
            End If
            If selectFace Then
                Dim skectplan As Plane = CType(line, ModelCurve).SketchPlane.GetPlane()
                ' In face mode, a line is skipped unless it lies on the current sketch plane or its
                ' sketch plane coincides with the picked face. Coincidence means normal, X axis, Y
                ' axis and origin all lie within 0.01 ft.
                If modelLine.SketchPlane.Id.IntegerValue <> Me.skech.Id.IntegerValue AndAlso Not
                    (skectplan.Normal.DistanceTo(PlanarFace.FaceNormal) < 0.01 AndAlso
                    skectplan.XVec.DistanceTo(PlanarFace.XVector) < 0.01 AndAlso
                    skectplan.YVec.DistanceTo(PlanarFace.YVector) < 0.01 AndAlso
                    skectplan.Origin.DistanceTo(PlanarFace.Origin) < 0.01) Then
                    Continue For
                End If
            End If  '如果是不同平面的要进行筛选
            ' An unbound arc is a full circle; DisposeArc converts it and sets selectPt, and bound
            ' arcs fall through to the normal conversion.
            If TypeOf (modelLine.GeometryCurve) Is Arc Then
                If Not CType(modelLine.GeometryCurve, Arc).IsBound Then
                    listSelectGraB.AddRange(DisposeArc(modelLine, selectPt, point1))
                    Continue For
                End If
            ElseIf TypeOf (modelLine.GeometryCurve) Is Ellipse Then
                ' Ellipses are never used as boundaries.
                Continue For
            End If
            ' On a tilted sketch plane, each curve is rotated from its own plane's X/Y axes onto
            ' world X/Y so the 2D tools can work in plane coordinates. point1 goes through the
            ' same rotation to give selectPt.
            If Not GridClass.IsSameXYZPt(Me.skech.GetPlane().Normal, New XYZ(0, 0, 1)) Then
                Dim trann As CXSolidClass.CxTransform = CXSolidClass.CxTransform.RotateCoordinateSystem(RevitTranCxSolid.TransformCxAndRvt.RvtXYZToCxXYZ(modelLine.SketchPlane.GetPlane().XVec).Normalize, RevitTranCxSolid.TransformCxAndRvt.RvtXYZToCxXYZ(modelLine.SketchPlane.GetPlane().YVec).Normalize, RevitTranCxSolid.TransformCxAndRvt.RvtXYZToCxXYZ(New XYZ(1, 0, 0)).Normalize, RevitTranCxSolid.TransformCxAndRvt.RvtXYZToCxXYZ(New XYZ(0, 1, 0)).Normalize)
                Dim xx As CXSolidClass.CxCurve = RevitTranCxSolid.TransformCxAndRvt.RvtCurveToCxCurve(modelLine.GeometryCurve).CreateTransformed(trann)
                Dim xxxxpt As CXSolidClass.CxXYZ = RevitTranCxSolid.TransformCxAndRvt.RvtXYZToCxXYZ(point1)
                selectPt = trann.TransformPt(xxxxpt)
                Dim rvtcurve As Curve = RevitTranCxSolid.TransformCxAndRvt.CxCurveToRvtCurve(xx)
                Dim blockline = RevitTranCxSolid.TransformCx2DAndRvt.RvtCurveToGraphicsBlock(rvtcurve)
                ' The element id is stamped into all three codes so the block can be traced back
                ' to its model curve.
                blockline.ObjCode = line.Id.IntegerValue
                blockline.PatternCode = line.Id.IntegerValue
                blockline.PenCode = line.Id.IntegerValue
                listSelectGraB.Add(blockline)
            Else
                ' Horizontal case: point1 is used directly and the curve is converted without
                ' rotation or id stamping.
                selectPt = RevitTranCxSolid.TransformCxAndRvt.RvtXYZToCxXYZ(point1)
                listSelectGraB.Add(MethodPublicClass.GetLineOrArc_Curev(modelLine.GeometryCurve, Nothing))
            End If
        Next
        Dim listcloseGraBlock As New List(Of GraphicsBlock)
        ' Size text is split on *; for 600*300, text(0) is 600 and text(1) is 300. Text without *
        ' leaves no text(1) and fails later at the cut call.
        Dim text As String() = floortile.ComBox_Size.Text.Split("*"c)
        ' With no boundary processed, the unrotated point1 is used.
        If selectPt Is Nothing Then
            selectPt = RevitTranCxSolid.TransformCxAndRvt.RvtXYZToCxXYZ(point1)
        End If
        Dim needBlock As GraphicsBlock = Nothing
        Dim listfilterele As New List(Of GraphicsBlock)
        '这个listfilterele 后面会用到 要过滤
        GetFiterElementBlock(doc, listSelectGraB)
        ' Every closed loop formed by the combined segments is collected as a UnionBlock.
        GetAllCloseBlock(listcloseGraBlock, listSelectGraB.ToArray)
        Dim listself As New List(Of ElementId)
        ts.Start()
        ' The smallest loop containing selectPt becomes needBlock and is removed from
        ' listcloseGraBlock.
        GetCloseBlock(needBlock, listcloseGraBlock, selectPt)
        ' Elements meeting a short extrusion of the region are bucketed as columns, beams, walls
        ' and rooms.
        Dim dicself As Dictionary(Of String, List(Of [Element])) = AccordingLineAreaFiterElement(needBlock, z)
        ts.Commit()
        ' Fills listfilterele with holes according to the check boxes. listself is still empty
        ' here, so no wall or beam is excluded, and loops built from wall and beam centre lines
        ' are appended to listcloseGraBlock.
        GetEleOpenGraphy(dicself, openBlock, listfilterele, listself, listcloseGraBlock, needBlock)
        ' Runs after GetEleOpenGraphy, so loops it appended to listcloseGraBlock are also checked
        ' for containment.
        GetLineHole(needBlock, listcloseGraBlock, listfilterele)
        If needBlock Is Nothing Then Exit Sub
        closeArea = needBlock
        Dim texts As String() = floortile.ComBox_Size.Text.Split("*"c)  '只为了切割
        '这里可能由于获取的Arc面积太大，导致切出的panel过小
        needBlock = GraphicsMathLib.LayerObjectClass.GetCutArcArea(needBlock, 50)
        Dim listhole As New List(Of GraphicsBlock)
        ts.Start()
        ' Holes are filtered and converted inside a second start/commit of ts.
        For Each hole In listfilterele
            '可能 GraphicsBlock 不是一个类似实心体
            If hole.CalcArea() <= needBlock.CalcArea() Then
                listhole.Add(GraphicsMathLib.LayerObjectClass.GetCutArcArea(hole, 50))
            End If
        Next
        ts.Commit()
        ' Points go back from feet to millimetres. The size parts go in reversed order, then the
        ' pattern and the ppSet values. The last argument is ppSet.cd divided by the first size
        ' part: cd 150 with 600*300 gives 0.25. The keys of the returned dictionary are the tiles.
        listGrablock = CADIntoLibIxreVik.LaneCut.CutFloorTile(needBlock, listhole, New PointDouble(point1.X * 304.8, point1.Y * 304.8), New PointDouble(point2.X * 304.8, point2.Y * 304.8),
                                                     CDbl(text(1)), CDbl(text(0)), textlx, floortile.ppSet.stand,
                                                     floortile.ppSet.vert, floortile.ppSet.width, floortile.ppSet.cd / CDbl(texts(0))).Keys.ToList
    End Sub

    ''' <summary>
    ''' Adds to holeGra each loop strictly smaller than the region that lies wholly inside it. Does
    ''' nothing when there is no region.
    ''' </summary>
    Private Sub GetLineHole(needBlock As GraphicsBlock, resList As List(Of GraphicsBlock), ByRef holeGra As List(Of GraphicsBlock))
        If needBlock Is Nothing Then Exit Sub
        For Each block In resList
            ' Equal or larger loops are skipped, so the region itself or a duplicate of it never
            ' becomes a hole.
            If block.CalcArea() >= needBlock.CalcArea() Then
                Continue For
            End If
            If GraphicsMathLib.LayerObjectClass.IsFullContain(needBlock, block) Then
                holeGra.Add(block)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Converts a full-circle model curve into graphics blocks. On a tilted sketch plane the curve
    ''' may become several pieces, each rotated from its plane's axes onto X/Y the same way
    ''' GetAreaBlock rotates lines, and selectPt takes the rotated point1. On failure, whatever was
    ''' converted so far is returned.
    ''' </summary>
    Private Function DisposeArc(geometryCurve As ModelCurve, ByRef selectPt As CXSolidClass.CxXYZ, point1 As XYZ) As List(Of GraphicsBlock)
        Dim listArcGraphy As New List(Of GraphicsBlock)
        Try
            If Not GridClass.IsSameXYZPt(Me.skech.GetPlane().Normal, New XYZ(0, 0, 1)) Then
                Dim blockcurve = RevitTranCxSolid.TransformCxAndRvt.RvtCurveToCxCurves(geometryCurve.GeometryCurve)
                For Each geo In blockcurve
                    Dim trann As CXSolidClass.CxTransform = CXSolidClass.CxTransform.RotateCoordinateSystem(RevitTranCxSolid.TransformCxAndRvt.RvtXYZToCxXYZ(geometryCurve.SketchPlane.GetPlane().XVec).Normalize, RevitTranCxSolid.TransformCxAndRvt.RvtXYZToCxXYZ(geometryCurve.SketchPlane.GetPlane().YVec).Normalize, RevitTranCxSolid.TransformCxAndRvt.RvtXYZToCxXYZ(New XYZ(1, 0, 0)).Normalize, RevitTranCxSolid.TransformCxAndRvt.RvtXYZToCxXYZ(New XYZ(0, 1, 0)).Normalize)
                    Dim xx As CXSolidClass.CxCurve = geo.CreateTransformed(trann)
                    Dim xxxxpt As CXSolidClass.CxXYZ = RevitTranCxSolid.TransformCxAndRvt.RvtXYZToCxXYZ(point1)
                    selectPt = trann.TransformPt(xxxxpt)
                    Dim rvtcurve As Curve = RevitTranCxSolid.TransformCxAndRvt.CxCurveToRvtCurve(xx)
                    listArcGraphy.Add(MethodPublicClass.GetLineOrArc_Curev(rvtcurve, Nothing))
                Next
            Else
                ' Horizontal plane: point1 is used unrotated and GetLineOrArc_Curev fills the list
                ' directly.
                selectPt = RevitTranCxSolid.TransformCxAndRvt.RvtXYZToCxXYZ(point1)
                MethodPublicClass.GetLineOrArc_Curev(geometryCurve.GeometryCurve, listArcGraphy)
            End If
        Catch
        End Try
        Return listArcGraphy
    End Function

    ''' <summary>
    ''' Loads the blocks into GraphicsBlockDataClass, lets CloseClassNew find every closed loop, and
    ''' appends each loop to resList as a UnionBlock. Existing entries are kept, and if no loop is
    ''' found, resList is unchanged.
    ''' </summary>
    Private Sub GetAllCloseBlock(ByRef resList As List(Of GraphicsBlock), toArray As GraphicsBlock())
        Dim blockdatacalss As GraphicsMathLib.GraphicsBlockDataClass = New GraphicsMathLib.GraphicsBlockDataClass
        blockdatacalss.DrawObj(toArray)
        Dim closeclass As GraphicsMathLib.CloseClassNew = New GraphicsMathLib.CloseClassNew
        Dim listclose() As Collection = Nothing
        closeclass.SetData(blockdatacalss.Tkeylist, blockdatacalss.BlockInfoDic)
        closeclass.GetAllClose(listclose)
        If (listclose IsNot Nothing) Then
            For i As Integer = 0 To listclose.Length - 1
                Dim unionBlk As UnionBlock = Nothing
                closeclass.UnionPsToUnion(listclose(i), unionBlk)
                resList.Add(unionBlk)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Matches each edge of needBlock to the first centre line lying on it, records the edge with
    ''' an offset of minus half the element's width, and rebuilds needBlock from those edges and
    ''' offsets. Matched element ids are added to eleself when given.
    ''' </summary>
    Private Sub ShrinkBlock(centerLineList As List(Of GraphicsBlock), ByRef needBlock As GraphicsBlock, Optional eleself As List(Of ElementId) = Nothing)
        Dim needbl As Double = 0
        If needBlock Is Nothing Then Exit Sub
        Dim moveValue As Double() = Nothing
        Dim graphicsides As GraphicsBlock() = Nothing
        For Each block As GraphicsBlock In CType(needBlock, UnionBlock).data
            Dim point1 As PointDouble = New PointDouble()
            Dim point2 As PointDouble = New PointDouble()
            block.GetBegEndPoint(point1, point2)
            For Each centerline In centerLineList
                Dim center1 As PointDouble = New PointDouble()
                Dim center2 As PointDouble = New PointDouble()
                centerline.GetBegEndPoint(center1, center2)
                ' An arc edge matches only an arc centre line with radius within 1 and center
                ' within 1 of its own. A straight edge is tested with IsLineAtLine against any
                ' centre line.
                If TypeOf block Is ArcBlock Then
                    If TypeOf centerline IsNot ArcBlock Then
                        Continue For
                    End If
                    Dim radius = GraphicsMathLib.ComponentMath.GetRadiusByMbr(block.DblMbr)
                    Dim center = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(block.DblMbr)
                    Dim arcblock As ArcBlock = CType(block, ArcBlock)
                    Dim radius_1 = GraphicsMathLib.ComponentMath.GetRadiusByMbr(centerline.DblMbr)
                    Dim center_1 = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(centerline.DblMbr)
                    Dim arcblock_1 As ArcBlock = CType(centerline, ArcBlock)
                    If Math.Abs(radius - radius_1) < 1 Then
                        If RebarChange.CADComponentMath.IsSamePoint(center, center_1, 1) Then
                            ' The centre line's ObjCode holds the element id it was built from.
                            Dim ele = doc.GetElement(New ElementId(centerline.ObjCode))
                            If eleself IsNot Nothing Then
                                eleself.Add(ele.Id)
                            End If
                            GetMoveValue(ele, doc, graphicsides, moveValue, block) '计算移动的值
                            Exit For
                        End If
                    End If
                Else
                    If GraphicsMathLib.ComponentMath.IsLineAtLine(point1, point2, center1, center2) Then
                        Dim ele = doc.GetElement(New ElementId(centerline.ObjCode))
                        If eleself IsNot Nothing Then
                            eleself.Add(ele.Id)
                        End If
                        GetMoveValue(ele, doc, graphicsides, moveValue, block) '计算移动的值
                        Exit For
                    End If
                End If
            Next
        Next
        '这样线的数量变了 BoardGraph.GetGraphAfterMove 这个方法是只针对多边形进入可以考虑 
        needBlock = RebarEngine.BoardGraph.GetGraphAfterMove(graphicsides, moveValue)
    End Sub
    ''' <summary>
    ''' Appends poly and its offset to two parallel arrays, each grown by one, so entry i of
    ''' graphicsides pairs with entry i of moveValue. An edge already present is skipped, so each
    ''' edge gets one offset.
    ''' </summary>
    Private Sub GetMoveValue(ele As Element, doc As Document, ByRef graphicsides As GraphicsBlock(), ByRef moveValue As Double(), poly As GraphicsBlock)
        Dim width As Double = 0
        If graphicsides IsNot Nothing Then
            If graphicsides.Contains(poly) Then
                Exit Sub
            End If
        End If
        If ele.Category Is Nothing Then
            width = 0
        Else
            ' This category id is the one bucketed as beam in AccordingLineAreaFiterElement, and
            ' the next is the one bucketed as wall. Any other category, or none, gives width 0.
            If ele.Category.Id.ToString = "-2001320" Then
                ElevationLib.MemoryProperDataClass.GetGriderHeight(doc, ele, 0, width)
            ElseIf ele.Category.Id.ToString = "-2000011" Then
                width = ElevationLib.MemoryProperDataClass.GetWallPlyByType(doc, ele)
            End If
        End If

        If graphicsides Is Nothing Then
            ReDim graphicsides(0)
        Else
            ReDim Preserve graphicsides(graphicsides.Length)
        End If
        graphicsides(graphicsides.Length - 1) = poly

        If moveValue Is Nothing Then
            ReDim moveValue(0)
        Else
            ReDim Preserve moveValue(moveValue.Length)
        End If
        ' Half the width is taken inward, so a 200 wide wall gives -100.
        moveValue(moveValue.Length - 1) = -(width / 2) '这里要计算出移动的值
    End Sub
    ''' <summary>
    ''' Among loops containing selectPt in XY, this picks the one with the smallest area; the first
    ''' loop wins a tie. needBlock is left untouched if no loop contains the point.
    ''' </summary>
    Private Sub GetCloseBlock(ByRef needBlock As GraphicsBlock, resList As List(Of GraphicsBlock), selectPt As CXSolidClass.CxXYZ)
        Dim minArea As Double = Double.MaxValue
        Dim mincloseBlock As GraphicsBlock = Nothing
        For Each block In resList
            If OverlayClass.IsPointInGraphy(block, New PointDouble(selectPt.X, selectPt.Y)) Then
                If block.CalcArea() < minArea Then
                    minArea = block.CalcArea
                    needBlock = block
                    mincloseBlock = block
                End If
            End If
        Next
        ' Removing a Nothing reference when nothing matched simply leaves the list unchanged.
        resList.Remove(mincloseBlock)  '把Close删掉 否则就有一个包含关系
    End Sub
    ''' <summary>
    ''' Rebuilds the blend in a family document from the two profiles and saves it as DZ plus the
    ''' suffix in the RFA folder beside the assembly. It returns that path even when saving fails.
    ''' </summary>
    Private Shared Function NewBlendFamily(fdoc As Document, curveArrayBottom As CurveArray, curveArrayTop As CurveArray, height As Double, Suffix As String, rvtdoc As Document) As String
        Dim familyManager As FamilyManager = fdoc.FamilyManager
        Dim Materialid As ElementId = Nothing
        Dim worksetfilter = New FilteredElementCollector(fdoc)
        Dim allmats = worksetfilter.OfClass(GetType(Material)).ToElements
        ' The material CX土方 is looked up by exact name in the family document; the last match
        ' wins.
        For Each mats In allmats
            Dim elem = CType(mats, Material)
            If elem.Name = "CX土方" Then
                Materialid = elem.Id
            End If
        Next
        Dim ts As New Transaction(fdoc, "newBlend")
        Try
            ' Every existing Blend in the family document is deleted first, so each call leaves a
            ' single blend.
            ts.Start("delBlend")
            Dim list = (New FilteredElementCollector(fdoc).OfClass(GetType(Blend)).ToElementIds).ToList
            fdoc.Delete(list)
            ts.Commit()
        Catch ex As Exception
            ts.RollBack()
        End Try
        Dim ts2 = New Transaction(rvtdoc, "newBlend")
        Dim blendEle As Blend = Nothing
        Try
            ' The same transaction object is started again for creation, while ts2 is opened on
            ' the project document at the same time.
            ts.Start("newBlend")  '族文档事务

            ts2.Start() '项目文档事务

            ' Profiles are sketched on the XY plane at the origin, which is why CreateBlend moved
            ' them there.
            Dim plane1 As Plane = RevitLibIxreVik.RevitVersionClass.NewPlane(XYZ.BasisZ, XYZ.Zero)
            Dim sketch As SketchPlane = SketchPlane.Create(fdoc, plane1)
            Try
                blendEle = fdoc.FamilyCreate.NewBlend(True, curveArrayTop, curveArrayBottom, sketch)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            Dim param = blendEle.Parameter(BuiltInParameter.MATERIAL_ID_PARAM)
            param.Set(Materialid)
            ' Linking the blend's material to the family parameter 材质 lets each family type set it
            ' through that parameter.
            fdoc.FamilyManager.AssociateElementParameterToFamilyParameter(param, familyManager.Parameter("材质"))
            Dim paraA = blendEle.Parameter(BuiltInParameter.GEOM_EXTRUSION_START_PARAM)   '开始
            ' The parameter named by GEOM_EXTRUSION_START_PARAM receives height, already in feet.
            paraA.Set(height)
            ts.Commit()
            ts2.Commit()
        Catch ex As Exception
            MsgBox(ex.Message)
            ts.RollBack()
            ts2.RollBack()
        End Try
        ' File names cannot contain *, so 600*300 becomes 600x300 and the file becomes
        ' DZ600x300.rfa.
        Suffix = Suffix.Replace("*", "x")
        Dim blendtypename As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) & "\RFA\" & "DZ" & Suffix & ".rfa"
        Try
            ' A file already there is deleted first, and the save also allows overwriting.
            If IO.File.Exists(blendtypename) Then
                IO.File.Delete(blendtypename)
            End If
            Dim ssave = New SaveAsOptions
            ssave.OverwriteExistingFile = True
            fdoc.SaveAs(blendtypename, ssave)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return blendtypename
    End Function

    ''' <summary>
    ''' Adds hole outlines to holeGra for each element kind whose check box is ticked. Any exception
    ''' ends the remaining kinds, and holes already added stay.
    ''' </summary>
    Private Sub GetEleOpenGraphy(dic As Dictionary(Of String, List(Of [Element])), ByRef openBlock As List(Of GraphicsBlock), ByRef holeGra As List(Of GraphicsBlock), elel As List(Of ElementId), Optional resList As List(Of GraphicsBlock) = Nothing, Optional needblock As GraphicsBlock = Nothing)
        Dim listTry As New List(Of [Element])
        Try
            ' Each column outline from GetGraphy goes in as a hole.
            If floortile.BoxCol.Checked Then
                If dic.ContainsKey("柱") Then
                    For Each ele In dic("柱")
                        Dim grab As GraphicsBlock = Nothing
                        Graphics2DLib.Graphics2D.GetGraphy(doc, uiapp.Application, ele, grab)
                        holeGra.Add(grab)
                    Next
                End If
            End If
            If floortile.BoxWall.Checked Then
                Dim listgrapblock As New List(Of GraphicsBlock)
                Dim openGrablock As New List(Of GraphicsBlock)
                If dic.ContainsKey("墙") Then
                    Dim walllist As New List(Of ElementId)
                    Dim allwall As New List(Of [Element])
                    Dim wallIds = dic("墙").Select(Function(e) e.Id).ToList
                    ' Walls whose ids are in elel are left out.
                    allwall = wallIds.Except(elel).Select(Function(e) doc.GetElement(e)).ToList '过滤处非线条上的墙
                    Dim listcenterlinee As New List(Of GraphicsBlock)
                    '墙中心线
                    GetEleCenterLine(allwall, New List(Of [Element]), New List(Of [Element]), uiapp.Application, listcenterlinee)
                    ' Loops from wall centre lines are appended to resList, and then every
                    ' non-null entry of resList becomes a hole, including the loops it already
                    ' held.
                    GetAllCloseBlock(resList, listcenterlinee.ToArray)
                    For Each reg In resList
                        If reg IsNot Nothing Then
                            holeGra.Add(reg)
                        End If
                    Next
                    ' Each wall outline also becomes a hole; a polyline outline is first turned
                    ' into an area block by ConstructGraphy1.
                    For Each ele In allwall    '处理墙
                        Dim gr As GraphicsBlock = Nothing
                        gr = RebarFunc.BeamClass.ConstructGirder(doc, uiapp.Application, ele, 0)
                        If TypeOf gr Is PolyLineBlock Then
                            Dim pp As PolyLineBlock = CType(gr, PolyLineBlock)
                            gr = GraphicsMathLib.LayerObjectClass.ConstructGraphy1(pp.ps)
                        End If
                        holeGra.Add(gr)
                    Next
                End If
            End If
            If floortile.BoxBeam.Checked Then
                If dic.ContainsKey("梁") Then
                    Dim beamlist As New List(Of ElementId)
                    Dim othBeam As New List(Of [Element])
                    Dim allbeam = dic("梁").Select(Function(e) e.Id).ToList
                    ' As for walls, ids in elel are removed before centre lines are built. The
                    ' outline loop below still covers every beam in the bucket.
                    othBeam = allbeam.Except(elel).Select(Function(e) doc.GetElement(e)).ToList '过滤处非线条上的梁
                    Dim listcenterline As New List(Of GraphicsBlock)
                    '梁中心线
                    GetEleCenterLine(othBeam, New List(Of [Element]), New List(Of [Element]), uiapp.Application, listcenterline)
                    GetAllCloseBlock(resList, listcenterline.ToArray)
                    For Each reg In resList
                        If reg IsNot Nothing Then
                            holeGra.Add(reg)
                        End If
                    Next
                    For Each beam In dic("梁")    '处理梁
                        Dim gr As GraphicsBlock = Nothing
                        gr = RebarFunc.BeamClass.ConstructGirder(doc, uiapp.Application, beam, 0)
                        If TypeOf gr Is PolyLineBlock Then
                            Dim pp As PolyLineBlock = CType(gr, PolyLineBlock)
                            gr = GraphicsMathLib.LayerObjectClass.ConstructGraphy1(pp.ps)
                        End If
                        holeGra.Add(gr)
                    Next

                End If
            End If
            ' Only the first closed loop of each room is considered. It becomes a hole if it
            ' overlaps the region and its area differs; equal area means the room is the region
            ' itself.
            If floortile.BoxRoom.Checked Then
                If dic.ContainsKey("房间") Then
                    For Each ele In dic("房间")
                        Dim listroomgr = New List(Of GraphicsBlock)
                        listroomgr = GetRoomGraphcs(ele)
                        Dim roomclosegra As New List(Of GraphicsBlock)
                        GetAllCloseBlock(roomclosegra, listroomgr.ToArray)
                        If needblock IsNot Nothing AndAlso roomclosegra.Count > 0 Then
                            If OverlayClass.IsAreaOverArea(roomclosegra(0), needblock) Then
                                If roomclosegra(0).CalcArea = needblock.CalcArea Then
                                    Continue For
                                End If
                                holeGra.Add(roomclosegra(0))
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Reads the room geometry as seen in the active view, invisible objects included. It keeps
    ''' only Line and Arc pieces whose graphics style is not named 参照, converts each to a block and
    ''' stamps the room id into ObjCode.
    ''' </summary>
    Private Function GetRoomGraphcs(ele As [Element]) As List(Of GraphicsBlock)
        Dim geometryOption As Options = doc.Application.Create.NewGeometryOptions()
        geometryOption.ComputeReferences = True
        geometryOption.IncludeNonVisibleObjects = True
        geometryOption.View = doc.ActiveView

        Dim room As Autodesk.Revit.DB.Architecture.Room = CType(ele, Autodesk.Revit.DB.Architecture.Room)
        Dim gmeelement As GeometryElement = room.Geometry(geometryOption)
        Dim listcurve As New List(Of GraphicsBlock)
        For Each obj In gmeelement
            '这里转换前要进行的筛选 只选择边界线
            If TypeOf obj Is Line OrElse TypeOf obj Is Arc Then
                If doc.GetElement(obj.GraphicsStyleId).Name = "参照" Then
                    Continue For
                End If
                Dim crv As Curve = CType(obj, Curve)
                Dim grablock As GraphicsBlock = MethodPublicClass.GetLineOrArc_Curev(crv, Nothing)
                grablock.ObjCode = CInt(ele.Id.ToString)
                listcurve.Add(grablock)
            End If
        Next
        Return listcurve
    End Function

    ''' <summary>
    ''' Turns the region into a curve loop at z and extrudes it 50 mm along the active view's
    ''' sketch-plane normal. Elements meeting that solid are bucketed by category id under the
    ''' column, beam and wall keys. Every room on the view's level is added under the room key
    ''' whether or not it meets the solid. A null region or any exception returns what was gathered.
    ''' </summary>
    Private Function AccordingLineAreaFiterElement(graphicsBlock As GraphicsBlock, z As Double) As Dictionary(Of String, List(Of [Element]))
        Dim resDic As New Dictionary(Of String, List(Of [Element]))
        If graphicsBlock Is Nothing Then
            Return resDic
        End If
        Try '这个过滤面积的高度就是所选高度 否则无效

            Dim listCurveloop As New List(Of CurveLoop)
            Dim areaLoop As New CurveLoop
            areaLoop = TurnCurveloop(graphicsBlock, z)
            CADIntoLibIxreVik.LaneChange.CheckCurveloop(areaLoop)
            listCurveloop.Add(areaLoop)
            '下面这个弱地方 区域的高度 其实应该是构造的功能位置上的高度 直接写大会让union错误 要使用可变length
            Dim solid1 As Solid = GeometryCreationUtilities.CreateExtrusionGeometry(listCurveloop, doc.ActiveView.SketchPlane.GetPlane().Normal, 50 / 304.8)
            ' Bottom faces of the probe solid are kept in the listFace field.
            listFace = GetBottomFaceFromInstance(solid1)  '注意 实例的地址要对应
            Dim solidFilter As New ElementIntersectsSolidFilter(solid1)
            Dim listEle As List(Of [Element]) = (New FilteredElementCollector(doc).WherePasses(solidFilter)).ToList
            Dim listrooms = MethodPublicClass.GetRooms(doc, doc.ActiveView.GenLevel)
            Dim listel = (From e In listrooms Select DirectCast(e, Element)).ToList

            If listel.Count > 0 Then
                If Not resDic.ContainsKey("房间") Then resDic.Add("房间", New List(Of [Element]))
                resDic("房间").AddRange(listel)
            End If
            For Each ele In listEle
                ' Two different category ids both go to the column key.
                If ele.Category.Id.ToString = "-2001330" OrElse ele.Category.Id.ToString = "-2000100" Then   '判断柱
                    If Not resDic.ContainsKey("柱") Then resDic.Add("柱", New List(Of [Element]))
                    resDic("柱").Add(ele)
                ElseIf ele.Category.Id.ToString = "-2001320" Then   '判断梁
                    If Not resDic.ContainsKey("梁") Then resDic.Add("梁", New List(Of [Element]))
                    resDic("梁").Add(ele)
                ElseIf ele.Category.Id.ToString = "-2000011" Then
                    If Not resDic.ContainsKey("墙") Then resDic.Add("墙", New List(Of [Element]))
                    resDic("墙").Add(ele)
                End If
            Next
        Catch ex As Exception

        End Try
        Return resDic
    End Function
    ''' <summary>
    ''' Collects walls, structural framing and rooms visible in the active view per the check boxes,
    ''' and appends their outlines to listGraBlock through GetEleCenterLine.
    ''' </summary>
    Private Sub GetFiterElementBlock(doc As Document, ByRef listGraBlock As List(Of GraphicsBlock))
        Dim FilterEle As New Dictionary(Of String, List(Of [Element]))
        Dim ListWallElementId As New List(Of [Element])
        Dim ListWall As New List(Of [Element])
        Dim ListBeam As New List(Of [Element])
        Dim listRoom As New List(Of [Element])
        If floortile.BoxWall.Checked Then
            ListWall = (New FilteredElementCollector(doc, doc.ActiveView.Id).OfCategory(BuiltInCategory.OST_Walls)).ToList
        End If
        If floortile.BoxBeam.Checked Then
            ListBeam = (New FilteredElementCollector(doc, doc.ActiveView.Id).OfCategory(BuiltInCategory.OST_StructuralFraming)).ToList
        End If
        If floortile.BoxRoom.Checked Then
            listRoom = (New FilteredElementCollector(doc, doc.ActiveView.Id).OfCategory(BuiltInCategory.OST_Rooms)).ToList
        End If

        GetEleCenterLine(ListWall, ListBeam, listRoom, uiapp.Application, listGraBlock)
    End Sub
    ''' <summary>
    ''' Appends outline segments of walls and beams, then room boundary curves, to listGraBlock.
    ''' beamcollector is merged into the caller's wall list, which grows as a side effect.
    ''' </summary>
    Private Sub GetEleCenterLine(wallcollector As List(Of [Element]), beamcollector As List(Of [Element]), roomcollector As List(Of [Element]), application As Autodesk.Revit.ApplicationServices.Application, ByRef listGraBlock As List(Of GraphicsBlock), Optional walll As List(Of ElementId) = Nothing)
        '墙和梁的集合块
        wallcollector.AddRange(beamcollector)
        For Each ele In wallcollector
            '过滤底部的梁和墙
            Dim zzAdd As Double = ele.BoundingBox(doc.ActiveView).Max.Z
            ' In face mode, elements whose top in the active view lies below z are treated as
            ' lying beneath the face and skipped.
            If Me.selectFace And zzAdd < Me.z Then
                Continue For
            End If
            Dim grablock As GraphicsBlock
            Dim mincentergrab As GraphicsBlock
            ' Only grablock, a UnionBlock outline, is used; its parts are added one by one.
            Graphics2DLib.Graphics2D.GetLowestTopestAreaGraphy(doc, application, ele, mincentergrab, grablock, 0, 0, 0)

            For Each item As Object In CType(grablock, UnionBlock).data
                listGraBlock.Add(CType(item, GraphicsBlock))
            Next
        Next
        ' Room boundary curves join the same list.
        For Each room In roomcollector
            Dim listline As List(Of GraphicsBlock) = New List(Of GraphicsBlock)
            listline = GetRoomGraphcs(room)
            '房间的也要加入
            listGraBlock.AddRange(listline)
        Next
    End Sub
    ''' <summary>
    ''' Creates rooms in all enclosed regions on the active view's level, replacing roomIdList's
    ''' contents with their ids. It then adds each new room to needroom once if any boundary segment
    ''' belongs to a wall or beam category element that passes the face-mode height filter. Whether
    ''' walll contains that element, the room is added the same way.
    ''' </summary>
    Private Sub GetNeedRoom(roomIdList As List(Of ElementId), ByRef needroom As List(Of ElementId), Optional walll As List(Of ElementId) = Nothing)
        Dim doccc As Document = RebarFunc.PubModule.m_doc
        Dim ts As Transaction = New Transaction(RebarFunc.PubModule.m_doc, "房间转化")
        Try
            ts.Start()
            roomIdList.Clear()
            ' Rooms are created in RebarFunc.PubModule.m_doc, while boundary elements are looked
            ' up in doc.
            roomIdList.AddRange(RebarFunc.PubModule.m_doc.Create.NewRooms2(doc.ActiveView.GenLevel))
            ts.Commit()
        Catch ex As Exception
            ts.RollBack()
            MsgBox(ex.Message & ex.StackTrace)
        End Try
        '这里一旦找到梁或者墙 就建立一条线 在这条线上生成房间 缺点：不是很精确  因此现在新建房间 然后以新的线条进行筛选
        For Each eeeee In roomIdList
            Dim room = doccc.GetElement(eeeee)
            Dim bs = CType(room, Autodesk.Revit.DB.Architecture.Room).GetBoundarySegments(New SpatialElementBoundaryOptions)
            For Each item In bs
                For Each item2 In item
                    Dim sss As ElementId = item2.ElementId
                    Dim ele = doc.GetElement(sss)
                    If ele.Category.Id.ToString = "-2000011" OrElse ele.Category.Id.ToString = "-2001320" Then
                        Dim zzAdd As Double = ele.BoundingBox(doc.ActiveView).Max.Z
                        '底部的墙过滤
                        If Me.selectFace And zzAdd < Me.z Then
                            Continue For
                        End If
                        If walll IsNot Nothing AndAlso walll.Contains(item2.ElementId) Then
                            If Not needroom.Contains(eeeee) Then
                                needroom.Add(room.Id)
                            End If
                        Else
                            If Not needroom.Contains(eeeee) Then
                                needroom.Add(room.Id)
                            End If
                        End If
                    End If
                Next
            Next
        Next
    End Sub
    ''' <summary>
    ''' Shows ResultPreview modally over Revit's main window with every entry's _project reset to
    ''' False, then acts on the dialog result. On OK, the kept entries' hidden elements are shown
    ''' and every preview view is deleted. On No, the DZ elements are hidden and picking restarts.
    ''' On Cancel, everything is deleted. dets must arrive not started.
    ''' </summary>
    Private Sub ResultPreviewFrm(key As String, dets As Transaction)
        Dim resFrm As New ResultPreview
        resFrm.doc = doc
        For Each dicKey In projectDic.Keys
            ' Flags are cleared first, so only entries the dialog marks count as chosen.
            projectDic(dicKey)._project = False
        Next
        resFrm.projectDic = projectDic
        resFrm.key = key
        resFrm.uiapp = uiapp
        Dim iIntPtr As IntPtr = Process.GetCurrentProcess.MainWindowHandle
        resFrm.TopMost = True
        resFrm.ShowDialog(System.Windows.Forms.Control.FromHandle(iIntPtr))
        Dim listelenum As New List(Of ElementId)
        If resFrm.DialogResult = Windows.Forms.DialogResult.OK Then
            Dim firstname = firstView.Name
            If firstname.Contains("{") Then
                firstname = firstname.Replace("{", "").Replace("}", "")
            End If
            Dim listhidelif As New List(Of ElementId)
            Dim listShownDzEle As New List(Of ElementId)
            ' The original view is activated before any edit, so unhiding applies to it.
            uiapp.ActiveUIDocument.ActiveView = firstView
            '先取消激活
            Try
                dets.Start()
                ' Entries whose Project is True get their hidden elements shown again, and their
                ' preview view is queued for deletion.
                For Each pro In projectDic.Values   '激活
                    If pro.Project Then
                        doc.ActiveView.UnhideElements(pro._HideList)
                        listShownDzEle.Add(pro._view.Id)
                    End If
                Next
                dets.Commit()
            Catch ex As Exception
                dets.RollBack()
            End Try

            ' Entries whose _project is still False lose both their DZ elements and their view.
            For Each pro In projectDic.Values
                If pro._project = False Then
                    listhidelif.AddRange(pro._DzList)
                    listShownDzEle.Add(pro._view.Id)
                End If
            Next
            dets.Start()
            If listShownDzEle.Count > 0 Then
                doc.Delete(listShownDzEle)
            End If
            If listhidelif.Count > 0 Then
                doc.Delete(listhidelif)
            End If
            dets.Commit()
            projectDic.Clear()
        ElseIf resFrm.DialogResult = Windows.Forms.DialogResult.No Then
            ' No: every recorded DZ element is hidden in the original view, and the face or point
            ' button is clicked again to restart the pick.
            Dim dzlist As List(Of ElementId) = GetDzList(doc)
            Dim transt As Transaction = New Transaction(doc, "hide")
            Try
                uiapp.ActiveUIDocument.ActiveView = firstView
                transt.Start()
                doc.ActiveView.HideElements(dzlist)
                listelenum = dzlist
                transt.Commit()
                If selectFace Then
                    Me.floortile.SelectFace.PerformClick()
                Else
                    Me.floortile.SelecetPoint.PerformClick()
                End If
            Catch ex As Exception
                transt.RollBack()
                MsgBox(ex.Message)
            End Try

        ElseIf resFrm.DialogResult = Windows.Forms.DialogResult.Cancel Then
            ' Cancel: each entry's DZ elements and view are deleted and the dictionary is emptied.
            uiapp.ActiveUIDocument.ActiveView = firstView
            Try
                dets.Start()
                For Each pro In projectDic.Values
                    doc.Delete(pro._DzList)
                    doc.Delete(pro._view.Id)
                Next
                dets.Commit()
            Catch ex As Exception
                dets.RollBack()
            End Try
            projectDic.Clear()

        End If

    End Sub
    ''' <summary>
    ''' Flattens the _DzList of every projectDic entry into one list.
    ''' </summary>
    Private Function GetDzList(doc As Document) As List(Of ElementId)
        Dim doclist As New List(Of ElementId)
        For Each ele In projectDic.Values
            doclist.AddRange(ele._DzList)
        Next
        Return doclist
    End Function
    ''' <summary>
    ''' 复制当前计划视图
    ''' </summary>
    Private Sub CopyActiveView(ByRef copyView As View)
        ' Records the current view in firstView before activating the duplicate, so
        ' ResultPreviewFrm can return to it.
        firstView = doc.ActiveView
        Dim ts As Transaction = New Transaction(Me.doc, "view")
        ts.Start()
        Try
            Dim res As ElementId = Me.doc.ActiveView.Duplicate(ViewDuplicateOption.WithDetailing)
            ' An id of -1 means no view was created, leaving copyView as passed in.
            If CDbl(res.ToString) <> -1 Then
                copyView = CType(Me.doc.GetElement(res), View)
            End If
        Catch ex As Exception
        End Try
        ts.Commit()
        ' If Duplicate gave no view, copyView is taken as the last View the collector returns.
        If copyView Is Nothing Then
            Dim ListView = (New FilteredElementCollector(doc).OfClass(GetType(View))).ToList
            copyView = CType(ListView(ListView.Count - 1), View)
        End If
        ' The duplicate is activated only after the transaction has committed.
        uiapp.ActiveUIDocument.ActiveView = copyView
    End Sub

    ''' <summary>
    ''' Adds each element name not yet in CbEdit and selects it, also setting FloorTile.cz. The last
    ''' newly added name therefore ends up selected; names already present change nothing.
    ''' </summary>
    Public Sub ADDNewItem(ByVal doc As Autodesk.Revit.DB.Document, ByVal list As List(Of Element))
        For Each elem As Element In list
            If Not Me.floortile.CbEdit.Properties.Items.Contains(elem.Name) Then
                Me.floortile.CbEdit.Properties.Items.Add(elem.Name)
                Me.floortile.CbEdit.SelectedItem = elem.Name
                Me.floortile.CbEdit.Text = elem.Name
                FloorTile.cz = elem.Name
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds a large rectangle in the picked face's plane, extrudes it 1 ft along +Z, and returns
    ''' its lowest near-horizontal face(s) using the same rule as GetBottomFaceFromInstance. For a
    ''' horizontal face, that bottom face lies in the face's own plane.
    ''' </summary>
    Public Function GetSolidDownFace(doc As Document, PlanarFace As PlanarFace, length As Double) As List(Of PlanarFace)
        '先获取所选面的长宽 然后扩大 向上一个厚度的距离
        Dim bb = CType(PlanarFace, Face).GetBoundingBox
        ' The face's UV extents are rounded up before padding.
        Dim lenth = bb.Max.U - bb.Min.U
        lenth = Math.Ceiling(Math.Abs(lenth))
        Dim width = bb.Max.V - bb.Min.V
        width = Math.Ceiling(Math.Abs(width))
        Dim point As XYZ = PlanarFace.Origin
        Dim xv As XYZ = PlanarFace.XVector
        Dim yv As XYZ = PlanarFace.YVector
        ' With a = length + lenth and b = length + width, the points p4, p3, p5 and p2 are
        ' O∓2a·X±2b·Y, giving a 4a by 4b rectangle centered on the face origin. UV extents 3.2 by
        ' 1.5 with length 2 give a = 6, b = 4, a 24 by 16 rectangle.
        Dim p1 As XYZ = point + xv * (length + lenth) * 2
        Dim p2 As XYZ = p1 + yv * (length + width) * 2
        Dim p4 As XYZ = p2 + xv * (length + lenth) * -4
        Dim p3 As XYZ = p4 + yv * (length + width) * -4
        Dim p5 As XYZ = p3 + xv * (length + lenth) * 4
        '创建轮廓线
        Dim closeCurveList As New List(Of CurveLoop)
        Dim closeCurve As New CurveLoop
        closeCurve.Append(Line.CreateBound(p4, p3))
        closeCurve.Append(Line.CreateBound(p3, p5))
        closeCurve.Append(Line.CreateBound(p5, p2))
        closeCurve.Append(Line.CreateBound(p2, p4))
        closeCurveList.Add(closeCurve)
        '距离暂定为一个值

        Dim sld As Solid = GeometryCreationUtilities.CreateExtrusionGeometry(closeCurveList, New XYZ(0, 0, 1), 1)
        Dim listFace__ As New List(Of PlanarFace)
        ' Same near-horizontal filter as GetBottomFaceFromInstance.
        Dim itor As FaceArrayIterator = sld.Faces.ForwardIterator()
        While itor.MoveNext()
            Dim pFace As PlanarFace
            pFace = TryCast(itor.Current, PlanarFace)
            If pFace Is Nothing Then
                Continue While
            End If
            Dim anglex As Double = 0
            anglex = pFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ)
            If anglex > Math.PI / 2 Then anglex = Math.PI - anglex
            If anglex < Math.PI / 4 Then
                listFace__.Add(pFace)
            End If
        End While
        Dim minface As PlanarFace
        Dim listResult As New List(Of PlanarFace)
        ' A lone candidate is returned only if it faces down; otherwise the lowest faces are kept.
        If listFace__.Count = 1 Then
            minface = listFace__(0)
            Dim anglex As Double = 0
            anglex = minface.ComputeNormal(New UV(0.5, 0.5)).AngleTo(New XYZ(0, 0, -1))
            If anglex < Math.PI / 4 Then
                listResult.Add(minface)
            End If
            Return listResult
        Else
            '相近的Face的选取和最大的Face的选取
            Dim minZ As Double = 999
            Dim i As Integer = 0
            For Each face In listFace__
                Dim curz = face.Evaluate(New UV(0.5, 0.5)).Z
                If i = 0 Then
                    minZ = curz
                    listResult.Add(face)
                    i += 1
                Else
                    If curz < minZ Then
                        minZ = curz
                        listResult.Clear()
                        listResult.Add(face)
                    ElseIf RevitGeometryLib.GeometryGraphy.double_equals(curz, minZ) Then
                        listResult.Add(face)
                    End If
                    i += 1
                End If
            Next
            Return listResult
        End If
    End Function
    ''' <summary>
    ''' 通过平面区域面积创建平面包围curveloop
    ''' </summary>
    Public Shared Function TurnCurveloop(obj As GraphicsBlock, Optional Z As Double = 0) As CurveLoop
        ' Turns a graphics block in millimetres into a Revit CurveLoop in feet at height Z.
        ' Supported inputs are a UnionBlock of line and arc parts, a single polyline or arc, or an
        ' ellipse; any other type returns an empty loop.
        Dim loop1 As New CurveLoop
        Dim dc As Autodesk.Revit.DB.DetailCurveArray = New Autodesk.Revit.DB.DetailCurveArray
        '遍历 UnionBlock的时候 首先要知道 若UnionBlock不是Union，其内部存在一个Union 那么这个时候获取其线条的方法会报错  因为里面的元素使用的Arc会报错
        '组合的时候只能使用直线
        If TypeOf obj Is UnionBlock Then

            ' i counts parts from 1 and data(i + 1) is the following part; after the last part,
            ' data(1) is used, wrapping back to the first.
            Dim i As Integer = 1
            For Each po As GraphicsBlock In CType(obj, UnionBlock).data
                Dim nextpo As GraphicsBlock = Nothing
                ' data(1) stands in for the part after the last one, closing the loop.
                If i + 1 > CType(obj, UnionBlock).data.Count Then
                    nextpo = CType(CType(obj, UnionBlock).data(1), GraphicsBlock)
                Else
                    nextpo = CType(CType(obj, UnionBlock).data(i + 1), GraphicsBlock)
                End If
                If TypeOf po Is PolyLineBlock Then
                    Dim linee As PolyLineBlock = CType(po, PolyLineBlock)
                    Dim pt1 As New PointDouble
                    Dim pt2 As New PointDouble
                    linee.GetBegEndPoint(pt1, pt2)
                    Dim pt3 As New PointDouble
                    Dim pt4 As New PointDouble
                    nextpo.GetBegEndPoint(pt3, pt4)
                    Dim ptpt1, ptpt2 As XYZ
                    ' Each segment is oriented so the end shared with the next part comes last.
                    ' For (0,0)-(1000,0) followed by (1000,0)-(1000,500), pt2 matches, so the line
                    ' runs from (0,0) to (1000/304.8, 0). A part touching neither end of the next
                    ' is skipped.
                    If ComponentMath.IsSamePoint(pt1, pt3) OrElse ComponentMath.IsSamePoint(pt1, pt4) Then
                        ptpt2 = New XYZ(pt1.X / 304.8, pt1.Y / 304.8, Z)
                        ptpt1 = New XYZ(pt2.X / 304.8, pt2.Y / 304.8, Z)
                    ElseIf ComponentMath.IsSamePoint(pt2, pt3) OrElse ComponentMath.IsSamePoint(pt2, pt4) Then
                        ptpt1 = New XYZ(pt1.X / 304.8, pt1.Y / 304.8, Z)
                        ptpt2 = New XYZ(pt2.X / 304.8, pt2.Y / 304.8, Z)
                    Else
                        Continue For
                    End If
                    ' Segments shorter than 0.001 ft are skipped, since Line.CreateBound rejects
                    ' near-zero lengths.
                    If ptpt1.DistanceTo(ptpt2) < 0.001 Then Continue For
                    Dim seg As Line = Line.CreateBound(ptpt1, ptpt2)
                    Try
                        loop1.Append(seg)
                    Catch ex As Exception
                        ' If Append rejects a segment that does not continue from the loop's end,
                        ' the segment is rebuilt from that end to whichever of its points lies
                        ' farther away.
                        Dim pt = loop1.Last().GetEndPoint(1)
                        If pt.DistanceTo(ptpt2) > pt.DistanceTo(ptpt1) Then
                            seg = Line.CreateBound(pt, ptpt2)
                        Else
                            seg = Line.CreateBound(pt, ptpt1)
                        End If

                        loop1.Append(seg)
                    End Try
                ElseIf TypeOf po Is ArcBlock Then
                    ' Arc parts follow the same orientation and repair rules, with the point at
                    ' parameter 0.5 keeping the bulge on the correct side.
                    Dim arcc As ArcBlock = CType(po, ArcBlock)
                    Dim mbr = GraphicsMathLib.OverlayClass.GetMbrByAreaObj(arcc)
                    Dim middlept = GraphicsMathLib.ComponentMath.GetPointOnLineArc(po, 0.5)  '圆弧中点
                    Dim pt1 As New PointDouble
                    Dim pt2 As New PointDouble
                    arcc.GetBegEndPoint(pt1, pt2)
                    Dim pt3 As New PointDouble
                    Dim pt4 As New PointDouble
                    nextpo.GetBegEndPoint(pt3, pt4)
                    Dim ptpt1, ptpt2 As XYZ
                    If ComponentMath.IsSamePoint(pt1, pt3) OrElse ComponentMath.IsSamePoint(pt1, pt4) Then
                        ptpt2 = New XYZ(pt1.X / 304.8, pt1.Y / 304.8, Z)
                        ptpt1 = New XYZ(pt2.X / 304.8, pt2.Y / 304.8, Z)
                    ElseIf ComponentMath.IsSamePoint(pt2, pt3) OrElse ComponentMath.IsSamePoint(pt2, pt4) Then
                        ptpt1 = New XYZ(pt1.X / 304.8, pt1.Y / 304.8, Z)
                        ptpt2 = New XYZ(pt2.X / 304.8, pt2.Y / 304.8, Z)
                    Else
                        Continue For
                    End If
                    Dim middleptt = New XYZ(middlept.X / 304.8, middlept.Y / 304.8, Z)
                    Dim arcSeg As Arc = Arc.Create(ptpt1, ptpt2, middleptt)
                    Try
                        loop1.Append(arcSeg)
                    Catch ex As Exception
                        Dim pt = loop1.Last().GetEndPoint(1)
                        If pt.DistanceTo(ptpt2) > pt.DistanceTo(ptpt1) Then
                            arcSeg = Arc.Create(pt, ptpt2, middleptt)
                        Else
                            arcSeg = Arc.Create(pt, ptpt1, middleptt)
                        End If

                        loop1.Append(arcSeg)
                    End Try
                End If
                i += 1
            Next
        ElseIf TypeOf obj Is PolyLineBlock Then  '因为要的是直线 存在的时候 有些长或宽是由点组成的
            ' A lone polyline gives a one-line loop, or Nothing when it is shorter than 0.001 ft.
            Dim lineblock As PolyLineBlock = CType(obj, PolyLineBlock)
            '如果所选的线长度过短 返回null
            Dim pt1 As New PointDouble
            Dim pt2 As New PointDouble
            lineblock.GetBegEndPoint(pt1, pt2)
            Dim ptpt1 As New XYZ(pt1.X / 304.8, pt1.Y / 304.8, Z)
            Dim ptpt2 As New XYZ(pt2.X / 304.8, pt2.Y / 304.8, Z)
            If ptpt1.DistanceTo(ptpt2) < 0.001 Then Return Nothing
            Dim seg As Line = Line.CreateBound(ptpt1, ptpt2)
            loop1.Append(seg)
        ElseIf TypeOf obj Is EllipseBlock Then
            ' An ellipse becomes a full ellipse with equal radii, taken from its bounding
            ' rectangle, with the X and Y axes as its axes.
            Dim elli As EllipseBlock = CType(obj, EllipseBlock)
            Dim mbr = GraphicsMathLib.OverlayClass.GetMbrByAreaObj(elli)
            Dim center = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(mbr)
            Dim radius As Double   '获取Arc 的半径
            radius = GraphicsMathLib.ComponentMath.GetRadiusByMbr(mbr)
            Dim radiusX As Double = radius / 304.8
            Dim radiusY As Double = radius / 304.8
            Dim origin As XYZ = New XYZ(center.X / 304.8, center.Y / 304.8, 0)
            Dim normal As XYZ = New XYZ(1, 0, 0)
            Dim normal1 As XYZ = New XYZ(0, 1, 0)
            Dim pt1 As XYZ = New XYZ(radiusX, 0, 0)
            Dim pt2 As XYZ = New XYZ(0, radiusY, 0)
            Dim XX As XYZ = New XYZ(-10, 0, 0)
            Dim lins As Line = Line.CreateBound(XYZ.Zero, XX)
            Dim ellipseCurve As Curve = RevitLibIxreVik.RevitVersionClass.EllipseCreate(origin, radiusX, radiusY, normal, normal1)
            loop1.Append(ellipseCurve)

        ElseIf TypeOf obj Is ArcBlock Then
            ' A lone arc is rebuilt through its end points and its midpoint at parameter 0.5.
            Dim arcc As ArcBlock = CType(obj, ArcBlock)
            Dim mbr = GraphicsMathLib.OverlayClass.GetMbrByAreaObj(arcc)
            Dim middlept = GraphicsMathLib.ComponentMath.GetPointOnLineArc(arcc, 0.5)  '圆弧中点
            Dim pt1 As New PointDouble
            Dim pt2 As New PointDouble

            arcc.GetBegEndPoint(pt1, pt2)
            Dim ptpt1, ptpt2 As XYZ
            ptpt1 = New XYZ(pt1.X / 304.8, pt1.Y / 304.8, Z)
            ptpt2 = New XYZ(pt2.X / 304.8, pt2.Y / 304.8, Z)
            Dim middleptt = New XYZ(middlept.X / 304.8, middlept.Y / 304.8, Z)
            Dim arcSeg As Arc = Arc.Create(ptpt1, ptpt2, middleptt)
            loop1.Append(arcSeg)
        End If
        Return loop1
    End Function


    ''' <summary>
    ''' The handler reports an empty name.
    ''' </summary>
    Public Function GetName() As String Implements Autodesk.Revit.UI.IExternalEventHandler.GetName
        Return ""
    End Function
End Class
