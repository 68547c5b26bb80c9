' Adds overall dimensions to elements selected in the active view, one element at a time. For each
' element that passes the type, visibility, curved-face and host checks, ViewSectionDimension
' collects the end-point references of its straight edges and groups them twice. Grouping by world
' Z feeds vertical dimensions on lines beside the element (Lefts, Rights). Grouping by horizontal
' position across the view feeds horizontal dimensions above and below it (Tops, Buttons). Each
' dimension runs in its own Start and Commit of the shared ts, so a failure rolls back only that
' one and the loop carries on; DrawMaskant separately hands a chosen planar face to
' DrawMaskantTagInSectionview.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports System.Windows.Forms
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Visual
Imports Autodesk.Revit.Exceptions
Imports Autodesk.Revit.DB.Architecture
Imports System.IO
Imports RevitLib
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports System.ComponentModel

Partial Public Class DrawDimensionsProlife
    Implements IExternalEventHandler

    ''' <summary>
    ''' Lefts, Rights, Tops and Buttons pick which of the four dimensions are attempted for each
    ''' element. DrawDimension gates all four, and DrawMaskant independently gates the tag step at
    ''' the end of each iteration. ts must not already be started on entry, because every dimension
    ''' block calls ts.Start itself.
    ''' </summary>
    Public Sub ViewSectionDimension(doc As Document, uidoc As UIDocument, ts As Transaction, selectReference As List(Of Reference), Tops As Boolean, Buttons As Boolean, Lefts As Boolean, Rights As Boolean, Optional DrawDimension As Boolean = True, Optional DrawMaskant As Boolean = False)
        ' Declared outside the loop, so GetDimensionType runs at most once per call, for the first
        ' element that reaches two or more reference groups; later elements keep that result.
        Dim dimtype As Autodesk.Revit.DB.DimensionType = Nothing
        For Each ref As Reference In selectReference


            ' Grids, import instances, elements whose category name is 视图, and elements without a
            ' bounding box in the active view are passed over before any geometry is read.
            Dim el As Element = doc.GetElement(ref.ElementId)
            If TypeOf el Is Autodesk.Revit.DB.Grid Then
                Continue For
            ElseIf TypeOf el Is Autodesk.Revit.DB.ImportInstance Then
                Continue For
            ElseIf el.Category.Name = "视图" Then
                Continue For
            End If

            ' The same view bounding box is read again later to place the offset dimension lines,
            ' so an element without one could not be dimensioned.
            If el.BoundingBox(uidoc.ActiveView) Is Nothing Then
                Continue For
            End If

            ' Any cylindrical face ends the element with a message naming its id, since only
            ' straight edges and planar faces are handled below.
            Dim ClyindricalFaceLists As List(Of Autodesk.Revit.DB.CylindricalFace) = PublicClass.GetAllCylinFaceList(doc, el)
            If ClyindricalFaceLists IsNot Nothing AndAlso ClyindricalFaceLists.Count > 0 Then
                MsgBox("构件(ID:" & Str(el.Id.IntegerValue) & ")包含曲面，请使用其他标注方式标注！", MsgBoxStyle.Information, "提示")
                Continue For
            End If

            ' View frame whose inverse maps a world point to view-local coordinates: X along the
            ' view's right direction, Y along its up direction, Z along the view direction
            ' (depth). The origin stays at the world origin, so only positions along each axis are
            ' compared.
            Dim GeoFacade As Autodesk.Revit.DB.Transform = Autodesk.Revit.DB.Transform.Identity
            GeoFacade.BasisX = uidoc.ActiveView.RightDirection
            GeoFacade.BasisY = uidoc.ActiveView.UpDirection
            GeoFacade.BasisZ = uidoc.ActiveView.ViewDirection

            Dim FaceLists As List(Of Autodesk.Revit.DB.PlanarFace) = PublicClass.GetAllFaceList(doc, el)
            Dim EdgeLists As List(Of Autodesk.Revit.DB.Edge) = PublicClass.GetAllEdgeList(doc, el)

            ' All dimensions already in the active view, narrowed below to those sitting at the
            ' element's location; that list is what each DeleDimsion call receives.
            Dim DoorList As List(Of Element) = New FilteredElementCollector(doc, doc.ActiveView.Id).OfCategory(BuiltInCategory.OST_Dimensions).ToList
            If Not DoorList Is Nothing AndAlso DoorList.Count > 0 Then
                ' Keeps dimensions whose location point lies within 0.1 ft of the element's first
                ' location-curve endpoint, or of its location point. This is checked vertically
                ' (dot with Z) and horizontally (length of the cross with Z).
                Dim elPt As Autodesk.Revit.DB.XYZ = If(TypeOf el.Location Is LocationPoint, CType(el.Location, LocationPoint).Point, CType(el.Location, LocationCurve).Curve.GetEndPoint(0))
                ' Example: an existing dimension 0.05 ft above and 0.08 ft sideways from the
                ' element point is kept, while one 0.2 ft sideways is dropped.
                DoorList = DoorList.Where(Function(x) Math.Abs((CType(x.Location, LocationPoint).Point - elPt).DotProduct(Autodesk.Revit.DB.XYZ.BasisZ)) <= 0.1 AndAlso Math.Abs((CType(x.Location, LocationPoint).Point - elPt).CrossProduct(Autodesk.Revit.DB.XYZ.BasisZ).GetLength) <= 0.1).ToList
            End If

            ' Fangda becomes True only when the element's edges are swapped for its host wall's
            ' edges below; it is passed to every ToRightDimension call.
            Dim Fangda As Boolean = False
            ' Elements whose 类别 reads 门 or 窗, with no 百叶风口角度 parameter on the instance and no
            ' 窗台外挑宽度 on their type, are dimensioned through their host wall. A missing host, a
            ' non-wall host or a cyclic wall location curve ends the element.
            If el.GetParameters("类别").Count > 0 AndAlso (el.GetParameters("类别")(0).AsValueString() = "门" OrElse el.GetParameters("类别")(0).AsValueString() = "窗") Then
                If el.GetParameters("百叶风口角度").Count = 0 AndAlso doc.GetElement(el.GetTypeId).GetParameters("窗台外挑宽度").Count = 0 Then
                    Dim Host As Element = CType(el, Autodesk.Revit.DB.FamilyInstance).Host
                    If Host Is Nothing Then
                        Continue For
                    End If
                    If TypeOf Host Is Wall Then
                        If CType(CType(Host, Wall).Location, LocationCurve).Curve.IsCyclic Then
                            Continue For
                        Else
                            ' Straight wall location line; its direction becomes the X axis of the
                            ' wall-aligned frame built below.
                            Dim CurLine As Line = CType(CType(Host, Wall).Location, LocationCurve).Curve
                            Dim Hoste1LineList As List(Of Edge) = PublicClass.GetAllEdgeList(doc, Host)
                            Dim PtList As New List(Of Autodesk.Revit.DB.XYZ)
                            ' End points of the element's own straight edges; an element with none
                            ' of them is skipped entirely.
                            For Each e As Edge In EdgeLists
                                If e.AsCurve.IsCyclic Then
                                    Continue For
                                End If
                                PtList.Add(e.Evaluate(0))
                                PtList.Add(e.Evaluate(1))
                            Next
                            If PtList.Count = 0 Then
                                Continue For
                            End If
                            ' Wall-aligned frame: X along the wall line, Z along the view
                            ' direction and Y their cross product, so local X is the distance
                            ' along the wall as seen in this view.
                            Dim Ptct As Autodesk.Revit.DB.Transform = Autodesk.Revit.DB.Transform.Identity
                            Ptct.BasisX = CurLine.Direction
                            Ptct.BasisZ = uidoc.ActiveView.ViewDirection
                            Ptct.BasisY = uidoc.ActiveView.ViewDirection.CrossProduct(CurLine.Direction)
                            Dim MinX As Double = PtList.Select(Function(x) Ptct.Inverse.OfPoint(x).X).Min
                            Dim MaxX As Double = PtList.Select(Function(x) Ptct.Inverse.OfPoint(x).X).Max
                            ' Keeps host wall edges whose direction, mapped into the wall frame,
                            ' equals +X: edges running along the wall in the same sense as its
                            ' location line; reversed edges do not match. When any remain, they
                            ' replace the element's edges for all four dimensions and for the
                            ' mask-tag step.
                            Dim hoste1LineList2 As List(Of Edge) = Hoste1LineList.Where(Function(x) Ptct.Inverse.OfVector(x.Evaluate(1) - x.Evaluate(0)).Normalize().IsAlmostEqualTo(Autodesk.Revit.DB.XYZ.BasisX)).ToList
                            If hoste1LineList2.Count > 0 Then
                                EdgeLists = hoste1LineList2
                                Fangda = True
                            End If
                        End If
                    Else
                        Continue For
                    End If
                End If
            End If

            ' EdgePairptRefDic groups edge end-point references by world Z (heights, used for the
            ' vertical dimensions); EdgePairptRefDic1 groups them by view-local X (horizontal
            ' positions, used for the horizontal ones).
            Dim EdgePairptRefDic As New Dictionary(Of Double, List(Of PtReference))
            Dim EdgePairptRefDic1 As New Dictionary(Of Double, List(Of PtReference))
            If DrawDimension Then
                ' Plot scale that sizes the offset of every dimension line; when 视图比例 reads -1,
                ' the value is taken from 比例值 1: instead.
                Dim Scale As Integer = uidoc.ActiveView.GetParameters("视图比例")(0).AsInteger
                If Scale = -1 Then
                    Scale = uidoc.ActiveView.GetParameters("比例值 1:")(0).AsInteger
                End If
                ' Cyclic edges are skipped, and an end point is used only when the edge supplies a
                ' reference for it, because a dimension is built from references, not points.
                For Each e As Edge In EdgeLists
                    If e.AsCurve.IsCyclic Then
                        Continue For
                    End If
                    Dim pt0 As Autodesk.Revit.DB.XYZ = e.AsCurve.GetEndPoint(0)
                    Dim ref0 As Reference = e.GetEndPointReference(0)
                    If Not ref0 Is Nothing Then
                        Dim key As Double = 0
                        ' Heights within 0.001 ft share one group keyed by the first height seen.
                        ' For example, ends at Z 0, 0.0004 and 3.0 give keys 0 and 3.0, with two
                        ' entries under 0. When ListContains reports a match, the entry under key
                        ' is extended.
                        If Not ListContains(pt0.Z, EdgePairptRefDic.Keys.ToList, key, 0.001) Then
                            EdgePairptRefDic.Add(pt0.Z, {New PtReference(pt0, ref0)}.ToList)
                        Else
                            EdgePairptRefDic(key).Add(New PtReference(pt0, ref0))
                        End If

                    End If

                    Dim pt1 As Autodesk.Revit.DB.XYZ = e.AsCurve.GetEndPoint(1)
                    Dim ref1 As Reference = e.GetEndPointReference(1)
                    If Not ref1 Is Nothing Then
                        Dim key As Double = 0
                        If Not ListContains(pt1.Z, EdgePairptRefDic.Keys.ToList, key, 0.001) Then
                            EdgePairptRefDic.Add(pt1.Z, {New PtReference(pt1, ref1)}.ToList)
                        Else
                            EdgePairptRefDic(key).Add(New PtReference(pt1, ref1))
                        End If

                    End If
                Next
                ' At least two distinct heights are needed, since each vertical dimension runs
                ' from the lowest group to the highest.
                If EdgePairptRefDic.Count > 1 Then
                    If dimtype Is Nothing Then
                        dimtype = GetDimensionType(doc, uidoc, ts, el, EdgePairptRefDic)
                    End If


                    ' 10 * Scale / 304.8 turns 10 mm on the sheet into model feet at this view
                    ' scale. At 1:100 the side lines sit 1000 mm, about 3.28 ft, outside the
                    ' bounding box.
                    Dim tmpMinXYZ As XYZ = el.BoundingBox(uidoc.ActiveView).Min
                    Dim tmpMaxXYZ As XYZ = el.BoundingBox(uidoc.ActiveView).Max
                    Dim lefttmplne As Autodesk.Revit.DB.Line = Nothing
                    Dim righttmplne As Autodesk.Revit.DB.Line = Nothing

                    ' Decides which world side is the view's left from the right direction. Within
                    ' 45 degrees of +X, the left line sits past Min.X and the right line past
                    ' Max.X; for -X these swap; for +Y or -Y the offset is applied along Y in the
                    ' same way. An exact 45-degree direction lands in the X branches because those
                    ' tests use <=.
                    If uidoc.ActiveView.RightDirection.AngleTo(Autodesk.Revit.DB.XYZ.BasisX) <= Math.PI / 4 Then
                        lefttmplne = Line.CreateUnbound(New XYZ(tmpMinXYZ.X - 10 * Scale / 304.8, tmpMaxXYZ.Y, tmpMaxXYZ.Z), Autodesk.Revit.DB.XYZ.BasisZ)
                        righttmplne = Line.CreateUnbound(New XYZ(tmpMaxXYZ.X + 10 * Scale / 304.8, tmpMinXYZ.Y, tmpMaxXYZ.Z), Autodesk.Revit.DB.XYZ.BasisZ)
                    ElseIf uidoc.ActiveView.RightDirection.AngleTo(Autodesk.Revit.DB.XYZ.BasisX.Negate()) <= Math.PI / 4 Then
                        lefttmplne = Line.CreateUnbound(New XYZ(tmpMaxXYZ.X + 10 * Scale / 304.8, tmpMinXYZ.Y, tmpMaxXYZ.Z), Autodesk.Revit.DB.XYZ.BasisZ)
                        righttmplne = Line.CreateUnbound(New XYZ(tmpMinXYZ.X - 10 * Scale / 304.8, tmpMaxXYZ.Y, tmpMaxXYZ.Z), Autodesk.Revit.DB.XYZ.BasisZ)
                    ElseIf uidoc.ActiveView.RightDirection.AngleTo(Autodesk.Revit.DB.XYZ.BasisY) < Math.PI / 4 Then
                        lefttmplne = Line.CreateUnbound(New XYZ(tmpMaxXYZ.X, tmpMinXYZ.Y - 10 * Scale / 304.8, tmpMaxXYZ.Z), Autodesk.Revit.DB.XYZ.BasisZ)
                        righttmplne = Line.CreateUnbound(New XYZ(tmpMinXYZ.X, tmpMaxXYZ.Y + 10 * Scale / 304.8, tmpMaxXYZ.Z), Autodesk.Revit.DB.XYZ.BasisZ)
                    ElseIf uidoc.ActiveView.RightDirection.AngleTo(Autodesk.Revit.DB.XYZ.BasisY.Negate()) < Math.PI / 4 Then
                        lefttmplne = Line.CreateUnbound(New XYZ(tmpMaxXYZ.X, tmpMaxXYZ.Y + 10 * Scale / 304.8, tmpMaxXYZ.Z), Autodesk.Revit.DB.XYZ.BasisZ)
                        righttmplne = Line.CreateUnbound(New XYZ(tmpMinXYZ.X, tmpMinXYZ.Y - 10 * Scale / 304.8, tmpMaxXYZ.Z), Autodesk.Revit.DB.XYZ.BasisZ)
                    End If

                    ' Height groups sorted from lowest to highest; only the first and last groups
                    ' supply references, so the reorderings below decide which point of each of
                    ' those two groups is taken.
                    Dim ptrefDiclist = EdgePairptRefDic.OrderBy(Function(x) x.Key).ToList


                    ' Reorders the first, second, last and second-to-last groups, then takes the
                    ' first entry of the lowest and highest groups. With only two groups the
                    ' indices overlap: the lowest group ends up sorted by X and the highest by Z,
                    ' so the smallest-X point at the bottom is measured to the lowest-Z point at
                    ' the top.
                    If Lefts Then
                        ptrefDiclist(0) = New KeyValuePair(Of Double, List(Of PtReference))(ptrefDiclist.First.Key, ptrefDiclist.First.Value.OrderBy(Function(x) x.Pt.X).ToList)
                        ptrefDiclist(1) = New KeyValuePair(Of Double, List(Of PtReference))(ptrefDiclist(1).Key, ptrefDiclist(1).Value.OrderBy(Function(x) x.Pt.Y).ToList)
                        ptrefDiclist(ptrefDiclist.Count - 1) = New KeyValuePair(Of Double, List(Of PtReference))(ptrefDiclist(ptrefDiclist.Count - 1).Key, ptrefDiclist(ptrefDiclist.Count - 1).Value.OrderBy(Function(x) x.Pt.Z).ToList)
                        ptrefDiclist(ptrefDiclist.Count - 2) = New KeyValuePair(Of Double, List(Of PtReference))(ptrefDiclist(ptrefDiclist.Count - 2).Key, ptrefDiclist(ptrefDiclist.Count - 2).Value.OrderBy(Function(x) x.Pt.X).ToList)
                        Dim refArr As New ReferenceArray
                        refArr.Append(ptrefDiclist.First.Value.First.Ref)
                        refArr.Append(ptrefDiclist.Last.Value.First.Ref)
                        Dim tmpdim As Dimension = Nothing
                        Try
                            ts.Start("绘制尺寸标注")
                            tmpdim = doc.Create.NewDimension(uidoc.ActiveView, lefttmplne, refArr)
                            ' A zero value, or one below half the height span between the lowest
                            ' and highest keys, goes to ZeroValueDimensionToRight. With keys 0 and
                            ' 3.0 ft the threshold is 1.5 ft, so a 0.2 ft result is passed on.
                            If tmpdim.Value = 0 OrElse tmpdim.Value < Math.Abs((ptrefDiclist.First.Key - ptrefDiclist.Last.Key) / 2) Then
                                ZeroValueDimensionToRight(doc, uidoc, el, ptrefDiclist, lefttmplne, tmpdim)
                            End If
                            ' A dimension with no bounding box in the view is handed to
                            ' ToRightDimension with its two references, its line and Fangda.
                            If tmpdim.BoundingBox(uidoc.ActiveView) Is Nothing Then
                                ToRightDimension(doc, uidoc, el, tmpdim.References(0), tmpdim.References(1), lefttmplne, tmpdim, Fangda)
                            End If
                            ' Still inside the open transaction: the 引线 parameter is set to 0, an
                            ' entity is attached, and DeleDimsion receives the nearby dimensions
                            ' found earlier with the side name; regeneration precedes the commit.
                            tmpdim.GetParameters("引线")(0).Set(0)
                            RevitDBOClass.AddProperty(tmpdim, RevitDBOClass.GetEntity("尺寸标记", doc, Nothing, ""))
                            DeleDimsion(doc, DoorList, "Left")
                            doc.Regenerate()
                            ts.Commit()

                            ' The side name, 尺寸标注 and the source element id are written after the
                            ' commit. Str gives a non-negative id a leading space, so id 12345 is
                            ' stored as " 12345".
                            RevitDBOClass.SetEntityValue(tmpdim, "描述", "Left", doc)
                            RevitDBOClass.SetEntityValue(tmpdim, "所属功能", "尺寸标注", doc)
                            RevitDBOClass.SetEntityValue(tmpdim, "所属id", Str(ref.ElementId.IntegerValue), doc)
                        Catch ex As Exception
                            ts.RollBack()
                            MsgBox(ex.Message & ex.StackTrace)
                        End Try

                    End If

                    ' Mirrors the left side with descending sorts, so the largest-X point of the
                    ' lowest group and the highest-Z point of the top group are taken, and the
                    ' dimension sits on righttmplne.
                    If Rights Then
                        ptrefDiclist(0) = New KeyValuePair(Of Double, List(Of PtReference))(ptrefDiclist.First.Key, ptrefDiclist.First.Value.OrderByDescending(Function(x) x.Pt.X).ToList)
                        ptrefDiclist(1) = New KeyValuePair(Of Double, List(Of PtReference))(ptrefDiclist(1).Key, ptrefDiclist(1).Value.OrderByDescending(Function(x) x.Pt.Y).ToList)
                        ptrefDiclist(ptrefDiclist.Count - 1) = New KeyValuePair(Of Double, List(Of PtReference))(ptrefDiclist(ptrefDiclist.Count - 1).Key, ptrefDiclist(ptrefDiclist.Count - 1).Value.OrderByDescending(Function(x) x.Pt.Z).ToList)
                        ptrefDiclist(ptrefDiclist.Count - 2) = New KeyValuePair(Of Double, List(Of PtReference))(ptrefDiclist(ptrefDiclist.Count - 2).Key, ptrefDiclist(ptrefDiclist.Count - 2).Value.OrderByDescending(Function(x) x.Pt.X).ToList)
                        Dim refArr As New ReferenceArray
                        refArr.Append(ptrefDiclist.First.Value.First.Ref)
                        refArr.Append(ptrefDiclist.Last.Value.First.Ref)
                        Dim tmpdim As Dimension = Nothing
                        Try
                            ts.Start("绘制尺寸标注")
                            tmpdim = doc.Create.NewDimension(uidoc.ActiveView, righttmplne, refArr)
                            ' Same half-span test as the left side, applied to the right-hand
                            ' dimension.
                            If tmpdim.Value = 0 OrElse tmpdim.Value < Math.Abs((ptrefDiclist.First.Key - ptrefDiclist.Last.Key) / 2) Then
                                ZeroValueDimensionToRight(doc, uidoc, el, ptrefDiclist, righttmplne, tmpdim)
                            End If
                            If tmpdim.BoundingBox(uidoc.ActiveView) Is Nothing Then
                                ToRightDimension(doc, uidoc, el, tmpdim.References(0), tmpdim.References(1), righttmplne, tmpdim, Fangda)
                            End If

                            tmpdim.GetParameters("引线")(0).Set(0)
                            RevitDBOClass.AddProperty(tmpdim, RevitDBOClass.GetEntity("尺寸标记", doc, Nothing, ""))
                            DeleDimsion(doc, DoorList, "Right")
                            doc.Regenerate()
                            ts.Commit()
                            RevitDBOClass.SetEntityValue(tmpdim, "描述", "Right", doc)
                            RevitDBOClass.SetEntityValue(tmpdim, "所属功能", "尺寸标注", doc)
                            RevitDBOClass.SetEntityValue(tmpdim, "所属id", Str(ref.ElementId.IntegerValue), doc)
                        Catch ex As Exception
                            ts.RollBack()
                            MsgBox(ex.Message & ex.StackTrace)
                        End Try

                    End If
                End If


                ' Second pass over the same edges. Each referenced end point is mapped into the
                ' view frame and grouped by its local X within 0.001 ft, so points stacked
                ' vertically in the view share a horizontal position, while the stored point keeps
                ' its world coordinates.
                For Each e As Edge In EdgeLists
                    If e.AsCurve.IsCyclic Then
                        Continue For
                    End If
                    Dim pt0 As Autodesk.Revit.DB.XYZ = e.AsCurve.GetEndPoint(0)
                    Dim ref0 As Reference = e.GetEndPointReference(0)
                    If Not ref0 Is Nothing Then
                        Dim locpt As XYZ = GeoFacade.Inverse.OfPoint(pt0)
                        Dim key As Double = 0
                        If Not ListContains(locpt.X, EdgePairptRefDic1.Keys.ToList, key, 0.001) Then
                            EdgePairptRefDic1.Add(locpt.X, {New PtReference(pt0, ref0)}.ToList)
                        Else
                            EdgePairptRefDic1(key).Add(New PtReference(pt0, ref0))
                        End If

                    End If

                    Dim pt1 As Autodesk.Revit.DB.XYZ = e.AsCurve.GetEndPoint(1)
                    Dim ref1 As Reference = e.GetEndPointReference(1)
                    If Not ref1 Is Nothing Then
                        Dim locpt As XYZ = GeoFacade.Inverse.OfPoint(pt1)
                        Dim key As Double = 0
                        If Not ListContains(locpt.X, EdgePairptRefDic1.Keys.ToList, key, 0.001) Then
                            EdgePairptRefDic1.Add(locpt.X, {New PtReference(pt1, ref1)}.ToList)
                        Else
                            EdgePairptRefDic1(key).Add(New PtReference(pt1, ref1))
                        End If

                    End If
                Next
                ' At least two horizontal positions are needed. After sorting, the first group is
                ' the leftmost in the view and the last group is the rightmost.
                If EdgePairptRefDic1.Count > 1 Then
                    If dimtype Is Nothing Then
                        dimtype = GetDimensionType(doc, uidoc, ts, el, EdgePairptRefDic1)
                    End If

                    Dim tmpMinXYZ As XYZ = el.BoundingBox(uidoc.ActiveView).Min
                    Dim tmpMaxXYZ As XYZ = el.BoundingBox(uidoc.ActiveView).Max

                    ' The top and bottom lines take their height from the edges themselves, while
                    ' their X and Y come from the bounding box corners.
                    Dim tmpMaxZ As Double = GetMaxZByEdge(EdgeLists)
                    Dim tmpMinZ As Double = GetMinZByEdge(EdgeLists)


                    ' Both lines run along the view's right direction: one sits below the lowest
                    ' height and one above the highest, each by the same 10 * Scale / 304.8 offset
                    ' used for the side lines.
                    Dim bottomtmplne As Autodesk.Revit.DB.Line = Line.CreateUnbound(New XYZ(tmpMinXYZ.X, tmpMinXYZ.Y, tmpMinZ - 10 * Scale / 304.8), uidoc.ActiveView.RightDirection)
                    Dim toptmplne As Autodesk.Revit.DB.Line = Line.CreateUnbound(New XYZ(tmpMaxXYZ.X, tmpMaxXYZ.Y, tmpMaxZ + 10 * Scale / 304.8), uidoc.ActiveView.RightDirection)

                    Dim ptrefDiclist1 = EdgePairptRefDic1.OrderBy(Function(x) x.Key).ToList
                    ' Descending Z makes the leftmost and rightmost positions each contribute
                    ' their highest point, so the top dimension measures the overall width along
                    ' the top.
                    If Tops Then
                        ptrefDiclist1(0) = New KeyValuePair(Of Double, List(Of PtReference))(ptrefDiclist1.First.Key, ptrefDiclist1.First.Value.OrderByDescending(Function(x) x.Pt.Z).ToList)
                        ptrefDiclist1(1) = New KeyValuePair(Of Double, List(Of PtReference))(ptrefDiclist1(1).Key, ptrefDiclist1(1).Value.OrderByDescending(Function(x) x.Pt.Z).ToList)
                        ptrefDiclist1(ptrefDiclist1.Count - 1) = New KeyValuePair(Of Double, List(Of PtReference))(ptrefDiclist1(ptrefDiclist1.Count - 1).Key, ptrefDiclist1(ptrefDiclist1.Count - 1).Value.OrderByDescending(Function(x) x.Pt.Z).ToList)
                        ptrefDiclist1(ptrefDiclist1.Count - 2) = New KeyValuePair(Of Double, List(Of PtReference))(ptrefDiclist1(ptrefDiclist1.Count - 2).Key, ptrefDiclist1(ptrefDiclist1.Count - 2).Value.OrderByDescending(Function(x) x.Pt.Z).ToList)
                        Dim refArr As New ReferenceArray
                        refArr.Append(ptrefDiclist1.First.Value.First.Ref)
                        refArr.Append(ptrefDiclist1.Last.Value.First.Ref)
                        Dim tmpdim As Dimension = Nothing
                        Try
                            ts.Start("绘制尺寸标注")

                            tmpdim = doc.Create.NewDimension(uidoc.ActiveView, toptmplne, refArr)
                            ' Here the half-span uses horizontal keys: with keys -2 and 2 ft the
                            ' threshold is 2 ft.
                            If tmpdim.Value = 0 OrElse tmpdim.Value < Math.Abs((ptrefDiclist1.First.Key - ptrefDiclist1.Last.Key) / 2) Then
                                ZeroValueDimensionToRight(doc, uidoc, el, ptrefDiclist1, toptmplne, tmpdim)
                            End If
                            If tmpdim.BoundingBox(uidoc.ActiveView) Is Nothing Then
                                ToRightDimension(doc, uidoc, el, tmpdim.References(0), tmpdim.References(1), toptmplne, tmpdim, Fangda)
                            End If

                            tmpdim.GetParameters("引线")(0).Set(0)
                            RevitDBOClass.AddProperty(tmpdim, RevitDBOClass.GetEntity("尺寸标记", doc, Nothing, ""))
                            DeleDimsion(doc, DoorList, "Top")
                            doc.Regenerate()
                            ts.Commit()
                            RevitDBOClass.SetEntityValue(tmpdim, "描述", "Top", doc)
                            RevitDBOClass.SetEntityValue(tmpdim, "所属功能", "尺寸标注", doc)
                            RevitDBOClass.SetEntityValue(tmpdim, "所属id", Str(ref.ElementId.IntegerValue), doc)
                        Catch ex As Exception
                            ts.RollBack()
                            MsgBox(ex.Message & ex.StackTrace)
                        End Try

                    End If

                    ' Ascending Z picks the lowest point at the leftmost and rightmost positions
                    ' for the bottom dimension on bottomtmplne.
                    If Buttons Then
                        ptrefDiclist1(0) = New KeyValuePair(Of Double, List(Of PtReference))(ptrefDiclist1.First.Key, ptrefDiclist1.First.Value.OrderBy(Function(x) x.Pt.Z).ToList)
                        ptrefDiclist1(1) = New KeyValuePair(Of Double, List(Of PtReference))(ptrefDiclist1(1).Key, ptrefDiclist1(1).Value.OrderBy(Function(x) x.Pt.Z).ToList)
                        ptrefDiclist1(ptrefDiclist1.Count - 1) = New KeyValuePair(Of Double, List(Of PtReference))(ptrefDiclist1(ptrefDiclist1.Count - 1).Key, ptrefDiclist1(ptrefDiclist1.Count - 1).Value.OrderBy(Function(x) x.Pt.Z).ToList)
                        ptrefDiclist1(ptrefDiclist1.Count - 2) = New KeyValuePair(Of Double, List(Of PtReference))(ptrefDiclist1(ptrefDiclist1.Count - 2).Key, ptrefDiclist1(ptrefDiclist1.Count - 2).Value.OrderBy(Function(x) x.Pt.Z).ToList)
                        Dim refArr As New ReferenceArray
                        refArr.Append(ptrefDiclist1.First.Value.First.Ref)
                        refArr.Append(ptrefDiclist1.Last.Value.First.Ref)
                        Dim tmpdim As Dimension = Nothing
                        Try
                            ts.Start("绘制尺寸标注")
                            tmpdim = doc.Create.NewDimension(uidoc.ActiveView, bottomtmplne, refArr)
                            ' Same half-span test and fallback calls as the top dimension, applied
                            ' to the bottom one.
                            If tmpdim.Value = 0 OrElse tmpdim.Value < Math.Abs((ptrefDiclist1.First.Key - ptrefDiclist1.Last.Key) / 2) Then
                                ZeroValueDimensionToRight(doc, uidoc, el, ptrefDiclist1, bottomtmplne, tmpdim)
                            End If
                            If tmpdim.BoundingBox(uidoc.ActiveView) Is Nothing Then
                                ToRightDimension(doc, uidoc, el, tmpdim.References(0), tmpdim.References(1), bottomtmplne, tmpdim, Fangda)
                            End If

                            tmpdim.GetParameters("引线")(0).Set(0)
                            RevitDBOClass.AddProperty(tmpdim, RevitDBOClass.GetEntity("尺寸标记", doc, Nothing, ""))
                            DeleDimsion(doc, DoorList, "Bottom")

                            doc.Regenerate()
                            ts.Commit()
                            RevitDBOClass.SetEntityValue(tmpdim, "描述", "Bottom", doc)
                            RevitDBOClass.SetEntityValue(tmpdim, "所属功能", "尺寸标注", doc)
                            RevitDBOClass.SetEntityValue(tmpdim, "所属id", Str(ref.ElementId.IntegerValue), doc)
                        Catch ex As Exception
                            ts.RollBack()
                            MsgBox(ex.Message & ex.StackTrace)
                        End Try


                    End If

                End If
            End If


            ' The tag step runs whether or not dimensions were drawn, and it uses EdgeLists as it
            ' stands at this point, which may already hold host wall edges.
            If DrawMaskant Then
                ' Dimensions in the active view that pass Dimension.CanBeReferenced are handed on
                ' to DrawMaskantTagInSectionview.
                Dim AllCurtainList As List(Of Element) = New FilteredElementCollector(doc, doc.ActiveView.Id).OfCategory(BuiltInCategory.OST_Dimensions).ToList
                If AllCurtainList IsNot Nothing AndAlso AllCurtainList.Count > 0 Then
                    AllCurtainList = AllCurtainList.Where(Function(x) Dimension.CanBeReferenced(x)).ToList
                End If

                Dim tempz As Double = Double.MinValue
                Dim tempMaxFace As Autodesk.Revit.DB.PlanarFace = Nothing

                Dim tempzMin As Double = Double.MaxValue
                Dim tempMinFace As Autodesk.Revit.DB.PlanarFace = Nothing
                ' Among the planar faces accepted by GetSectionFace, tracks the face whose origin
                ' lies deepest and the one lying shallowest along the view direction; the
                ' shallowest one is passed on when it was found.
                For Each face As Autodesk.Revit.DB.PlanarFace In FaceLists.Where(AddressOf PublicClass.GetSectionFace).ToList
                    If GeoFacade.Inverse.OfPoint(face.Origin).Z > tempz Then
                        tempz = GeoFacade.Inverse.OfPoint(face.Origin).Z
                        tempMaxFace = face

                    End If
                    If GeoFacade.Inverse.OfPoint(face.Origin).Z < tempzMin Then
                        tempzMin = GeoFacade.Inverse.OfPoint(face.Origin).Z
                        tempMinFace = face
                    End If
                Next
                If tempMinFace IsNot Nothing Then
                    DrawMaskantTagInSectionview(el, tempMinFace, EdgeLists, FaceLists, AllCurtainList, GeoFacade, ts)
                ElseIf tempMaxFace IsNot Nothing Then
                    DrawMaskantTagInSectionview(el, tempMaxFace, EdgeLists, FaceLists, AllCurtainList, GeoFacade, ts)
                End If
            End If
        Next

    End Sub

End Class
