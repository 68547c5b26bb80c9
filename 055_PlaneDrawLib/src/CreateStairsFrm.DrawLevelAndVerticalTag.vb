' Creates Revit dimensions for a stair: level dimensions across a set of floor levels, and one
' vertical dimension per stair run between its top and bottom surfaces. Each routine first
' collects the dimensions it made on an earlier call, found in the active view by the "所属功能" tag
' read through RevitDBOClass. It deletes them through DeleDimsion inside the same transaction that
' creates their replacements. The caller supplies the Transaction, which each step starts and
' commits or rolls back itself, so it must not already be open. Created dimension ids go back to
' the caller so they can be tracked later.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Partial Public Class CreateStairsFrm
    Inherits System.Windows.Forms.Form
    '升降楼梯绘制

    ''' <summary>
    ''' 绘制标高尺寸标注
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="PrimaryDatum"></param>
    ''' <param name="floorList"></param>
    ''' <param name="p1"></param>
    ''' <param name="p2"></param>
    ''' <param name="Viewpm"></param>
    ''' <param name="DimensionTypeGrid"></param>
    ''' <param name="ptransform"></param>
    ''' <returns></returns>
#Region ""
    ''' <summary>
    ''' Builds at most two dimensions: one through every level, and, when there are more than two
    ''' levels, an overall one through the highest and lowest only. floorList must hold at least one
    ''' level, because First() throws on an empty list.
    ''' </summary>
    Public Shared Function DrawLevelTag(ByVal doc As Document, ByVal floorList As List(Of Level), ByVal p1 As XYZ, ByVal p2 As XYZ, ByVal Viewpm As Autodesk.Revit.DB.View, ByVal DimensionTypeGrid As DimensionType, ByVal ptransform As Transform, ByVal ts As Autodesk.Revit.DB.Transaction) As List(Of Autodesk.Revit.DB.ElementId)

        '创建标记尺寸标注
        Dim levelList As New List(Of Level)
        ' Collects the ids of dimensions that were created and committed; this list is the return
        ' value.
        Dim dimList As New List(Of ElementId)
        ' Only dimensions in the active view are searched, so earlier level dimensions in other
        ' views are left alone.
        Dim listDimen = New FilteredElementCollector(doc, doc.ActiveView.Id).OfCategory(BuiltInCategory.OST_Dimensions).ToList()
        If listDimen IsNot Nothing AndAlso listDimen.Count > 0 Then
            ' Narrows the list to this routine's own earlier output; DeleDimsion later removes
            ' entries from this same list object as it deletes them.
            listDimen = listDimen.Where(Function(x)
                                            Dim str = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(x, "所属功能", doc)
                                            Return str = "标高标注"
                                        End Function).ToList()
        End If
        ' Takes the larger of each coordinate separately, so p07 can be a corner that matches
        ' neither input point, for example (5,0,0) and (0,3,2) give (5,3,2).
        Dim p07 As New XYZ(Math.Max(p1.X, p2.X), Math.Max(p1.Y, p2.Y), Math.Max(p1.Z, p2.Z))
        ' Sorting by elevation from high to low makes First() the top level and Last() the bottom
        ' level for levelList2.
        levelList = floorList.OrderByDescending(Function(x) x.ProjectElevation).ToList()
        Dim levelList2 As New List(Of Level)
        levelList2.Add(levelList.First())
        levelList2.Add(levelList.Last())
        Dim line1 As Line = Nothing '定义第1条线
        ' Vertical unbound line through p07, mapped by ptransform into the stair's placement,
        ' along which the level references are measured.
        line1 = Line.CreateUnbound(p07, XYZ.BasisZ) '建立建模线
        line1 = line1.CreateTransformed(ptransform)
        Dim raBuilding As New ReferenceArray
        For i = 0 To levelList.Count - 1
            Dim referenceIntersector As New Reference(levelList.Item(i))
            raBuilding.Append(referenceIntersector)
        Next
        Dim dimBuilding As Dimension = Nothing
        Try
            ts.Start("绘制尺寸标注")
            ' Any failure from here to Commit rolls back everything, including the deletion of the
            ' old dimensions.
            dimBuilding = doc.Create.NewDimension(Viewpm, line1, raBuilding, DimensionTypeGrid)
            ' Takes the first parameter named "引线" and throws if the element has none, which sends
            ' control to the rollback.
            dimBuilding.GetParameters("引线").Item(0).Set(0)
            RevitLibIxreVik.RevitDBOClass.AddProperty(dimBuilding, RevitLibIxreVik.RevitDBOClass.GetEntity("尺寸标记", doc, Nothing, ""))
            ' Revit stores lengths in feet, so 900 / 304.8 turns 900 mm into about 2.95 ft of
            ' offset along the transform's X axis.
            ElementTransformUtils.MoveElement(doc, dimBuilding.Id, ptransform.BasisX * 900 / 304.8) '移动尺寸标注 
            ' Only the old dimensions whose description is "分" are removed here; the "总" dimension
            ' is replaced in the second block.
            DeleDimsion(doc, listDimen, "分")
            ts.Commit()
        Catch ex As Exception

            ' After a rollback dimBuilding is cleared, so none of the follow-up tagging below runs
            ' for it.
            ts.RollBack()
            dimBuilding = Nothing
            MsgBox(ex.Message & ex.StackTrace)
        End Try
        If dimBuilding IsNot Nothing Then
            dimList.Add(dimBuilding.Id)
            ' These tags are what the collector filter and DeleDimsion use on the next call to
            ' find and replace this dimension.
            RevitLibIxreVik.RevitDBOClass.SetEntityValue(dimBuilding, "描述", "分", doc)
            RevitLibIxreVik.RevitDBOClass.SetEntityValue(dimBuilding, "所属功能", "标高标注", doc)
            RevitLibIxreVik.RevitDBOClass.SetEntityValue(dimBuilding, "所属id", "", doc)

        End If
        ' With two levels the per-level dimension already spans top to bottom, so an overall one
        ' would repeat it.
        If levelList.Count > 2 Then
            Dim line2 As Line = Nothing '定义第1条线
            line2 = Line.CreateUnbound(p07, XYZ.BasisZ) '建立建模线
            line2 = line2.CreateTransformed(ptransform)
            Dim raBuilding2 As New ReferenceArray
            For i = 0 To levelList2.Count - 1
                Dim referenceIntersector As New Reference(levelList2.Item(i))
                raBuilding2.Append(referenceIntersector)
            Next
            Dim dimBuilding2 As Dimension = Nothing
            Try
                ts.Start("绘制尺寸标注")
                ' Uses line1, so it sits on the same vertical line as the first dimension before
                ' the move below.
                dimBuilding2 = doc.Create.NewDimension(Viewpm, line1, raBuilding2, DimensionTypeGrid)
                dimBuilding2.GetParameters("引线").Item(0).Set(0)
                RevitLibIxreVik.RevitDBOClass.AddProperty(dimBuilding2, RevitLibIxreVik.RevitDBOClass.GetEntity("尺寸标记", doc, Nothing, ""))

                ' Offset of 1400 mm, 500 mm beyond the per-level dimension, so the two strings do
                ' not overlap.
                ElementTransformUtils.MoveElement(doc, dimBuilding2.Id, ptransform.BasisX * 1400 / 304.8)
                DeleDimsion(doc, listDimen, "总")

                ts.Commit()
            Catch ex As Exception

                ts.RollBack()
                dimBuilding2 = Nothing
                MsgBox(ex.Message & ex.StackTrace)
            End Try
            If dimBuilding2 IsNot Nothing Then
                dimList.Add(dimBuilding2.Id)
                RevitLibIxreVik.RevitDBOClass.SetEntityValue(dimBuilding2, "描述", "总", doc)
                RevitLibIxreVik.RevitDBOClass.SetEntityValue(dimBuilding2, "所属功能", "标高标注", doc)
                RevitLibIxreVik.RevitDBOClass.SetEntityValue(dimBuilding2, "所属id", "", doc)

            End If
        End If

        ' The success message depends only on the per-level dimension, not on the overall one.
        If dimBuilding IsNot Nothing Then
            MsgBox("标注成功", MsgBoxStyle.Information, "提示")
        End If
        Return dimList
    End Function


    ''' <summary>
    ''' 删除尺寸标注
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="listDimen"></param>
    ''' <param name="pstr"></param>
    Public Shared Sub DeleDimsion(ByVal doc As Document, ByVal listDimen As List(Of Element), ByVal pstr As String)
        ' Removes elements from the caller's list as well as the document, so deleted entries are
        ' not seen again by later calls that share the list.
        If listDimen IsNot Nothing AndAlso listDimen.Count > 0 Then
            Dim listDimen2 = New List(Of Element)
            Dim isAll As Boolean = False
            ' An empty filter string selects every element in the list and also turns on the
            ' deletion of ids stored in each description.
            If pstr = "" Then
                listDimen2.AddRange(listDimen)
                isAll = True
            Else
                listDimen2.AddRange(listDimen.Where(Function(x)
                                                        Dim str = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(x, "描述", doc)
                                                        Return str = pstr
                                                    End Function).ToList())
            End If
            For Each item1 In listDimen2
                If item1 IsNot Nothing Then
                    ' Removal happens on listDimen while iterating the separate copy listDimen2,
                    ' which keeps the loop valid.
                    listDimen.Remove(item1)
                    ' The description must be read before Delete, while the element is still
                    ' valid.
                    Dim desc As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(item1, "描述", doc)
                    doc.Delete(item1.Id)
                    If isAll AndAlso desc <> "" Then
                        ' The description is treated as element ids joined by "_", such as
                        ' "101_102"; each parsed id is deleted in turn.
                        Dim ids As String() = desc.Split("_"c)
                        For Each idStr As String In ids
                            Try
                                ' Text that is not an integer, or an id already gone, throws and
                                ' is skipped, so one bad entry does not stop the rest.
                                doc.Delete(New ElementId(CInt(idStr)))
                            Catch ex As Exception

                            End Try
                        Next
                    End If
                End If
            Next
        End If
    End Sub

#End Region

    ''' <summary>
    ''' 绘制垂直尺寸标注
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="ptransform"></param>
    ''' <param name="sc"></param>
    ''' <param name="p1"></param>
    ''' <param name="p2"></param>
    ''' <param name="Viewpm"></param>
    ''' <param name="ts"></param>
    ''' <param name="MoveLen"></param>
    ''' <param name="plist">尺寸标注id</param>
    Public Shared Sub DrawVerticalTag(ByVal doc As Document, ByVal ptransform As Transform, ByVal sc As Staircases, ByVal p1 As XYZ, ByVal p2 As XYZ, ByVal Viewpm As Autodesk.Revit.DB.View, ByVal ts As Autodesk.Revit.DB.Transaction, ByVal DimensionTypeGrid As DimensionType, ByVal MoveLen As Double, ByRef plist As List(Of ElementId))
        '获取所有尺寸标及其尺寸标注线
        Dim ListDimension = New List(Of Dimension)
        Dim Line1 As Line = Nothing
        Dim Line2 As Line = Nothing
        ' Identity transform, so the CreateTransformed calls below leave the lines where they were
        ' built.
        Dim trans As Transform = Transform.Identity
        ' p1 and p2 are mapped into the stair's placement before the extreme coordinates are
        ' chosen.
        p1 = ptransform.OfPoint(p1)
        p2 = ptransform.OfPoint(p2)

        ' Picks the world axis within 45° of the transform's X direction; the first two tests use
        ' <=, so an exact 45° matches the earlier branch.
        If ptransform.BasisX.AngleTo(XYZ.BasisX) <= 45 / 180 * Math.PI Then
            ' Dividing by the cosine widens the offset for rotated stairs: MoveLen 2 at 30° gives
            ' 2 / 0.866 ≈ 2.31 along world X.
            Line1 = Line.CreateUnbound(New XYZ(Math.Max(p1.X, p2.X) + MoveLen / Math.Cos(ptransform.BasisX.AngleTo(XYZ.BasisX)), Math.Max(p1.Y, p2.Y), Math.Max(p1.Z, p2.Z)), XYZ.BasisZ)
            Line1 = Line1.CreateTransformed(trans)
            Line2 = Line.CreateUnbound(New XYZ(Math.Min(p1.X, p2.X) - MoveLen / Math.Cos(ptransform.BasisX.AngleTo(XYZ.BasisX)), Math.Min(p1.Y, p2.Y), Math.Min(p1.Z, p2.Z)), XYZ.BasisZ)
            Line2 = Line2.CreateTransformed(trans)
        ElseIf ptransform.BasisX.AngleTo(XYZ.BasisY) <= 45 / 180 * Math.PI Then
            Line1 = Line.CreateUnbound(New XYZ(Math.Max(p1.X, p2.X), Math.Max(p1.Y, p2.Y) + MoveLen / Math.Cos(ptransform.BasisX.AngleTo(XYZ.BasisY)), Math.Max(p1.Z, p2.Z)), XYZ.BasisZ)
            Line1 = Line1.CreateTransformed(trans)
            Line2 = Line.CreateUnbound(New XYZ(Math.Min(p1.X, p2.X), Math.Min(p1.Y, p2.Y) - MoveLen / Math.Cos(ptransform.BasisX.AngleTo(XYZ.BasisY)), Math.Min(p1.Z, p2.Z)), XYZ.BasisZ)
            Line2 = Line2.CreateTransformed(trans)
        ElseIf ptransform.BasisX.AngleTo(XYZ.BasisX.Negate()) < 45 / 180 * Math.PI Then
            Line2 = Line.CreateUnbound(New XYZ(Math.Max(p1.X, p2.X) + MoveLen / Math.Cos(ptransform.BasisX.AngleTo(XYZ.BasisX.Negate())), Math.Max(p1.Y, p2.Y), Math.Max(p1.Z, p2.Z)), XYZ.BasisZ)
            Line2 = Line2.CreateTransformed(trans)
            Line1 = Line.CreateUnbound(New XYZ(Math.Min(p1.X, p2.X) - MoveLen / Math.Cos(ptransform.BasisX.AngleTo(XYZ.BasisX.Negate())), Math.Min(p1.Y, p2.Y), Math.Min(p1.Z, p2.Z)), XYZ.BasisZ)
            Line1 = Line1.CreateTransformed(trans)
        ElseIf ptransform.BasisX.AngleTo(XYZ.BasisY.Negate()) < 45 / 180 * Math.PI Then
            Line2 = Line.CreateUnbound(New XYZ(Math.Max(p1.X, p2.X), Math.Max(p1.Y, p2.Y) + MoveLen / Math.Cos(ptransform.BasisX.AngleTo(XYZ.BasisY.Negate())), Math.Max(p1.Z, p2.Z)), XYZ.BasisZ)
            Line2 = Line2.CreateTransformed(trans)
            Line1 = Line.CreateUnbound(New XYZ(Math.Min(p1.X, p2.X), Math.Min(p1.Y, p2.Y) - MoveLen / Math.Cos(ptransform.BasisX.AngleTo(XYZ.BasisY.Negate())), Math.Min(p1.Z, p2.Z)), XYZ.BasisZ)
            Line1 = Line1.CreateTransformed(trans)
        End If

        ' Runs are handled from the highest base level down, which sets the order in which later
        ' dimensions are checked against earlier ones.
        For Each itemRun In sc.CustomizeRuns.OrderByDescending(Function(x) x.pRun.BaseLevel.ProjectElevation).ToList()
            ' The view is queried again for each run, so each run only finds its own earlier
            ' vertical dimension.
            Dim listDimen = New FilteredElementCollector(doc, doc.ActiveView.Id).OfCategory(BuiltInCategory.OST_Dimensions).ToList()
            If listDimen IsNot Nothing AndAlso listDimen.Count > 0 Then
                listDimen = listDimen.Where(Function(x)
                                                Dim str = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(x, "所属功能", doc)
                                                Dim str2 = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(x, "所属id", doc)
                                                ' Str gives the same text here as when the id is
                                                ' stored below, so the lookup matches it.
                                                Return str = "梯段垂直尺寸标注" AndAlso str2 = Str(itemRun.pRun.Id.IntegerValue)
                                            End Function).ToList()
            End If
            Dim ra As New ReferenceArray
            ' Keyed by height, so each reference face or edge appears once and the values keep
            ' their insertion order, top first.
            Dim dic As New Dictionary(Of Double, Object)

            '梯段上平台
            Dim listPlane1 As New List(Of PlanarFace)
            ' The top reference is a landing face if there is one, else a board face, else the
            ' highest edge of the run itself.
            If itemRun.HasLanding Then
                listPlane1 = GetFaceList(doc, itemRun.Landing, XYZ.BasisZ)
                Dim face As PlanarFace = GetMaxFaceByBasisZ(listPlane1)
                If face IsNot Nothing Then
                    ' dic is new for every run, so this first check runs against no keys; only the
                    ' bottom check below can find a match.
                    If IsZContains(dic.Keys.ToList(), face.Origin.Z, 1) = 0 Then
                        dic.Add(face.Origin.Z, face)
                    Else
                        ' A run whose top and bottom heights match under IsZContains gets no
                        ' dimension and is skipped.
                        Continue For
                    End If
                End If
            ElseIf itemRun.Board IsNot Nothing Then
                listPlane1 = GetFaceList(doc, itemRun.Board, XYZ.BasisZ)
                Dim face As PlanarFace = GetMaxFaceByBasisZ(listPlane1)
                If face IsNot Nothing Then
                    If IsZContains(dic.Keys.ToList(), face.Origin.Z, 1) = 0 Then
                        dic.Add(face.Origin.Z, face)
                    Else
                        Continue For
                    End If
                End If
            Else
                Dim listcur = GetAllEdgeList(doc, itemRun.pRun)
                Dim face As Edge = GetMaxFaceByBasisZ(listcur, False)
                If face IsNot Nothing Then
                    If IsZContains(dic.Keys.ToList(), face.AsCurve.GetEndPoint(0).Z, 1) = 0 Then
                        dic.Add(face.AsCurve.GetEndPoint(0).Z, face)
                    Else
                        Continue For
                    End If
                End If

            End If
            '梯段下方平台
            If itemRun.HasLowLanding Then
                Dim listPlane2 As List(Of PlanarFace) = GetFaceList(doc, itemRun.LowerLanding, XYZ.BasisZ)
                Dim face As PlanarFace = GetMaxFaceByBasisZ(listPlane2)
                If face IsNot Nothing Then
                    If IsZContains(dic.Keys.ToList(), face.Origin.Z, 1) = 0 Then
                        dic.Add(face.Origin.Z, face)
                    Else
                        Continue For
                    End If
                End If
            ElseIf itemRun.LowBoard IsNot Nothing Then
                Dim listPlane2 As List(Of PlanarFace) = GetFaceList(doc, itemRun.LowBoard, XYZ.BasisZ)
                Dim face As PlanarFace = GetMaxFaceByBasisZ(listPlane2)
                If face IsNot Nothing Then
                    If IsZContains(dic.Keys.ToList(), face.Origin.Z, 1) = 0 Then
                        dic.Add(face.Origin.Z, face)
                    Else
                        Continue For
                    End If
                End If
            Else
                Dim listcur = GetAllEdgeList(doc, itemRun.pRun)
                ' Without a lower landing or board, the run's lowest edge gives the bottom height.
                Dim face As Edge = GetMinFaceByBasisZ(listcur)
                If face IsNot Nothing Then
                    If IsZContains(dic.Keys.ToList(), face.AsCurve.GetEndPoint(0).Z, 1) = 0 Then
                        dic.Add(face.AsCurve.GetEndPoint(0).Z, face)
                    Else
                        Continue For
                    End If
                End If

            End If


            Dim dim1 As Dimension = Nothing
            Dim pstr As String = ""
            Try
                ts.Start("绘制梯段垂直标注")
                ' First tries to dimension the faces or edges directly on Line1.
                dim1 = DrawFaceTag1(doc, Viewpm, DimensionTypeGrid, dic.Values.ToList, Line1, ra)
                ' A dimension with no bounding box in the active view is deleted and replaced by
                ' the DrawDetailline result, which also fills pstr.
                If dim1 Is Nothing OrElse dim1.BoundingBox(doc.ActiveView) Is Nothing Then
                    If dim1 IsNot Nothing Then doc.Delete(dim1.Id)
                    dim1 = DrawDetailline(doc, Viewpm, DimensionTypeGrid, dic.Values.ToList, Line1, ra, Viewpm.RightDirection / 304.8, pstr)
                    If dim1 Is Nothing OrElse dim1.BoundingBox(doc.ActiveView) Is Nothing Then
                        ' Commit rather than rollback keeps the deletion above, and the run is
                        ' left without a dimension.
                        ts.Commit()
                        Continue For
                    End If
                End If

                For Each item4 In ListDimension
                    ' Vertical midpoint of the new dimension, tested against each dimension
                    ' already placed in this call.
                    Dim p07 = (dim1.BoundingBox(doc.ActiveView).Max.Z + dim1.BoundingBox(doc.ActiveView).Min.Z) / 2
                    ' If the midpoint falls inside an earlier dimension's height range, the
                    ' dimension is redrawn on Line2, on the opposite side.
                    If item4.BoundingBox(doc.ActiveView).Min.Z < p07 AndAlso p07 < item4.BoundingBox(doc.ActiveView).Max.Z Then
                        doc.Delete(dim1.Id)
                        dim1 = DrawFaceTag1(doc, Viewpm, DimensionTypeGrid, dic.Values.ToList, Line2, ra)
                        Exit For
                    End If
                Next
                RevitLibIxreVik.RevitDBOClass.AddProperty(dim1, RevitLibIxreVik.RevitDBOClass.GetEntity("尺寸标记", doc, Nothing, ""))

                ' Kept so later runs can test for overlap against this dimension.
                ListDimension.Add(dim1)

                ' Shows riser count, riser height and total; with 18 risers and a value of "3000"
                ' the text is "18*166.67=3000". A ValueString that CDbl cannot read throws and
                ' rolls back this run.
                dim1.ValueOverride = itemRun.pRun.ActualRisersNumber & "*" & Math.Round(CDbl(dim1.ValueString) / itemRun.pRun.ActualRisersNumber, 2) & "=" & Math.Round(CDbl(dim1.ValueString), 2)
                ' Empty filter, so every earlier dimension of this run is deleted, together with
                ' the ids listed in its description.
                DeleDimsion(doc, listDimen, "")
                ts.Commit()
            Catch ex As Exception

                ' A rollback undoes this run only; runs already committed keep their dimensions.
                ts.RollBack()
                MsgBox(ex.Message & ex.StackTrace, MsgBoxStyle.Information, "提示")
            End Try

            ' Tagging failures are caught and ignored here, so the loop goes on to the next run.
            Try
                If dim1 IsNot Nothing Then
                    plist.Add(dim1.Id)
                    RevitLibIxreVik.RevitDBOClass.SetEntityValue(dim1, "描述", pstr, doc)
                    RevitLibIxreVik.RevitDBOClass.SetEntityValue(dim1, "所属功能", "梯段垂直尺寸标注", doc)
                    RevitLibIxreVik.RevitDBOClass.SetEntityValue(dim1, "所属id", Str(itemRun.pRun.Id.IntegerValue), doc)
                End If

            Catch ex As Exception

            End Try

        Next
    End Sub


End Class
