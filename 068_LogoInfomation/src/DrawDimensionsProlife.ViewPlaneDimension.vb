' Places automatic dimensions on selected elements in the active Revit plan view and can also hand
' them to a plan tagging routine. For each selected reference the method skips grids, imports,
' views, elements with no box in the active view and elements with cylindrical faces. It then
' gathers the element's faces and edges and the parts built from it. Door and window instances
' hosted in straight walls may swap their own edges for vertical edges of the host wall. Edge
' endpoints are grouped by X and by Y, and the outermost groups feed up to four two-reference
' dimensions, each in its own start–commit cycle on the shared transaction. IDs of skipped curved
' elements are reported once, after the loop.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports RevitLib

Partial Public Class DrawDimensionsProlife
    Implements IExternalEventHandler
    ''' <summary>
    ''' Runs over every selected reference; ts must not be started on entry, because each side calls
    ''' ts.Start and then either Commit or RollBack. Tops, Buttons, Lefts and Rights choose the
    ''' sides to dimension. A failure on one side is rolled back and shown, and the loop carries on
    ''' with the next side and the next element.
    ''' </summary>
    Public Sub ViewPlaneDimension(doc As Document, uidoc As UIDocument, ts As Transaction,
                                  selectReference As List(Of Reference),
                                  Tops As Boolean, Buttons As Boolean, Lefts As Boolean, Rights As Boolean,
                                  Optional DrawDimension As Boolean = True,
                                  Optional DrawMaskant As Boolean = False)
        ' Shared across the whole loop: filled by GetDimensionType on the first element that
        ' yields at least two coordinate groups, then kept for later elements.
        Dim dimType As DimensionType = Nothing
        ' Collects IDs of elements skipped for curved faces, joined by "、"; stays empty when none
        ' were found, which suppresses the closing message.
        Dim exceptionstr As String = ""
        For Each sref In selectReference
            Dim ele = doc.GetElement(sref.ElementId)
            If TypeOf ele Is Grid Then
                Continue For
            End If
            If TypeOf ele Is ImportInstance Then Continue For
            If ele.Category IsNot Nothing Then
                ' An element whose category is named "视图" is skipped unless its type exists and is
                ' named "楼层平面"; other categories pass whatever their type, and a null category
                ' passes too.
                If doc.GetElement(ele.GetTypeId()) Is Nothing OrElse doc.GetElement(ele.GetTypeId()).Name <> "楼层平面" Then
                    If ele.Category.Name = "视图" Then
                        Continue For
                    End If
                End If
            End If
            ' The view box is needed later to place the dimension lines, so an element without one
            ' is passed over.
            If ele.BoundingBox(uidoc.ActiveView) Is Nothing Then
                Continue For
            End If
            '圆柱面
            Dim cylinderFaceList = PublicClass.GetAllCylinFaceList(doc, ele)
            ' Any cylindrical face excludes the element; for example IDs 101 then 205 build the
            ' text "101、205".
            If cylinderFaceList IsNot Nothing AndAlso cylinderFaceList.Count > 0 Then
                If exceptionstr = "" Then
                    exceptionstr &= ele.Id.ToString
                Else
                    exceptionstr &= "、" & ele.Id.ToString
                End If
                Continue For
            End If
            '隔板
            Dim partEle As List(Of Element) = New FilteredElementCollector(doc, doc.ActiveView.Id).OfCategory(CType(-2000260, BuiltInCategory)).ToList
            If partEle IsNot Nothing AndAlso partEle.Count > 0 Then
                partEle = partEle.Where(Function(x) CType(x, Part).GetSolidInPartList IsNot Nothing AndAlso
                                                CType(x, Part).GetSolidInPartList.OwnerIds IsNot Nothing AndAlso
                                                CType(x, Part).GetSolidInPartList.OwnerIds.Contains(sref.ElementId)).ToList()
            End If
            '获取构件面OfClass
            Dim pfList = PublicClass.GetAllFaceList(doc, ele)
            '获取所有边线
            Dim ell = PublicClass.GetAllEdgeList(doc, ele)
            '门窗是否标门窗长度
            Dim isMenchuang As Boolean = False
            ' Door or window detection goes by the value of the "类别" parameter ("门" or "窗"), not
            ' by the .NET type.
            If ele.GetParameters("类别").Count > 0 AndAlso (ele.GetParameters("类别")(0).AsValueString = "门" OrElse ele.GetParameters("类别")(0).AsValueString = "窗") Then
                ' Instances that have "百叶风口角度", or whose type has "窗台外挑宽度", keep their own edges
                ' and skip the host-wall handling.
                If ele.GetParameters("百叶风口角度").Count = 0 AndAlso
                    doc.GetElement(ele.GetTypeId()).GetParameters("窗台外挑宽度").Count = 0 Then
                    ' The cast assumes a FamilyInstance; an instance without a host is skipped
                    ' entirely, with no dimensions drawn.
                    Dim doorHost = CType(ele, FamilyInstance).Host
                    If doorHost Is Nothing Then Continue For
                    If TypeOf doorHost Is Wall Then
                        ' Curved host walls are skipped, so the cast to Line below only sees walls
                        ' with a non-cyclic location curve.
                        If CType(doorHost.Location, LocationCurve).Curve.IsCyclic Then
                            Continue For
                        End If
                        Dim dorls = CType(doorHost.Location, LocationCurve).Curve
                        Dim wallls = CType(dorls, Line)
                        Dim doorhostEdl = PublicClass.GetAllEdgeList(doc, doorHost)
                        Dim doorhostPtList = New List(Of XYZ)
                        ' Points come from the element's own edges (ell), not the wall's, so the
                        ' band below measures the door or window itself.
                        For Each edll In ell
                            If edll.AsCurve.IsCyclic Then
                                Continue For
                            End If
                            doorhostPtList.Add(edll.Evaluate(0))
                            doorhostPtList.Add(edll.Evaluate(1))
                        Next
                        If doorhostPtList.Count = 0 Then Continue For
                        ' Builds a frame with X along the wall, Z up and Y horizontal across the
                        ' wall; with a zero origin the inverse gives plain local coordinates. For
                        ' a wall running along world +Y, BasisY = Z × (0,1,0) = (-1,0,0), so the
                        ' world point (2,5,0) gets local Y = -2.
                        Dim doorTransform = Transform.Identity
                        doorTransform.BasisX = wallls.Direction
                        doorTransform.BasisZ = XYZ.BasisZ
                        doorTransform.BasisY = XYZ.BasisZ.CrossProduct(wallls.Direction)
                        ' doormnY and doormxY bound the element's extent across the wall in that
                        ' frame.
                        Dim doormnY = doorhostPtList.Select(Function(x) doorTransform.Inverse.OfPoint(x).Y).Min
                        Dim doormxY = doorhostPtList.Select(Function(x) doorTransform.Inverse.OfPoint(x).Y).Max
                        Dim doorhostPl As List(Of Edge) = doorhostEdl.Where(Function(dhel)
                                                                                ' Only straight edges pointing up along +Z are kept;
                                                                                ' an edge whose direction is -Z fails
                                                                                ' IsAlmostEqualTo and is rejected.
                                                                                If Not TypeOf dhel.AsCurve Is Line OrElse Not CType(dhel.AsCurve, Line).Direction.Normalize.IsAlmostEqualTo(XYZ.BasisZ) Then
                                                                                    Return False
                                                                                End If

                                                                                Dim dhpt0 = doorTransform.Inverse.OfPoint(dhel.AsCurve.GetEndPoint(0))
                                                                                Dim dhpt1 = doorTransform.Inverse.OfPoint(dhel.AsCurve.GetEndPoint(1))

                                                                                ' Both endpoints must lie outside the band by at
                                                                                ' least 0.0001. With a band of 1.0 to 1.5, Y = 2.0
                                                                                ' passes, Y = 1.50005 fails as within tolerance, and
                                                                                ' Y = 1.2 fails as inside.
                                                                                Dim jd = (dhpt0.Y > doormxY OrElse dhpt0.Y < doormnY) AndAlso
                                                Not (dhpt0.Y > doormxY AndAlso Math.Abs(dhpt0.Y - doormxY) < 0.0001) AndAlso
                                                Not (dhpt0.Y < doormnY AndAlso Math.Abs(dhpt0.Y - doormnY) < 0.0001) AndAlso
                                                (dhpt1.Y > doormxY OrElse dhpt1.Y < doormnY) AndAlso
                                                Not (dhpt1.Y > doormxY AndAlso Math.Abs(dhpt1.Y - doormxY) < 0.0001) AndAlso
                                            Not (dhpt1.Y < doormnY AndAlso Math.Abs(dhpt1.Y - doormnY) < 0.0001)
                                                                                Return jd
                                                                            End Function).ToList
                        ' When no host edge qualifies, the element keeps its own edges and
                        ' isMenchuang stays False; this flag is forwarded only to
                        ' ToRightDimension.
                        If doorhostPl.Count > 0 Then
                            ell = doorhostPl
                            isMenchuang = True
                        End If
                    Else
                        ' A door or window hosted by anything other than a wall is skipped.
                        Continue For
                    End If
                End If
            End If
            ' Each key is the first coordinate seen for its group; pointRefDict groups endpoints
            ' by X, and pointRefDict2 (next line) by Y.
            Dim pointRefDict = New Dictionary(Of Double, List(Of PtReference)) '点(Y)及其所属的reference
            Dim pointRefDict2 = New Dictionary(Of Double, List(Of PtReference)) '点(Y)及其所属的reference
            If DrawDimension Then
                ' Reads the view scale from "视图比例"; a value of -1 falls back to "比例值 1:". Both
                ' reads assume the parameter exists.
                Dim pointscale = CInt(uidoc.ActiveView.GetParameters("视图比例")(0).AsInteger)
                If pointscale = -1 Then
                    pointscale = CInt(uidoc.ActiveView.GetParameters("比例值 1:")(0).AsInteger)
                End If
                ' Cyclic edges are ignored and endpoints without a reference are dropped.
                ' ListContains returns an existing key within 0.001 through keyout, so X = 1.0000
                ' and then 1.0004 share key 1.0, while 1.002 opens a new group.
                For Each pfedge In ell
                    If pfedge.AsCurve.IsCyclic Then Continue For
                    Dim pedgtpt = pfedge.AsCurve.GetEndPoint(0)
                    Dim pedgtptRef = pfedge.GetEndPointReference(0)
                    If pedgtptRef IsNot Nothing Then
                        Dim keyout1 As Double
                        If ListContains(pedgtpt.X, pointRefDict.Keys.ToList, keyout1, 0.001) Then
                            pointRefDict(keyout1).Add(New PtReference(pedgtpt, pedgtptRef))
                        Else
                            pointRefDict.Add(pedgtpt.X, {New PtReference(pedgtpt, pedgtptRef)}.ToList)
                        End If
                    End If
                    Dim pedgtpt2 = pfedge.AsCurve.GetEndPoint(1)
                    Dim pedgtptRef2 = pfedge.GetEndPointReference(1)
                    If pedgtptRef2 IsNot Nothing Then
                        Dim keyout As Double
                        If ListContains(pedgtpt2.X, pointRefDict.Keys.ToList, keyout, 0.001) Then
                            pointRefDict(keyout).Add(New PtReference(pedgtpt2, pedgtptRef2))
                        Else
                            pointRefDict.Add(pedgtpt2.X, {New PtReference(pedgtpt2, pedgtptRef2)}.ToList)
                        End If
                    End If
                Next
                ' Two or more groups are needed for a non-zero span, and so that the indexes 1 and
                ' Count-2 used below exist.
                If pointRefDict.Count > 1 Then
                    If dimType Is Nothing Then
                        dimType = GetDimensionType(doc, uidoc, ts, ele, pointRefDict)
                    End If
                    Dim cenPt1 = ele.BoundingBox(uidoc.ActiveView).Min
                    Dim cenPt2 = ele.BoundingBox(uidoc.ActiveView).Max
                    ' The offset is 10 paper millimetres times the scale, converted to feet (304.8
                    ' mm per foot); at scale 100 it is 1000/304.8 ≈ 3.28 ft. This line lies below
                    ' the box's minimum Y and the next lies above its maximum Y, both at the box's
                    ' top Z and running along the view's right direction.
                    Dim topDimLine = Line.CreateUnbound(New XYZ(cenPt1.X, cenPt1.Y - 10 * pointscale / 304.8, cenPt2.Z), uidoc.ActiveView.RightDirection)
                    Dim LeftDimLine = Line.CreateUnbound(New XYZ(cenPt2.X, cenPt2.Y + 10 * pointscale / 304.8, cenPt2.Z), uidoc.ActiveView.RightDirection)
                    ' Groups are ordered by ascending X, so First is the leftmost column and Last
                    ' the rightmost.
                    Dim pointRefList = pointRefDict.OrderBy(Function(x) x.Key).ToList
                    '标注图元上部
                    If Tops Then
                        ' Orders the first two and last two groups by descending Y so each group's
                        ' first item is its highest point; with only two groups the same lists are
                        ' simply sorted twice. The whole list also goes to
                        ' ZeroValueDimensionToRight.
                        pointRefList(0) = New KeyValuePair(Of Double, List(Of PtReference))(pointRefList.First.Key, pointRefList.First.Value.OrderByDescending(Function(x) x.Pt.Y).ToList)
                        pointRefList(1) = New KeyValuePair(Of Double, List(Of PtReference))(pointRefList(1).Key, pointRefList(1).Value.OrderByDescending(Function(x) x.Pt.Y).ToList)
                        pointRefList(pointRefList.Count - 1) = New KeyValuePair(Of Double, List(Of PtReference))(pointRefList(pointRefList.Count - 1).Key, pointRefList(pointRefList.Count - 1).Value.OrderByDescending(Function(x) x.Pt.Y).ToList)
                        pointRefList(pointRefList.Count - 2) = New KeyValuePair(Of Double, List(Of PtReference))(pointRefList(pointRefList.Count - 2).Key, pointRefList(pointRefList.Count - 2).Value.OrderByDescending(Function(x) x.Pt.Y).ToList)
                        ' Highest points of the leftmost and rightmost columns give the overall
                        ' width along the top.
                        Dim refArr As New ReferenceArray
                        refArr.Append(pointRefList.First.Value.First.Ref)
                        refArr.Append(pointRefList.Last.Value.First.Ref)
                        'new一个尺寸标注。参照上下参照、尺寸线，相交链接成的引用数组(Left)
                        Dim newDim As Dimension = Nothing
                        Try
                            ts.Start("绘制尺寸标注")
                            ' LeftDimLine is the line above the element's box, so the top
                            ' dimension is drawn there.
                            newDim = doc.Create.NewDimension(uidoc.ActiveView, LeftDimLine, refArr)
                            '标注到右边
                            If newDim.Value = 0 OrElse newDim.Value < Math.Abs((pointRefList.First.Key - pointRefList.Last.Key) / 2) Then
                                ZeroValueDimensionToRight(doc, uidoc, ele, pointRefList, LeftDimLine, newDim)
                            End If
                            '没有空间，就标到右边
                            If newDim.BoundingBox(uidoc.ActiveView) Is Nothing Then
                                ToRightDimension(doc, uidoc, ele, newDim.References(0), newDim.References(1), LeftDimLine, newDim, isMenchuang)
                            End If
                            ' Sets the first "引线" parameter to 0 and attaches the "尺寸标记" entity
                            ' inside the same transaction.
                            newDim.GetParameters("引线")(0).Set(0)
                            '添加属性
                            RevitDBOClass.AddProperty(newDim, RevitDBOClass.GetEntity("尺寸标记", doc))

                            ' DeleDimsion runs inside this transaction, so a rollback also undoes
                            ' its changes.
                            DeleDimsion(doc, partEle, "Top")
                            doc.Regenerate()
                            ts.Commit()
                            ' The entity values are written after Commit: the side label, the
                            ' function name, and the owner ID. Str gives positive numbers a
                            ' leading space, so ID 4521 is stored as " 4521".
                            RevitDBOClass.SetEntityValue(newDim, "描述", "Top", doc)
                            RevitDBOClass.SetEntityValue(newDim, "所属功能", "尺寸标注", doc)
                            RevitDBOClass.SetEntityValue(newDim, "所属id", Str(sref.ElementId.IntegerValue), doc)
                        Catch ex As Exception
                            ' Only this side is undone; the error text and stack trace are shown
                            ' and processing goes on.
                            ts.RollBack()
                            MsgBox(ex.Message & ex.StackTrace)
                        End Try
                    End If
                    '标注图元下部
                    If Buttons Then
                        ' Bottom re-sorts the same groups by ascending Y so each first item is the
                        ' lowest point, replacing any ordering left by Tops.
                        pointRefList(0) = New KeyValuePair(Of Double, List(Of PtReference))(pointRefList.First.Key, pointRefList.First.Value.OrderBy(Function(x) x.Pt.Y).ToList)
                        pointRefList(1) = New KeyValuePair(Of Double, List(Of PtReference))(pointRefList(1).Key, pointRefList(1).Value.OrderBy(Function(x) x.Pt.Y).ToList)
                        pointRefList(pointRefList.Count - 1) = New KeyValuePair(Of Double, List(Of PtReference))(pointRefList(pointRefList.Count - 1).Key, pointRefList(pointRefList.Count - 1).Value.OrderBy(Function(x) x.Pt.Y).ToList)
                        pointRefList(pointRefList.Count - 2) = New KeyValuePair(Of Double, List(Of PtReference))(pointRefList(pointRefList.Count - 2).Key, pointRefList(pointRefList.Count - 2).Value.OrderBy(Function(x) x.Pt.Y).ToList)
                        Dim refArr As New ReferenceArray
                        refArr.Append(pointRefList.First.Value.First.Ref)
                        refArr.Append(pointRefList.Last.Value.First.Ref)
                        'new一个尺寸标注。参照上下参照、尺寸线，相交链接成的引用数组(Top)
                        Dim newDim As Dimension = Nothing
                        Try
                            ts.Start("绘制尺寸标注")
                            ' topDimLine is the line below the box's minimum Y.
                            newDim = doc.Create.NewDimension(uidoc.ActiveView, topDimLine, refArr)
                            '标注到右边
                            If newDim.Value = 0 OrElse newDim.Value < Math.Abs((pointRefList.First.Key - pointRefList.Last.Key) / 2) Then
                                ZeroValueDimensionToRight(doc, uidoc, ele, pointRefList, topDimLine, newDim)
                            End If
                            '没有空间，就标到右边
                            If newDim.BoundingBox(uidoc.ActiveView) Is Nothing Then
                                ToRightDimension(doc, uidoc, ele, newDim.References(0), newDim.References(1), topDimLine, newDim, isMenchuang)
                            End If
                            newDim.GetParameters("引线")(0).Set(0)
                            '添加属性
                            RevitDBOClass.AddProperty(newDim, RevitDBOClass.GetEntity("尺寸标记", doc))

                            DeleDimsion(doc, partEle, "Bottom")
                            doc.Regenerate()
                            ts.Commit()
                            RevitDBOClass.SetEntityValue(newDim, "描述", "Bottom", doc)
                            RevitDBOClass.SetEntityValue(newDim, "所属功能", "尺寸标注", doc)
                            RevitDBOClass.SetEntityValue(newDim, "所属id", Str(sref.ElementId.IntegerValue), doc)
                        Catch ex As Exception
                            ts.RollBack()
                            MsgBox(ex.Message & ex.StackTrace)
                        End Try
                    End If
                End If
                ' Second pass over the same edges, grouping endpoints by Y with the same 0.001
                ' tolerance and reference filter.
                For Each pfedge In ell
                    If pfedge.AsCurve.IsCyclic Then Continue For
                    Dim pedgtpt = pfedge.AsCurve.GetEndPoint(0)
                    Dim pedgtptRef = pfedge.GetEndPointReference(0)
                    If pedgtptRef IsNot Nothing Then
                        Dim keyout As Double
                        If ListContains(pedgtpt.Y, pointRefDict2.Keys.ToList, keyout, 0.001) Then
                            pointRefDict2(keyout).Add(New PtReference(pedgtpt, pedgtptRef))
                        Else
                            pointRefDict2.Add(pedgtpt.Y, {New PtReference(pedgtpt, pedgtptRef)}.ToList)
                        End If
                    End If
                    Dim pedgtpt2 = pfedge.AsCurve.GetEndPoint(1)
                    Dim pedgtptRef2 = pfedge.GetEndPointReference(1)
                    If pedgtptRef2 IsNot Nothing Then
                        Dim keyout As Double
                        If ListContains(pedgtpt2.Y, pointRefDict2.Keys.ToList, keyout, 0.001) Then
                            pointRefDict2(keyout).Add(New PtReference(pedgtpt2, pedgtptRef2))
                        Else
                            pointRefDict2.Add(pedgtpt2.Y, {New PtReference(pedgtpt2, pedgtptRef2)}.ToList)
                        End If
                    End If
                Next
                If pointRefDict2.Count > 1 Then
                    If dimType Is Nothing Then
                        dimType = GetDimensionType(doc, uidoc, ts, ele, pointRefDict2)
                    End If
                    Dim cenPt1 = ele.BoundingBox(uidoc.ActiveView).Min
                    Dim cenPt2 = ele.BoundingBox(uidoc.ActiveView).Max
                    ' Vertical lines along the view's up direction: one offset left of the box's
                    ' minimum X and one right of its maximum X, using the same paper-scaled
                    ' offset.
                    Dim leftDimLine = Line.CreateUnbound(New XYZ(cenPt1.X - 10 * pointscale / 304.8, cenPt1.Y, cenPt2.Z), uidoc.ActiveView.UpDirection)
                    Dim rightDimLine = Line.CreateUnbound(New XYZ(cenPt2.X + 10 * pointscale / 304.8, cenPt2.Y, cenPt2.Z), uidoc.ActiveView.UpDirection)
                    ' Rows are ordered by ascending Y, so First is the lowest row and Last the
                    ' highest.
                    Dim pointRefList2 = pointRefDict2.OrderBy(Function(x) x.Key).ToList
                    '标注图元左部
                    If Lefts Then
                        ' Left orders the end rows by ascending X so each first item is the
                        ' leftmost point; the lowest and highest rows then give the overall
                        ' height.
                        pointRefList2(0) = New KeyValuePair(Of Double, List(Of PtReference))(pointRefList2.First.Key, pointRefList2.First.Value.OrderBy(Function(x) x.Pt.X).ToList)
                        pointRefList2(1) = New KeyValuePair(Of Double, List(Of PtReference))(pointRefList2(1).Key, pointRefList2(1).Value.OrderBy(Function(x) x.Pt.X).ToList)
                        pointRefList2(pointRefList2.Count - 1) = New KeyValuePair(Of Double, List(Of PtReference))(pointRefList2(pointRefList2.Count - 1).Key, pointRefList2(pointRefList2.Count - 1).Value.OrderBy(Function(x) x.Pt.X).ToList)
                        pointRefList2(pointRefList2.Count - 2) = New KeyValuePair(Of Double, List(Of PtReference))(pointRefList2(pointRefList2.Count - 2).Key, pointRefList2(pointRefList2.Count - 2).Value.OrderBy(Function(x) x.Pt.X).ToList)
                        Dim refArr As New ReferenceArray
                        refArr.Append(pointRefList2.First.Value.First.Ref)
                        refArr.Append(pointRefList2.Last.Value.First.Ref)
                        'new一个尺寸标注。参照上下参照、尺寸线，相交链接成的引用数组(Left)
                        Dim newDim As Dimension = Nothing
                        Try
                            ts.Start("绘制尺寸标注")
                            newDim = doc.Create.NewDimension(uidoc.ActiveView, leftDimLine, refArr)
                            '标注到右边
                            If newDim.Value = 0 OrElse newDim.Value < Math.Abs((pointRefList2.First.Key - pointRefList2.Last.Key) / 2) Then
                                ZeroValueDimensionToRight(doc, uidoc, ele, pointRefList2, leftDimLine, newDim)
                            End If
                            '没有空间，就标到右边
                            If newDim.BoundingBox(uidoc.ActiveView) Is Nothing Then
                                ToRightDimension(doc, uidoc, ele, newDim.References(0), newDim.References(1), leftDimLine, newDim, isMenchuang)
                            End If
                            newDim.GetParameters("引线")(0).Set(0)
                            '添加属性
                            RevitDBOClass.AddProperty(newDim, RevitDBOClass.GetEntity("尺寸标记", doc))

                            DeleDimsion(doc, partEle, "Left")

                            ts.Commit()
                            RevitDBOClass.SetEntityValue(newDim, "描述", "Left", doc)
                            RevitDBOClass.SetEntityValue(newDim, "所属功能", "尺寸标注", doc)
                            RevitDBOClass.SetEntityValue(newDim, "所属id", Str(sref.ElementId.IntegerValue), doc)
                        Catch ex As Exception
                            ts.RollBack()
                            MsgBox(ex.Message & ex.StackTrace)
                        End Try
                    End If
                    '标注图元右部
                    If Rights Then
                        ' Right orders the end rows by descending X so each first item is the
                        ' rightmost point of its row.
                        pointRefList2(0) = New KeyValuePair(Of Double, List(Of PtReference))(pointRefList2.First.Key, pointRefList2.First.Value.OrderByDescending(Function(x) x.Pt.X).ToList)
                        pointRefList2(1) = New KeyValuePair(Of Double, List(Of PtReference))(pointRefList2(1).Key, pointRefList2(1).Value.OrderByDescending(Function(x) x.Pt.X).ToList)
                        pointRefList2(pointRefList2.Count - 1) = New KeyValuePair(Of Double, List(Of PtReference))(pointRefList2(pointRefList2.Count - 1).Key, pointRefList2(pointRefList2.Count - 1).Value.OrderByDescending(Function(x) x.Pt.X).ToList)
                        pointRefList2(pointRefList2.Count - 2) = New KeyValuePair(Of Double, List(Of PtReference))(pointRefList2(pointRefList2.Count - 2).Key, pointRefList2(pointRefList2.Count - 2).Value.OrderByDescending(Function(x) x.Pt.X).ToList)
                        Dim refArr As New ReferenceArray
                        refArr.Append(pointRefList2.First.Value.First.Ref)
                        refArr.Append(pointRefList2.Last.Value.First.Ref)
                        'new一个尺寸标注。参照上下参照、尺寸线，相交链接成的引用数组(Right)
                        Dim newDimR As Dimension = Nothing
                        Try
                            ts.Start("绘制尺寸标注")
                            ' Uses its own variable newDimR, so it does not share the dimension
                            ' from the left side.
                            newDimR = doc.Create.NewDimension(uidoc.ActiveView, rightDimLine, refArr)
                            '标注到右边
                            If newDimR.Value = 0 OrElse newDimR.Value < Math.Abs((pointRefList2.First.Key - pointRefList2.Last.Key) / 2) Then
                                ZeroValueDimensionToRight(doc, uidoc, ele, pointRefList2, rightDimLine, newDimR)
                            End If
                            '没有空间，就标到右边
                            If newDimR.BoundingBox(uidoc.ActiveView) Is Nothing Then
                                ToRightDimension(doc, uidoc, ele, newDimR.References(0), newDimR.References(1), rightDimLine, newDimR, isMenchuang)
                            End If
                            newDimR.GetParameters("引线")(0).Set(0)
                            '添加属性
                            RevitDBOClass.AddProperty(newDimR, RevitDBOClass.GetEntity("尺寸标记", doc))

                            DeleDimsion(doc, partEle, "Right")

                            ts.Commit()
                            RevitDBOClass.SetEntityValue(newDimR, "描述", "Right", doc)
                            RevitDBOClass.SetEntityValue(newDimR, "所属功能", "尺寸标注", doc)
                            RevitDBOClass.SetEntityValue(newDimR, "所属id", Str(sref.ElementId.IntegerValue), doc)
                        Catch ex As Exception
                            ts.RollBack()
                            MsgBox(ex.Message & ex.StackTrace)
                        End Try
                    End If
                End If
            End If
            '平面视图标过门窗开洞的位置时 在左右两端绘制平面图形标注-------------------------
            If DrawMaskant Then

                ' Recomputes the part list on its own, so this branch works even when
                ' DrawDimension is False.
                Dim partEle2 As List(Of Element) = New FilteredElementCollector(doc, doc.ActiveView.Id).OfCategory(CType(-2000260, BuiltInCategory)).ToList
                If partEle2 IsNot Nothing AndAlso partEle2.Count > 0 Then
                    partEle2 = partEle2.Where(Function(x) CType(x, Part).GetSolidInPartList IsNot Nothing AndAlso
                                    CType(x, Part).GetSolidInPartList.OwnerIds IsNot Nothing AndAlso
                                    CType(x, Part).GetSolidInPartList.OwnerIds.Contains(sref.ElementId)).ToList()
                End If

                'XY面
                Dim maxFaceZ As Double = Double.MinValue
                Dim maxFace As PlanarFace = Nothing
                Dim minFaceZ As Double = Double.MaxValue
                Dim minFace As PlanarFace = Nothing
                ' Keeps planar faces whose normal is within one degree (π/180 ≈ 0.01745 rad) of
                ' straight up or down, and tracks the lowest and highest face origins by Z.
                For Each pf In pfList.Where(Function(x) x.FaceNormal.AngleTo(XYZ.BasisZ) < Math.PI / 180 OrElse x.FaceNormal.AngleTo(XYZ.BasisZ.Negate()) < Math.PI / 180).ToList
                    If pf.Origin.Z > maxFaceZ Then
                        maxFaceZ = pf.Origin.Z
                        maxFace = pf
                    End If
                    If pf.Origin.Z < minFaceZ Then
                        minFaceZ = pf.Origin.Z
                        minFace = pf
                    End If
                Next
                'Bottom
                If minFace IsNot Nothing Then
                    ' The lowest horizontal face is passed first; ell may hold host-wall edges
                    ' when the door or window handling replaced them.
                    DrawMaskantTagInPlanview(ele, minFace, ell, pfList, partEle2, ts)
                Else
                    'Top
                    If maxFace IsNot Nothing Then
                        DrawMaskantTagInPlanview(ele, maxFace, ell, pfList, partEle2, ts)
                    End If
                End If
            End If

        Next
        ' One message, shown after all elements, lists every element skipped for curved faces.
        If exceptionstr <> "" Then
            MsgBox("构件(ID:" & exceptionstr & ")包含曲面，请使用其他标注方式标注！", MsgBoxStyle.Information, "提示")
        End If
    End Sub


End Class
