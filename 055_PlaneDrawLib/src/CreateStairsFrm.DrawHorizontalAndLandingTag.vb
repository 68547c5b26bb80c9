' Creates Revit dimensions for a staircase: one horizontal dimension along each straight run, and
' one vertical thickness dimension for each landing. Both methods handle one element at a time.
' They gather geometry references, open a transaction, call NewDimension, and fall back through
' alternative references to DrawDetailline whenever the result has no bounding box in the active
' view. After each element's transaction, the dimension's id goes into plist and is tagged with
' description, function and owner-id entity values. An exception inside the transaction rolls back
' only that element and shows a message, so later elements are still processed.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Imports DevExpress.XtraEditors
Imports DevExpress.XtraPrinting.Native

Imports RevitLibIxreVik
Imports Newtonsoft.Json.Bson

Partial Public Class CreateStairsFrm
    Inherits System.Windows.Forms.Form

    '2024-4-18 给梯段添加尺寸标注
    Public Shared Sub DrawHorizontalTag(doc As Document, ptransform As Transform, sc As Staircases, listGrids As List(Of Grid), Viewpm As View, DimensionTypeGrid As DimensionType, HorizontalTagMoveLen As Double, ByRef plist As List(Of ElementId))
        ' Holds the dimensions created during this call. They are used to reject a duplicate at
        ' the same height and for the final merge into plist.
        Dim lines As New List(Of Dimension)
        ' A single Transaction object is reused for every run, so each skip path must commit
        ' before Continue For; otherwise the next Start would fail.
        Dim ts As New Transaction(doc)
        For Each i In sc.CustomizeRuns

            ' For a unit direction in the plan, |dot with BasisY| is the sine of the angle to
            ' BasisX. A limit of 0.017 (sin 1° ≈ 0.0175) keeps only runs within about one degree
            ' of the transform's X axis.
            If Math.Abs(CType(i.cur, Line).Direction.DotProduct(ptransform.BasisY)) > 0.017 Then Continue For '非正向跑段不标注

            ' Created anew for each run, keyed by the face's X in the transform's local frame. The
            ' duplicate check therefore compares the run's two end faces only with each other.
            Dim DeteilFaceDic As New Dictionary(Of Double, Object) '依据平面Z值判断标注是否重复
            Dim facelistmax As New List(Of PlanarFace) '表示外表面
            Dim facelistmin As New List(Of PlanarFace)
            Dim planeface As PlanarFace = Nothing
            Dim planeface2 As PlanarFace = Nothing

            Dim grid As Grid = Nothing
            Dim grid2 As Grid = Nothing '记录最小标高和最大标高的轴线
            ' Index of the segment that receives the tread text: 0 by default, 1 once grid2 has
            ' been added.
            Dim RefGirdMove As Integer = 0

            Dim ra As New ReferenceArray

            Dim [dim] As Dimension = Nothing
            '去除其他同一楼梯的标注
            Dim ListDimension = New FilteredElementCollector(doc, doc.ActiveView.Id).OfCategory(BuiltInCategory.OST_Dimensions).ToList

            ' The snapshot is taken before this run's dimension exists. It can include dimensions
            ' made for earlier runs in this call, and multi-segment grids are filtered out.
            If ListDimension IsNot Nothing AndAlso ListDimension.Count > 0 Then
                ListDimension = ListDimension.Where(Function(d) TypeOf d IsNot MultiSegmentGrid).ToList
            End If

            Dim remk As String = ""
            Try
                ts.Start("绘制横向跑段标注")

                facelistmax = GetAllFaceList(doc, i.pRun)
                ' Faces with the largest and smallest local X are the two ends of the run along
                ' BasisX.
                planeface = GetFaceByTransformMaxX(facelistmax, ptransform)

                planeface2 = GetFaceByTransformMinX(facelistmax, ptransform)

                If planeface IsNot Nothing Then
                    Dim pt = ptransform.Inverse.OfPoint(planeface.Origin)
                    ' A non-zero result from IsZContains, called with tolerance 1, means the key
                    ' is already present. In that case the whole run is skipped after committing
                    ' the empty transaction.
                    Dim v = IsZContains(DeteilFaceDic.Keys.ToList, pt.X, 1)
                    If Not v = 0 Then
                        ts.Commit()
                        Continue For
                    Else
                        DeteilFaceDic.Add(pt.X, planeface)
                    End If
                End If

                If planeface2 IsNot Nothing Then
                    Dim pt2 = ptransform.Inverse.OfPoint(planeface2.Origin)
                    Dim v2 = IsZContains(DeteilFaceDic.Keys.ToList, pt2.X, 1)
                    If Not v2 = 0 Then
                        ts.Commit()
                        Continue For
                    Else
                        DeteilFaceDic.Add(pt2.X, planeface2)
                    End If
                End If

                If listGrids.Count > 0 Then
                    ' GetGrid receives the local X of both end faces and fills grid and grid2
                    ' ByRef.
                    GetGrid(listGrids, ptransform.Inverse.OfPoint(planeface.Origin).X, ptransform.Inverse.OfPoint(planeface2.Origin).X, grid, grid2, ptransform)
                End If

                ' References are appended as end faces first, then grid2, then grid.
                If grid2 IsNot Nothing Then
                    Dim ref3 As New Reference(grid2)
                    ra.Append(ref3)
                    RefGirdMove = 1
                End If
                If grid IsNot Nothing Then
                    Dim ref2 As New Reference(grid)
                    ra.Append(ref2)
                End If


                ' The dimension line passes through the run's view bounding-box minimum in X and
                ' Y. It is raised HorizontalTagMoveLen above the lowest edge Z and runs along the
                ' transform's X axis.
                Dim ln = Line.CreateUnbound(New XYZ(i.pRun.BoundingBox(doc.ActiveView).Min.X, i.pRun.BoundingBox(doc.ActiveView).Min.Y, GetMinZByEdge(GetAllEdgeList(doc, i.pRun)) + HorizontalTagMoveLen), ptransform.BasisX)

                Dim ReferenceArr As New ReferenceArray
                For j As Integer = 0 To DeteilFaceDic.Values.ToList.Count - 1
                    If TypeOf DeteilFaceDic.Values.ToList(j) Is PlanarFace Then
                        Dim refPlanarFace = CType(DeteilFaceDic.Values.ToList(j), PlanarFace).Reference
                        If refPlanarFace IsNot Nothing Then
                            ReferenceArr.Append(refPlanarFace)
                        End If
                    ElseIf TypeOf DeteilFaceDic.Values.ToList(j) Is Edge Then
                        Dim refEdge = CType(DeteilFaceDic.Values.ToList(j), Edge).Reference
                        If refEdge IsNot Nothing Then
                            ReferenceArr.Append(refEdge)
                        End If
                    End If
                Next
                For Each j In ra
                    Dim rf As Reference = CType(j, Reference)
                    If rf IsNot Nothing Then
                        ReferenceArr.Append(rf)
                    End If
                Next
                ' With no references, the transaction is committed empty and the run is left
                ' undimensioned.
                If ReferenceArr.Size = 0 Then ts.Commit() : Continue For

                [dim] = doc.Create.NewDimension(Viewpm, ln, ReferenceArr, DimensionTypeGrid)

                ' A missing bounding box in the active view is treated as a failed dimension. The
                ' retry uses only the first two references, so grid references are dropped.
                If [dim] Is Nothing OrElse [dim].BoundingBox(doc.ActiveView) Is Nothing Then

                    Dim ra2 As New ReferenceArray
                    ra2.Append(ToStableReference(doc, i.pRun, CType(ReferenceArr.Cast(Of Object).ElementAtOrDefault(0), Reference)))
                    ra2.Append(ToStableReference(doc, i.pRun, CType(ReferenceArr.Cast(Of Object).ElementAtOrDefault(1), Reference)))
                    If [dim] IsNot Nothing Then doc.Delete([dim].Id)

                    [dim] = doc.Create.NewDimension(Viewpm, ln, ra2, DimensionTypeGrid)

                End If

                If [dim] Is Nothing OrElse [dim].BoundingBox(doc.ActiveView) Is Nothing Then
                    ' UpDirection / 304.8 is a 1 mm offset expressed in Revit's internal feet.
                    [dim] = DrawDetailline(doc, Viewpm, DimensionTypeGrid, DeteilFaceDic.Values.ToList, ln, ra, Viewpm.UpDirection / 304.8, remk)
                    If [dim] Is Nothing OrElse [dim].BoundingBox(doc.ActiveView) Is Nothing Then
                        ts.Commit()
                        Continue For
                    End If
                End If



                ' Sets the first parameter named "引线" to 0.
                [dim].GetParameters("引线")(0).Set(0)
                RevitDBOClass.AddProperty([dim], RevitDBOClass.GetEntity("尺寸标记", doc, Nothing, ""))

                Dim sameDim As Boolean = False
                For Each l As Dimension In lines
                    ' Example: a new dimension with Z from 9 to 11 has a middle of 10. It is
                    ' deleted if an earlier one spans Z 8 to 12 with the same reference count and
                    ' SameSegment is true.
                    Dim layer As Double = ([dim].BoundingBox(doc.ActiveView).Max.Z + [dim].BoundingBox(doc.ActiveView).Min.Z) / 2
                    If l.BoundingBox(doc.ActiveView).Min.Z < layer AndAlso layer < l.BoundingBox(doc.ActiveView).Max.Z Then
                        If [dim].References.Size = l.References.Size AndAlso SameSegment(l, [dim]) Then
                            doc.Delete([dim].Id)
                            sameDim = True
                            Exit For
                        End If
                    End If
                Next
                If sameDim Then ts.Commit() : Continue For

                ' Runs only after the new dimension survives the duplicate check.
                DeleDimsion(doc, ListDimension, "")
                lines.Add([dim])


                '设置标注样式
                If [dim].Segments.Size > 0 Then
                    ' Example: 10 treads and a ValueString of "2800" give "10*280=2800". The text
                    ' goes on segment RefGirdMove for multi-segment dimensions, or on the
                    ' dimension itself otherwise.
                    [dim].Segments(RefGirdMove).ValueOverride = i.pRun.ActualTreadsNumber & "*" & Math.Round(CType([dim].Segments(RefGirdMove).ValueString, Double) / i.pRun.ActualTreadsNumber, 2) & "=" & [dim].Segments(RefGirdMove).ValueString
                Else
                    [dim].ValueOverride = i.pRun.ActualTreadsNumber & "*" & Math.Round(CType([dim].ValueString, Double) / i.pRun.ActualTreadsNumber, 2) & "=" & [dim].ValueString
                End If

                ts.Commit()

            Catch ex As Exception
                ' Undoes every change made for this run, including a dimension already created.
                ts.RollBack()
                MsgBox(ex.Message & ex.StackTrace, MsgBoxStyle.Information, "提示")
            End Try

            Try
                ' Runs after the run's transaction has closed. Errors while tagging are swallowed
                ' so the loop continues.
                If [dim] IsNot Nothing Then
                    plist.Add([dim].Id)
                    RevitDBOClass.SetEntityValue([dim], "描述", remk, doc)
                    RevitDBOClass.SetEntityValue([dim], "所属功能", "梯段水平尺寸标注", doc)
                    RevitDBOClass.SetEntityValue([dim], "所属id", Str(i.pRun.Id.IntegerValue), doc)
                End If

            Catch ex As Exception

            End Try

        Next

        Try
            ' Adds only ids of dimensions in lines that plist does not already hold, so no id is
            ' listed twice.
            plist.AddRange(lines.Select(Function(x) x.Id).Where(Function(id) Not plist.Contains(id)).ToList)
        Catch
        End Try

    End Sub

    Public Shared Function ToStableReference(ByVal doc As Document, ByVal ele As Element, ByVal ref As Reference) As Reference
        ' Prefixes the element's UniqueId and ":0:INSTANCE:" to the reference's own stable string.
        ' The result is parsed back as a reference into that instance's geometry.
        Dim StableRepresentation = ele.UniqueId & ":" & "0" & ":" & "INSTANCE" & ":"
        Return Reference.ParseFromStableRepresentation(doc, StableRepresentation & ref.ConvertToStableRepresentation(doc))
    End Function

    ''' <summary>
    ''' Unlike DrawHorizontalTag, the transaction is supplied by the caller and must not already be
    ''' started. It is started and ended once per landing.
    ''' </summary>
    Public Shared Sub DrawLandingTag(doc As Document, sc As List(Of StairsLanding), Viewpm As View, DimensionTypeGrid As DimensionType, ts As Transaction, ByRef plist As List(Of ElementId)) '绘制平台标注

        For Each i In sc

            ' Continues only when the active view's up direction is within one degree of world Z,
            ' as in section or elevation views. Plan views have a horizontal up direction and are
            ' skipped.
            If doc.ActiveView.UpDirection.AngleTo(XYZ.BasisZ) >= 1 * Math.PI / 180 Then
                Continue For
            End If

            Dim ListDimension = New FilteredElementCollector(doc, doc.ActiveView.Id).OfCategory(BuiltInCategory.OST_Dimensions).ToList
            If ListDimension IsNot Nothing AndAlso ListDimension.Count > 0 Then
                ListDimension = ListDimension.Where(Function(d) TypeOf d IsNot MultiSegmentGrid).ToList
            End If

            Dim listselect As New List(Of Object)

            Dim facelist As List(Of PlanarFace) = GetAllFaceList(doc, i)
            Dim edgelist As List(Of Edge) = GetAllEdgeList(doc, i)

            ' The top face is preferred, with GetMaxFaceByBasisZ over edges as the fallback. The
            ' bottom is chosen the same way, so the dimension measures the landing's thickness.
            Dim face As PlanarFace = GetMaxFaceByBasisZ(facelist)

            If face IsNot Nothing Then
                listselect.Add(face)
            Else
                listselect.Add(GetMaxFaceByBasisZ(edgelist, False))
            End If

            Dim face1 As PlanarFace = GetMinFaceByBasisZ(facelist)

            If face1 IsNot Nothing Then
                listselect.Add(face1)
            Else
                listselect.Add(GetMinFaceByBasisZ(edgelist))
            End If

            ' A vertical unbound line through the centre of the landing's view bounding box.
            Dim ln = Line.CreateUnbound(New XYZ((i.BoundingBox(doc.ActiveView).Max.X + i.BoundingBox(doc.ActiveView).Min.X) / 2, (i.BoundingBox(doc.ActiveView).Max.Y + i.BoundingBox(doc.ActiveView).Min.Y) / 2, (i.BoundingBox(doc.ActiveView).Max.Z + i.BoundingBox(doc.ActiveView).Min.Z) / 2), XYZ.BasisZ)
            Dim ReferenceArr As New ReferenceArray
            For j As Integer = 0 To listselect.Count - 1
                If TypeOf listselect(j) Is PlanarFace Then
                    Dim ref1 = CType(listselect(j), PlanarFace).Reference
                    If ref1 IsNot Nothing Then
                        ReferenceArr.Append(ref1)
                    End If
                ElseIf TypeOf listselect(j) Is Edge Then
                    Dim ref2 = CType(listselect(j), Edge).Reference
                    If ref2 IsNot Nothing Then
                        ReferenceArr.Append(ref2)
                    End If
                End If
            Next

            ' This check happens before ts.Start, so a skipped landing leaves no transaction open.
            If ReferenceArr.Size = 0 Then Continue For

            Dim Dim1 As Dimension = Nothing

            Dim remk As String = ""

            Try

                ts.Start("绘制尺寸标注")

                Dim1 = doc.Create.NewDimension(Viewpm, ln, ReferenceArr, DimensionTypeGrid)

                ' First fallback: the references are rebuilt by ToRightDimension. Second fallback:
                ' DrawDetailline with a 1 mm offset along the view's right direction.
                If Dim1.BoundingBox(doc.ActiveView) Is Nothing Then
                    ReferenceArr = MethodPublicClass.ToRightDimension(doc, i, ReferenceArr)
                    doc.Delete(Dim1.Id)
                    Dim1 = doc.Create.NewDimension(Viewpm, ln, ReferenceArr, DimensionTypeGrid)
                    If Dim1.BoundingBox(doc.ActiveView) Is Nothing Then
                        Dim1 = (DrawDetailline(doc, Viewpm, DimensionTypeGrid, listselect, ln, New ReferenceArray, Viewpm.RightDirection / 304.8, remk))
                    End If
                End If

                Dim1.GetParameters("引线")(0).Set(0)
                RevitDBOClass.AddProperty(Dim1, RevitDBOClass.GetEntity("尺寸标记", doc, Nothing, ""))

                DeleDimsion(doc, ListDimension, "")

                ' Regenerates the document before commit so the new dimension's geometry is
                ' updated.
                doc.Regenerate()

                ts.Commit()
            Catch ex As Exception
                ts.RollBack()
                MsgBox(ex.Message & ex.StackTrace)
            End Try

            Try
                ' Done outside the transaction. Failures while setting entity values are ignored.
                If Dim1 IsNot Nothing Then
                    plist.Add(Dim1.Id)

                    RevitDBOClass.SetEntityValue(Dim1, "描述", remk, doc)
                    RevitDBOClass.SetEntityValue(Dim1, "所属功能", "楼梯平台标注", doc)
                    RevitDBOClass.SetEntityValue(Dim1, "所属id", Str(i.Id.IntegerValue), doc)
                End If

            Catch ex As Exception

            End Try
        Next
    End Sub

End Class
