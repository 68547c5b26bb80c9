' Collects stair runs and their path lines, groups the runs by plan direction into one view
' transform per direction, finds the cast slabs touching each run, and derives crop boxes for
' section and plan views. SearchDIrectionAndPath fills DirectionDic, transfrom and ViewInf in
' step, so index i in transfrom matches the i-th DirectionDic key and the i-th ViewInf entry.
' GetBoards and GetLowBoards build a search box in a run's direction frame and pass it to
' FindBoard. When ExpBox is set, FindBoard also records slab ids in Boards and widens the shared
' Box. GetCropedBox reads Runs, Landings, Boards and Box, so slab lookup must run first if slabs
' are to be included in the crop.
Imports CXSolidClass
Imports RevitLibIxreVik
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB

Partial Public Class CreateStairsFrm
    Inherits Form

    Partial Public Class Staircases
        ''' <summary>
        ''' 查找有效的楼梯Run与路径线
        ''' </summary>
        ''' <param name="doc">Revit文档</param>
        ''' <param name="tempStairs">图元楼梯</param>
        ''' <param name="_Runs">有效的StaircasesRun</param>
        ''' <param name="_StairsPathLine">有效的宽度线</param>
        ''' <returns>图元楼梯的坐标转换Transform</returns>
        Public Function SearchDIrectionAndPath(doc As Document,
                                               tempStairs As Stairs,
                                               ByRef _Runs As List(Of StairsRun),
                                               ByRef _StairsPathLine As List(Of Curve)) As Transform
            ' ComputeTran starts as identity and ends as the transform of the last path line
            ' handled, so identity is returned when no run yields a usable path line.
            Dim ComputeTran As Transform = Transform.Identity
            For Each tempId As ElementId In tempStairs.GetStairsRuns
                Dim tempRun As StairsRun = doc.GetElement(tempId)
                ' Runs without path curves are skipped and are never added to _Runs.
                If tempRun.GetStairsPath Is Nothing OrElse tempRun.GetStairsPath.Count = 0 Then
                    Continue For
                Else
                    ' The run is added before its curves are checked so that a cyclic curve can
                    ' remove it again.
                    _Runs.Add(tempRun)
                    For Each tempEd As Curve In tempRun.GetStairsPath()
                        If tempEd Is Nothing Then Continue For
                        ' An arc removes the whole run and stops scanning its curves, but path
                        ' lines already added for earlier curves of that run stay in
                        ' _StairsPathLine.
                        If tempEd.IsCyclic = True Then
                            MsgBox("楼梯(" & tempStairs.Id.IntegerValue & ")包含弧形跑段，将不会绘制此跑段剖图！", MsgBoxStyle.Information, "提示")
                            _Runs.Remove(tempRun)
                            Exit For
                        Else
                            ' Non-cyclic path curves are treated as straight Lines from here on.
                            Dim TempLine As Line = tempEd
                            Dim TempDir As XYZ = TempLine.Direction '计算Run的走向
                            ' Z is dropped so direction matching happens in plan only, which lets
                            ' sloped runs match level ones.
                            Dim runDir As CxXYZ = New CxXYZ(TempDir.X, TempDir.Y, 0)
                            Dim AddFlag As Boolean = True '判断是否有需要添加为新的方向.
                            If DirectionDic.Count > 0 Then
                                For i = 0 To DirectionDic.Count - 1
                                    ' Position i in the key list is used as the index into
                                    ' transfrom, relying on keys and transforms having been added
                                    ' together in the same step.
                                    Dim exisit As CxXYZ = DirectionDic.Keys.ToList()(i)
                                    '如果已经存在此方向（或者相反方向）,更新方向线
                                    If exisit.IsSameVector(runDir * (-1)) OrElse exisit.IsSameVector(runDir) Then
                                        AddFlag = False
                                        ComputeTran = Me.transfrom(i)
                                        '更新方向
                                        Dim hostPer As XYZ = XYZ.BasisZ.CrossProduct(New XYZ(exisit.X, exisit.Y, exisit.Z))
                                        ' Midpoints of the stored line and the new line are
                                        ' flattened to Z = 0 so only their plan offset is
                                        ' compared.
                                        Dim sub1 As XYZ = Me.DirectionDic(exisit).Evaluate(0.5, True)
                                        Dim sub2 = tempEd.Evaluate(0.5, True)
                                        '找大概率可见的pline
                                        Dim PtDir1 As New XYZ(sub1.X, sub1.Y, 0)
                                        Dim PtDir2 As New XYZ(sub2.X, sub2.Y, 0)
                                        ' Midpoints that almost coincide are ignored, since
                                        ' Line.CreateBound rejects lines that are too short.
                                        If PtDir1.DistanceTo(PtDir2) > 0.0032808398950131233 Then
                                            Dim tempLine2 As Line = Line.CreateBound(PtDir1, PtDir2)
                                            ' The stored line is replaced when the new midpoint
                                            ' lies on the opposite side of hostPer. Example:
                                            ' stored direction (1,0,0), hostPer (0,1,0), stored
                                            ' midpoint y = 5 and new midpoint y = 2 give an offset
                                            ' along −Y at 180°, so the new curve replaces the
                                            ' stored one.
                                            If tempLine2.Direction.AngleTo(hostPer) > Math.PI / 2.0 Then
                                                Me.DirectionDic(exisit) = tempEd
                                            End If
                                        End If
                                        Exit For
                                    End If
                                Next
                            End If
                            If AddFlag Then
                                ' A new direction is kept as is when it lies within 45° of +X or
                                ' of −Y, and is flipped otherwise, so opposite runs share one key.
                                ' Example: (−1,0,0) is 180° from +X and 90° from −Y, so it is
                                ' stored as (1,0,0). (0,1,0) is 90° from +X and 180° from −Y, so
                                ' it becomes (0,−1,0).
                                If XYZ.BasisX.AngleTo(New XYZ(runDir.X, runDir.Y, runDir.Z)) <= Math.PI / 4 OrElse XYZ.BasisY.Negate.AngleTo(New XYZ(runDir.X, runDir.Y, runDir.Z)) <= Math.PI / 4 Then
                                    DirectionDic.Add(runDir, tempEd)
                                    ComputeTran = NewTranfromByXyz(New XYZ(runDir.X, runDir.Y, runDir.Z))
                                    transfrom.Add(ComputeTran)
                                Else
                                    DirectionDic.Add(runDir * (-1), tempEd)
                                    ComputeTran = NewTranfromByXyz(-1 * (New XYZ(runDir.X, runDir.Y, runDir.Z)))
                                    transfrom.Add(ComputeTran)
                                End If
                                ' Each new direction also gets an empty view dictionary, which
                                ' keeps ViewInf aligned with transfrom.
                                ViewInf.Add(New Dictionary(Of String, List(Of ElementId)))
                            End If
                            ' Every non-cyclic curve of a kept run is collected, including curves
                            ' merged into an existing direction.
                            _StairsPathLine.Add(tempEd)
                        End If
                    Next
                End If
            Next
            Return ComputeTran
        End Function
        ''' <summary>
        ''' 获取此跑相连的板
        ''' </summary>
        ''' <param name="doc">revit 文档</param>
        ''' <param name="ptransform">此图元Run方向变换矩阵</param>
        ''' <param name="tempRun">图元Run</param>
        ''' <returns>板图元</returns>
        Private Function GetBoards(doc As Document, ptransform As Transform, tempRun As StairsRun) As Element
            ' A run with no path lines has no slab to search for.
            If tempRun.GetStairsPath.ToList() Is Nothing OrElse tempRun.GetStairsPath.ToList.Count = 0 Then Return Nothing
            Dim tempCurve As Curve = tempRun.GetStairsPath.ToList().First '获取图元Run第一根宽度线
            '获取该跑与其相连的板
            Dim btLine As XYZ = tempCurve.GetEndPoint(0) '获取踢面起点
            Dim faLine As XYZ = tempCurve.GetEndPoint(1) ' 获取踏面终点
            Dim Alledges As List(Of Edge) = GetAllEdgeList(doc, tempRun) '获取此跑所有轮廓的边
            Dim _MaxZ As Double = GetMaxZByEdge(Alledges) '获取最高点的z值
            ' The endpoints are moved into the run's frame, so the box below is axis-aligned along
            ' the run; its Min and Max are frame coordinates because tempBox.Transform is
            ' ptransform.
            Dim Tempbtline As XYZ = ptransform.Inverse.OfPoint(btLine)
            Dim Tempfaline As XYZ = ptransform.Inverse.OfPoint(faLine)
            Dim tempBox As BoundingBoxXYZ = New BoundingBoxXYZ()
            tempBox.Transform = ptransform
            ' In the frame, X is padded by 6.5616…/4 ≈ 1.64 on each side, Y by 0.1, and Z by ≈
            ' 0.656 around the run's highest edge point. Example: a path from x = 0 to x = 10
            ' gives box X from about −1.64 to 11.64.
            tempBox.Min = New XYZ(Math.Min(Tempbtline.X, Tempfaline.X) - 6.5616797900262469 / 4,
                                      Math.Min(Tempbtline.Y, Tempfaline.Y) - 0.1, _MaxZ - 6.5616797900262469 / 10)
            tempBox.Max = New XYZ(Math.Max(Tempbtline.X, Tempfaline.X) + 6.5616797900262469 / 4,
                                      Math.Max(Tempbtline.Y, Tempfaline.Y) + 0.1, _MaxZ + 6.5616797900262469 / 10)
            Dim ElementIdList As List(Of ElementId) = New List(Of ElementId)
            ' Only elements returned for the class name "现浇板" are candidates.
            ElementIdList = GetRevitElementClass.GetElementIdByClassName(doc, "现浇板")
            Dim BoardList As List(Of Element) = New List(Of Element)
            ' Passing True lets matching slabs at the top also be recorded in Boards and possibly
            ' enlarge Box.
            FindBoard(doc, ptransform, tempBox, ElementIdList, BoardList, True)
            If BoardList.Count = 1 Then
                Return BoardList(0)
            ElseIf BoardList.Count = 0 Then
                Return Nothing
            Else
                ' When several slabs match, the one with the smallest "面积" value wins; the 0.3048
                ' factors scale every value alike and do not change the order.
                Return BoardList.OrderBy(Function(x) x.GetParameters("面积")(0).AsDouble * 0.3048 * 0.3048).ToList()(0)
            End If
        End Function
        ''' <summary>
        ''' 获取低处相邻的板,目前只支持爬坡段(x,y不正确)
        ''' </summary>
        ''' <param name="doc">revit 文档</param>
        ''' <param name="ptransform">此图元Run方向变换矩阵</param>
        ''' <param name="tempRun">图元Run</param>
        ''' <returns>板图元</returns>
        Private Function GetLowBoards(doc As Document, ptransform As Transform, tempRun As StairsRun) As Element
            '获取该跑与其相连的板
            Dim tempCurve As Curve = tempRun.GetStairsPath.ToList.First '获取图元Run第一根宽度线
            Dim btLine As XYZ = tempCurve.GetEndPoint(0) '获取踢面起点
            Dim faLine As XYZ = tempCurve.GetEndPoint(1) ' 获取踏面终点
            Dim Alledges As List(Of Edge) = GetAllEdgeList(doc, tempRun) '获取此跑所有轮廓的边
            ' Same search as GetBoards, but the Z band centres on the run's lowest edge point, and
            ' FindBoard is called without touching Boards or Box.
            Dim _MinZ As Double = GetMinZByEdge(Alledges) '获取最低点的z值
            Dim tempBox As BoundingBoxXYZ = New BoundingBoxXYZ()
            tempBox.Transform = ptransform
            Dim Tempbtline As XYZ = ptransform.Inverse.OfPoint(btLine)
            Dim Tempfaline As XYZ = ptransform.Inverse.OfPoint(faLine)
            tempBox.Min = New XYZ(Math.Min(Tempbtline.X, Tempfaline.X) - 6.5616797900262469 / 4,
                                      Math.Min(Tempbtline.Y, Tempfaline.Y) - 0.1, _MinZ - 6.5616797900262469 / 10)
            tempBox.Max = New XYZ(Math.Max(Tempbtline.X, Tempfaline.X) + 6.5616797900262469 / 4,
                                      Math.Max(Tempbtline.Y, Tempfaline.Y) + 0.1, _MinZ + 6.5616797900262469 / 10)
            Dim ElementIdList As List(Of ElementId) = New List(Of ElementId)
            ElementIdList = GetRevitElementClass.GetElementIdByClassName(doc, "现浇板")
            Dim BoardList As List(Of Element) = New List(Of Element)
            FindBoard(doc, ptransform, tempBox, ElementIdList, BoardList, False)
            If BoardList.Count = 1 Then
                Return BoardList(0)
            ElseIf BoardList.Count = 0 Then
                Return Nothing
            Else
                Return BoardList.OrderBy(Function(x) x.GetParameters("面积")(0).AsDouble * 0.3048 * 0.3048).ToList()(0)
            End If
        End Function
        ''' <summary>
        ''' Filters candidates in two stages: a quick Z test on the active-view bounding box, then a
        ''' plan overlap test in the direction frame using extents from GetMinMaxByEdgeAndTranf.
        ''' Matches are appended to boardList.
        ''' </summary>
        Private Sub FindBoard(doc As Document,
                              transfrom As Transform,
                              tempBox As BoundingBoxXYZ,
                              IdList As List(Of ElementId),
                              ByRef boardList As List(Of Element),
                              Optional ExpBox As Boolean = False)
            For Each eid In IdList
                Dim tempElement = doc.GetElement(eid)
                Dim tempArea As Double = 0
                Dim tbox = tempElement.get_BoundingBox(doc.ActiveView)
                ' A candidate passes when its bottom or its top lies inside the band. A slab whose
                ' bottom and top both lie beyond the band's ends is skipped; for example, band
                ' 9.3–10.7 and slab 9.0–11.0.
                If Not (tbox.Min.Z >= tempBox.Min.Z AndAlso tbox.Min.Z <= tempBox.Max.Z) _
                        AndAlso Not (tbox.Max.Z >= tempBox.Min.Z AndAlso tbox.Max.Z <= tempBox.Max.Z) Then
                    Continue For
                End If
                '获取面积
                If tempElement.GetParameters("面积").Count > 0 Then
                    ' The area is converted to square metres with 0.3048² and is used only for the
                    ' threshold of 50 below.
                    tempArea = tempElement.GetParameters("面积")(0).AsDouble * 0.3048 * 0.3048
                End If
                Dim _Min As XYZ = Nothing
                Dim _Max As XYZ = Nothing
                ' The slab's X/Y extents are measured in the run frame; a slab without measurable
                ' extents is skipped.
                GetMinMaxByEdgeAndTranf(doc, transfrom, eid, _Min, _Max)
                If _Min Is Nothing OrElse _Max Is Nothing Then
                    Continue For
                End If
                Dim compareBox = New BoundingBoxXYZ
                compareBox.Transform = transfrom
                ' Transforms from NewTranfromByXyz keep BasisZ as world Z with a zero origin, so
                ' frame Z equals world Z and tbox heights can sit beside frame X/Y.
                compareBox.Max = New XYZ(_Max.X, _Max.Y, tbox.Max.Z)
                compareBox.Min = New XYZ(_Min.X, _Min.Y, tbox.Min.Z)
                If RevitClass.IsTwoBoundingBoxIntersect(tempBox, compareBox) Then
                    boardList.Add(tempElement)
                    If ExpBox Then
                        Boards.Add(eid)
                        ' Slabs of 50 or more still enter boardList and Boards but do not grow
                        ' Box.
                        If tempArea < 50 Then '只有面积小于50.否则将会包络整个房可开发
                            ' Box becomes the union of itself and the slab's active-view box, axis
                            ' by axis.
                            Box.Min = New XYZ(Math.Min(tempElement.get_BoundingBox(doc.ActiveView).Min.X, Box.Min.X),
                                      Math.Min(tempElement.get_BoundingBox(doc.ActiveView).Min.Y, Box.Min.Y),
                                      Math.Min(tempElement.get_BoundingBox(doc.ActiveView).Min.Z, Box.Min.Z))
                            Box.Max = New XYZ(Math.Max(tempElement.get_BoundingBox(doc.ActiveView).Max.X, Box.Max.X),
                                      Math.Max(tempElement.get_BoundingBox(doc.ActiveView).Max.Y, Box.Max.Y),
                                      Math.Max(tempElement.get_BoundingBox(doc.ActiveView).Max.Z, Box.Max.Z))
                        End If
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' 获取基于图元楼梯正确视图方向盒子
        ''' </summary>
        ''' <param name="doc">revit文档</param>
        ''' <param name="index">图元楼梯与方向转换基本</param>
        ''' <param name="exp">剪裁偏移值</param>
        ''' <returns>剪裁盒子</returns>
        Public Function GetCropedBox(doc As Document, index As String, exp As Double) As BoundingBoxXYZ
            ' With no stairs there is nothing to crop, so Nothing is returned.
            If Stairs.Count = 0 Then
                Return Nothing
            Else
                Dim tempBox = New BoundingBoxXYZ
                ' index picks the direction transform registered by SearchDIrectionAndPath, so the
                ' crop box is aligned with that run direction.
                Dim viewTransfrom = Me.transfrom(index)
                tempBox.Transform = viewTransfrom
                Dim xMax As Double = 0
                Dim xMin As Double = 0
                Dim yMax As Double = 0
                Dim yMin As Double = 0
                GetElementMinMax(doc, viewTransfrom, xMax, xMin, yMax, yMin)
                ' X/Y come from the stair elements projected into the frame. Z runs from
                ' GetLevelMInZ at Box's bottom up to the next level above Box, and every side is
                ' padded by exp.
                tempBox.Min = New XYZ(xMin - exp, yMin - exp, GetLevelMInZ(doc, Me.Box.Min.Z) - exp)
                tempBox.Max = New XYZ(xMax + exp, yMax + exp, GetLevelMaxZ() + exp)
                Return tempBox
            End If
        End Function
        ''' <summary>
        ''' Builds a frame whose X axis is the run direction. Y = Z × X keeps it right-handed:
        ''' (1,0,0) gives Y (0,1,0), and (0,−1,0) gives Y (1,0,0).
        ''' </summary>
        Private Function NewTranfromByXyz(xpt As XYZ) As Transform
            Dim Trans As Transform = Transform.Identity
            '这个是给绘制视图（右手坐标系）
            Trans.BasisX = xpt
            Trans.BasisZ = XYZ.BasisZ
            Trans.BasisY = XYZ.BasisZ.CrossProduct(Trans.BasisX)
            Return Trans
        End Function
        ''' <summary>
        ''' 获取新坐标系楼梯最大最小值
        ''' </summary>
        ''' <param name="doc">revit文档</param>
        ''' <param name="NewTransf">坐标系变换矩阵</param>
        ''' <param name="xMax">新坐标系X最大值</param>
        ''' <param name="xMin">新坐标系X最小值</param>
        ''' <param name="yMax">新坐标系Y最大值</param>
        ''' <param name="yMin">新坐标系Y最小值</param>
        Private Sub GetElementMinMax(doc As Document,
                                       NewTransf As Transform,
                                       ByRef xMax As Double,
                                       ByRef xMin As Double,
                                       ByRef yMax As Double,
                                       ByRef yMin As Double)
            ' Runs, landings and the recorded slabs together define the horizontal extent of the
            ' crop.
            Dim ElementIdList = New List(Of ElementId)
            '获取所有跑和平台中的最高点和最低点
            ElementIdList.AddRange(Runs.Select(Function(x) x.Id).ToList)
            ElementIdList.AddRange(Landings.Select(Function(x) x.Id).ToList)
            ' Null and invalid slab ids are dropped before solids are fetched.
            ElementIdList.AddRange(Boards.Where(Function(x) x IsNot Nothing).Where(Function(x) x IsNot ElementId.InvalidElementId).ToList)
            Dim PtList As List(Of CxXYZ) = New List(Of CxXYZ)
            For Each Eid In ElementIdList
                Dim TempSolid = Getsolid(doc, Eid)
                '遍历这个solids中的所有边线
                If TempSolid Is Nothing OrElse TempSolid.Edges Is Nothing Then Continue For
                For Each tempEdge As Edge In TempSolid.Edges
                    If tempEdge Is Nothing Then Continue For
                    '每一根边吃出两端点
                    Dim pt1 As XYZ = tempEdge.AsCurve.GetEndPoint(0)
                    Dim pt2 As XYZ = tempEdge.AsCurve.GetEndPoint(1)
                    '转化为CXXYZ
                    Dim cxpt1 As CxXYZ = New CxXYZ(pt1.X, pt1.Y, 0)
                    Dim cxpt2 As CxXYZ = New CxXYZ(pt2.X, pt2.Y, 0)
                    '将点添加到点集合中
                    If Not IsContains(PtList, cxpt1) Then
                        PtList.Add(cxpt1)
                    End If
                    If Not IsContains(PtList, cxpt2) Then
                        PtList.Add(cxpt2)
                    End If
                Next
            Next
            Dim pt3DList As List(Of XYZ) = New List(Of XYZ)
            '装点集重新装换为3D点
            For Each cxpt In PtList
                Dim tempxyz As XYZ = New XYZ(cxpt.X, cxpt.Y, cxpt.Z)
                ' The inverse transform expresses each world point in the direction frame, so the
                ' extremes below are frame X/Y values.
                pt3DList.Add(NewTransf.Inverse.OfPoint(tempxyz))
            Next
            Dim xlist As List(Of Double) = pt3DList.Select(Function(x) x.X).ToList
            xMax = xlist.Max
            xMin = xlist.Min()
            Dim ylist As List(Of Double) = pt3DList.Select(Function(x) x.Y).ToList
            yMax = ylist.Max()
            yMin = ylist.Min()
        End Sub
        ''' <summary>
        ''' Linear scan with tolerance, so building the point list costs time proportional to the
        ''' square of the point count.
        ''' </summary>
        Private Function IsContains(PtList As List(Of CxXYZ), targetPt As CxXYZ) As Boolean
            For Each tempPt In PtList
                If tempPt.IsSameXyz(targetPt, 0.38) Then Return True
            Next
            Return False
        End Function
        ''' <summary>
        ''' 获取下一个标高的MinZ值
        ''' </summary>
        ''' <returns>下一个标高的MinZ值</returns>
        Private Function GetLevelMaxZ() As Double
            ' Returns the first LevelList entry above Box's top, or that top itself when none is
            ' higher. Example: {0, 10, 20} with Box.Max.Z = 12 gives 20.
            For i = 0 To LevelList.Count - 1
                Dim temp As Double = LevelList(i)
                If temp > Me.Box.Max.Z Then
                    Return temp
                End If
            Next
            Return Me.Box.Max.Z
        End Function
        ''' <summary>
        ''' 获取楼梯投影到当前视图的剪裁盒子
        ''' </summary>
        ''' <param name="doc">Revit文档</param>
        ''' <param name="drawNameSetting">视图名称绘制配置</param>
        ''' <param name="exp">视口偏移量0.1m</param>
        ''' <returns>视口剪裁盒子</returns>
        Public Function GetStairPlanBoxList(doc As Document,
                                            drawNameSetting As DrawNameClass,
                                            exp As Double) As BoundingBoxXYZ
            ' Only the first listed level that holds any of these stairs produces a box; the
            ' Return inside the loop ends the search.
            If Stairs.Count = 0 Then Return Nothing
            For Each id As ElementId In drawNameSetting.ListId
                Dim tempLevel = doc.GetElement(id)
                '获取所有的楼梯图元
                Dim eles = GetRevitElementClass.GetElementByClassName(doc, "楼梯", tempLevel)
                Dim iids = eles.Select(Function(x) x.Id).ToList
                '如果当前楼层不存在楼梯图元,则跳过
                If iids.Count = 0 Then
                    Continue For
                End If
                '找出this下在当前视图下的楼梯
                Dim templist = New List(Of Stairs)
                For Each Item In Stairs
                    If iids.Contains(Item.Id) Then
                        templist.Add(Item)
                    End If
                Next
                If templist.Count = 0 Then
                    Continue For
                End If
                '按照高度进行排序
                templist = templist.OrderBy(Function(x) x.get_BoundingBox(doc.ActiveView).Min.Z).ToList()
                Dim tempBox = New BoundingBoxXYZ
                ' Swapping X and Y and negating Z still gives a right-handed frame, since Y × X =
                ' −Z.
                Dim planTransfrom = Transform.Identity
                planTransfrom.BasisX = XYZ.BasisY
                planTransfrom.BasisY = XYZ.BasisX
                planTransfrom.BasisZ = XYZ.BasisZ.Negate
                tempBox.Transform = planTransfrom
                ' In plan the box covers Box, and in height it spans from the lowest stair's
                ' bottom up 1.2 m, converted with 0.3048. maxpt holds Box's minimum corner and
                ' mixpt its maximum; the per-axis Min/Max below puts them in order.
                Dim mixpt As XYZ = New XYZ(Me.Box.Max.X,
                                           Me.Box.Max.Y,
                                           templist.First.get_BoundingBox(doc.ActiveView).Min.Z + (1.2) / 0.3048)
                Dim maxpt As XYZ = New XYZ(Me.Box.Min.X,
                                           Me.Box.Min.Y,
                                           templist.First.get_BoundingBox(doc.ActiveView).Min.Z)
                ' In the plan frame X and Y swap and Z changes sign, so the corners can come out
                ' reversed. Example: world heights 3 and 6.94 become −3 and −6.94.
                Dim _Min As XYZ = planTransfrom.Inverse.OfPoint(maxpt)
                Dim _Max As XYZ = planTransfrom.Inverse.OfPoint(mixpt)
                tempBox.Min = New XYZ(Math.Min(_Min.X, _Max.X), Math.Min(_Min.Y, _Max.Y), Math.Min(_Min.Z, _Max.Z))
                tempBox.Max = New XYZ(Math.Max(_Min.X, _Max.X), Math.Max(_Min.Y, _Max.Y), Math.Max(_Min.Z, _Max.Z))
                ' The box is expanded twice by exp through ZoomBoxX.
                Return ZoomBoxX(ZoomBoxX(tempBox, exp), exp)
            Next
            ' Reached when no listed level contains any of these stairs.
            Return Nothing
        End Function
    End Class
End Class
